' Event handlers of the main planning form that route toolbar, picture and menu clicks to the
' P-numbered procedures and keep the form's visible state in step with shared flags. Two flag
' pairs, KzWeichenAnzeige/KzWeichenAnzLoeschen and
' KzZielKonfliktAnzeige/KzZielKonfliktAnzLoeschen, drive a draw-then-clear cycle for two overlays,
' and the button images mirror those flags. Loading a layout disables and greys GroupBox2 first
' and re-enables it only when DiPla_Index or BauAuspraegung allow it afterwards. Several menu
' items are gated by Kz flags and only beep while their flag is False. The zoom handlers keep
' ZoomStufe within 0 to 3, redraw the layout and update the zoom icons.
Imports System.Windows
Imports System.Windows.Input     'Für Mausradbewegung
Imports PLX261.PlanEx_Main

Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

#Region "Weichen / Zielkonflikte / Anzeige aus - einschalten"
    ''' <summary>
    ''' Three states. When both flags are False the overlay cannot be shown yet, so the click only
    ''' beeps. KzWeichenAnzeige True draws the overlay and moves to the clear state.
    ''' KzWeichenAnzLoeschen True redraws the plain layout and returns to the ready state. Each
    ''' branch sets one flag True and the other False, so the pair stays mutually exclusive.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If KzWeichenAnzeige = False And KzWeichenAnzLoeschen = False Then    'Anzeige noch unmöglich
            Beep()
            Exit Sub
        End If
        If KzWeichenAnzeige Then
            ' P04 runs before P27 with 'W', so the overlay is drawn after the layout redraw, not
            ' before it.
            P04_AnlagenDateiAnzeigen()                'Anlagen-Datei anzeigen
            P27_AktiveZielKonflikteAnzeigen("W"c)     'Aktuelle Weichen-ZK anzeigen
            ' After drawing, the next click must clear, so the pair flips and the button switches
            ' to the clear image.
            KzWeichenAnzeige = False
            KzWeichenAnzLoeschen = True
            Button14.Image = WeichenAnzeigeLoeschen
            ' Without this exit, the If below would see KzWeichenAnzLoeschen, which was just set
            ' True, and clear the overlay in the same click.
            Exit Sub
        End If
        If KzWeichenAnzLoeschen Then
            ' Clearing is done only by redrawing the layout; no separate erase step exists here.
            P04_AnlagenDateiAnzeigen()                'Anlagen-Datei anzeigen
            KzWeichenAnzeige = True
            KzWeichenAnzLoeschen = False
            Button14.Image = WeichenAnzeigeAktiv
            ' The redraw also affects a shown conflict overlay. Its pair is therefore put back to
            ' ready, and Button15 and Button3 show the active images, so the next Button15 click
            ' draws instead of clears.
            If KzZielKonfliktAnzLoeschen Then         'Wenn ZK-Anzeige gerade gelöscht ist, wird diese
                KzZielKonfliktAnzLoeschen = False      'hier zusätzlich aktiviert, da sich zumindest die
                KzZielKonfliktAnzeige = True          'gegenseitige Anzeige überschneidet
                Button15.Image = ZielKonfliktAnzeigeAktiv   'Dabei wird durch Button15 die Anzeige
                Button3.Image = ZielKnotenAnzeigeAktiv       'automatisch wieder hergestellt
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same three-state cycle as Button14, with P27 called with 'K'. Button3's image follows
    ''' Button15's in both directions.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If KzZielKonfliktAnzeige = False And KzZielKonfliktAnzLoeschen = False Then    'Anzeige noch unmöglich
            Beep()
            Exit Sub
        End If
        If KzZielKonfliktAnzeige Then
            P04_AnlagenDateiAnzeigen()                'Anlagen-Datei anzeigen
            P27_AktiveZielKonflikteAnzeigen("K"c)     'Aktuelle ZK anzeigen
            KzZielKonfliktAnzeige = False
            KzZielKonfliktAnzLoeschen = True
            Button15.Image = ZielKonfliktAnzeigeAnzLoe
            Button3.Image = ZielKnotenAnzeigeAnzLoe
            ' Needed for the same reason as in Button14_Click: otherwise the clear branch below
            ' would run in the same click.
            Exit Sub
        End If
        If KzZielKonfliktAnzLoeschen Then
            P04_AnlagenDateiAnzeigen()                'Anlagen-Datei anzeigen
            KzZielKonfliktAnzeige = True
            KzZielKonfliktAnzLoeschen = False
            Button15.Image = ZielKonfliktAnzeigeAktiv
            Button3.Image = ZielKnotenAnzeigeAktiv   'Bei 3 Zuständen

            ' Mirror of the reset in Button14_Click. A switch overlay in its clear state goes back
            ' to ready, and Button14 shows the active image again.
            If KzWeichenAnzLoeschen Then              'Wenn WeichenAnz. gerade gelöscht ist, wird diese
                KzWeichenAnzLoeschen = False           'hier zusätzlich aktiviert, da sich zumindest die
                KzWeichenAnzeige = True               'gegenseitige Anzeige überschneidet
                Button14.Image = WeichenAnzeigeAktiv
            End If
        End If

    End Sub
