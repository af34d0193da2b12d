' Handles loading, closing, keyboard and button events of the duty-plan form, mostly by setting
' module-wide Kz flags and calling the numbered P routines that do the work. Form8_Load scales the
' layout from a 1024x768 base and presets the start/target coordinate tables. It then checks the
' layout file and enables or greys controls from DiPla_Index, GlAnl_Name and the display flags.
' Most button handlers test a flag set by an earlier step and only beep and return while it is
' False, so the steps can only run in the order the flags allow; for example, Button4 sets
' KzStaZiLoesch, which Button6 needs. Button1 and FormClosing share KzProgrammEnde, so leaving
' through Button1 skips P99_ProgrammEnde. Messages always go through
' P98_FehlerBehandlungGrundstellen, then the Fehl_ fields, then P99_FehlerBehandlung.
Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    Private Sub Form8_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The Mid$ statement overwrites characters in place and never changes the string's length.
        ' It replaces at most as many characters as the new text has, so the length 12 here writes
        ' only "DI" at positions 28 and 29. Anlage_Version must already be at least 27 characters
        ' long or the statement throws.
        Mid$(Anlage_Version, 28, 12) = "DI"
        ' The short date is written from position 31 and cut off after 10 characters if the
        ' culture's format is longer; the long time at 42 likewise stops after 8 characters.
        Mid$(Anlage_Version, 31, 10) = Date.Now.ToShortDateString
        Mid$(Anlage_Version, 42, 8) = Date.Now.ToLongTimeString
        ' Four two-character "00" fields at 51, 54, 57 and 60, each separated by one untouched
        ' character.
        Mid$(Anlage_Version, 51, 2) = "00"
        Mid$(Anlage_Version, 54, 2) = "00"
        Mid$(Anlage_Version, 57, 2) = "00"
        Mid$(Anlage_Version, 60, 2) = "00"

        ' Only the duty-plan flag is set; the other form flags are cleared and KzWunschForm is
        ' reset to 0, which Button1 later sets to 1.
        KzEditForm = False
        KzDienstForm = True
        KzExportForm = False
        KzAutoForm = False
        KzWunschForm = 0

        ' The designer layout assumes a 1024x768 screen, and these differences are added to the
        ' widths and right-hand positions below. Example: BildBreite 1280 and BildHöhe 1024 give
        ' 256 each, so GroupBox5 becomes 1240 by 808 and the vertical scroll bar moves to x 1216.
        DiffBreite = BildBreite - 1024
        DiffHöhe = BildHöhe - 768

        GroupBox5.Width = 984 + DiffBreite
        GroupBox5.Height = 552 + DiffHöhe

        GroupBox4.Width = 952 + DiffBreite
        GroupBox4.Height = 528 + DiffHöhe

        ListView1.Width = 624 + DiffBreite
        HScrollBar1.Width = 952 + DiffBreite
        HScrollBar1.Location = New Point(0, 512 + DiffHöhe)

        VScrollBar1.Height = 512 + DiffHöhe
        ' The right-hand column keeps x 960 + DiffBreite, so the scroll bar and Button13, 17, 16
        ' and 18 stay aligned along the widened edge.
        VScrollBar1.Location = New Point(960 + DiffBreite, 16)

        Button13.Location = New Point(960 + DiffBreite, 33)
        Button17.Location = New Point(960 + DiffBreite, 58)
        Button16.Location = New Point(960 + DiffBreite, 83)
        Button18.Location = New Point(960 + DiffBreite, 108)

        GroupBox6.Width = 672 + DiffBreite
        ' Buttons inside GroupBox6 shift by the same DiffBreite that widens the box, so their
        ' distance from its right edge stays as designed.
        Button8.Location = New Point(630 + DiffBreite, 8)
        Button5.Location = New Point(588 + DiffBreite, 8)
        Button12.Location = New Point(554 + DiffBreite, 14)
        Button11.Location = New Point(520 + DiffBreite, 14)
        Button10.Location = New Point(486 + DiffBreite, 14)

        ' Unterprogramm 1 ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Einstellung der Bildschirmauflösung 

        P01_ZoomStufenEinst()

        ' Unterprogramm 2 ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Grundsätzliche Modifikation Edit-Bereich der PGR-Form 

        P02_EditBereichGrundst()

        ' Einstellung der Zoom-Sysmbole Plus und Minus 

        Select Case ZoomStufe
            ' ZoomStufe 0 greys the minus symbol, 1 and 2 enable both, and any other value,
            ' including anything above 2, greys the plus symbol.
            Case 0
                PictureBox6.Image = Sym_ZoomMinus_Deakt
                PictureBox7.Image = Sym_ZoomPlus_Aktiv
            Case 1, 2
                PictureBox6.Image = Sym_ZoomMinus_Aktiv
                PictureBox7.Image = Sym_ZoomPlus_Aktiv
            Case Else
                PictureBox6.Image = Sym_ZoomMinus_Aktiv
                PictureBox7.Image = Sym_ZoomPlus_Deakt
        End Select

        StaZi_VerlVon_X = 255   ' X-Achse Start-Ziel 
        StaZi_VerlVon_Y = 255   ' Y-Achse Start-Ziel

        ' The Byte loop covers 0 to 51, i.e. 52 entries per table. Every entry and both
        ' StaZi_VerlVon values are preset to 255 before P03_AnlagenDateiPruefen runs, so any entry
        ' not filled afterwards still reads 255.
        For Index As Byte = 0 To 51
            StaZi_Gleis_X(Index) = 255
            StaZi_Gleis_Y(Index) = 255
            StaZi_Gleis_P(Index) = 255
            StaZi_SchaSi_X(Index) = 255
            StaZi_SchaSi_Y(Index) = 255
        Next

        ' Unterprogramm 3 ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Anlagendatei anzeigen 

        P03_AnlagenDateiPruefen()

        ' Close() does not leave this Sub; the statements after it still run on the closing form.
        If KzGeneralStop = True Then Close()

        ' All editing actions start greyed; Button4_Click later turns Button6 red and Button5
        ' active once a row is confirmed.
        Button4.ForeColor = Grau
        Button5.Image = Sym_DieZeiAend_Deakt
        Button6.ForeColor = Grau
        Button7.ForeColor = Grau
        Button8.Image = Sym_StaZiLoesch_Deakt
        Button9.ForeColor = Grau

        Button13.Enabled = False
        Button17.Enabled = False
        Button18.Enabled = False
        ' The duty-instruction button is enabled only when DiPla_Index exceeds 4, the same
        ' threshold Button4_Click uses after confirming a row.
        If DiPla_Index > 4 Then Button16.Enabled = True Else Button16.Enabled = False

        KzStaZiLoesch = False
        KzDiePlLoesch = False
        KzDiePlAend = False
        KzDiePlUeb = False
        KzWegZwei = False

        GroupBox5.Text = GlAnl_Name

        ' GroupBox2 starts locked and grey. It is unlocked further down when DiPla_Index is
        ' nonzero or BauAuspraegung is 2, and again by Button4_Click after a confirmed row.
        GroupBox2.Enabled = False
        GroupBox2.BackColor = Color.LightGray
        GroupBox2.Cursor = Cursors.No
        Label3.ForeColor = Color.Gray
        Label4.ForeColor = Color.Gray

        ' P18_DetailAnzeigeVorbereiten runs before P19_DetailsAnzeigen; Button1 calls P18 again on
        ' exit.
        P18_DetailAnzeigeVorbereiten()
        P19_DetailsAnzeigen()

        ' Unterprogramm 27 ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Aktive Zielkonflikte anzeigen

        If KzAnzeigeKonflikte = True Then
            ' KzZielKonfliktAnzeige mirrors KzAnzeigeKonflikte here and is the flag Button3_Click
            ' tests to choose between showing and clearing the conflicts.
            Button15.Image = ZielKonfliktAnzeigeAktiv
            Button3.Image = ZielKnotenAnzeigeAktiv
            KzZielKonfliktAnzeige = True
        Else
            Button15.Image = ZielKonfliktAnzeigeInaktiv
            Button3.Image = ZielKnotenAnzeigeInaktiv
            KzZielKonfliktAnzeige = False
        End If

        ' Refresh repaints both buttons at once instead of waiting for the next paint message.
        Button15.Refresh()
        Button3.Refresh()

        '  Darstellung des aktiven oder inaktiven Weichen-Anzeige-Symbols in der Menue-Leiste
        ' -----------------------------------------------------------------------------------

        If GlAnl_Name <> "" And GlAnl_Name <> "[Neu]" Then
            ' A layout counts as loaded when GlAnl_Name is neither empty nor "[Neu]"; only then
            ' are the switch display, signal choice and detail menu entries offered. The two
            ' comparisons use And, so both are always evaluated.
            Button14.Image = WeichenAnzeigeAktiv
            Button14.Refresh()
            KzWeichenAnzeige = True
            KzDetailAnzeige = False
            KzSignalWahl = True
            IndividuelleSignaleToolStripMenuItem.ForeColor = Color.Black
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black
        Else
            ' KzAnzeigeKonflikte is cleared after the Button15 and Button3 images and
            ' KzZielKonfliktAnzeige were already set from it above, so those keep the earlier
            ' value for this session.
            KzAnzeigeKonflikte = False
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.LightGray
            IndividuelleSignaleToolStripMenuItem.ForeColor = Color.LightGray
            KzDetailAnzeige = False
            KzSignalWahl = False
        End If

        ' Moduswechsel auf Dienstplanzeile Verschieben ( = 1 = TRUE )
        ' -----------------------------------------------------------

        If DiPla_Index <> 0 Then
            ' Moving and analysing plan rows are offered only when DiPla_Index is nonzero;
            ' otherwise the picture boxes are disabled as well as greyed.
            PictureBox10.Image = Sym_DiZeile_Move_Aktiv
            PictureBox10.Enabled = True
            PictureBox11.Image = Sym_DiPlan_Analyse_Aktiv
            PictureBox11.Enabled = True
            KzDiZeileMove = True
            KzDiPlaAnalyse = True
            DienstplanZeileVerschiebenToolStripMenuItem.ForeColor = Color.Black
            DienstplanAnalyseToolStripMenuItem.ForeColor = Color.Black
        Else
            PictureBox10.Image = Sym_DiZeile_Move_Inakt
            PictureBox10.Enabled = False
            PictureBox11.Image = Sym_DiPlan_Analyse_Inakt
            PictureBox11.Enabled = False
            KzDiZeileMove = False
            KzDiPlaAnalyse = False
            DienstplanZeileVerschiebenToolStripMenuItem.ForeColor = Color.LightGray
            DienstplanAnalyseToolStripMenuItem.ForeColor = Color.LightGray
        End If

        ' Kennzeichnung bei Abschnitt "Anzeige" bzw. "Ausschliessen" am Ende der action-Leiste
        ' ------------------------------------------------------------------------------------

        DetailAnzeigeAusschaltenToolStripMenuItem.ForeColor = Color.LightGray

        ' The switch-route display and exclusion entries always start with their flags False, and
        ' the analogy entry is hidden.
        GBSWeichenstraßenToolStripMenuItem.ForeColor = Color.LightGray
        KzGBSWeiStrAnz = False

        GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.LightGray
        KzGBSWeiStrAus = False
        GBSDienstplanAnalogieToolStripMenuItem.Visible = False

        ' Entsperrung der Grunddaten der Anlage
        ' -------------------------------------

        If DiPla_Index <> 0 Or BauAuspraegung = 2 Then
            GroupBox2.Enabled = True
            GroupBox2.BackColor = Color.Lime
            GroupBox2.Cursor = Cursors.Hand
            Label3.ForeColor = Color.Black
            Label4.ForeColor = Color.Black
        End If
        GrunddatenDerAnlageÄndernToolStripMenuItem.ForeColor = Color.Black

        ' Steuerungs-Strecken Anzeige beim Programm Start VERHINDERT
        ' ----------------------------------------------------------

        KzSteuerstrAnzeige = False
        ' Control-section display always starts switched off, whatever state it had before.
        SteuerStreckenAnzeigenToolStripMenuItem.ForeColor = Color.LightGray

        ' WechselWahl receives 84 seven-character codes at indices 0 to 83, each a three-digit
        ' group followed by four letters. The groups run 040 to 043, 050 to 053, 060 to 063, 070
        ' to 073, 090 to 093 and 100 to 103, with two to eight codes per group.
        WechselWahl(0) = "040OMNM"
        WechselWahl(1) = "040OMMN"
        WechselWahl(2) = "041OMSM"
        WechselWahl(3) = "041OMMS"
        WechselWahl(4) = "042WMNM"
        WechselWahl(5) = "042WMMN"
        WechselWahl(6) = "043WMSM"
        WechselWahl(7) = "043WMMS"

        WechselWahl(8) = "050OSNM"
        WechselWahl(9) = "050OSMN"
        WechselWahl(10) = "051ONSM"
        WechselWahl(11) = "051ONMS"
        WechselWahl(12) = "052WSNM"
        WechselWahl(13) = "052WSMN"
        WechselWahl(14) = "053WNSM"
        WechselWahl(15) = "053WNMS"

        WechselWahl(16) = "060OMSM"
        WechselWahl(17) = "060OMMN"
        WechselWahl(18) = "060OMNS"
        WechselWahl(19) = "061OMSM"
        WechselWahl(20) = "061OMMN"
        WechselWahl(21) = "061OMNS"
        WechselWahl(22) = "062WMNM"
        WechselWahl(23) = "062WMMS"
        WechselWahl(24) = "062WMSN"
        WechselWahl(25) = "063WMNM"
        WechselWahl(26) = "063WMMS"
        WechselWahl(27) = "063WMSN"

        WechselWahl(28) = "070OMSN"
        WechselWahl(29) = "070OMNS"
        WechselWahl(30) = "071OMSN"
        WechselWahl(31) = "071OMNS"
        WechselWahl(32) = "072WMSN"
        WechselWahl(33) = "072WMNS"
        WechselWahl(34) = "073WMSN"
        WechselWahl(35) = "073WMNS"

        WechselWahl(36) = "090OSMN"
        WechselWahl(37) = "090OSNM"
        WechselWahl(38) = "090WMMS"
        WechselWahl(39) = "090WMSM"
        WechselWahl(40) = "091ONMS"
        WechselWahl(41) = "091ONSM"
        WechselWahl(42) = "091WMMN"
        WechselWahl(43) = "091WMNM"
        WechselWahl(44) = "092OMMS"
        WechselWahl(45) = "092OMSM"
        WechselWahl(46) = "092WSMN"
        WechselWahl(47) = "092WSNM"
        WechselWahl(48) = "093OMMN"
        WechselWahl(49) = "093OMNM"
        WechselWahl(50) = "093WNMS"
        WechselWahl(51) = "093WNSM"

        WechselWahl(52) = "100OMMN"
        WechselWahl(53) = "100OMNM"
        WechselWahl(54) = "100OSMN"
        WechselWahl(55) = "100OSNM"
        WechselWahl(56) = "100WMMS"
        WechselWahl(57) = "100WMSM"
        WechselWahl(58) = "100WNMS"
        WechselWahl(59) = "100WNSM"
        WechselWahl(60) = "101OMMS"
        WechselWahl(61) = "101OMSM"
        WechselWahl(62) = "101ONMS"
        WechselWahl(63) = "101ONSM"
        WechselWahl(64) = "101WMMN"
        WechselWahl(65) = "101WMNM"
        WechselWahl(66) = "101WSMN"
        WechselWahl(67) = "101WSNM"
        WechselWahl(68) = "102OMMS"
        WechselWahl(69) = "102OMSM"
        WechselWahl(70) = "102ONMS"
        WechselWahl(71) = "102ONSM"
        WechselWahl(72) = "102WMMN"
        WechselWahl(73) = "102WMNM"
        WechselWahl(74) = "102WSMN"
        WechselWahl(75) = "102WSNM"
        WechselWahl(76) = "103OMMN"
        WechselWahl(77) = "103OMNM"
        WechselWahl(78) = "103OSMN"
        WechselWahl(79) = "103OSNM"
        WechselWahl(80) = "103WMMS"
        WechselWahl(81) = "103WMSM"
        WechselWahl(82) = "103WNMS"
        WechselWahl(83) = "103WNSM"

        ' KzProgrammEnde is cleared last, so closing the form from now on runs P99_ProgrammEnde
        ' unless Button1 sets the flag again.
        KzProgrammEnde = False
        ' The GBS manual entry is only ever switched on here, never off.
        If GBS_Verfuegbar = True Then GBSHandbuchToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Leaving through Button1 sets KzProgrammEnde before Close(), so this handler returns without
    ''' P99_ProgrammEnde; any other way of closing runs P99_ProgrammEnde.
    ''' </summary>
    Private Sub Form8_DienstPlan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If KzProgrammEnde = True Then
            Exit Sub
        End If

        ' The close is explicitly allowed before the end routine runs.
        e.Cancel = False

        P99_ProgrammEnde()

    End Sub

    ''' <summary>
    ''' Every key except Delete only beeps. Delete marks the plan as changed and removes a row
    ''' through P20_DienstPlanZeileLoeschen, the same routine Button8 uses.
    ''' </summary>
    Private Sub Form8_DienstPlan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode <> Keys.Delete Then
            Beep()
            Exit Sub
        End If

        KzVeraendert = True
        P20_DienstPlanZeileLoeschen()

    End Sub

    ''' <summary>
    ''' Leaves the duty-plan form. An unsaved change (DiPla_Index nonzero and KzVeraendert True)
    ''' first shows message F-F08-B0100 with the layout name and the options "Ja" and "Nein". The
    ''' track tables are reset and the plan deleted whatever the answer, and KzWunschForm is set to
    ''' 1 only after Close() returns.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If DiPla_Index <> 0 And KzVeraendert = True Then

            ' Parameter für die Fehlerbehandlung
            P98_FehlerBehandlungGrundstellen()

            ' The message parameters are reset by P98_FehlerBehandlungGrundstellen, filled, and
            ' only then passed to P99_FehlerBehandlung; Fehl_RetOpt1 is read after it returns to
            ' decide whether to save.
            Fehl_Art = "F"
            Fehl_Code = "F-F08-B0100"
            Fehl_Inserts(0) = GlAnl_Name
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"

            P99_FehlerBehandlung()

            If Fehl_RetOpt1 = True Then

                ' Aufruf Unterprogramm "Anlagendatei speichern" 
                P24_AnlageSpeichern()
                ' Cleared only after saving, so choosing "Nein" leaves KzVeraendert True.
                KzVeraendert = False

            End If

        End If

        KzDetailAnzeige = False
        GroupBox5.BackColor = Color.LightSteelBlue
        ' Must be True before Close(), because Close raises FormClosing synchronously and that
        ' handler then returns without calling P99_ProgrammEnde.
        KzProgrammEnde = True

        P57_GleisTabellenGrundstellen()
        P55_DienstPlanLoeschen(True)

        ' Unterprogramm 18 '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Detail-Anzeige nicht anzeigen 

        P18_DetailAnzeigeVorbereiten()

        ' Form-KENNZEICHEN 
        Close()

        ' Start des Programm-Wunsches "Weichenstrassen-Formation" 

        KzWunschForm = 1

    End Sub

    ''' <summary>
    ''' Export is handled entirely by P50_Export, with no flag check.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        P50_Export()

    End Sub

    ''' <summary>
    ''' Toggles the target-conflict overlay and beeps when neither flag is set. Showing redraws the
    ''' layout with P04_AnlagenDateiAnzeigen, draws conflicts for ID "X" and switches both Button15
    ''' and Button3 to the clear image. Clearing redraws the layout only and restores the active
    ''' images, so the two buttons always share one state.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If KzZielKonfliktAnzeige = False And KzZielKonfliktAnzLoeschen = False Then
            Beep()
            Exit Sub
        End If

        If KzZielKonfliktAnzeige = True Then
            P04_AnlagenDateiAnzeigen()

            Dim ZielKonfliktID_X As Char = "X"
            P27_AktiveZielKonflikteAnzeigen(ZielKonfliktID_X)
            KzZielKonfliktAnzeige = False
            KzZielKonfliktAnzLoeschen = True
            Button15.Image = ZielKonfliktAnzeigeAnzLoe
            Button3.Image = ZielKnotenAnzeigeAnzLoe
        ElseIf KzZielKonfliktAnzLoeschen = True Then
            P04_AnlagenDateiAnzeigen()
            KzZielKonfliktAnzeige = True
            KzZielKonfliktAnzLoeschen = False
            Button15.Image = ZielKonfliktAnzeigeAktiv
            Button3.Image = ZielKnotenAnzeigeAktiv

            ' If the switch display was waiting to be cleared, clearing the conflicts also puts it
            ' back to shown, together with its Button14 image.
            If KzWeichenAnzLoeschen = True Then
                KzWeichenAnzLoeschen = False
                KzWeichenAnzeige = True
                Button14.Image = WeichenAnzeigeAktiv
            End If
        End If

    End Sub

    ''' <summary>
    ''' Beeps unless KzDiePlOk is True. Otherwise it removes green marks, marks the candidate target
    ''' tracks, opens DiDetailForm modally and, on DiPla_StartZiel_OK, confirms the row and switches
    ''' the buttons for the next step. Afterwards it always recomputes the control-section size.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If KzDiePlOk = False Then
            Beep()
            Exit Sub
        End If

        ' A row with a follow-on target (DiPla_ZielGleisPlus) is rejected with E-F08-PB400 while
        ' KzFolgeZielDefiniert is False. Button9_Click clears that flag, so right after Button9
        ' this check stops Button4.
        If DiPla_ZielGleisPlus(DiPla_Index) = True And KzFolgeZielDefiniert = False Then

            ' Parameter für die Fehlerbehandlung
            P98_FehlerBehandlungGrundstellen()

            Fehl_Art = "E"
            Fehl_Code = "E-F08-PB400"

            P99_FehlerBehandlung()

            Exit Sub
        End If

        ' Set before the dialog; reset to False only on the confirmed path below.
        KzFolgeZielDefiniert = True

        ' Grüne Markierungen der StaZi-Gleise entfernen
        ' ---------------------------------------------

        Dim iG2 As Byte = DiPla_StartGleis(DiPla_Index)
        ' Each marking follows the same order: Posx and Posy are loaded from the StaZi tables for
        ' the track index, P12_PixelEinstellung runs on them, and then P08_SymbolMarkieren("G",
        ' ...) draws. P08 is given only the index, so Posx and Posy must be set first.
        Posx = StaZi_Gleis_X(iG2)
        Posy = StaZi_Gleis_Y(iG2)

        P12_PixelEinstellung()
        P08_SymbolMarkieren("G", iG2)

        ' Grüne Markierungen der Aktuellen Fahrstrasse entfernen
        ' ------------------------------------------------------

        P16_WeichenStrMarkEntfernen()

        ' Temporär gehaltene Zielgleise im 1-ten Fahrweg (Plus1-FW) anzeigen ( warten auf Bestätigung )
        ' ---------------------------------------------------------------------------------------------

        If DiPla_ZielGleisPlus(DiPla_Index) = True Then

            ' With a follow-on target, exactly three tracks are marked: the original start
            ' StartBeiFolgeUrspr and target slots 0 and 1 of the current row.
            iG2 = StartBeiFolgeUrspr

            Posx = StaZi_Gleis_X(iG2)
            Posy = StaZi_Gleis_Y(iG2)
            P12_PixelEinstellung()
            P08_SymbolMarkieren("G", iG2)

            iG2 = DiPla_ZielGleise(DiPla_Index, 0)

            Posx = StaZi_Gleis_X(iG2)
            Posy = StaZi_Gleis_Y(iG2)
            P12_PixelEinstellung()
            P08_SymbolMarkieren("G", iG2)

            iG2 = DiPla_ZielGleise(DiPla_Index, 1)

            Posx = StaZi_Gleis_X(iG2)
            Posy = StaZi_Gleis_Y(iG2)
            P12_PixelEinstellung()
            P08_SymbolMarkieren("G", iG2)

        Else
            ' Grüne Markierung bis zu 8 möglichen Zielgleisen setzen (Mehrfahrweg - MFW)
            ' ---------------------------------------------------------------------------

            For iG1 As Byte = 0 To 7

                ' The target list ends at the first 255, and slots holding 128 are skipped.
                ' Example: targets 3, 128, 7, 255 mark tracks 3 and 7 and stop at slot 3; a list
                ' without any 255 marks up to all eight.
                If DiPla_ZielGleise(DiPla_Index, iG1) = 255 Then Exit For
                If DiPla_ZielGleise(DiPla_Index, iG1) <> 128 Then

                    iG2 = DiPla_ZielGleise(DiPla_Index, iG1)

                    Posx = StaZi_Gleis_X(iG2)
                    Posy = StaZi_Gleis_Y(iG2)
                    P12_PixelEinstellung()
                    P08_SymbolMarkieren("G", iG2)
                End If
            Next iG1
        End If

        ' Route-direction choice is switched off and all three direction buttons show the inactive
        ' image, so Button10 to Button12 beep until KzFahrStrWahl is True again.
        KzFahrStrWahl = False
        KzFahrStr_L = False
        KzFahrStr_M = False
        KzFahrStr_R = False
        Button10.Image = FahrStrIna_L
        Button11.Image = FahrStrIna_M
        Button12.Image = FahrStrIna_R

        ' Mitteilung zur Anzeige bringen
        ' ------------------------------

        GroupBox5.Text = GlAnl_Name
        GroupBox5.ForeColor = Color.Black
        GroupBox5.Refresh()

        ' ShowDialog blocks until DiDetailForm closes, so DiPla_StartZiel_OK is read only after
        ' the dialog ends.
        DiDetailForm.ShowDialog()

        If DiPla_StartZiel_OK = True Then
            ' Button Sperrung "dienstplanZeileNeuAuswählen"
            Button4.ForeColor = Grau
            ' Button Anpassung "FahrZeitDieselzugAendern"
            ' -------------------------------------------
            Button5.Image = Sym_DieZeiAend_Aktiv
            ' KzStaZiLoesch enables Button6_Click. KzDiePlUeb becomes True while the delete,
            ' change, second-route and follow-target flags are cleared.
            KzStaZiLoesch = True
            Button6.ForeColor = Color.Red
            Button7.ForeColor = Grau
            Button8.Image = Sym_StaZiLoesch_Deakt
            Button9.ForeColor = Grau
            KzFolgeZiel = False
            KzFolgeZielDefiniert = False
            KzDiePlUeb = True
            KzDiePlLoesch = False
            KzDiePlAend = False
            KzWegZwei = False

            ' EDIT Dienstplan wird hier durch Neuaufstellung modifiziert  
            P93_DienstplanZeileBestaetigen()

            '  Eingabemöglichkeiten bzgl "GRUNDDATEN DER ANLAGE ÄNDERN" freigegeben
            '  --------------------------------------------------------------------
            GroupBox2.Enabled = True
            GroupBox2.BackColor = Color.Lime
            GroupBox2.Cursor = Cursors.Hand
            Label3.ForeColor = Color.Black
            Label4.ForeColor = Color.Black

            ' Programm-Button "DienstanweisungsFenter" aktivieren 

            If DiPla_Index > 4 Then
                Button16.Enabled = True
            End If
        End If

        ' Unterprogramm 37 '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Aktuelle Steuerstrecken-Größe berechnen 

        P37_AktuelleSteuerStreckenGroesse()

        ' Warns once the current control-section count exceeds 230, shown as a percentage of 255.
        ' Example: 240 gives 240 / 255 * 100 = 94.117..., shown as "94.12", and 231 shows "90.59";
        ' "/" divides in floating point, so nothing is truncated.
        If AnzSX_Aktuell > 230 Then
            Dim Prozent As Single = CSng(AnzSX_Aktuell / 255 * 100)
            P98_FehlerBehandlungGrundstellen()

            Fehl_Art = "W"
            Fehl_Code = "W-F08-PB401"
            Fehl_Detail = True
            Fehl_Inserts(0) = Prozent.ToString("#00.00")

            P99_FehlerBehandlung()
        End If

    End Sub

    ''' <summary>
    ''' Beeps unless KzDiePlAend is True; the row change itself is done by
    ''' P94_DienstplanZeileAendern.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If KzDiePlAend = False Then
            Beep()
            Exit Sub
        End If

        P94_DienstplanZeileAendern()

    End Sub

    ''' <summary>
    ''' Picks a new start track through P36_NeuesStartGleis, but only once Button4_Click has set
    ''' KzStaZiLoesch after a confirmed row.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If KzStaZiLoesch = False Then
            Beep()
            Exit Sub
        End If

        P36_NeuesStartGleis()

    End Sub

    ''' <summary>
    ''' Plans a second route. DiPla_IndexZielGl is lowered by one for the P11_RoutenPlanung call and
    ''' raised again after both branches, so it ends unchanged. On failure the start/target symbol
    ''' at Posx, Posy is marked again. On success the second-route and follow-target buttons are
    ''' greyed, DiPla_ZweitWeg is recorded for the row and P17_ZweitwegPruefen runs.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If KzWegZwei = False Then
            Beep()
            Exit Sub
        End If

        DiPla_IndexZielGl = DiPla_IndexZielGl - 1
        P11_RoutenPlanung(KzWegZwei, KzFehler)

        If KzFehler = True Then
            ' GlAnl_StartZiel is indexed with whatever Posx and Posy hold after P11_RoutenPlanung
            ' returns.
            P08_SymbolMarkieren("G", GlAnl_StartZiel(Posx, Posy))
        Else
            Button7.ForeColor = Grau
            KzWegZwei = False

            Button9.ForeColor = Grau
            KzFolgeZiel = False

            DiPla_ZweitWeg(DiPla_Index) = True
            P17_ZweitwegPruefen()
        End If

        DiPla_IndexZielGl = DiPla_IndexZielGl + 1

    End Sub

    ''' <summary>
    ''' No flag is checked, unlike most buttons here, so a click always deletes through
    ''' P20_DienstPlanZeileLoeschen; GroupBox5 then gets back the layout name and a black caption.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        P20_DienstPlanZeileLoeschen()
        KzVeraendert = True

        GroupBox5.Text = GlAnl_Name
        GroupBox5.ForeColor = Color.Black
        GroupBox5.Refresh()

    End Sub

    ''' <summary>
    ''' Marks the current row as having a follow-on target and clears KzFolgeZielDefiniert, so the
    ''' next Button4 click reports E-F08-PB400 until that flag is True again; KzWeicheSchaltErl is
    ''' reset as well.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        If KzFolgeZiel = False Then
            Beep()
            Exit Sub
        End If

        DiPla_ZielGleisPlus(DiPla_Index) = True
        KzWeicheSchaltErl = False
        KzFolgeZielDefiniert = False

    End Sub

    ''' <summary>
    ''' Button10 to Button12 form a three-way toggle for the route direction. Clicking the selected
    ''' one deselects it, and clicking another selects it. The other two are always reset to their
    ''' selectable image with their flags False, so at most one of KzFahrStr_L, _M and _R is True.
    ''' Example: with L selected, a click on R leaves L and M False and R True.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If KzFahrStrWahl = False Then
            Beep()
            Exit Sub
        End If

        If KzFahrStr_L = True Then
            Button10.Image = FahrStrAkt_L
            KzFahrStr_L = False
        Else
            ' Bereitstellung "Auswahl Fahrstrasse linksfahrend"
            '--------------------------------------------------

            Button10.Image = FahrStrAus_L
            KzFahrStr_L = True
        End If

        Button10.Refresh()
        Button11.Image = FahrStrAkt_M
        Button11.Refresh()
        KzFahrStr_M = False

        Button12.Image = FahrStrAkt_R
        Button12.Refresh()
        KzFahrStr_R = False

    End Sub

    ''' <summary>
    ''' Same toggle as Button10, for the straight-ahead direction.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        If KzFahrStrWahl = False Then
            Beep()
            Exit Sub
        End If

        If KzFahrStr_M = True Then
            Button11.Image = FahrStrAkt_M
            KzFahrStr_M = False
        Else
            ' Bereitstellung "Auswahl Fahrstrasse gerade ausfahrend"
            '-------------------------------------------------------

            Button11.Image = FahrStrAus_M
            KzFahrStr_M = True
        End If

        Button11.Refresh()
        Button10.Image = FahrStrAkt_L
        Button10.Refresh()
        KzFahrStr_L = False

        Button12.Image = FahrStrAkt_R
        Button12.Refresh()
        KzFahrStr_R = False

    End Sub

    ''' <summary>
    ''' Same toggle as Button10, for the right-hand direction.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        If KzFahrStrWahl = False Then
            Beep()
            Exit Sub
        End If

        If KzFahrStr_R = True Then
            Button12.Image = FahrStrAkt_R
            KzFahrStr_R = False
        Else
            ' Bereitstellung "Auswahl Fahrstrasse rechtsfahrend"
            '---------------------------------------------------

            Button12.Image = FahrStrAus_R
            KzFahrStr_R = True
        End If

        Button12.Refresh()
        Button10.Image = FahrStrAkt_L
        Button10.Refresh()
        KzFahrStr_L = False

        Button11.Image = FahrStrAkt_M
        Button11.Refresh()
        KzFahrStr_M = False

    End Sub

    ''' <summary>
    ''' The four handlers differ only in which of KzB13, KzB17, KzB16 and KzB18 is True, exactly one
    ''' on each call, so P90_DienstanweisungsFensterModifizieren can tell from them which button was
    ''' pressed.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        KzB13 = True : KzB17 = False : KzB16 = False : KzB18 = False

        P90_DienstanweisungsFensterModifizieren()

    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        KzB13 = False : KzB17 = True : KzB16 = False : KzB18 = False

        P90_DienstanweisungsFensterModifizieren()

    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click

        KzB13 = False : KzB17 = False : KzB16 = True : KzB18 = False

        P90_DienstanweisungsFensterModifizieren()

    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click

        KzB13 = False : KzB17 = False : KzB16 = False : KzB18 = True

        P90_DienstanweisungsFensterModifizieren()

    End Sub

End Class
