Partial Public Class Form1_EditMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, a click in the plan only shows details for the clicked square and skips all
    ''' editing. Load always starts with it False.
    ''' </summary>
    Dim KzDetailAnzeige As Boolean

    Friend WithEvents DetailAnzeigeEinschaltenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailAnzeigeAusschaltenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Button16 As System.Windows.Forms.Button

    '********************************************************************************
    ' Ereignis wird ausgelöst, nachdem das Formular geladen wurde, aber bevor es angezeigt wird.
    ' Maße der übergabenen Form im Design auf GroupBox übertragen.
    ' Ermittlung der Größendifferenz des Anwenderbildschirms (an Blockbox und Blockschalter anpassen).
    '********************************************************************************
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '=== Anlagenkopf für Projekt-Version beschreiben (EDIT-Teil)
        Mid(Anlage_Version, 28, 12) = "ED" ' "ED" schreiben
        ' The Mid statement overwrites characters in place and never changes the length of
        ' Anlage_Version. It writes no more than the given length or the replacement's length. So
        ' "ED" fills two characters, and the date and time strings, whose length depends on the
        ' culture, are cut to at most 10 and 8 characters.
        Mid(Anlage_Version, 31, 10) = Date.Now.ToShortDateString  ' Versionsdatum
        Mid(Anlage_Version, 42, 8) = Date.Now.ToLongTimeString    ' Versionszeit
        ' The four two-character fields at 51, 54, 57 and 60 are reset to "00" every time the edit
        ' form loads.
        Mid(Anlage_Version, 51, 2) = "00"
        Mid(Anlage_Version, 54, 2) = "00"
        Mid(Anlage_Version, 57, 2) = "00"
        Mid(Anlage_Version, 60, 2) = "00"

        ' Exactly one form flag is set here, so code that checks these flags treats the edit form
        ' as the active one. KzWunschForm 0 means no form change has been requested.
        KzEditForm = True        ' Kennzeichen für Editformular 
        KzDienstForm = False     ' Kennzeichen für Dienstformular 
        KzExportForm = False     ' Kennzeichen für Exportformular (ED --> EX) 
        KzAutoForm = False       ' Kennzeichen für Autoformular (AUTO --> ED)
        KzWunschForm = 0         ' Kennzeichen für Wunschformularwechsel

        ' The design layout assumes a 1024 x 768 screen. For example, on 1280 x 1024, DiffBreite =
        ' 256 and DiffHöhe = 256, so GroupBox4 becomes 936 x 872. On a smaller screen both values
        ' are negative and the panels shrink.
        DiffBreite = BildBreite - 1024  ' Breitendifferenz berechnen
        DiffHöhe = BildHöhe - 768       ' Höhendifferenz berechnen

        'Maße der Form im Design übertragen
        GroupBox4.Width = 680 + DiffBreite   ' Gruppenbox verbreitern (Standardbild: 680 Pixel).
        GroupBox4.Height = 616 + DiffHöhe    ' Gruppenbox verlängern (Standardbild: 616 Pixel).
        GroupBox8.Width = 648 + DiffBreite   ' Gruppenbox verbreitern (Standardbild: 648 Pixel).
        GroupBox8.Height = 576 + DiffHöhe    ' Gruppenbox verlängern (Standardbild: 576 Pixel).
        GroupBox5.Width = 680 + DiffBreite   ' Gruppenbox verbreitern (Standardbild: 680 Pixel).
        ' Only the y position moves with DiffHöhe, so the panel follows the grown plan area
        ' downward. The x position stays 328.
        GroupBox5.Location = New System.Drawing.Point(328, 656 + DiffHöhe)
        HScrollBar3.Width = 648 + DiffBreite               ' Horizaontalscrollbar verbreitern (Standardbild: 648 Pixel).
        ' The horizontal bar keeps its 8 px left offset and moves down by the same amount the plan
        ' area grows.
        HScrollBar3.Location = New System.Drawing.Point(8, 592 + DiffHöhe)
        VScrollBar1.Height = 576 + DiffHöhe  ' Verticalscrollbar verlängern (Standardbild: 576 Pixel)
        ' The vertical bar moves right by DiffBreite so it stays at the right edge of the wider
        ' plan area. Its top stays at 16.
        VScrollBar1.Location = New System.Drawing.Point(656 + DiffBreite, 16)

        ' Selection, copy and rotate symbols and the zoom display are set up before P11 prepares
        ' the display area. P12 then fills that area, and only when a plan name exists.
        P04_SymboleAuswahlGrundst(Me)      ' Symboleauswahl grundstellen
        P09_KopierSymboleGrundst(Me)       ' Kopiersymbole grundstellen
        P10_ZoomStufenEinst(Me)            ' Plandarstellung umschalten
        P14_DrehSymboleGrundst(Me)         ' Drehsymbole grundstellen
        Button16.Image = Sym_Loesch_Deakt  ' Edit-Löschbutton deaktivieren
        P11_EditBereichGrundst(Me)         ' Anzeigebildbereich im Editformular grundstellen

        ' In Visual Basic a string compared with Nothing is treated as empty, so an empty name
        ' also takes the Else branch and the plan is reset to its initial state.
        If GlAnl_Name <> Nothing Then
            GroupBox4.Text = GlAnl_Name                       ' Titel von Readform übernehmen
            GroupBox4.Refresh()                               ' Titel anzeigen
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black ' Detailanzeige einschalten möglich
            P12_EditBereichFuellen(Me)                        ' GlAnlkopieren
            P19_EditStatistik(Me, 0, 0)                        ' Statistiksymbole anzeigen

        Else
            P00_GrundstGleisanlage(Me)                        ' kein GlAnl -> Grundstellung
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.LightGray ' Detailanzeige einschalten deaktivieren
        End If

        ' Example: 12.5 shows as "12.500", and 0 shows as "0.000". The decimal separator follows
        ' the current culture.
        TextBox1.Text = GlAnl_LaengeBahnst.ToString("###0.000")
        TextBox2.Text = "4,5/6,4/190"
        TextBox5.Text = "40,118"
        TextBox3.Text = "0.000"
        TextBox4.Text = "0.000"
        TextBox6.Text = "0"
        ' The stored height is divided by 100 for display. Example: 450 shows as "4.50".
        TextBox7.Text = (Vor_GlHoehe / 100).ToString("###0.00")
        TextBox8.Text = GlAnl_Stil
        GroupBox4.Text = GlAnl_Name
        GroupBox4.BackColor = Color.LightSteelBlue
        If GlAnl_Name <> Nothing Then DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black
        DetailAnzeigeAusschaltenToolStripMenuItem.ForeColor = Color.LightGray
        KzDetailAnzeige = False

        ' Symbole auf aktuelle Zoomstufe
        Select Case ZoomStufe
            ' 0 is the lowest level, because zoom minus stops there, so the minus symbol starts
            ' inactive.
            Case 0 : PictureBox5.Image = Sym_ZoomMinus_Deakt : PictureBox6.Image = Sym_ZoomPlus_Aktiv ' mittlere Zoomstufe
            Case 1, 2 : PictureBox5.Image = Sym_ZoomMinus_Aktiv : PictureBox6.Image = Sym_ZoomPlus_Aktiv
            ' Zoom plus never raises the level above 3, so this branch covers level 3, where plus
            ' starts inactive.
            Case Else : PictureBox5.Image = Sym_ZoomMinus_Aktiv : PictureBox6.Image = Sym_ZoomPlus_Deakt ' höchste Zoomstufe
        End Select

        ' The manual menu item is only ever enabled here, never disabled.
        If GBS_Verfuegbar = True Then GBSHandbuchToolStripMenuItem.Enabled = True ' GBS-Handbuch aufrufen möglich

    End Sub

    '********************************************************************************
    ' Event tritt beim Schliessen des Forms auf
    '********************************************************************************
    Private Sub Form1_EditMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If KzProgrammEnde = True Then
            ' Programmende
        Else
            ' Leaving Cancel False lets the close go ahead before the program-end routine runs.
            e.Cancel = False       ' kein Ausblenden, keine Anwendung läuft weiter
            P99_ProgrammEnde()
        End If
    End Sub


    '********************************************************************************
    ' Symbol 1 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Symbol_Auswahl is zero-based: Button1 to Button12 set 0 to 11, and Button25 to Button28
        ' set 12 to 15. Choosing a symbol places nothing yet. The next left click in the plan
        ' inserts it.
        Symbol_Auswahl = 0            ' Symbol 1 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        ' The current square Posx, Posy is kept. Only the markings and the copy and rotate symbols
        ' are reset.
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 2 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Symbol_Auswahl = 1            ' Symbol 2 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 3 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Symbol_Auswahl = 2            ' Symbol 3 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 4 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Symbol_Auswahl = 3            ' Symbol 4 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 5 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Symbol_Auswahl = 4            ' Symbol 5 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 6 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Symbol_Auswahl = 5            ' Symbol 6 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 7 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Symbol_Auswahl = 6            ' Symbol 7 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 8 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Symbol_Auswahl = 7            ' Symbol 8 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 9 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Symbol_Auswahl = 8            ' Symbol 9 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 10 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Symbol_Auswahl = 9            ' Symbol 10 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 11 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Symbol_Auswahl = 10           ' Symbol 11 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 12 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Symbol_Auswahl = 11           ' Symbol 12 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 13 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        ' The last four symbols sit on Button25 to Button28, not Button13 to Button16.
        Symbol_Auswahl = 12           ' Symbol 13 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 14 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        Symbol_Auswahl = 13           ' Symbol 14 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 15 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        Symbol_Auswahl = 14           ' Symbol 15 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Symbol 16 aus 16 Symbolen auswählen
    '********************************************************************************
    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        Symbol_Auswahl = 15           ' Symbol 16 aus 16 wählen
        P06_GrundstMark(Me)           ' Quadratmarkierungen grundstellen (ausser Posx, Posy)
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        P08_QuadMarkAendern(Me, Posx, Posy, 0)  ' Quadrat markieren
        PictureBox8.Refresh()
    End Sub

    '********************************************************************************
    ' Scrollbalken für Form
    '********************************************************************************
    Private Sub HScrollBar3_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar3.Scroll
        ' The picture is shifted by the negative scroll value, so a larger value moves the plan
        ' left inside its frame.
        PictureBox8.Left = (-HScrollBar3.Value)
    End Sub

    Private Sub VScrollBar1_Scroll_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        PictureBox8.Top = (-VScrollBar1.Value)
    End Sub

    '********************************************************************************
    '   Symbolauswahlkreis aus allen Grundsymbolen auswählen
    '********************************************************************************
    Private Sub Form1_EditMain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        P04_SymboleAuswahlGrundst(Me)   'Symbole Rücksetzen
        Me.Refresh()                   ' Bildschirm aktualisieren
        ' 255 means "no symbol selected". The mouse-down handler then skips insertion and only
        ' marks or unmarks squares.
        Symbol_Auswahl = 255            ' Symbolauswahl zurücksetzen
    End Sub

    '********************************************************************************
    '   Planquadrat wählen und anzeigen (MouseDown)
    '********************************************************************************
    Private Sub PictureBox8_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseDown
        'Anzeige: Bahnhofsübersicht
        Posx_Alt = Posx                       ' aktuelle Werte retten
        Posy_Alt = Posy                       ' aktuelle Werte retten
        ' The old position is saved first so it can be unmarked or restored below. Integer
        ' division gives the grid square, e.g. e.X = 50 with GrPlanQua = 16 gives column 3.
        Posx = e.X \ GrPlanQua                ' Gitterquadrat x-Position ermitteln
        Posy = e.Y \ GrPlanQua                ' Gitterquadrat y-Position ermitteln

        ' In detail mode the new Posx, Posy are already set, but no marking, insertion or block
        ' handling takes place.
        If KzDetailAnzeige = True Then          ' Detailanzeige
            P02_DetailsAnzeigen()             ' Details anzeigen
            Exit Sub

        End If

        ' The right button always leads to block editing and leaves the symbol selection
        ' untouched.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then ' rechte Maustaste betätigt
            ' 255 is the "empty / not set" value for Blockx_High and the plan arrays. The old
            ' square is unmarked only when it holds a symbol.
            If Blockx_High = 255 Then
                If GlAnl_GleisSymbol(Posx_Alt, Posy_Alt) <> 255 Then ' altes Planquadrat nicht leer
                    P08_QuadMarkAendern(Me, Posx_Alt, Posy_Alt, 0) ' altes Quadrat demarkieren
                End If
            End If
            P30_BlockEdit(Me)                  ' Block bearbeiten
            Exit Sub
        End If

        ' Any left click clears a pending block marking and its addresses before a symbol is
        ' inserted or a square is marked.
        P32_BlockMarkLoeschen(Me)              ' evtl. Block Markierung löschen
        P33_BlockAdressenLoeschen()            ' evtl. Block Adressen löschen

        ' With no symbol selected, the click only selects or deselects a square.
        If Symbol_Auswahl = 255 Then     ' kein Symbol ausgewählt
            GoTo AnzeigeUndEnde
        ElseIf GlAnl_GleisSymbol(Posx_Alt, Posy_Alt) <> 255 Then ' altes Planquadrat nicht leer
            P08_QuadMarkAendern(Me, Posx_Alt, Posy_Alt, 0) ' altes Quadrat demarkieren
        End If

        ' The symbol is placed at the new Posx, Posy using the old square's state, which was
        ' unmarked just before.
        P07_SymbolEinfügen(Me)                 ' Symbol einfügen

        P04_SymboleAuswahlGrundst(Me)          ' Symboleauswahl grundstellen
        P13_AktivierungKopierButtons(Me)       ' Copy-Button-Aktivierung
        P15_AktivierungDrehButtons(Me)         ' Dreh-Button-Aktivierung
        ' This receives the chosen symbol number, so it must run before Symbol_Auswahl is reset
        ' below.
        P19_EditStatistik(Me, Symbol_Auswahl, 0)           ' Statistik, Gleisteil
        ' With the build stop active, the copy symbols are reset and the square just edited is
        ' cleared again.
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)    '  Löschen PlanQuadrat
        End If
        ' Each selection inserts only one symbol. The next placement needs a new symbol choice.
        Symbol_Auswahl = 255                ' Symbolauswahl zurücksetzen
        ' After an insertion the marking logic below is skipped. Only the position boxes and the
        ' picture are updated.
        GoTo BlockboxAnzeigen