#End Region

#Region "Export ID markieren"
    ''' <summary>
    ''' Label3, Label4 and GroupBox2 all call P50_Export, so the whole box acts as one export
    ''' target. The load and master-data handlers below toggle GroupBox2.Enabled to gate it.
    ''' </summary>
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click
        P50_Export()
    End Sub
    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click
        P50_Export()
    End Sub
    Private Sub GroupBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox2.Click
        P50_Export()
    End Sub
#End Region

#Region "Datei-Menü Punkte"
    ''' <summary>
    ''' GroupBox2 is disabled and greyed before P23 runs, so export is unavailable from the start of
    ''' every load. It is enabled again only afterwards, depending on the loaded result.
    ''' </summary>
    Private Sub PlanExAnlageEinlesenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlanExAnlageEinlesenToolStripMenuItem.Click
        GroupBox2.Enabled = False
        GroupBox2.BackColor = System.Drawing.Color.LightGray
        GroupBox2.Cursor = System.Windows.Forms.Cursors.No
        Label3.ForeColor = Drawing.Color.Gray
        Label4.ForeColor = Drawing.Color.Gray
        P23_AnlageEinlesen()
        ' Example: DiPla_Index 0 with BauAuspraegung 1 keeps the box grey. DiPla_Index 5, or
        ' BauAuspraegung 2 with any index, turns it Lime with a hand cursor.
        If DiPla_Index <> 0 Or BauAuspraegung = 2 Then   'Menüpunkt ist aktiv
            GroupBox2.Enabled = True
            GroupBox2.BackColor = System.Drawing.Color.Lime
            GroupBox2.Cursor = System.Windows.Forms.Cursors.Hand
            Label3.ForeColor = Drawing.Color.Black
            Label4.ForeColor = Drawing.Color.Black
        End If
    End Sub
    Private Sub PlanExAnlageSpeichernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlanExAnlageSpeichernToolStripMenuItem.Click
        P24_AnlageSpeichern()
    End Sub
    Private Sub PlanExAnlageSpeichernUnterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlanExAnlageSpeichernUnterToolStripMenuItem.Click
        P25_AnlageSpeichernUnter()
    End Sub
    ''' <summary>
    ''' Passes False. The PictureBox1 handler instead passes the current value of KzDiPlaLoeschen.
    ''' </summary>
    Private Sub GanzenDienstplanLöschenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GanzenDienstplanLöschenToolStripMenuItem.Click
        P40_DienstplanLoeschen(False)
    End Sub
    Private Sub DienstplanProtokollDateiToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DienstplanProtokollDateiToolStripMenuItem.Click
        P95_DienstplanProtokollDatei()
    End Sub
    ''' <summary>
    ''' P99 completes while the form is still open; Me.Close runs only after it returns.
    ''' </summary>
    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        P99_ProgrammEnde()
        Me.Close()
    End Sub
#End Region

