' Main start-up window: on load it shows a splash form, checks activation and the decimal
' separator, sizes the layout to a chosen screen resolution and fills the shared tables of track
' styles, signals and sounds from the Pfad_EEP folders before showing itself. Most state lives in
' module-level variables from PlanEx_Main (Fehl_*, CID*, Signale, Sounds, GleisStile and the Kz*
' flags), so the order of the P-routine calls in Form3_Main_Load matters. Every fatal problem
' follows one pattern: P98 resets the error fields, Fehl_Art/Fehl_Code are set, P99 reports, then
' the form closes. Menu entries and the picture/label tiles route through FormHandling, which
' opens the editor, duty-plan and automatic dialogs and chains between them while KzWunschForm
' asks for another one.
Imports System.IO
Imports System.Runtime.InteropServices
Imports PLX261.PlanEx_Main

Partial Public Class Form3_Main

    ''' <summary>
    ''' The three child dialogs are created once with this form, and the same instances are shown by
    ''' every FormHandling call; ShowDialog only hides a dialog on close, so it can be shown again.
    ''' </summary>
    Private P As New PlanEx_Main
    Private Form_Edit As New Form1_EditMain
    Private Form_DienstPlan As New Form8_DienstPlan
    Private Form_Automatic As New Form12_Automatic

#Region "Initialisierung des Forms"
    Private FreischaltText As String = "PlanEx ist fuer diesen Computer nicht freigeschaltet"
    Private FreischaltKz As Boolean = True 'True: Fehlermeldung ausgeben
    ''' <summary>
    ''' Set to True only by P02_SignalVoreinstellungPruefen when the two IDs match; the picture and
    ''' label click handlers beep instead of opening a dialog while it is False.
    ''' </summary>
    Private KzFc As Boolean = False 'Freischaltung verweigert