AnzeigeUndEnde:
        ' Clicking an empty square selects nothing: the position falls back to the old square. A
        ' beep sounds only when BloZix is 255.
        If GlAnl_GleisSymbol(Posx, Posy) = 255 Then ' Planquadrat ist leer, keine Eingabe
            If BloZix = 255 Then Beep()
            Posx = Posx_Alt                   'x-Position auf alten Wert zurück
            Posy = Posy_Alt                   'y-Position auf alten Wert zurück
            P08_QuadMarkAendern(Me, Posx_Alt, Posy_Alt, 0) ' altes Quadrat demarkieren
            P09_KopierSymboleGrundst(Me)       ' Kopiersymbole grundstellen
            P14_DrehSymboleGrundst(Me)        ' Drehsymbole grundstellen
        Else
            ' Clicking a marked square again unmarks it and resets the copy and rotate symbols.
            ' Clicking an unmarked one marks it and enables them.
            If GlAnl_Markiert(Posx, Posy) = 0 Then
                P08_QuadMarkAendern(Me, Posx, Posy, 1) ' neues Quadrat markieren
                P13_AktivierungKopierButtons(Me) ' Copy-Button-Aktivierung           
                P15_AktivierungDrehButtons(Me) ' Dreh-Button-Aktivierung             
                ' The old square is unmarked only when it holds a symbol and is a different
                ' square, so clicking the same square does not undo the new mark. VB's And and Or
                ' evaluate both sides.
                If GlAnl_GleisSymbol(Posx_Alt, Posy_Alt) <> 255 And _
                                (Posx <> Posx_Alt Or Posy <> Posy_Alt) Then
                    P08_QuadMarkAendern(Me, Posx_Alt, Posy_Alt, 0) ' altes Quadrat demarkieren
                End If
            Else
                P08_QuadMarkAendern(Me, Posx, Posy, 0)
                P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
                P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
            End If
        End If