#Region "Ansicht Menü Punkte"
    ''' <summary>
    ''' Beeps when no layout name is set, when the detail view is already on, or while
    ''' KzSperreDetailAnz is held by the exclusion toggle below. Turning the view on clears
    ''' KzGBSWeiStrAus, so the exclusion menu item beeps until the view is switched off.
    ''' </summary>
    Private Sub DetailAnzeigeEinschaltenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailAnzeigeEinschaltenToolStripMenuItem.Click
        If GlAnl_Name = Nothing Or GlAnl_Name = "" _
            Or KzDetailAnzeige = True Or KzSperreDetailAnz Then   'noch keine Anlage eingelesen
            Beep()                                          'oder Detail-Anzeige bereits eingeschaltet
            Exit Sub                                      'oder bereits eingeschaltet
        End If
        KzDetailAnzeige = True
        GroupBox5.BackColor = Color.Red
        GroupBox5.Text = "Detail-Anzeige ist eingeschaltet"
        GroupBox5.ForeColor = Color.White
        ' Menu colours serve as the enabled cue. The item that would repeat the current state
        ' turns LightGray, and its opposite turns Black.
        DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.LightGray
        DetailAnzeigeAusschaltenToolStripMenuItem.ForeColor = Color.Black
        KzGBSWeiStrAus = False                          'GBS-Weichenstraßen-Ausschluss (damit EEPWeichenset wieder passiert)
        GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.LightGray
    End Sub
    ''' <summary>
    ''' Inverse of the handler above. It beeps unless a layout name is set and the detail view is
    ''' on. It restores GroupBox5's default caption and colours, and sets KzGBSWeiStrAus so the
    ''' exclusion item can be used again.
    ''' </summary>
    Private Sub DetailAnzeigeAusschaltenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailAnzeigeAusschaltenToolStripMenuItem.Click
        If GlAnl_Name = Nothing Or GlAnl_Name = "" _
            Or KzDetailAnzeige = False Then                 'Wenn keine Anlage eingelesen: Fehler-Beep
            Beep()
            Exit Sub
        End If
        KzDetailAnzeige = False
        GroupBox5.BackColor = System.Drawing.Color.LightSteelBlue
        ' This caption and colour scheme is the default state; GBSWeichenstraßenAusschließen
        ' writes the same values when it switches its exclusion off.
        GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Start-Gleis bestimmen (oder Gleisverlegung betreiben)"
        GroupBox5.ForeColor = System.Drawing.Color.Red
        DetailAnzeigeAusschaltenToolStripMenuItem.ForeColor = Color.LightGray
        DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black
        KzGBSWeiStrAus = True                          'GBS-Weichenstraßen-Ausschluss (damit EEPWeichenset nicht zuschlägt)
        GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.Black
    End Sub
    Private Sub ProgrammEinstellungenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgrammEinstellungenToolStripMenuItem.Click
        P41_ProgrammEinstellungen()
    End Sub
#End Region

