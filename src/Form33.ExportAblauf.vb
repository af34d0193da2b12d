' Runs an export for a layout as soon as the form loads. The Load handler stamps fixed positions
' of Anlage_Version, fills shared lookup tables and reads block and control parameters, then shows
' the form and calls P01_ExportDurchfuehren while still inside Load. P01 calls the generation
' steps in a fixed order and checks the shared KzFehler flag after each one. On an error it sets
' KzWunschForm to 0 and closes the form. Button1 is enabled only after every step has finished,
' and every close sets KzExportAbbruch.
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region
    ''' <summary>
    ''' These arrays are declared with upper bound 0, so each starts with exactly one element.
    ''' </summary>
    Public Shared SprArbAus_X(0) As Short, SprArbAus_Y(0) As Short, SprArbEin_X(0) As Short, SprArbEin_Y(0) As Short
    Public Shared SprArbDim As Short = 0, SprArbInd As Short = 0
    ''' <summary>
    ''' The SteuStreck arrays have 256 rows (0 to 255) and a second dimension that starts at upper
    ''' bound 0. P02 resets columns 0 through StreuStreck_Dim in every row.
    ''' </summary>
    Public Shared SteuStreck_Symbol(255, 0) As Byte
    Public Shared SteuStreck_Ausrichtung(255, 0) As Byte
    Public Shared SteuStreck_Typ(255, 0) As Char
    Public Shared SteuStreck_WSGleisNr(255, 0) As Short
    Public Shared SteuStreck_WSWeicheNr(255, 0) As Short
    Public Shared SteuStreck_BedArt(255, 0) As Char
    Public Shared SteuStreck_BedValue1(255, 0) As Short
    Public Shared SteuStreck_BedValue2(255, 0) As Short
    Public Shared SteuStreck_BedRicht(255, 0) As Char
    Public Shared SteuStreck_BedGrust(255, 0) As Char
    Public Shared SteuStreck_OhneNaba(255, 0) As Char
    Public Shared StX As Short = 0, StY As Short = 0
    Public Shared StreuStreck_Dim As Short = 0
    ''' <summary>
    ''' These are set once in Load from the layout object length and the switch length.
    ''' </summary>
    Dim GleisKapGleis, GleisKapWeicheA, _
        GleisKapWeicheB As Single

    Private Sub Form33_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '50----------------Translate-L021---Start
        Mid(Anlage_Version, 28, 12) = "EX"
        ' The Mid statement overwrites characters in place and never changes the string length.
        ' The short date goes at position 31 (up to 10 chars) and the long time at 42 (up to 8
        ' chars).
        Mid(Anlage_Version, 31, 10) = Date.Now.ToShortDateString
        Mid(Anlage_Version, 42, 8) = Date.Now.ToLongTimeString
        ' These four two-digit fields are reset to "00" here. P02 later writes the block count
        ' into the field at position 51.
        Mid(Anlage_Version, 51, 2) = "00"
        Mid(Anlage_Version, 54, 2) = "00"
        Mid(Anlage_Version, 57, 2) = "00"
        Mid(Anlage_Version, 60, 2) = "00"
        '-----------Translate-L021--Fertig.

        Button1.Enabled = False
        ' Label8 and TextBox2 become visible only when GBS_Gewuenscht is set.
        Label3.Visible = False
        Label8.Visible = False
        TextBox2.Visible = False
        If GBS_Gewuenscht = True Then
            Label8.Visible = True
            TextBox2.Visible = True
        End If

        P90_AnzeigenVorbereiten()

        ' Each index 0 to 3 holds one identifier split into four 32-bit parts, spread over the
        ' four GBlock_GUID arrays.
        GBlock_GUID1_4(0) = 774228194 : GBlock_GUID5_8(0) = 1184542157
        GBlock_GUID9_12(0) = -2072760684 : GBlock_GUID13_16(0) = 855207765
        GBlock_GUID1_4(1) = 114822288 : GBlock_GUID5_8(1) = 1184583243
        GBlock_GUID9_12(1) = -1705975617 : GBlock_GUID13_16(1) = -1715716521
        GBlock_GUID1_4(2) = -930485541 : GBlock_GUID5_8(2) = 1151493045
        GBlock_GUID9_12(2) = 1950726570 : GBlock_GUID13_16(2) = 1609682724
        GBlock_GUID1_4(3) = -1333686824 : GBlock_GUID5_8(3) = 1084186109
        GBlock_GUID9_12(3) = 1067000448 : GBlock_GUID13_16(3) = 1493682643

        Call P78_KruemmungsWinkelEinstellungen()
        ' These assignments come after the P78 call, so they are the values in effect once both
        ' have run.
        BlockTab_HoehenDiff_SK(0) = 0 : BlockTab_HoehenDiff_SK(1) = 0
        BlockTab_HoehenDiff_SK(2) = -100 : BlockTab_HoehenDiff_SK(3) = 0
        BlockTab_HoehenDiff_SK(4) = 100
        P77_AbzweigWinkelEinstellungen()
        ' Four rows of four values, set right after the P77 call.
        BlockTab_AbzwWinkel_SK(0, 0) = 1 : BlockTab_AbzwWinkel_SK(0, 1) = 0
        BlockTab_AbzwWinkel_SK(0, 2) = 0 : BlockTab_AbzwWinkel_SK(0, 3) = 1
        BlockTab_AbzwWinkel_SK(1, 0) = -1 : BlockTab_AbzwWinkel_SK(1, 1) = 0
        BlockTab_AbzwWinkel_SK(1, 2) = 0 : BlockTab_AbzwWinkel_SK(1, 3) = -1
        BlockTab_AbzwWinkel_SK(2, 0) = -4.371139E-08 : BlockTab_AbzwWinkel_SK(2, 1) = -1
        BlockTab_AbzwWinkel_SK(2, 2) = 1 : BlockTab_AbzwWinkel_SK(2, 3) = -4.371139E-08
        BlockTab_AbzwWinkel_SK(3, 0) = -4.371139E-08 : BlockTab_AbzwWinkel_SK(3, 1) = 1
        BlockTab_AbzwWinkel_SK(3, 2) = -1 : BlockTab_AbzwWinkel_SK(3, 3) = -4.371139E-08
        ' There are 24 entries, and each starts with its own three-digit key (000, 001, 010, ...
        ' 111) followed by space-separated codes. Every entry is padded with spaces to the width
        ' of the longest one (11 codes).
        TabFolgeKorrAnf(0) = "000 001 021 041 061 071 081 111            "
        TabFolgeKorrAnf(1) = "001 000 031 051 060 070 080 110            "
        TabFolgeKorrAnf(2) = "010 011 040 050 090 091                    "
        TabFolgeKorrAnf(3) = "011 010 020 030 100 101 110 111            "
        TabFolgeKorrAnf(4) = "020 011 040 050 090 091                    "
        TabFolgeKorrAnf(5) = "021 000 031 051 060 070 080 110            "
        TabFolgeKorrAnf(6) = "030 011 040 050 090 091                    "
        TabFolgeKorrAnf(7) = "031 001 021 041 061 071 081 111            "
        TabFolgeKorrAnf(8) = "040 010 020 030 100 101                    "
        TabFolgeKorrAnf(9) = "041 000 031 051 060 070 080 110            "
        TabFolgeKorrAnf(10) = "050 010 020 030 100 101                    "
        TabFolgeKorrAnf(11) = "051 001 021 041 061 071 081 111            "
        TabFolgeKorrAnf(12) = "060 001 021 041 061 071 081 111            "
        TabFolgeKorrAnf(13) = "061 000 031 051 060 070 080 110            "
        TabFolgeKorrAnf(14) = "070 001 021 041 061 071 081 111            "
        TabFolgeKorrAnf(15) = "071 000 031 051 060 070 080 110            "
        TabFolgeKorrAnf(16) = "080 001 021 041 061 071 081 111            "
        TabFolgeKorrAnf(17) = "081 000 031 051 060 070 080 110            "
        TabFolgeKorrAnf(18) = "090 010 020 030 060 100 101 110 111        "
        TabFolgeKorrAnf(19) = "091 010 020 030 060 100 101 110 111        "
        TabFolgeKorrAnf(20) = "100 011 040 050 061 090 091                "
        TabFolgeKorrAnf(21) = "101 011 040 050 061 090 091                "
        TabFolgeKorrAnf(22) = "110 011 001 021 041 061 071 081 090 091 111"
        TabFolgeKorrAnf(23) = "111 011 000 031 051 060 070 080 090 091 110"
        ' This has the same layout as TabFolgeKorrAnf, with the same 24 keys in the same order but
        ' different follow-on code lists. Entries are padded to the 9-code width.
        TabFolgeKorrEnd(0) = "000 001 030 050 061 071 081 111    "
        TabFolgeKorrEnd(1) = "001 000 020 040 060 070 080 110    "
        TabFolgeKorrEnd(2) = "010 011 021 031 090 091            "
        TabFolgeKorrEnd(3) = "011 010 041 051 100 101 110 111    "
        TabFolgeKorrEnd(4) = "020 001 030 050 061 071 081 111    "
        TabFolgeKorrEnd(5) = "021 010 041 051 100 101            "
        TabFolgeKorrEnd(6) = "030 010 020 040 060 070 080 110    "
        TabFolgeKorrEnd(7) = "031 010 041 051 100 101            "
        TabFolgeKorrEnd(8) = "040 001 030 050 061 071 081 111    "
        TabFolgeKorrEnd(9) = "041 011 021 031 090 091            "
        TabFolgeKorrEnd(10) = "050 000 020 040 060 070 080 110    "
        TabFolgeKorrEnd(11) = "051 011 021 031 090 091            "
        TabFolgeKorrEnd(12) = "060 001 030 050 061 071 081 091 111"
        TabFolgeKorrEnd(13) = "061 000 020 040 060 070 080 090 110"
        TabFolgeKorrEnd(14) = "070 001 030 050 061 071 081 111    "
        TabFolgeKorrEnd(15) = "071 000 020 040 060 070 080 110    "
        TabFolgeKorrEnd(16) = "080 001 030 050 061 071 081 111    "
        TabFolgeKorrEnd(17) = "081 000 020 040 060 070 080 110    "
        TabFolgeKorrEnd(18) = "090 010 041 051 061 100 101        "
        TabFolgeKorrEnd(19) = "091 010 041 051 060 100 101        "
        TabFolgeKorrEnd(20) = "100 011 021 031 090 091            "
        TabFolgeKorrEnd(21) = "101 011 021 031 090 091            "
        TabFolgeKorrEnd(22) = "110 011 001 030 050 061 071 081    "
        TabFolgeKorrEnd(23) = "111 011 000 020 040 060 070 080    "

        BBlock_KzWinkel(0) = 0
        BBlock_KzWinkel(1) = 1
        BBlock_Kruemmung(0) = 0
        BBlock_Kruemmung(1) = 0
        ' The start and end values of entries 0 and 1 are mirrored: 5/2 and 2/5.
        BBlock_Ext_Anf(0) = 5
        BBlock_Ext_Anf(1) = 2
        BBlock_Ext_End(0) = 2
        BBlock_Ext_End(1) = 5

        Call P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)
        P76_BlockParameterLesen()

        Call P94_SteuerungsTabellenEinlesen()

        AdrHoechsteY_InSteu = 0

        DKWLatNr = 9902
        SigName_DKW = "DKW_Signal_Alt"

        'Abstand Bahnsteig zu Gleisende berechnen
        GleisKapGleis = (GlAnl_LaengeObj / 100) - 1
        ' Example: GlAnl_LaengeObj = 1200 gives GleisKapGleis = 11. With Weichen_Lng_Gerade_Lang =
        ' 4, GleisKapWeicheA = 3 and GleisKapWeicheB = 11 - 3 - 1 = 7.
        GleisKapWeicheA = Weichen_Lng_Gerade_Lang - 1
        GleisKapWeicheB = GleisKapGleis - GleisKapWeicheA - 1

        ' The No cursor over the form and the Hand cursor over Button1 point the user to the only
        ' enabled control.
        Me.Cursor = Cursors.No
        Button1.Cursor = Cursors.Hand

        ' The form must be shown before the export because P01 runs synchronously inside Load. Its
        ' Me.Refresh calls then repaint a visible window while the work runs.
        Me.Show()
        Call P01_ExportDurchfuehren()

    End Sub
    Private Sub Form33_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, including a normal close through Button1 after a finished
        ' export.
        KzExportAbbruch = True
        Me.Close()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each generation step reports failure through the shared KzFehler flag, which is checked
    ''' right after the call. A later step therefore never runs on the output of a failed one.
    ''' </summary>
    Private Sub P01_ExportDurchfuehren()
        Dim i As Short

        Dim ReadCode As Char

        Dim Fault_2a, Fault_2b As Byte
        Dim Fault_3 As Boolean

        ' When Kno_Dim is 0 the clearing is skipped entirely, including index 0.
        If Kno_Dim <> 0 Then
            For i = 0 To Kno_Dim
                Kno_LoeQA_PosX(i) = 0
                Kno_LoeQA_PosY(i) = 0
                Kno_LoeQB_PosX(i) = 0
                Kno_LoeQB_PosY(i) = 0
                Kno_LoeQC_PosX(i) = 0
                Kno_LoeQC_PosY(i) = 0
                Kno_LoeQD_PosX(i) = 0
                Kno_LoeQD_PosY(i) = 0
                Kno_KzFrei(i) = False
            Next i
        End If

        If BauAuspraegung <> 2 Then
            ' The duty-plan check is skipped when BauAuspraegung is 2. On failure this path only
            ' exits: the form stays open and Button1 stays disabled.
            If DiPla_Index < 1 Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F10-BU041"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Me.Refresh()
                Exit Sub
            End If
        End If


        ReadCode = "G"
        ' P71 reports a conflict through Fault_3, and the export then stops after Form27 is shown
        ' modally.
        Call P71_DienstplanWiderspruechePruefen(ReadCode, Fault_3)
        If Fault_3 = True Then
            Beep()
            Dim Form As New Form27
            Form.ShowDialog()
            Exit Sub
        End If

        Me.Refresh()

        ' Fault_3 is reused here as P89's result flag. Fault_2a and Fault_2b become the two
        ' inserts of error E-F33-P0101.
        Call P89_InkompatibilitätKopfgleisZuTrenngleisFeststellen(Fault_3, Fault_2a, Fault_2b)
        If Fault_3 = True Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F33-P0101"
            Fehl_Inserts(0) = Fault_2a.ToString
            Fehl_Inserts(1) = Fault_2b.ToString
            P99_FehlerBehandlung()

            KzFehler = True
            Me.Close()
            Exit Sub
        End If

        Call P02_GleisBloeckeGenerieren()
        If KzFehler = True Then
            KzWunschForm = 0
            Me.Close()
            Exit Sub
        End If

        ' With BauAuspraegung = 2 only the track blocks from P02 are built before the details are
        ' shown.
        If BauAuspraegung = 2 Then
        Else
            Call P86_KonfliktTabellenGrundstellen()
            Call P20_SteuerStrecken()
            If KzFehler = True Then
                KzWunschForm = 0
                Me.Close()
                Exit Sub
            End If

            Call P50_SteuerBloeckeGenerieren()
            If KzFehler = True Then
                KzWunschForm = 0
                Me.Close()
                Exit Sub
            End If

            ' The GBS frame must exist before P67 prepares its symbols, so P65_GBSGeruestErstellen
            ' runs first, followed by its own KzFehler check.
            If GBS_Gewuenscht = True Then
                Call P65_GBSGeruestErstellen(Glx_Low, Glx_High, Gly_Low, Gly_High)
                If KzFehler = True Then
                    KzWunschForm = 0
                    Me.Close()
                    Exit Sub
                End If

                Call P67_GBS_SymboleAufbereiten()

                If KzFehler = True Then
                    KzWunschForm = 0
                    Me.Close()
                    Exit Sub
                End If

            End If

            If BauAuspraegung <= 0 Then 'nur durchführen wenn Klasse II angestrebt wird
                Call P70_KontakteGenerieren()

                If KzFehler = True Then
                    KzWunschForm = 0
                    Me.Close()
                    Exit Sub
                End If

                Call P92_WeichenLaternenStellungen()
                If GBS_Gewuenscht = True Then Call P97_GBS_GleisPlanAusgeben()
            End If
        End If

        ' This is reached only when no step set KzFehler. Enabling Button1 here is the only place
        ' it becomes usable.
        Call P91_DetailsAnzeigen()

        Button1.Enabled = True
        Label3.Visible = True

    End Sub
    ''' <summary>
    ''' The block bounds are copied into Byte locals, so they must lie in 0 to 255.
    ''' </summary>
    Private Sub P02_GleisBloeckeGenerieren()
        Dim ZKnot, i As Int16
        Dim IndexKnoten As Int16 = 1
        Dim Alt_xStart, x_High, y_Low, y_High As Byte

        ' All 256 rows are reset, not just the used ones, so leftovers from an earlier export
        ' cannot survive.
        If StreuStreck_Dim <> 0 Then
            'Punkte Tabelle löschen
            For ZKnot = 0 To 255
                For i = 0 To StreuStreck_Dim
                    SteuStreck_Symbol(ZKnot, i) = 255
                    SteuStreck_Ausrichtung(ZKnot, i) = 0
                    SteuStreck_Typ(ZKnot, i) = "A"
                    SteuStreck_WSGleisNr(ZKnot, i) = 0
                    SteuStreck_WSWeicheNr(ZKnot, i) = 0
                    SteuStreck_BedArt(ZKnot, i) = "N"
                    SteuStreck_BedValue1(ZKnot, i) = 0
                    SteuStreck_BedValue2(ZKnot, i) = 0
                    SteuStreck_BedRicht(ZKnot, i) = " "
                    SteuStreck_BedGrust(ZKnot, i) = "A"
                    SteuStreck_OhneNaba(ZKnot, i) = "N"
                Next i
            Next ZKnot
        End If


        Call P04_SignaturTabelleAnlegen()

        ' The progress maximum is the sum of row counts over all blocks. For example, a block with
        ' y from 3 to 7 adds 7 - 3 + 1 = 5.
        ProgressBar1.Maximum = 0

        For ZKnot = 1 To AnzBl
            ProgressBar1.Maximum = ProgressBar1.Maximum + (GleisTeilY_High(ZKnot) - GleisTeilY_Low(ZKnot)) + 1
        Next ZKnot

        ZProgBar = 0
        ' The block count is written as two digits into the field that Load reset to "00". For
        ' example, 7 blocks give "07".
        Mid(Anlage_Version, 51, 2) = AnzBl.ToString("00")

        For ZKnot = 1 To AnzBl
            Alt_xStart = GleisTeilX_Low(ZKnot)
            x_High = GleisTeilX_High(ZKnot)
            y_Low = GleisTeilY_Low(ZKnot)
            y_High = GleisTeilY_High(ZKnot)
            ' Characters 2 and 3 of LfdBlockNr carry the current block number before P05 receives
            ' it.
            Mid(LfdBlockNr, 2, 2) = ZKnot.ToString("00")
            Call P05_GleisBlock(ZKnot, Alt_xStart, x_High, y_Low, y_High, LfdBlockNr)
        Next ZKnot

    End Sub
    ''' <summary>
    ''' Assigns LfdSigNr(1) through LfdSigNr(GlNrAnlage - 1) values spaced 60 apart, starting from
    ''' the current Signr. Signr is not reset here, so a second call continues the sequence. For
    ''' example, starting at S gives S, S + 60, S + 120.
    ''' </summary>
    Private Sub P04_SignaturTabelleAnlegen()

        Dim i As Int16
        For i = 1 To GlNrAnlage - 1
            ' The array grows by 100 when i reaches one below the current bound, before the write,
            ' so index i always stays within range. For example, with bound 100 the array becomes
            ' 200 at i = 99.
            If i = Dim_LfdSigNr - 1 Then
                Dim_LfdSigNr = Dim_LfdSigNr + 100
                ReDim Preserve LfdSigNr(Dim_LfdSigNr)
            End If
            LfdSigNr(i) = Signr
            Signr = Signr + 60
        Next i
    End Sub
End Class
