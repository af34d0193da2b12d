' Handles the menu bar, buttons, radio buttons and Delete key of the main edit form. Most handlers
' check an enable flag, call shared P-routines that work on module-level state such as Posx/Posy,
' the GlAnl_ tables and the Kz flags, and finish with Refresh. Loading, saving, switching to the
' Dienstplan and ending run through private routines here. Before unsaved changes are lost, these
' routines ask the user through the shared Fehl_ dialog fields. Layout files are written as
' <name>.plx under Pfad_PlanEx plus "Anlagen_20\". The help entries start the program at Pfad_PDF
' with a document path.
Imports System.IO
Partial Public Class Form1_EditMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach their Click handlers; the pairs
    ''' 1/2 and 3/4 are kept exclusive in code through the RB1 to RB4 flags as well as the Checked
    ''' states.
    ''' </summary>
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

    Private Sub Button40_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button40.Click

        'Tabelle kopieren

        If KoSym_KzAktiviert(3) = False Then
            Beep()
            Exit Sub
        End If

        ' Reached only when enable flag 3 in KoSym_KzAktiviert is set, otherwise the handler just
        ' beeps. P19 reads the symbol and orientation now stored at Posx, Posy, so it has to
        ' follow the copy done by P05.
        P05_SymbolKopieren(Me, 1, 1)

        P19_EditStatistik(Me, GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy))

        ' P09 and P17 run only when KzBauStop is set after the copy, and in that case the
        ' statistics above were already updated.
        If KzBauStop Then
            P09_KopierSymboleGrundst(Me)
            P17_LoeschenPlanQuadrat(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'Button [Objekte löschen]
    '========================
    Private Sub Button16_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button16.Click

        ' Same routine as the Delete key in Form1_EditMain_KeyDown, so both paths behave alike.
        P25_ObjekteLoeschen(Me)

    End Sub


    'Button Drehung Links
    '====================
    Private Sub Button17_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles Button17.Click

        ' The four turn and mirror buttons share one scheme: index 0 left, 1 right, 2 horizontal,
        ' 3 vertical selects both the enable flag in DrSym_KzAktiviert and the direction code
        ' passed to P16; a cleared flag only beeps.
        If DrSym_KzAktiviert(0) = False Then
            Beep()
            Exit Sub
        End If

        P16_DrehenPlanQuadrat(Me, 0)
        ' P15 is called after each turn so the flags checked at the top of these handlers are
        ' recomputed before the next click.
        P15_AktivierungDrehButtons(Me)

        'Bildschirmanzeige
        Refresh()
    End Sub


    'Button Drehung Rechts
    '=====================
    Private Sub Button18_Click(ByVal sender As System.Object, _
         ByVal e As System.EventArgs) Handles Button18.Click

        If DrSym_KzAktiviert(1) = False Then
            Beep()
            Exit Sub
        End If

        ' Direction code 1 goes with enable index 1, matching the left turn that uses 0 for both.
        P16_DrehenPlanQuadrat(Me, 1)
        P15_AktivierungDrehButtons(Me)

        'Bildschirmanzeige
        Refresh()
    End Sub


    'Button Block horizontal spiegeln
    '================================
    Private Sub Button19_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Button19.Click

        If DrSym_KzAktiviert(2) = False Then
            Beep()
            Exit Sub
        End If

        ' Any value other than 255 in Blockx_Low selects the block path: the block is mirrored,
        ' then its marking and stored addresses are cleared; with 255 only the cursor square is
        ' mirrored through P16 with code 2.
        If Blockx_Low <> 255 Then
            P35_BlockHorizontalSpiegeln(Me)
            P32_BlockMarkLoeschen(Me)
            P33_BlockAdressenLoeschen()

        Else
            P16_DrehenPlanQuadrat(Me, 2)
            P15_AktivierungDrehButtons(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'Button Block vertikal spiegeln
    '==============================
    Private Sub Button20_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Button20.Click

        If DrSym_KzAktiviert(3) = False Then
            Beep()
            Exit Sub
        End If

        ' Same split as the horizontal mirror, with P36 for the block and code 3 for a single
        ' square.
        If Blockx_Low <> 255 Then
            P36_BlockVertikalSpiegeln(Me)
            P32_BlockMarkLoeschen(Me)
            P33_BlockAdressenLoeschen()

        Else
            P16_DrehenPlanQuadrat(Me, 3)
            P15_AktivierungDrehButtons(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'RadioButton Ausrichtung Ost-West
    '================================
    Private Sub RadioButton1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles RadioButton1.Click

        ' Each orientation handler first demarks the cursor square and runs P09 and P14, even when
        ' the clicked option was already active; only the part inside the If depends on the choice
        ' changing.
        P08_QuadMarkAendern(Me, Posx, Posy, 0)     'Quadrat demarkieren
        P09_KopierSymboleGrundst(Me)               'im Plan kopieren
        P14_DrehSymboleGrundst(Me)

        ' RB1 and RB2 shadow the two radio buttons; setting both flags and both Checked states
        ' keeps exactly one of the pair on, then GlSym_OstWest gets "W" and P02 redoes the symbol
        ' selection.
        If RB1 = False Then
            RB1 = True
            RB2 = False
            RadioButton1.Checked = True
            RadioButton2.Checked = False
            GlSym_OstWest = "W"
            P02_SymbolAuswahl_Drehen(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'RadioButton Ausrichtung West-Ost
    '================================
    Private Sub RadioButton2_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles RadioButton2.Click

        P08_QuadMarkAendern(Me, Posx, Posy, 0)     'Quadrat demarkieren
        P09_KopierSymboleGrundst(Me)               'im Plan kopieren
        P14_DrehSymboleGrundst(Me)

        ' Counterpart of RadioButton1: the pair flips the other way and GlSym_OstWest becomes "O".
        If RB2 = False Then
            RB2 = True
            RB1 = False
            RadioButton2.Checked = True
            RadioButton1.Checked = False
            GlSym_OstWest = "O"
            P02_SymbolAuswahl_Drehen(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'RadioButton Ausrichtung Links-Rechts
    '====================================
    Private Sub RadioButton3_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles RadioButton3.Click

        P08_QuadMarkAendern(Me, Posx, Posy, 0)     'Quadrat demarkieren
        P09_KopierSymboleGrundst(Me)               'im Plan kopieren
        P14_DrehSymboleGrundst(Me)

        ' Independent second pair: RB3 and RB4 drive GlSym_LinksRechts, "L" here and "R" in
        ' RadioButton4_Click, and the east-west pair is left untouched.
        If RB3 = False Then
            RB3 = True
            RB4 = False
            RadioButton3.Checked = True
            RadioButton4.Checked = False
            GlSym_LinksRechts = "L"
            P02_SymbolAuswahl_Drehen(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'RadioButton Ausrichtung Rechts-Links
    '====================================
    Private Sub RadioButton4_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles RadioButton4.Click

        P08_QuadMarkAendern(Me, Posx, Posy, 0)     'Quadrat demarkieren
        P09_KopierSymboleGrundst(Me)               'im Plan kopieren
        P14_DrehSymboleGrundst(Me)

        If RB4 = False Then
            RB4 = True
            RB3 = False
            RadioButton4.Checked = True
            RadioButton3.Checked = False
            GlSym_LinksRechts = "R"
            P02_SymbolAuswahl_Drehen(Me)
        End If

        'Bildschirmanzeige
        Refresh()
    End Sub


    'linker oberer Button [Neu]
    '==========================
    Private Sub PictureBox1_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles PictureBox1.Click

        ' Same routine as the menu entry NeuePlanExAnlage.
        P26_MenueNeu(Me)

    End Sub


    'rechter oberer Button [ProgrammEinstellungen aufrufen]
    '======================================================
    Private Sub PictureBox7_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles PictureBox7.Click

        P03_ProgrammEinstellungen()
    End Sub


    'Keyboard abfragen, ob [Entf] gedrückt wurde
    '===========================================
    Private Sub Form1_EditMain_KeyDown(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Only Delete is handled. The form's own KeyDown only sees keys that reach the form, which
        ' depends on focus or KeyPreview.
        If e.KeyCode = Keys.Delete Then
            P25_ObjekteLoeschen(Me)
        End If

    End Sub


    ' ! Button oder Text [wechsle zum Dienstplan]
    '===========================================
    Private Sub Button13_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles Button13.Click

        ' Button13, GroupBox2, Label1 and Label12 all lead to P04, so any change to the switch
        ' belongs there.
        P04_WechselZumDienstplan()

    End Sub


    ' ! GroupBox2 [wechsle zum Dienstplan]
    '====================================
    Private Sub GroupBox2_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles GroupBox2.Click

        P04_WechselZumDienstplan()

    End Sub


    ' ! Label [wechsle zum Dienstplan]
    '==========================
    Private Sub Label1_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Label1.Click

        P04_WechselZumDienstplan()
    End Sub

    ' ! Label [wechsle zum Dienstplan]
    '=============================
    Private Sub Label12_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Label12.Click

        P04_WechselZumDienstplan()
    End Sub


    ' ! Menüleiste [NeuePlanExAnlage]
    '================================
    Private Sub NeuePlanExAnlageToolStripMenuItem_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles NeuePlanExAnlageToolStripMenuItem.Click

        P26_MenueNeu(Me)

    End Sub


    ' ! Menüleiste [PlanExAnlageEinlesen]
    '===================================
    Private Sub PlanExAnlageEinlesenToolStripMenuItem_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles PlanExAnlageEinlesenToolStripMenuItem.Click

        P01_AnlageLesenAnzeigen()

    End Sub


    ' ! Menüleiste [PlanExAnlageSpeichern]
    '====================================
    Private Sub PlanExAnlageSpeichernToolStripMenuItem_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles PlanExAnlageSpeichernToolStripMenuItem.Click

        P12_EditBereichFuellen(Me)
        ' Plain save never asks for a name. The path is Pfad_PlanEx plus "Anlagen_20\", the
        ' current name and ".plx", so the name "Demo" gives ...Anlagen_20\Demo.plx; P12 runs
        ' first, as before every write in this file.
        GlAnl_PfadName = Pfad_PlanEx + "Anlagen_20\" & GlAnl_Name & ".plx"
        P51_AnlagenDateiSchreiben(Me)

    End Sub


    ' ! Menüleiste [PlanExAnlageSpeichernUnter]
    '=========================================
    Private Sub PlanExAnlageSpeichernUnterToolStripMenuItem_Click(ByVal sender As System.Object, _
              ByVal e As System.EventArgs) Handles PlanExAnlageSpeichernUnterToolStripMenuItem.Click

        P12_EditBereichFuellen(Me)
        ' The dialog starts in the layout folder with the current name proposed, and cancelling
        ' writes nothing.
        SaveFileDialog1.InitialDirectory = Pfad_PlanEx + "Anlagen_20\"
        SaveFileDialog1.FileName = GlAnl_Name           'Filename = Anlagenname
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            P50_SaveFileDialog1(Me)
            ' InStr returns 0 when GlAnl_PfadName, as left by P50, does not contain "Anlagen_20\";
            ' in that case nothing is written, so this path only saves into paths containing that
            ' folder text.
            If InStr(GlAnl_PfadName, "Anlagen_20\") = 0 Then Exit Sub
            P51_AnlagenDateiSchreiben(Me)
        End If

    End Sub


    ' ! Menüleiste [PlanExBeenden]
    '============================
    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, _
                   ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click

        ' P99 handles the unsaved-changes question and the end flags; Close follows in every case,
        ' also when P99 returns early after "Nein".
        P99_ProgrammEnde()
        Me.Close()

    End Sub


    ' ! Menüleiste [DetailAnzeigeEinschalten]
    '======================================
    Private Sub DetailAnzeigeEinschaltenToolStripMenuItem_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles DetailAnzeigeEinschaltenToolStripMenuItem.Click

        ' In Visual Basic, comparing a String to Nothing with = also matches "", so the first two
        ' tests agree. The beep covers both a missing layout name and a display that is already
        ' on.
        If GlAnl_Name = Nothing Or GlAnl_Name = "" Or KzDetailAnzeige = True Then
            Beep()
        Else
            ' Colours and heading of GroupBox4 show the mode; the menu entry that would now do
            ' nothing is greyed and its counterpart is made black.
            KzDetailAnzeige = True
            GroupBox4.BackColor = Color.Red
            GroupBox4.Text = "Detail-Anzeige ist eingeschaltet"
            GroupBox4.ForeColor = Color.White
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.LightGray
            DetailAnzeigeAusschaltenToolStripMenuItem.ForeColor = Color.Black
        End If

    End Sub


    ' ! Menüleiste [DetailAnzeigeAusschalten]
    '=======================================
    Private Sub DetailAnzeigeAusschaltenToolStripMenuItem_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles DetailAnzeigeAusschaltenToolStripMenuItem.Click

        ' Inverse of the switch-on handler: it refuses when no name is set or the display is
        ' already off, and restores the heading to the layout name.
        If GlAnl_Name = Nothing Or GlAnl_Name = "" Or KzDetailAnzeige = False Then
            Beep()
        Else
            KzDetailAnzeige = False
            GroupBox4.BackColor = Color.LightSteelBlue
            GroupBox4.Text = GlAnl_Name
            GroupBox4.ForeColor = Color.Black
            DetailAnzeigeAusschaltenToolStripMenuItem.ForeColor = Color.LightGray
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black

            KzDetailAnzeige = False
        End If

    End Sub


    ' ! Menüleiste [ProgrammEinstellungen]
    '====================================
    Private Sub ProgrammEinstellungenToolStripMenuItem_Click(ByVal sender As System.Object, _
     ByVal e As System.EventArgs) Handles ProgrammEinstellungenToolStripMenuItem.Click

        P03_ProgrammEinstellungen()

    End Sub


    ' ! Menüleiste [Kurzanleitung]
    '============================
    Private Sub KurzanleitungToolStripMenuItem_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles KurzanleitungToolStripMenuItem.Click

        ' File.Exists checks the program at Pfad_PDF, not the document. That program is started
        ' with the path built by SystemPfad as its argument, P92 reports a missing program, and
        ' the document's existence is not checked here.
        If File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx + "PlanExKuAnGes20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub


    ' ! Menüleiste [Handbuch]
    '=======================
    Private Sub HandbuchToolStripMenuItem_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles HandbuchToolStripMenuItem.Click

        ' Same pattern as Kurzanleitung with another document name, as are the next three entries.
        If File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx + "PlanEx20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub


    ' ! Menüleiste [Technical Manual]
    '===============================
    Private Sub TechnicalManualToolStripMenuItem_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles TechnicalManualToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx + "PlanExTeMa20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub


    ' ! Menüleiste [DemoAnlagen]
    '==========================
    Private Sub DemoAnlagenToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles DemoAnlagenToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx + "PlanExDemoAnl20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub

    ' ! Menüleiste [GBSHandbuch]
    '==========================
    Private Sub GBSHandbuchToolStripMenuItem_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles GBSHandbuchToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) = True Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx + "PlanEx_GBS.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub


    ' ! Menüleiste [Info]
    '===================
    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click

        ' ShowDialog blocks until the info form closes; a form shown modally is not disposed on
        ' close, hence the explicit Dispose.
        Dim ff As New Form22
        ff.ShowDialog()
        ff.Dispose()

    End Sub


    ' ! Menüleste DarkTrain
    '=====================
    Private Sub DarkTrainToolStripMenuItem_Click(ByVal sender As System.Object, _
             ByVal e As System.EventArgs) Handles DarkTrainToolStripMenuItem.Click

        ' The three web entries differ only in the address variable handed to AdresseOeffnen.
        AdresseOeffnen(Pfad_DarkTr)

    End Sub


    ' ! Menüleiste Shop
    '=================
    Private Sub EEPShopToolStripMenuItem_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles EEPShopToolStripMenuItem.Click

        AdresseOeffnen(Pfad_Shop)

    End Sub


    ' ! Menüleiste LorvivansHomePage
    '=============================
    Private Sub LorvivansHomePageToolStripMenuItem_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles LorvivansHomePageToolStripMenuItem.Click

        AdresseOeffnen(Pfad_FM)

    End Sub

    ''' <summary>Button lege PLX-Datei ab</summary>
    Private Sub PictureBox3_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles PictureBox3.Click

        ' Same steps as the menu entry PlanExAnlageSpeichern, so the two save paths must change
        ' together.
        P12_EditBereichFuellen(Me)
        GlAnl_PfadName = Pfad_PlanEx + "Anlagen_20\" & GlAnl_Name & ".plx"
        P51_AnlagenDateiSchreiben(Me)

    End Sub

    ''' <summary>Button lege Anlage unter anderem Name ab</summary>
    Private Sub PictureBox4_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles PictureBox4.Click

        ' Same steps and the same folder check as PlanExAnlageSpeichernUnter.
        P12_EditBereichFuellen(Me)
        SaveFileDialog1.InitialDirectory = Pfad_PlanEx + "Anlagen_20\"
        SaveFileDialog1.FileName = GlAnl_Name           'Filename = Anlagenname
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            P50_SaveFileDialog1(Me)
            If InStr(GlAnl_PfadName, "Anlagen_20\") = 0 Then Exit Sub
            P51_AnlagenDateiSchreiben(Me)
        End If

    End Sub


    ''' <summary>lade Plandaten</summary>
    Private Sub PictureBox2_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles PictureBox2.Click

        P01_AnlageLesenAnzeigen()

    End Sub


    ''' <summary>
    ''' Runs in this order: offer to save unsaved changes, reset the layout, edit area and flags,
    ''' let the user pick a file, load it, then fill heading, text boxes and statistics.
    ''' </summary>
    Private Sub P01_AnlageLesenAnzeigen()

        'Aufgabe:     1 AnlagenDatei einlesen und anzeigen
        Dim Dateistring As String
        ' Byte suffices because the loop only counts 0 to 100.
        Dim i As Byte

        'alte Anlage speichern?
        If KzVeraendert = True Then
            P98_FehlerBehandlungGrundstellen()
            ' Shared dialog protocol: P98 clears the Fehl_ fields, the caller sets type, code, the
            ' layout name as insert and two options, P99 shows it, and Fehl_RetOpt1 is true when
            ' "Ja" was picked.
            Fehl_Art = "F"
            Fehl_Code = "F-F01-P0100"
            Fehl_Inserts(0) = GlAnl_Name
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"
            P99_FehlerBehandlung()

            ' Only "Ja" saves, always to the fixed path; "Nein" goes on, and the reset below
            ' discards the changes.
            If Fehl_RetOpt1 = True Then
                GlAnl_PfadName = Pfad_PlanEx + "Anlagen_20\" & GlAnl_Name & ".plx"
                P51_AnlagenDateiSchreiben(Me)
            End If

        End If

        ' The reset happens before the file dialog, so cancelling the dialog leaves an emptied
        ' edit area instead of the previous layout.
        P00_GrundstGleisanlage(Me)
        P11_EditBereichGrundst(Me)
        KzGeneralStop = False
        KzVeraendert = False
        KzDiPlaLoeschen = False

        'Kennung zum Löschen der Dienstplan-Zeilen rücksetzen
        For i = 0 To 100
            ' Clears all 101 delete marks, indices 0 to 100 inclusive.
            DiPlaLoeschZeilen(i) = False
        Next

        'Filedialog öffnen
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            Dateistring = OpenFileDialog1.FileName
            ' P53 loads the chosen file. P65 then gets GlAnl_Winkel, GlAnl_Abstand and
            ' GlAnl_Radius, which TextBox2 displays below.
            P53_AnlagenLaden(Dateistring, "F01")

            'Block-Parameter einlesen
            P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)

            'if general stop pressed?
            If KzGeneralStop = True Then
                ' Close does not leave this method, so it is left here before the header and text
                ' boxes below are filled.
                Me.Close()
                Exit Sub
            End If

            'Überschrift eintragen
            GroupBox4.Text = GlAnl_Name
            ' Refresh repaints the group box at once instead of waiting for the next paint.
            GroupBox4.Refresh()

            'Bildschirm füllen (Edit Bereich)
            TextBox1.Text = Format$((GlAnl_LaengeBahnst), "###0.000")
            ' With a period as decimal separator, Abstand 4.5, Winkel 15 and Radius 300 give
            ' "4.5/15.0/300", because ToString follows the current culture.
            TextBox2.Text = (GlAnl_Abstand.ToString("#0.0")) & "/" & (GlAnl_Winkel.ToString("#0.0")) & "/" & (GlAnl_Radius.ToString("###0"))
            ' GlAnl_LaengeObj is shown divided by 100: 1234 displays as "12.340".
            TextBox5.Text = Format$((GlAnl_LaengeObj / 100), "0.000")
            ' Height is also divided by 100: 250 shows as "2.50" and 123456 as "1234.56".
            TextBox7.Text = Format$((GlAnl_GlHoehe / 100), "###0.00")
            TextBox8.Text = GlAnl_Stil

            GroupBox5.Refresh()

            P12_EditBereichFuellen(Me)

            'Bildschirm füllen (Detail-Bereich)
            P19_EditStatistik(Me, 0, 0)

            ' After a load the detail display starts off; only the switch-on entry's colour is
            ' reset, and the heading keeps the layout name set above.
            KzDetailAnzeige = False
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black

        End If

    End Sub

    ''' <summary>zeige Detail-Anzeige</summary>
    Private Sub P02_DetailsAnzeigen()

        ' Modal Form13, disposed explicitly after it closes, like the info form.
        Dim pi As New Form13
        pi.ShowDialog()
        pi.Dispose()

    End Sub

    '===============
    Private Sub P03_ProgrammEinstellungen()

        'Abbruch-Möglichkeiten
        If GlAnl_Name = Nothing Or GlAnl_Name = "" Or GlAnl_Name = "[Neu]" Then
        Else
            ' The message is shown only when a layout is loaded, meaning the name is set and is
            ' not "[Neu]". It is type "H" with Fehl_Detail set, and the settings form opens
            ' afterwards in every case.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F01-P0300"
            Fehl_Detail = True
            P99_FehlerBehandlung()
        End If

        Dim df As New Form5
        df.ShowDialog()
        df.Dispose()

        '-------------------------------------  Programm fortsetzen
        'Anzeige Edit's
        P11_EditBereichGrundst(Me)
        ' After the settings dialog closes, the edit area is reset and refilled so changed
        ' settings reach the display.
        P12_EditBereichFuellen(Me)
        Refresh()

    End Sub

                                'PLX261 (P04)
    '===============================
    Private Sub P04_WechselZumDienstplan()

        Dim k, x, y As Byte

        'wenn leerer Edit-Bereich, dann kein Plan vorhanden: nichts schreiben
        If Glx_Low = 0 And Glx_High = 0 And Gly_Low = 0 And Gly_High = 0 Then
        Else

            'wenn nicht gespeichert, dann Abbruch
            If KzSaveStop Then
                ' With a layout present and KzSaveStop set, the method returns before writing and
                ' before the transfer flags, so the form stays open.
                Exit Sub
            End If


            'lösche Gleis-Ziel's
            For x = Glx_Low To Glx_High
                ' Over the inclusive rectangle Glx_Low..Glx_High by Gly_Low..Gly_High, every
                ' square loses its target flag, start entry and turn flag before the file is
                ' written.
                For y = Gly_Low To Gly_High
                    GlAnl_Ziel(x, y) = False
                    GlAnl_Start(x, y) = Nothing
                    GlAnl_WendeGleis(x, y) = False
                Next
            Next

            'löche Dienstplan-Übergabetabelle
            DiPla_StartGleis(DiPla_Index) = 255
            ' 255 goes into the start entry and into all eight target entries 0 to 7 at
            ' DiPla_Index.
            For k = 0 To 7
                DiPla_ZielGleise(DiPla_Index, k) = 255
            Next

            'schreibe Anlage
            GlAnl_PfadName = Pfad_PlanEx + "Anlagen_20\" & GlAnl_Name & ".plx"
            ' Written to the fixed path built from the current name, without asking.
            P51_AnlagenDateiSchreiben(Me)

        End If

        'Übergabe auf Dienstplan
        KzProgrammUebergabe = True
        ' KzProgrammUebergabe is already true while the form closes; Close does not leave the
        ' method, so KzWunschForm is still set to 2 afterwards.
        Me.Close()
        KzWunschForm = 2

    End Sub

                                'PLX261 (P99)
    '=================
    Private Sub P99_ProgrammEnde()

        ' Same Ja/Nein dialog as in P01, with its own message code.
        If KzVeraendert = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "F"
            Fehl_Code = "F-F01-P9900"
            Fehl_Inserts(0) = GlAnl_Name
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"
            P99_FehlerBehandlung()

            If Fehl_RetOpt1 = True Then
                P12_EditBereichFuellen(Me)
                GlAnl_PfadName = Pfad_PlanEx + "Anlagen_20\" & GlAnl_Name & ".plx"
                P51_AnlagenDateiSchreiben(Me)
            End If

            ' "Nein" resets the edit area, clears the change flag and the name, and returns at
            ' once, so KzWunschForm, KzProgrammEnde and KzProgrammUebergabe keep their values.
            If Fehl_RetOpt2 Then
                P11_EditBereichGrundst(Me)
                KzVeraendert = False
                GlAnl_Name = Nothing
                Exit Sub
            End If

        End If

        'Grundstellen Dienstplan-Tabelle
        If KzProgrammUebergabe = False Then
            ' Name and track tables are reset only when no transfer to the Dienstplan is pending;
            ' during a transfer they are kept.
            GlAnl_Name = Nothing
            P57_GleisTabellenGrundstellen()
        End If

        ' End state after a save or after no changes: KzWunschForm 0, KzProgrammEnde set and the
        ' transfer flag cleared.
        KzWunschForm = 0
        KzProgrammEnde = True
        KzProgrammUebergabe = False
    End Sub

End Class