#Region "Anlagenbauer Menü Punkte"
    ''' <summary>
    ''' Gated by KzSignalWahl. After the dialog closes, P18 and then P19 run on every close, whether
    ''' or not anything was changed in the dialog.
    ''' </summary>
    Private Sub IndividuelleSignaleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndividuelleSignaleToolStripMenuItem.Click
        If KzSignalWahl = False Then                    'Wenn keine Anlage eingelesen: Fehler-Beep
            Beep()
            Exit Sub
        End If
        Dim F30 As New Form30
        ' ShowDialog blocks until the dialog closes. A form shown modally is not disposed on
        ' close, so Dispose releases it explicitly.
        F30.ShowDialog()                            'Hier nur öffnen und schließen
        F30.Dispose()
        P18_DetailAnzeigeVorbereiten()              'DetailBauart der Anlage vorbekQndig machen
        P19_DetailsAnzeigen()                       'Detailansicht erstellen
    End Sub
    ''' <summary>
    ''' After Form4 closes, GroupBox2 is set explicitly either way. It is enabled when
    ''' BauAuspraegung is 2 or KzGruDaAend is False; otherwise it is greyed, which revokes an
    ''' earlier enabled state.
    ''' </summary>
    Private Sub GrunddatenDerAnlageÄndernToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrunddatenDerAnlageÄndernToolStripMenuItem.Click
        Dim F4 As New Form4
        F4.ShowDialog()
        F4.Dispose()
        ' Example: BauAuspraegung 1 with KzGruDaAend True takes the Else branch and greys the
        ' export box.
        If BauAuspraegung = 2 Or KzGruDaAend = False Then
            GroupBox2.Enabled = True           'Menüpunkt Anlage einlesen freischalten
            GroupBox2.BackColor = System.Drawing.Color.Lime
            GroupBox2.Cursor = System.Windows.Forms.Cursors.Hand
            Label3.ForeColor = System.Drawing.Color.Black
            Label4.ForeColor = System.Drawing.Color.Black
        Else
            GroupBox2.Enabled = False
            GroupBox2.BackColor = System.Drawing.Color.LightGray
            GroupBox2.Cursor = System.Windows.Forms.Cursors.No
            Label3.ForeColor = Drawing.Color.Gray
            Label4.ForeColor = Drawing.Color.Gray
        End If
        ' P76, P77 and P78 run in this order after every close of the dialog, regardless of the
        ' branch taken above.
        P76_BlockParameterLesen()         'Blockstrecken-Parameter lesen
        P77_AbzweigWinkelEinstellungen()  'Winkel-waagrecht und senkrecht ausrechnen
        P78_KruemmungsWinkelEinstellungen()
    End Sub
    Private Sub GleisParameterBerechnenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GleisParameterBerechnenToolStripMenuItem.Click
        Dim F23 As New Form23
        F23.ShowDialog()
        F23.Dispose()
    End Sub
    ''' <summary>
    ''' Gated by KzSteuerstrAnzeige; the dialog is only opened and closed, and nothing is read back
    ''' from it.
    ''' </summary>
    Private Sub SteuerStreckenAnzeigenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SteuerStreckenAnzeigenToolStripMenuItem.Click
        If KzSteuerstrAnzeige = False Then                    'Wenn keine Anlage eingelesen: Fehler-Beep
            Beep()
            Exit Sub
        End If
        Dim F34 As New Form34
        F34.ShowDialog()                            'Hier nur öffnen und schließen
        F34.Dispose()
    End Sub
    Private Sub DienstplanZeileVerschiebenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DienstplanZeileVerschiebenToolStripMenuItem.Click
        P96_DienstplanZeileVerschieben()
    End Sub
    Private Sub DienstplanAnalyseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DienstplanAnalyseToolStripMenuItem.Click
        P97_DienstplanAnalyse()
    End Sub
    ''' <summary>
    ''' Gated by KzGBSWeiStrAnz in the same way; nothing runs after the dialog closes.
    ''' </summary>
    Private Sub GBSWeichenstraßenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GBSWeichenstraßenToolStripMenuItem.Click
        If KzGBSWeiStrAnz = False Then                    'Wenn keine Anlage eingelesen: Fehler-Beep
            Beep()
            Exit Sub
        End If
        Dim F36 As New Form36
        F36.ShowDialog()                            'Hier nur öffnen und schließen
        F36.Dispose()
    End Sub
    ''' <summary>
    ''' Reachable only while KzGBSWeiStrAus is True, which the detail-view handlers set while that
    ''' view is off. KzWeiStrAus toggles between two states.
    ''' </summary>
    Private Sub GBSWeichenstraßenAusschließenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GBSWeichenstraßenAusschließenToolStripMenuItem.Click
        If KzGBSWeiStrAus = False Then                  'Wenn keine Anlage eingelesen: Fehler-Beep
            Beep()
            Exit Sub
        End If
        ' Switching off restores the default GroupBox5 look. It redraws the layout through P04 so
        ' the marks drawn by P52 disappear, and it lifts the detail-view lock.
        If KzWeiStrAus Then                                'Ausschluß ist eingeschaltet
            GroupBox5.BackColor = System.Drawing.Color.LightSteelBlue
            GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Start-Gleis bestimmen (oder Gleisverlegung betreiben)"
            GroupBox5.ForeColor = System.Drawing.Color.Red
            KzWeiStrAus = False                         'Ausschluß von WeiSt-Ziel/Start-Gleisen wieder ausschalten
            P04_AnlagenDateiAnzeigen()                  'Anlage neu anzeigen (WeiStAusschlüsse löschen)
            KzSperreDetailAnz = False                       'Detail-Anzeige wieder freigeben
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black   'aktivieren
        Else
            ' Switching on colours GroupBox5 blue and marks entries through P52. It then sets
            ' KzSperreDetailAnz, which makes DetailAnzeigeEinschalten beep while the exclusion is
            ' active.
            KzWeiStrAus = True
            GroupBox5.BackColor = Color.Blue
            GroupBox5.Text = "Ausschluss von Start-/Zielgleisen für GBS-Weichenstraßen ist eingeschaltet"
            GroupBox5.ForeColor = Color.White
            P52_GBS_WeiStAusschluesseMarkieren()        'die Weichenstraßen markieren, die Gleisbildstellpult
            KzSperreDetailAnz = True                        'Detail-Anzeige sperren
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.LightGray  'vorübergehend speren
        End If
    End Sub
    ''' <summary>
    ''' Flips GlAnl_GBS_DiPlaAnalogie and sets KzWeiStrAus to the opposite value. The caption always
    ''' names the action the next click will perform.
    ''' </summary>
    Private Sub GBSDienstplanAnalogieToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GBSDienstplanAnalogieToolStripMenuItem.Click
        If GlAnl_GBS_DiPlaAnalogie Then
            GBSDienstplanAnalogieToolStripMenuItem.Text = "GBS-DiPlan-Analogie ist aus - EINSCHALTEN"
            GlAnl_GBS_DiPlaAnalogie = False
            KzWeiStrAus = True
            GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.Black
        Else
            GBSDienstplanAnalogieToolStripMenuItem.Text = "GBS-DiPlan-Analogie ist ein - AUSSCHALTEN"
            GlAnl_GBS_DiPlaAnalogie = True
            KzWeiStrAus = False
            GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.LightGray
        End If
    End Sub