BlockboxAnzeigen:
        ' These boxes end up showing the selected square, e.g. 7 shows as "007". The mouse-move
        ' handler later overwrites them with the hovered square.
        TextBox9.Text = Posx.ToString("000") ' Blockbox aktualisieren
        TextBox10.Text = Posy.ToString("000") ' Blockbox aktualisieren
        PictureBox8.Refresh()                 ' GrundsymbFeldmatrix neu anzeigen
    End Sub

    '********************************************************************************
    '   Planquadrat anzeigen (MouseMove)
    '********************************************************************************
    Private Sub PictureBox8_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseMove
        Dim BlockX As Byte = 0
        Dim BlockY As Byte = 0
        ' Hovering only displays the square under the pointer and never changes Posx or Posy. A
        ' pointer outside squares 0..255, as in a drag past the picture's edge, shows nothing.
        If e.X < 0 Or e.Y < 0 Or e.X \ GrPlanQua > 255 Or e.Y \ GrPlanQua > 255 Then Exit Sub
        BlockX = e.X \ GrPlanQua              ' Gitterquadrat x-Position ermitteln
        BlockY = e.Y \ GrPlanQua              ' Gitterquadrat y-Position ermitteln
        TextBox9.Text = BlockX.ToString("000") ' Blockbox aktualisieren
        TextBox10.Text = BlockY.ToString("000") ' Blockbox aktualisieren
    End Sub

    '********************************************************************************
    ' PictureBox6_Click (Symbol Zoom-Plus)
    '********************************************************************************
    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
        ' Levels run from 0 to 3. At the limit the click only beeps.
        If ZoomStufe = 3 Then           ' maximale Zoomstufe erreicht
            Beep()
            Exit Sub
        End If
        ' The display area is reset and repainted at the old level before ZoomStufe changes. After
        ' the level is switched, it is reset again and refilled.
        P11_EditBereichGrundst(Me)    ' Anzeigebildbereich im Editformular grundstellen pixeltechnisch
        PictureBox8.Refresh()         ' GrundsymbFeldmatrix neu anzeigen 
        ZoomStufe = ZoomStufe + 1     ' Zoomstufe 1 höher melden
        ' After an increment from 0 to 2 this always holds, so zoom minus is always re-enabled
        ' here.
        If ZoomStufe > 0 Then
            PictureBox5.Image = Sym_ZoomMinus_Aktiv
            PictureBox5.Refresh()
        End If
        If ZoomStufe = 3 Then
            PictureBox6.Image = Sym_ZoomPlus_Deakt
            PictureBox6.Refresh()
        End If
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        ' Must run after ZoomStufe has changed and before P11 and P12 rebuild the picture,
        ' otherwise the plan is redrawn at the old level.
        P10_ZoomStufenEinst(Me)       ' Plandarstellung umschalten
        P11_EditBereichGrundst(Me)    ' Anzeigebildbereich im Editformular grundstellen pixeltechnisch
        P12_EditBereichFuellen(Me)    ' Anzeigebild (GlAnl in Plankoordinaten) neu aufbauen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        PictureBox8.Refresh()         ' GrundsymbFeldmatrix neu anzeigen
    End Sub

    '********************************************************************************
    ' PictureBox5_Click (Symbol Zoom-Minus)
    '********************************************************************************
    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        ' Zoom minus is the mirror of zoom plus: at level 0 the click only beeps, otherwise the
        ' same rebuild order applies.
        If ZoomStufe = 0 Then           ' minimale Zoomstufe erreicht
            Beep()
            Exit Sub
        End If
        P11_EditBereichGrundst(Me)    ' Anzeigebildbereich im Editformular grundstellen pixeltechnisch
        PictureBox8.Refresh()         ' GrundsymbFeldmatrix neu anzeigen 
        ZoomStufe = ZoomStufe - 1     ' Zoomstufe 1 kleiner melden
        If ZoomStufe < 3 Then
            PictureBox6.Image = Sym_ZoomPlus_Aktiv
            PictureBox6.Refresh()
        End If
        If ZoomStufe = 0 Then
            PictureBox5.Image = Sym_ZoomMinus_Deakt
            PictureBox5.Refresh()
        End If
        P09_KopierSymboleGrundst(Me)  ' Kopiersymbole grundstellen
        P10_ZoomStufenEinst(Me)       ' Plandarstellung umschalten
        P11_EditBereichGrundst(Me)    ' Anzeigebildbereich im Editformular grundstellen pixeltechnisch
        P12_EditBereichFuellen(Me)    ' Anzeigebild (GlAnl in Plankoordinaten) neu aufbauen
        P14_DrehSymboleGrundst(Me)   ' Drehsymbole grundstellen
        PictureBox8.Refresh()         ' GrundsymbFeldmatrix neu anzeigen 

    End Sub

    '********************************************************************************
    ' Kopieren nach oben
    '********************************************************************************
    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        ' Each copy button checks its own KoSym_KzAktiviert entry: 0 to 3 for the diagonal
        ' buttons, 4 to 7 for the straight ones. An inactive entry only beeps.
        If KoSym_KzAktiviert(4) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        ' The two offsets are passed to P05_SymbolKopieren exactly as each button specifies. The
        ' other copy buttons differ only in these offsets and the flag index.
        P05_SymbolKopieren(Me, -1, 0)  ' Symbole kopieren oben, unten, rechts, links
        ' Statistics are read from the square at Posx, Posy after the copy has run.
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        ' With the build stop active, the copy symbols are reset and the square is cleared again,
        ' as after an insertion.
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

    '********************************************************************************
    ' Kopieren nach unten
    '********************************************************************************
    Private Sub Button34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button34.Click
        ' Flag 5 controls this button.
        If KoSym_KzAktiviert(5) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        P05_SymbolKopieren(Me, 0, -1)  ' Symbole kopieren oben, unten, rechts, links
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

    '********************************************************************************
    ' Kopieren nach rechts
    '********************************************************************************
    Private Sub Button35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button35.Click
        ' Flag 6 controls this button.
        If KoSym_KzAktiviert(6) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        P05_SymbolKopieren(Me, 1, 0)   ' Symbole kopieren oben, unten, rechts, links
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

    '********************************************************************************
    ' Kopieren nach links
    '********************************************************************************
    Private Sub Button36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button36.Click
        ' Flag 7 controls this button.
        If KoSym_KzAktiviert(7) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        P05_SymbolKopieren(Me, 0, 1)   ' Symbole kopieren oben, unten, rechts, links
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

    '********************************************************************************
    ' Kopieren links-oben
    '********************************************************************************
    Private Sub Button37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button37.Click
        ' Flag 0 controls this button.
        If KoSym_KzAktiviert(0) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        P05_SymbolKopieren(Me, -1, -1)   ' Symbole kopieren oben, unten, rechts, links
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

    '********************************************************************************
    ' Kopieren rechts-oben
    '********************************************************************************
    Private Sub Button38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button38.Click
        ' Flag 1 controls this button.
        If KoSym_KzAktiviert(1) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        P05_SymbolKopieren(Me, 1, -1)   ' Symbole kopieren oben, unten, rechts, links
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

    '********************************************************************************
    ' Kopieren links-unten
    '********************************************************************************
    Private Sub Button39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button39.Click
        ' Flag 2 controls this button. No flag-3 handler is on this form.
        If KoSym_KzAktiviert(2) = False Then ' Copy-Button nicht aktiviert
            Beep()
            Exit Sub
        End If
        P05_SymbolKopieren(Me, -1, 1)   ' Symbole kopieren oben, unten, rechts, links
        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))             ' Statistik, Gleisteil
        If KzBauStop = True Then                '  Baustop aktiv, Änderung eingabebereit
            P09_KopierSymboleGrundst(Me)     '  Kopiersymbole grundstellen
            P17_LoeschenPlanQuadrat(Me)      '  Löschen PlanQuadrat
        End If
        Me.Refresh()
    End Sub

End Class