#End Region

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

    End Sub

    Private Sub Form3_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim RegKeyApp As String
        Dim FreiSchalt As String
        Dim PruefLoesch As Boolean

        ' The main form stays hidden and the splash Form11 is shown; DoEvents lets the splash
        ' paint before the long loading work below blocks the UI thread.
        Me.Visible = False
        Dim Frm11 As New Form11
        Frm11.Show()
        Application.DoEvents()
        P00_TabellenDimensionieren()

        ' The Mid$ statement overwrites characters in place and never changes the string length,
        ' so only as many characters as the replacement has are written, e.g. "ME" replaces two
        ' characters at position 28 and the date is cut to 10 characters.
        Mid$(Anlage_Version, 28, 12) = "ME"
        Mid$(Anlage_Version, 31, 10) = Date.Now.ToShortDateString
        Mid$(Anlage_Version, 42, 8) = Date.Now.ToLongTimeString
        Mid$(Anlage_Version, 51, 2) = "00"
        Mid$(Anlage_Version, 54, 2) = "00"
        Mid$(Anlage_Version, 57, 2) = "00"
        Mid$(Anlage_Version, 60, 2) = "00"
        'Dezimaltrennzeichen aus Kurzzahl 1,5 holen. Für Kurzzahl nimm eine Zahl mit Nachkommastelle, z.B. nur 1 Zeichen
        Dim ZL As Single = 1.5F
        ' Formatting 1.5 with the current culture exposes the decimal separator, e.g. "1,5" gives
        ' DezTrenn = ",".
        Dim Kurzzahl As String = ZL.ToString
        For ZL = 1 To Len(Kurzzahl)
            If Mid(Kurzzahl, ZL, 1) = "." Or Mid(Kurzzahl, ZL, 1) = "," Then
                DezTrenn = CChar(Mid(Kurzzahl, CInt(ZL), 1))
                Exit For
            End If
        Next ZL

        CIDSL1 = "057007646119"
        CIDSL2 = "191010086736"
        ' P90 may set PruefLoesch; the form then closes before any activation or file work is
        ' done.
        P90_RegistryEintraege(PruefLoesch, Me)
        If PruefLoesch = True Then
            Me.Close()
            Exit Sub
        End If
        ' CIDSLG is assembled from the characters at positions 1, 3, 5, 7, 9 and 11 of CIDSL1 and
        ' CIDSL2 around a fixed text and three characters of Pgm_Version from position 4, and is
        ' set before P29_CID is called.
        CIDSLG = Mid(CIDSL1, 1, 1) & Mid(CIDSL1, 3, 1) & Mid(CIDSL1, 5, 1) & Mid(CIDSL1, 7, 1) & Mid(CIDSL1, 9, 1) & Mid(CIDSL1, 11, 1) & _
                "PLX261" & Mid(Pgm_Version, 4, 3) & _
                Mid(CIDSL2, 1, 1) & Mid(CIDSL2, 3, 1) & Mid(CIDSL2, 5, 1) & Mid(CIDSL2, 7, 1) & Mid(CIDSL2, 9, 1) & Mid(CIDSL2, 11, 1)
        P29_CID(RegKeyApp)
        ' In test mode CIDP is made equal to RegKeyApp, so the comparison in P02 below succeeds.
        If sTest = True Then CIDP = RegKeyApp
        If PruefLoesch = True Then Me.Close()
        P44_ParameterLesen(PruefLoesch, Me)
        'Pictures
        PictureBox1.Image = BildVonDatei(Pfad_PlanEx & "Symbole\Sym_Toolbox_05.bmp")
        PictureBox2.Image = BildVonDatei(Pfad_PlanEx & "Symbole\Sym_Toolbox_07.bmp")
        PictureBox3.Image = BildVonDatei(Pfad_PlanEx & "Symbole\Sym_Toolbox_14.bmp")
        PictureBox4.Image = BildVonDatei(Pfad_PlanEx & "Symbole\Sym_Toolbox_08.bmp")
        GroupBox5.BackgroundImage = BildVonDatei(Pfad_PlanEx & "Symbole\BG01.bmp")
        GroupBox6.BackgroundImage = BildVonDatei(Pfad_PlanEx & "Symbole\BG05.bmp")
        GroupBox8.BackgroundImage = BildVonDatei(Pfad_PlanEx & "Symbole\BG04.bmp")
        'HandbuchReader
        P91_HandbuchReader(PruefLoesch, Me)

        P01_Lesen_Symbole(Me)
        P42_GrundfarbenEinstellen()
        P55_DienstPlanLoeschen(True)
        'Signal vorbelegen?
        P02_SignalVoreinstellungPruefen(RegKeyApp, CIDP, CIDOK)
        Dim FreiInd, FreiW, FreiX As Byte
        Dim FreiO As Object
        Dim AL As Short
        FreiInd = 1
        FreiSchalt = ""
        If CIDOK = False Then
            FreiO = "291243PLANEX270150398"
            ' Each character code of CIDTX is reduced by the code of the matching character of
            ' FreiO, cycling back to its first character after 21 characters, and the resulting
            ' text is shown in Label13.
            For AL = 1 To Len(CIDTX)
                FreiW = CByte(Asc(Mid$(CIDTX, AL, 1)))
                FreiX = CByte(Asc(Mid$(FreiO, FreiInd, 1)))
                FreiSchalt = FreiSchalt & Chr(FreiW - FreiX)
                FreiInd = FreiInd + 1
                If FreiInd > 21 Then FreiInd = 1
            Next AL
            FreiSchalt = FreiSchalt & "altet"
            'Falsche Freischaltung, Fehlermeldung
            Label13.Text = FreiSchalt
            Label13.Visible = True
            Beep()
            Me.Refresh()
            KzFehler = True
        Else
            ' A "." decimal separator ends start-up with error H-F03-FL001, so all later number
            ' handling can rely on another separator.
            If DezTrenn = "." Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "H"
                Fehl_Code = "H-F03-FL001"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Close()
                Exit Sub
            End If
            P03_GBSVerfuegbarkeitPruefen()
            P41_BildschirmAufloesung()
            ' BSAufl "0" keeps the measured screen size but needs at least 1024x700; "1" uses 1024
            ' by 768 or 738, "2" uses 1152x836, any other value 1280x996.
            Select Case BSAufl
                Case "0"
                    If BildBreite < 1024 Or BildHöhe < 700 Then
                        P98_FehlerBehandlungGrundstellen()
                        Fehl_Art = "E"
                        Fehl_Code = "E-F03-FL002"
                        Fehl_Detail = True
                        P99_FehlerBehandlung()
                        Me.Close()
                        Exit Sub
                    End If
                Case "1"
                    BildBreite = 1024
                    If BildHöhe > 768 Then
                        BildHöhe = 768
                    Else
                        BildHöhe = 738
                    End If
                Case "2"
                    BildBreite = 1152
                    BildHöhe = 836
                Case Else
                    BildBreite = 1280
                    BildHöhe = 996
            End Select

            ' The group boxes are laid out for 1024x768 and shifted by half the extra size to
            ' centre them; e.g. BSAufl "2" gives DiffBreite = (1152-1024)/2 = 64 and DiffHöhe =
            ' (836-768)/2 = 34, so GroupBox1 lands at (96, 94); 738 gives DiffHöhe = -15.
            DiffBreite = CShort((BildBreite - 1024) / 2)
            DiffHöhe = CShort((BildHöhe - 768) / 2)
            GroupBox1.Location = New System.Drawing.Point(32 + DiffBreite, 60 + DiffHöhe)
            GroupBox2.Location = New System.Drawing.Point(32 + DiffBreite, 228 + DiffHöhe)
            GroupBox4.Location = New System.Drawing.Point(32 + DiffBreite, 564 + DiffHöhe)
            GroupBox5.Location = New System.Drawing.Point(368 + DiffBreite, 60 + DiffHöhe)
            GroupBox6.Location = New System.Drawing.Point(368 + DiffBreite, 228 + DiffHöhe)
            GroupBox8.Location = New System.Drawing.Point(368 + DiffBreite, 564 + DiffHöhe)
            'Gleisdateien: Dateinamen in "GleisStile()" und GleisId() merken
            'GleisStileAnz=Subscript des ergebnisfeldes
            Dim DateiName, Suchstring, IdGl As String
            Dim SuchErgebnis As String
            'GleisId
            IdGl = "      "
            Dim di As New DirectoryInfo(Pfad_EEP & "Gleisstile\Gleise\")
            Dim aryFi As FileInfo() = Nothing
            Try
                aryFi = di.GetFiles()
            Catch
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F03-FL003"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Close()
                Exit Sub
            End Try

            ' The arrays are first sized for every file in the folder and trimmed after the loop
            ' to the number of .DEF files found; IndG counts only those.
            GleisStileAnz = aryFi.Length - 1
            ReDim GleisStile(0 To GleisStileAnz)
            ReDim GleisStileId(0 To GleisStileAnz)
            Dim IndG As Short = 0
            For AL = 0 To aryFi.Length - 1
                DateiName = UCase(aryFi(AL).Extension)
                If DateiName = ".DEF" Then
                    Dim objReader As StreamReader
                    objReader = File.OpenText(Pfad_EEP & "\Gleisstile\Gleise\" & aryFi(AL).Name)
                    ' Reading stops at the ID_CODE line, so a NAME line is only picked up for this
                    ' style if it comes before ID_CODE in the file.
                    Do While objReader.Peek() > -1
                        ' vbCrLf is appended so each line looks the same to GleisNamenFinden and
                        ' GlIdFinden, which stop two characters before the end of the line.
                        Suchstring = objReader.ReadLine() & vbCrLf
                        If Mid$(Suchstring, 1, 4) = "NAME" Then
                            ' The 60-space buffer sets the greatest name length, because
                            ' GleisNamenFinden only overwrites characters and never grows the
                            ' string.
                            SuchErgebnis = "                                                            "
                            GleisNamenFinden(Suchstring, SuchErgebnis)
                            GleisStile(CInt(IndG)) = SuchErgebnis
                        End If
                        If Mid$(Suchstring, 1, 7) = "ID_CODE" Then
                            IdGl = "      "
                            GlIdFinden(Suchstring, IdGl)
                            If Len(RTrim(IdGl)) <> 0 Then
                                GleisStileId(CInt(IndG)) = IdGl
                            Else
                                GleisStileId(CInt(IndG)) = "010"
                            End If
                            Exit Do
                        End If
                    Loop
                    objReader.Close()
                    IndG = IndG + 1
                End If
            Next
            ' Trims both arrays to the styles actually read; with no .DEF file IndG stays 0, so
            ' GleisStileAnz becomes -1 and the arrays are empty.
            GleisStileAnz = IndG - 1
            ReDim Preserve GleisStile(0 To GleisStileAnz)
            ReDim Preserve GleisStileId(0 To GleisStileAnz)
            'Signaldateien: Dateinamen in "Signale()" merken
            'SignaleAnz=Subscript des ergebnisfeldes
            Dim IndS As Short = 0
            Dim NamF, Ergeb As String
            Dim BL As Byte
            di = New DirectoryInfo(Pfad_EEP & "Signale\Signale\")
            Try
                aryFi = di.GetFiles()
            Catch
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F03-FL004"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Close()
                Exit Sub
            End Try
            ' An empty folder, like one without any .ini file, is reported after the loop (FL005).
            SignaleAnz = aryFi.Length - 1
            ReDim Signale(0 To SignaleAnz)

            For AL = 0 To aryFi.Length - 1
                DateiName = aryFi(AL).Extension
                ' Only the exact extensions ".ini" and ".INI" are taken; other case mixes are
                ' skipped.
                If DateiName = ".ini" Or DateiName = ".INI" Then
                    Ergeb = ""
                    NamF = aryFi(AL).Name
                    ' Copies the name up to the extension, e.g. "HP01_Form.ini" becomes
                    ' "HP01_Form".
                    For BL = 1 To Len(RTrim(NamF))
                        If Mid(NamF, BL, 4) = ".ini" Or Mid(NamF, BL, 4) = ".INI" Then
                            Exit For
                        Else
                            Ergeb = Ergeb & Mid(NamF, BL, 1)
                        End If
                    Next BL
                    Signale(CInt(IndS)) = Ergeb
                    IndS = IndS + 1
                End If
            Next
            If IndS = 0 Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F03-FL005"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Close()
                Exit Sub
            End If
            ReDim Preserve Signale(0 To CInt(IndS - 1))
            SignaleAnz = IndS - 1
            'SigNames - vorbelegen?
            If SigNameV_E = Nothing Then SigNameV_E = "HP01_Form"
            If SigNameV_A = Nothing Then SigNameV_A = "HP01_Form_oVSig"
            If SigNameV_KoE = Nothing Then SigNameV_KoE = "H_Tafel"
            If SigNameV_KoA = Nothing Then SigNameV_KoA = "PI5_ShSig_Form"
            If SigNameV_Unsi = Nothing Then SigNameV_Unsi = "Signal_unsichtbar"
            'SigNames - eventuell aktualisieren, um Verschiebungen durch Signal-Löschungen abzufangen
            P01_SignalVoreinstellungAnpassen(SigNameV_E, SignaleAnz, SigIndA_E)
            P01_SignalVoreinstellungAnpassen(SigNameV_A, SignaleAnz, SigIndA_A)
            P01_SignalVoreinstellungAnpassen(SigNameV_KoE, SignaleAnz, SigIndA_KoE)
            P01_SignalVoreinstellungAnpassen(SigNameV_KoA, SignaleAnz, SigIndA_KoA)
            P01_SignalVoreinstellungAnpassen(SigNameV_Unsi, SignaleAnz, SigIndA_Unsi)
            ' The indices from the lookup above are always valid for Signale, since the search
            ' only returns 0 to SignaleAnz.
            SigName_E = Signale(CInt(SigIndA_E))
            SigName_A = Signale(CInt(SigIndA_A))
            SigName_KoE = Signale(CInt(SigIndA_KoE))
            SigName_KoA = Signale(CInt(SigIndA_KoA))
            SigName_Unsi = Signale(CInt(SigIndA_Unsi))
            'SigInd - verwenden
            SigIndV_E = SigIndA_E
            SigIndV_A = SigIndA_A
            SigIndV_KoE = SigIndA_KoE
            SigIndV_KoA = SigIndA_KoA
            SigIndV_Unsi = SigIndA_Unsi
            'Verzweigung auf sounds in "sounds()" merken
            'SoundsAnz=Subscript des Ergebnisfeldes
            IndS = 0
            di = New DirectoryInfo(Pfad_EEP & "Sounds\Kontakt\")
            Try
                aryFi = di.GetFiles()
            Catch
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F03-FL006"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Close()
                Exit Sub
            End Try
            ' The check runs before any .wav filtering, so it catches an empty folder; files are
            ' kept with their extension, e.g. "Pfiff.wav".
            If aryFi.Length = 0 Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F03-FL007"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Close()
                Exit Sub
            End If

            SoundsAnz = aryFi.Length - 1
            ReDim Sounds(0 To SoundsAnz)

            For AL = 0 To aryFi.Length - 1
                DateiName = aryFi(AL).Extension
                If DateiName = ".wav" Or DateiName = ".WAV" Then
                    Sounds(CInt(IndS)) = aryFi(AL).Name
                    IndS = IndS + 1
                End If
            Next
            ReDim Preserve Sounds(0 To IndS - 1)
            SoundsAnz = IndS - 1
            ' The block parameters start from the Vor_ defaults and are then passed to
            ' P65_BlockParameterLesen.
            GlAnl_Winkel = Vor_Winkel
            GlAnl_Abstand = Vor_Abstand
            GlAnl_Radius = Vor_Radius
            P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)
            ' GBS_Verfuegbar is set by P03_GBSVerfuegbarkeitPruefen earlier in this branch; a
            ' failed symbol table build (PruefLoesch) ends start-up with A-F03-FL099.
            If GBS_Verfuegbar = True Then
                P47_GBS_SymbolTabelleAufbauen(PruefLoesch)
                If PruefLoesch = True Then
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "A"
                    Fehl_Code = "A-F03-FL099"
                    P99_FehlerBehandlung()
                    Me.Close()
                    Exit Sub
                End If
            End If

        End If

        ' Reached by both branches, so the splash is also closed when activation failed and only
        ' the message label is shown.
        Frm11.Close()
        Application.DoEvents()
        Me.Visible = True
        Dim MText As String
        Dim KzFrei As Boolean
        'Freischaltung prüfen
        MText = "PlanEx ist fuer diesen Computer nicht freigeschaltet"
        ' Reads back the two-character marker written into Anlage_Version at the start of this
        ' handler.
        If Mid$(Anlage_Version, 28, 2) = "ME" Then KzFrei = True
        If KzFrei = False Then
            MessageBox.Show(MText, "Hinweis", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Me.Close()
        End If
    End Sub

#Region " Hauptmenü "
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(1)
        End If
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(2)
        End If
    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(2)
        End If
    End Sub

    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(4)
        End If
    End Sub
#End Region

#Region "Gleisdateien durchsuchen: Name und Id Code"
    ''' <summary>
    ''' Copies the text from two characters after the first "=" (searched from position 5, after
    ''' "NAME") into SuchErgebnis until a double quote or the buffer end; e.g. NAME="Gleis A" fills
    ''' "Gleis A" and the rest stays blank.
    ''' </summary>
    Private Sub GleisNamenFinden(ByRef Datensatz As String, ByRef SuchErgebnis As String)
        'Den NAME suchen
        'Datei:=Name+CR+Id_Code

        Dim indS, indL, indE As Short
        indE = 1

        For indS = 5 To Len(Datensatz)
            If Mid$(Datensatz, indS, 1) = "=" Then
                For indL = indS + 2 To Len(Datensatz)
                    If Asc(Mid$(Datensatz, indL, 1)) <> 34 And indE <= Len(SuchErgebnis) Then
                        Mid$(SuchErgebnis, CInt(indE), 1) = Mid$(Datensatz, indL, 1)
                        indE = indE + 1
                    Else
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next indS

    End Sub
    ''' <summary>
    ''' Copies the characters straight after the first "=" (searched from position 8, after
    ''' "ID_CODE") until a space or the line end; an empty or non-numeric result becomes "010", e.g.
    ''' ID_CODE=123 gives "123" but ID_CODE=1A gives "010".
    ''' </summary>
    Private Sub GlIdFinden(ByRef Datensatz As String, ByRef SuchErgebnis As String)
        'Den Id_Code suchen
        'Datei:=Name+CR+Id_Code

        Dim indS, indL, indE As Short
        Dim Filler As Boolean
        indE = 1

        For indS = 8 To Len(Datensatz)
            If Mid$(Datensatz, indS, 1) = "=" Then
                For indL = indS + 1 To Len(Datensatz) - 2
                    Filler = Asc(Mid$(Datensatz, indL, 1)) = 32
                    If Filler = True Then
                        Exit For
                    Else
                        Mid$(SuchErgebnis, CInt(indE), 1) = Mid$(Datensatz, indL, 1)
                        indE = indE + 1
                    End If
                Next
                Exit For
            End If
        Next indS

        If Len(RTrim(SuchErgebnis)) = 0 Then
            SuchErgebnis = "010"
        Else
            For indS = 1 To Len(RTrim(SuchErgebnis))
                ' Only the trimmed part is checked, so the padding blanks of the 6-character
                ' buffer are not seen as non-digits.
                If Mid$(SuchErgebnis, CInt(indS), 1) < "0" Or Mid$(SuchErgebnis, CInt(indS), 1) > "9" Then
                    SuchErgebnis = "010"
                    Exit For
                End If
            Next indS
        End If
    End Sub

#End Region

    ''' <summary>
    ''' 1 opens the track editor, 2 the duty-plan form and 4 the automatic form, with KzEditForm or
    ''' KzAutoForm set first; afterwards, while KzWunschForm is 1, 2 or 4, the named dialog is
    ''' opened next, and any other non-zero value ends the loop.
    ''' </summary>
    Private Sub FormHandling(ByRef FormWunsch As Byte)
        If FormWunsch = 1 Then
            KzEditForm = True
            Form_Edit.ShowDialog()
            If KzWunschForm <> 0 Then GoTo Verzweig
        ElseIf FormWunsch = 2 Then
            KzEditForm = True
            Form_DienstPlan.ShowDialog()
            If KzWunschForm <> 0 Then GoTo Verzweig
        ElseIf FormWunsch = 4 Then
            KzAutoForm = True
            Form_Automatic.ShowDialog()
            If KzWunschForm <> 0 Then GoTo Verzweig
        End If
Verzweig:
        ' KzWunschForm is read again after each dialog closes, so the chain only ends once it is 0
        ' or holds a value other than 1, 2 or 4.
        Do While KzWunschForm <> 0
            If KzWunschForm = 1 Then
                KzEditForm = True
                Form_Edit.ShowDialog()
            ElseIf KzWunschForm = 2 Then
                KzEditForm = True
                Form_DienstPlan.ShowDialog()
            ElseIf KzWunschForm = 4 Then
                KzAutoForm = True
                Form_Automatic.ShowDialog()
            Else
                Exit Do
            End If
        Loop

    End Sub

    Private Sub GleisplanEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GleisplanEditorToolStripMenuItem.Click
        FormHandling(1)
    End Sub

    Private Sub DienstplanEditorToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DienstplanEditorToolStripMenuItem.Click
        FormHandling(2)
    End Sub

    Private Sub AutomatikAktivierenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutomatikAktivierenToolStripMenuItem.Click
        FormHandling(4)
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each manual entry starts the program in Pfad_PDF with the manual path, passed through
    ''' SystemPfad, as its argument; without that program P92_TextHandbuchReaderFehlt is called
    ''' instead.
    ''' </summary>
    Private Sub ÜberbkToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÜberbkToolStripMenuItem.Click
        If File.Exists(Pfad_PDF) Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExKuAnGes20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub

    Private Sub HandbuchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HandbuchToolStripMenuItem.Click
        If File.Exists(Pfad_PDF) Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanEx20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub

    Private Sub TechnicalManualToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TechnicalManualToolStripMenuItem.Click
        If File.Exists(Pfad_PDF) Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExTeMa20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub

    Private Sub DemoAnlagenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DemoAnlagenToolStripMenuItem.Click
        If File.Exists(Pfad_PDF) Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExDemoAnl20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub

    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        ' Unlike the three reused dialogs, this form is created per click and disposed after it
        ' closes.
        Dim frm As New Form22
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub GBSHandbuchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GBSHandbuchToolStripMenuItem.Click
        If File.Exists(Pfad_PDF) Then
            System.Diagnostics.Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanEx_GBS.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If
    End Sub

    Private Sub DarkTrainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DarkTrainToolStripMenuItem.Click
        AdresseOeffnen(Pfad_DarkTr)
    End Sub

    Private Sub EEPShopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EEPShopToolStripMenuItem.Click
        AdresseOeffnen(Pfad_Shop)
    End Sub

    Private Sub LorvivansHomePageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LorvivansHomePageToolStripMenuItem.Click
        AdresseOeffnen(Pfad_FM)
    End Sub

    ''' <summary>
    ''' The activation file is deleted only when it exists and the user picks the first option
    ''' ("Ja") in the prompt shown by P99_FehlerBehandlung, which is read back through Fehl_RetOpt1.
    ''' </summary>
    Private Sub NeueFreischaltungToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeueFreischaltungToolStripMenuItem.Click
        Dim CIDFile As Boolean
        'Die ID_Datei wird gelöscht.
        CIDFile = File.Exists(Pfad_PlanEx & "Plx261.fsc")
        If CIDFile = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "F"
            Fehl_Code = "F-F03-ME005"
            Fehl_KzOpt1 = True
            Fehl_TextOpt1 = "Ja"
            Fehl_KzOpt2 = True
            Fehl_TextOpt2 = "Nein"
            Fehl_Detail = True
            P99_FehlerBehandlung()
            If Fehl_RetOpt1 = True Then
                File.Delete(Pfad_PlanEx & "Plx261.fsc")
            End If
        End If
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(1)
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(2)
        End If
    End Sub

    Private Sub Label3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label3.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(2)
        End If
    End Sub

    Private Sub Label4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label4.Click
        If KzFc = False Then
            Beep()
        Else
            FormHandling(4)
        End If
    End Sub
    ''' <summary>
    ''' Linear search of Signale(0 To SigAnz) for an exact name; the first match sets SigInd, and
    ''' with no match SigInd becomes 0, the first collected signal.
    ''' </summary>
    Private Sub P01_SignalVoreinstellungAnpassen(ByRef SigName As String, ByRef SigAnz As Short, ByRef SigInd As Short)
        Dim AL As Short

        For AL = 0 To SigAnz
            If Signale(CInt(AL)) = SigName Then
                SigInd = AL
                Exit Sub
            End If
        Next
        SigInd = 0

    End Sub
    ''' <summary>
    ''' F is cleared on every call and set with KzFc only when both strings are equal; KzFc is never
    ''' reset here, so a later mismatch leaves it as it was.
    ''' </summary>
    Private Sub P02_SignalVoreinstellungPruefen(ByRef CIDA As String, ByRef CIDP As String, ByRef F As Boolean)
        F = False
        If CIDA = CIDP Then
            F = True
            KzFc = True
        End If

    End Sub

    ''' <summary>
    ''' GBS stays unavailable and its manual menu entry disabled unless GBS261.fsc exists and its
    ''' first line equals the value from P29_CID; a mismatch is reported as H-F03-P0301 without
    ''' closing the form.
    ''' </summary>
    Private Sub P03_GBSVerfuegbarkeitPruefen()
        Dim ChptA, ChptP As String
        GBS_Verfuegbar = False
        GBSHandbuchToolStripMenuItem.Enabled = False

        If File.Exists(Pfad_PlanEx & "GBS261.fsc") = False Then Exit Sub

        Dim objReader As StreamReader
        objReader = File.OpenText(Pfad_PlanEx & "GBS261.fsc")
        ' The loop reads only the first line; for an empty file ChptP stays unset and the
        ' comparison below fails unless test mode replaces it.
        Do While objReader.Peek() > -1
            ChptP = objReader.ReadLine
            Exit Do
        Loop
        objReader.Close()
        ' Overwrites the CIDSL values set in Form3_Main_Load; this is only harmless because the
        ' main activation check with P29_CID has already run.
        CIDSL1 = "013509746160"
        CIDSL2 = "132806274364"

        CIDSLG = Mid(CIDSL1, 1, 1) & Mid(CIDSL1, 3, 1) & Mid(CIDSL1, 5, 1) & Mid(CIDSL1, 7, 1) & Mid(CIDSL1, 9, 1) & Mid(CIDSL1, 11, 1) & _
                "GBSGBS" & Mid(Pgm_Version, 4, 3) & _
                Mid(CIDSL2, 1, 1) & Mid(CIDSL2, 3, 1) & Mid(CIDSL2, 5, 1) & Mid(CIDSL2, 7, 1) & Mid(CIDSL2, 9, 1) & Mid(CIDSL2, 11, 1)
        P29_CID(ChptA)
        If sTest = True Then ChptP = ChptA

        If ChptA = ChptP Then
            GBS_Verfuegbar = True
            GBSHandbuchToolStripMenuItem.Enabled = True
        Else
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "F"
            Fehl_Code = "H-F03-P0301"
            Fehl_Detail = True
            P99_FehlerBehandlung()
        End If

    End Sub

End Class