#End Region

#Region "Hilfe - Handbücher"
    ''' <summary>
    ''' Each manual item starts the reader whose path is in Pfad_PDF, passing the document path
    ''' built from Pfad_PlanEx plus a file name and passed through SystemPfad. If the reader path
    ''' does not exist, P92 runs instead.
    ''' </summary>
    Private Sub KurzanleitungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KurzanleitungToolStripMenuItem.Click
        If System.IO.File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExKuAnGes20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub
    Private Sub HandbuchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HandbuchToolStripMenuItem.Click
        If System.IO.File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanEx20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub
    Private Sub TechnicalManualToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TechnicalManualToolStripMenuItem.Click
        If System.IO.File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExTeMa20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub
    Private Sub DemoAnlagenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemoAnlagenToolStripMenuItem.Click
        If System.IO.File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExDemoAnl20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub
#End Region

#Region "Info Menü Punkte"
    ''' <summary>
    ''' Opened modally and disposed; nothing else happens on close.
    ''' </summary>
    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        Dim F22 As New Form22
        F22.ShowDialog()
        F22.Dispose()
    End Sub
    Private Sub GBSHandbuchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GBSHandbuchToolStripMenuItem.Click
        If System.IO.File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanEx_GBS.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub
    ''' <summary>
    ''' The three link items each pass a stored address field to AdresseOeffnen.
    ''' </summary>
    Private Sub DarkTrainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DarkTrainToolStripMenuItem.Click
        AdresseOeffnen(Pfad_DarkTr)
    End Sub
    Private Sub EEPShopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEPShopToolStripMenuItem.Click
        AdresseOeffnen(Pfad_Shop)
    End Sub
    Private Sub LorvivansHomePageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LorvivansHomePageToolStripMenuItem.Click
        AdresseOeffnen(Pfad_FM)
    End Sub
#End Region

#Region "Speichern / Einlesen / Löschen"
    ''' <summary>
    ''' KzL simply copies KzDiPlaLoeschen, so this button's delete call follows that flag, while the
    ''' File menu item always passes False.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Dim KzL As Boolean
        If KzDiPlaLoeschen Then KzL = True Else KzL = False
        P40_DienstplanLoeschen(KzL)
    End Sub
    ''' <summary>
    ''' Same gating sequence as PlanExAnlageEinlesenToolStripMenuItem_Click. The two must be changed
    ''' together to keep the export box's rules identical.
    ''' </summary>
    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        GroupBox2.Enabled = False
        GroupBox2.BackColor = System.Drawing.Color.LightGray
        GroupBox2.Cursor = System.Windows.Forms.Cursors.No
        Label3.ForeColor = System.Drawing.Color.Gray
        Label4.ForeColor = System.Drawing.Color.Gray
        P23_AnlageEinlesen()
        If DiPla_Index <> 0 Or BauAuspraegung = 2 Then   'Menüpunkt ist aktiv
            GroupBox2.Enabled = True
            GroupBox2.BackColor = System.Drawing.Color.Lime
            GroupBox2.Cursor = System.Windows.Forms.Cursors.Hand
            Label3.ForeColor = Drawing.Color.Black
            Label4.ForeColor = Drawing.Color.Black
        End If
    End Sub
    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        P24_AnlageSpeichern()
    End Sub
    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        P25_AnlageSpeichernUnter()
    End Sub
#End Region

#Region "Ansichten - Verschieben"
    ''' <summary>
    ''' Integer division turns the pointer position into a grid cell; with GrPlanQua = 8, e.X = 100
    ''' gives column 12, shown as "012". GrPlanQua must not be 0. A pointer outside cells 0 to 255,
    ''' as in a drag past the picture's edge, shows nothing.
    ''' </summary>
    Private Sub PictureBox8_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseMove
        Dim Xxx As Byte = 0
        Dim Yyy As Byte = 0
        ' Negative coordinates are rejected separately because integer division truncates toward
        ' zero: e.X = -5 with GrPlanQua 8 would otherwise give cell 0. Checking the quotients
        ' first keeps the Byte assignments below from overflowing.
        If e.X < 0 Or e.Y < 0 Or e.X \ GrPlanQua > 255 Or e.Y \ GrPlanQua > 255 Then Exit Sub
        Xxx = e.X \ GrPlanQua
        Yyy = e.Y \ GrPlanQua
        TextBox2.Text = Xxx.ToString("000")
        TextBox1.Text = Yyy.ToString("000")
    End Sub
#End Region

#Region "Zoom-Stufen / Einstellungen"
    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        P41_ProgrammEinstellungen()
    End Sub
    ''' <summary>
    ''' Zoom out. At level 0 it only beeps; otherwise it lowers ZoomStufe by one and updates both
    ''' zoom icons. Example: going from 3 to 2 re-arms the plus icon, and going from 1 to 0 greys
    ''' the minus icon.
    ''' </summary>
    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
        If ZoomStufe = 0 Then
            Beep()
            Exit Sub
        End If
        ' The visible area is cleared and refreshed before the level changes. Then P01 applies the
        ' new level, and the area is cleared again before P04 redraws at the new scale.
        P05_AnzeigeBereichGrundst()                 'aktiven Anzeige-Teil löschen
        PictureBox8.Refresh()
        ZoomStufe -= 1
        ' Given the 0 to 3 range kept by these two handlers, this holds after every decrement, so
        ' each zoom out re-arms the plus icon.
        If ZoomStufe < 3 Then
            PictureBox7.Image = Sym_ZoomPlus_Aktiv
            PictureBox7.Refresh()
        End If
        If ZoomStufe = 0 Then
            PictureBox6.Image = Sym_ZoomMinus_Deakt
            PictureBox6.Refresh()
        End If
        P01_ZoomStufenEinst()
        P05_AnzeigeBereichGrundst()                  'Bereich schwarz anmalen
        P04_AnlagenDateiAnzeigen()                  'Anlagen-Datei anzeigen

        ' After the full redraw, both overlay cycles are reset to ready and their buttons show the
        ' active images, so the next Button14 or Button15 click draws.
        KzWeichenAnzeige = True                       'Weichenanzeige freigeben
        KzWeichenAnzLoeschen = False
        Button14.Image = WeichenAnzeigeAktiv       'Weichenanzeige-Symbol normal
        KzZielKonfliktAnzeige = True                  'Zielkonflikt-Anzeige freigeben
        KzZielKonfliktAnzLoeschen = False
        Button15.Image = ZielKonfliktAnzeigeAktiv
        Button3.Image = ZielKnotenAnzeigeAktiv        'Zielknoten
        PictureBox8.Refresh()
    End Sub
    ''' <summary>
    ''' Zoom in. At level 3 it only beeps; otherwise it runs the same clear, step, icon update and
    ''' redraw sequence upward. Example: going from 0 to 1 re-arms the minus icon, and going from 2
    ''' to 3 greys the plus icon.
    ''' </summary>
    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
        If ZoomStufe = 3 Then
            Beep()
            Exit Sub
        End If
        P05_AnzeigeBereichGrundst()                 'aktiven Anzeige-Teil löschen
        PictureBox8.Refresh()
        ZoomStufe += 1
        ' Holds after every increment from a level of at least 0, so each zoom in re-arms the
        ' minus icon.
        If ZoomStufe > 0 Then
            PictureBox6.Image = Sym_ZoomMinus_Aktiv
            PictureBox6.Refresh()
        End If
        If ZoomStufe = 3 Then
            PictureBox7.Image = Sym_ZoomPlus_Deakt
            PictureBox7.Refresh()
        End If
        ' P01 must run before the second P05 and before P04 so that clearing and redrawing use the
        ' new level.
        P01_ZoomStufenEinst()
        P05_AnzeigeBereichGrundst()                  'Bereich schwarz anmalen
        P04_AnlagenDateiAnzeigen()                  'Anlagen-Datei anzeigen
        PictureBox8.Refresh()
    End Sub
#End Region

End Class
