' Loads block geometry and connection parameters from fixed-column text files, builds angle and
' curvature lookup tables from the layout angle and radius, reads signal ini files to collect each
' signal's function codes and names, grows shared arrays in steps of ten, and checks whether
' editing a grid position clashes with existing routes. The routines pass data through the shared
' arrays declared here rather than through parameters, so the arrays must be dimensioned before
' they are filled. Every error path follows the same pattern: call
' P98_FehlerBehandlungGrundstellen, set the Fehl_* fields, then call P99_FehlerBehandlung.
Imports System.IO

Partial Public Class PlanEx_Main

    ''' <summary>
    ''' Set to True by the signal routines whenever they report a missing signal file; nothing here
    ''' resets it.
    ''' </summary>
    Public Shared KzFehler As Boolean
    ''' <summary>
    ''' Indexed by route row z; P83 sets a row to True when the edited position lies on that route.
    ''' </summary>
    Public Shared DiPlaLoeschZeilen() As Boolean
    Public Shared StaZi_GleisRicht() As Char
    Public Shared StaZi_Signal() As String
    Public Shared StaZi_SigKzFunc() As Boolean
    ''' <summary>
    ''' Indexed by station track row y and function number 0..10; P80 clears each row and preloads
    ''' slot 1 with code 2 "Halt" before reading the signal file.
    ''' </summary>
    Public Shared StaZi_SigFunCode(,) As Byte
    Public Shared StaZi_SigFunName(,) As String
    Public Shared StaZi_GBS_Ausschluss() As Boolean
    Public Shared StaZi_GBS_Start(), StaZi_GBS_Ziel(), StaZi_GBS_Signal(), StaZi_GBS_RiUm() As Short
    Public Shared StaZi_GBS_SchaGleisStart(), StaZi_GBS_ZielAuswWeiGl(), StaZi_GBS_ZielAuswWeiNr() As Short
    Public Shared StaZi_KontaktAdrAnmeld(), StaZi_KontaktAdrAbmeld() As Short
    Public Shared StaZi_KontRichtAnmeld(), StaZi_KontRichtAbmeld() As Byte
    Public Shared StaZi_StopSignalNr() As Short
    ''' <summary>
    ''' Lat_Ind is the last used index and Lat_Dim the current upper bound of the Lat_ arrays; P75
    ''' keeps Lat_Ind &lt;= Lat_Dim.
    ''' </summary>
    Public Shared Lat_Ind As Short
    Public Shared Lat_Dim As Short
    ''' <summary>
    ''' Indexed (sy, sx, Nr): sy is the two-digit row and sx the one-digit column from the parameter
    ''' files, and Nr is the file's one-based track number minus one.
    ''' </summary>
    Public Shared SBlock_LfdGlNr(,,) As Byte
    Public Shared SBlock_Adresse(,,) As Single

    Public Shared SBlock_Laenge(,,) As Single
    Public Shared SBlock_GleisTyp(,,) As Byte
    Public Shared SBlock_KzHoehe(,,) As Byte
    Public Shared SBlock_KzWinkel(,,) As Byte
    Public Shared SBlock_Kruemmung(,,) As Byte
    Public Shared SBlock_Ext_Anf(,,) As Byte
    Public Shared SBlock_Ext_End(,,) As Byte
    Public Shared SBlock_Int_Anf(,,) As Byte
    Public Shared SBlock_Int_End(,,) As Byte
    Public Shared SBlock_Int_Abz(,,) As Byte
    Public Shared SBlock_Int_Koa(,,) As Byte
    Public Shared SBlock_Fol_Anf(,,) As Byte
    Public Shared SBlock_Fol_End(,,) As Byte
    Public Shared SBlock_Fol_Abz(,,) As Byte
    Public Shared SBlock_Fol_Koa(,,) As Byte
    ''' <summary>
    ''' Six rows, each holding a 2x2 matrix flattened into columns 0..3; P77 fills it.
    ''' </summary>
    Public Shared BlockTab_AbzwWinkel(,) As Double
    ''' <summary>
    ''' Index 0 means straight, 1 a negative curvature and 2 a positive curvature; P78 fills it.
    ''' </summary>
    Public Shared BlockTab_Kruemmung() As Double
    Public Shared BlockTab_HoehenDiff() As Double                 'Höhenunterschied je KzHoehe (0-4) in cm
    Public Shared GBlock_LfdGlNr(,,), GBlock_GleisTyp(,,), GBlock_KzHoehe(,,), GBlock_KzWinkel(,,), GBlock_Kruemmung(,,) As Byte
    Public Shared GBlock_Ext_Anf(,,), GBlock_Ext_End(,,) As Byte
    Public Shared GBlock_Int_Anf(,,), GBlock_Int_End(,,), GBlock_Int_Abz(,,), GBlock_Int_Koa(,,) As Byte
    Public Shared GBlock_Fol_Anf(,,), GBlock_Fol_End(,,), GBlock_Fol_Abz(,,), GBlock_Fol_Koa(,,) As Byte
    Public Shared GBlock_Adresse(,,), GBlock_Laenge(,,) As Single
    Public Shared GlNrTab(,,), GlNrTab_SK(,,) As Byte
    Public Shared ParmWinkel As Byte
    Public Shared GleisTeil_Ind, GleisTeil_Dim As Short           'Gleisteile (Blöcke) der Anlage
    Public Shared GleisTeilX_Low(), GleisTeilX_High(), GleisTeilY_Low(), GleisTeilY_High() As Byte


    ''' <summary>
    ''' Grows the arrays only when the index passes the bound. Example: Lat_Ind = 9 and Lat_Dim = 9
    ''' give Lat_Ind = 10, so Lat_Dim becomes 19 and both arrays are redimensioned with their
    ''' contents kept.
    ''' </summary>
    Public Shared Sub P75_Naechster_Lat_Index()
        Lat_Ind = Lat_Ind + 1
        If Lat_Ind <= Lat_Dim Then Exit Sub
        Lat_Dim = Lat_Dim + 10
        ReDim Preserve Lat_GleisNr(Lat_Dim), Lat_Parm(Lat_Dim)
    End Sub

    Public Shared Sub P76_BlockParameterLesen()
        Dim BlockParm_lesen As StreamReader, zw_BlockParm_LesenZeile, BlockParm_Datei As String
        Dim BlockParm_x_Art As String
        Dim zw_sy_Kr As Single
        Dim BParm_Nr, BParm_sy, BParm_sx As Byte
        BlockParm_x_Art = "_W _20"
        ' Overwrites the blank third character, so "_W _20" becomes "_WS_20" and the file read is
        ' Blockparm_WS_20.txt.
        Mid(BlockParm_x_Art, 3, 1) = "S"
        '    Blockparameter lesen, enthält: 
        '  - die Koordinaten (X-Y) der Blockabschnitte
        '  - die Zuordnung der Standard-Gleisnummern
        '  - die Standard-Parameterwerte  
        BlockParm_Datei = Pfad_PlanEx & "Einstellungen\Blockparm" & BlockParm_x_Art & ".txt"
        ' There is only a Finally block, so if the file is missing or a line fails to convert, the
        ' exception reaches the caller after the reader is closed.
        BlockParm_lesen = File.OpenText(BlockParm_Datei)
        Try
        Do While BlockParm_lesen.Peek > -1
            zw_BlockParm_LesenZeile = BlockParm_lesen.ReadLine
            ' Lines starting with "-" are skipped, so they can serve as separators or remarks in
            ' the file.
            If Mid(zw_BlockParm_LesenZeile, 1, 1) = "-" Then Continue Do
            Dim sy, sx, Nr As Byte
            ' The format uses fixed columns: sy in columns 1-2, sx in column 4 and the track
            ' number in column 6. The track digit must be 1-9, because 0 minus 1 does not fit a
            ' Byte. Example: "05 3 2" gives sy = 5, sx = 3, Nr = 1.
            sy = CByte(Mid(zw_BlockParm_LesenZeile, 1, 2))
            sx = CByte(Mid(zw_BlockParm_LesenZeile, 4, 1))
            Nr = CByte(Mid(zw_BlockParm_LesenZeile, 6, 1)) - 1
            ' Columns 8-16 hold the address and 18-26 the length, each nine characters wide.
            ' Convert.ToSingle parses them with the current culture's decimal separator.
            zw_sy_Kr = Convert.ToSingle(Mid(zw_BlockParm_LesenZeile, 8, 9))
            SBlock_Adresse(sy, sx, Nr) = zw_sy_Kr
            zw_sy_Kr = Convert.ToSingle(Mid(zw_BlockParm_LesenZeile, 18, 9))
            SBlock_Laenge(sy, sx, Nr) = zw_sy_Kr
        Loop
        Finally
            BlockParm_lesen.Close()
        End Try
        '    Blockparameter lesen, enthält: 
        '  - die Standard-Gleisverbindungstypen 
        '  - die Gleiskrümmungen
        '  - die Kennzeichnung der Anfangs- und Endwinkel
        BlockParm_Datei = Pfad_PlanEx & "Einstellungen\Blockparm_STEU_20.txt"
        ' The second file has its own layout: sy in columns 1-2, sx in column 5 and the track
        ' number in column 10. It fills the same (sy, sx, Nr) cells as the first file.
        BlockParm_lesen = File.OpenText(BlockParm_Datei)
        Try
        Do While BlockParm_lesen.Peek > -1
            zw_BlockParm_LesenZeile = BlockParm_lesen.ReadLine
            If Mid(zw_BlockParm_LesenZeile, 1, 1) = "-" Then Continue Do
            Dim sy, sx, Nr As Byte
            sy = CByte(Mid(zw_BlockParm_LesenZeile, 1, 2))
            sx = CByte(Mid(zw_BlockParm_LesenZeile, 5, 1))
            Nr = CByte(Mid(zw_BlockParm_LesenZeile, 10, 1)) - 1      '     zugeordnete Gleisnummer
            ' Stores the one-based number while indexing with the zero-based one, so
            ' SBlock_LfdGlNr(sy, sx, Nr) always equals Nr + 1.
            SBlock_LfdGlNr(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 10, 1))
            ' Each remaining attribute is a single digit at a fixed column, roughly four or five
            ' columns apart.
            SBlock_GleisTyp(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 15, 1))
            SBlock_KzHoehe(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 19, 1))
            SBlock_KzWinkel(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 23, 1))
            SBlock_Kruemmung(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 27, 1))
            SBlock_Ext_Anf(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 32, 1))
            SBlock_Ext_End(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 36, 1))
            SBlock_Int_Anf(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 41, 1))
            SBlock_Int_End(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 45, 1))
            SBlock_Int_Abz(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 49, 1))
            SBlock_Int_Koa(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 53, 1))
            SBlock_Fol_Anf(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 58, 1))
            SBlock_Fol_End(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 62, 1))
            SBlock_Fol_Abz(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 66, 1))
            SBlock_Fol_Koa(sy, sx, Nr) = CByte(Mid(zw_BlockParm_LesenZeile, 70, 1))
        Loop
        Finally
            BlockParm_lesen.Close()
        End Try

    End Sub

    Public Shared Sub P77_AbzweigWinkelEinstellungen()
        ' Converts GlAnl_Winkel from degrees to radians. Example: 30 degrees gives cos ≈ 0.866 and
        ' sin = 0.5, so row 2 becomes (0.866, 0.5, -0.5, 0.866).
        Winkel_BogenMass = (GlAnl_Winkel * Math.PI) / 180
        Winkel_Cos = Math.Cos(Winkel_BogenMass)
        Winkel_Sin = Math.Sin(Winkel_BogenMass)
        ' Row 0 is the identity and row 1 its negation. Row 3 is row 2 with the sign of sin
        ' flipped, row 4 is row 3 negated and row 5 is row 2 negated.
        BlockTab_AbzwWinkel(0, 0) = 1 : BlockTab_AbzwWinkel(0, 1) = 0 : BlockTab_AbzwWinkel(0, 2) = 0 : BlockTab_AbzwWinkel(0, 3) = 1
        BlockTab_AbzwWinkel(1, 0) = -1 : BlockTab_AbzwWinkel(1, 1) = 0 : BlockTab_AbzwWinkel(1, 2) = 0 : BlockTab_AbzwWinkel(1, 3) = -1
        BlockTab_AbzwWinkel(2, 0) = Winkel_Cos : BlockTab_AbzwWinkel(2, 1) = Winkel_Sin : BlockTab_AbzwWinkel(2, 2) = Winkel_Sin * (-1) : BlockTab_AbzwWinkel(2, 3) = Winkel_Cos
        BlockTab_AbzwWinkel(3, 0) = Winkel_Cos : BlockTab_AbzwWinkel(3, 1) = Winkel_Sin * (-1) : BlockTab_AbzwWinkel(3, 2) = Winkel_Sin : BlockTab_AbzwWinkel(3, 3) = Winkel_Cos
        BlockTab_AbzwWinkel(4, 0) = Winkel_Cos * (-1) : BlockTab_AbzwWinkel(4, 1) = Winkel_Sin * (-1) : BlockTab_AbzwWinkel(4, 2) = Winkel_Sin : BlockTab_AbzwWinkel(4, 3) = Winkel_Cos * (-1)
        BlockTab_AbzwWinkel(5, 0) = Winkel_Cos * (-1) : BlockTab_AbzwWinkel(5, 1) = Winkel_Sin : BlockTab_AbzwWinkel(5, 2) = Winkel_Sin * (-1) : BlockTab_AbzwWinkel(5, 3) = Winkel_Cos * (-1)
    End Sub

    Public Shared Sub P78_KruemmungsWinkelEinstellungen()
        BlockTab_Kruemmung(0) = 0
        ' Curvature is the reciprocal of the radius times 100. Example: GlAnl_Radius = 2 gives
        ' 1/200 = 0.005, which is stored negated in index 1 and positive in index 2. A radius of 0
        ' yields Infinity rather than an exception, because this is Double division.
        BlockTab_Kruemmung(1) = 1 / (GlAnl_Radius * 100) * (-1)
        BlockTab_Kruemmung(2) = 1 / (GlAnl_Radius * 100)
    End Sub

    Public Shared Sub P79_DimDiAnpassenFilter()
        Dim DiPla_DimFilterOld As Byte
        Dim x, y As Byte
        DiPla_DimFilterOld = DiPla_DimFilter
        ' ReDim Preserve can change only the last dimension, so the first dimension stays at 100
        ' and only the filter columns grow by 10.
        DiPla_DimFilter = DiPla_DimFilter + 10
        ReDim Preserve DiPla_Filter(100, DiPla_DimFilter)
        For y = 0 To 100
            ' New columns get eight spaces only in rows before the first route whose start track
            ' is 255; later rows keep Nothing in the new columns. Example: DiPla_DimFilter 20
            ' becomes 30, and columns 21..30 are filled.
            If DiPla_StartGleis(y) = 255 Then Exit For                  '  neue Fahrstraße
            For x = DiPla_DimFilterOld + 1 To DiPla_DimFilter
                DiPla_Filter(y, x) = "        "
            Next
        Next
    End Sub

    Public Shared Sub P80_SignalDetailsErmitteln()
        ' Signal-Details ermitteln in Abhängigkeit vom 
        Dim Signal_lesen_Zeile, zw_parm As String
        Dim SigDatei_or_Default As StreamReader, SigDatei As String, KzMarker, KzSignalBetrifft_KoE As Boolean
        Dim y As Byte
        KzMarker = False                    'Marker-flag für Fehlermeldung, wenn das Signal fehlt
        ' Rows run until the first StaZi_Gleis_X value of 255, with at most 52 rows.
        For y = 0 To 51
            If StaZi_Gleis_X(y) = 255 Then Exit For
            For SFn_Index As Byte = 0 To 10                     'löschen und neu besetzen
                StaZi_SigFunCode(y, SFn_Index) = 0
                StaZi_SigFunName(y, SFn_Index) = Nothing
            Next
            StaZi_SigFunCode(y, 1) = 2
            StaZi_SigFunName(y, 1) = "Halt"
            ' Records whether the substitute signal has already been tried for this row; it is
            ' reset for every track.
            KzSignalBetrifft_KoE = False
SigDateiLesen:
            ' The ini file name is the signal name stored for this row, looked up under the EEP
            ' signal directory.
            SigDatei = Pfad_EEP & "Signale\Signale\" & StaZi_Signal(y) & ".ini"
            '      Datei mit allen Zusatzfunktionen einlesen
            If File.Exists(SigDatei) Then
                SigDatei_or_Default = File.OpenText(SigDatei)
                Try
                StaZi_SigKzFunc(y) = False
                Do While SigDatei_or_Default.Peek > -1
                    Signal_lesen_Zeile = SigDatei_or_Default.ReadLine
                    ' Once a line starting with "[Func]" appears, every later line is treated as a
                    ' function entry.
                    If Mid(Signal_lesen_Zeile, 1, 6) = "[Func]" Then StaZi_SigKzFunc(y) = True
                    If StaZi_SigKzFunc(y) = True Then
                        ' Entries are compared after normalization, so spacing, quotes and letter
                        ' case in the ini do not matter.
                        P81_SignalParameterSeparieren(Signal_lesen_Zeile, zw_parm)
                        ' Characters 7-18 of the normalized key must be "FN_NAME_GER=", and
                        ' characters 4-5 give the function number, which must be 0..10 to fit the
                        ' array.
                        If Mid(zw_parm, 7, 12) = "FN_NAME_GER=" Then
                            Dim signr, pz, pe, parz As Byte
                            signr = CByte(Mid(zw_parm, 4, 2))
                            StaZi_SigFunCode(y, signr) = signr
                            pz = 1
                            ' Lines longer than 255 characters would not fit the Byte counters
                            ' used here.
                            pe = CByte(Len(Signal_lesen_Zeile))
                            ' An "=" is certain to exist because the normalized text contained
                            ' one. Moving parz past it before Exit For leaves parz on the first
                            ' character of the value.
                            For parz = CInt(pz) To pe
                                If Mid$(Signal_lesen_Zeile, parz, 1) = "=" Then
                                    parz = parz + 1
                                    Exit For
                                End If
                            Next
                            zw_parm = Nothing
                            For pf As Byte = parz To CByte(Len(Signal_lesen_Zeile))
                                ' Double quotes are dropped and the name is reassigned on each
                                ' pass, so the last pass holds the full value. Example: =
                                ' "Rangierfahrt" becomes " Rangierfahrt", and LTrim makes it
                                ' "Rangierfahrt".
                                If Asc(Mid$(Signal_lesen_Zeile, pf, 1)) <> 34 Then zw_parm = zw_parm & Mid$(Signal_lesen_Zeile, pf, 1)
                                StaZi_SigFunName(y, signr) = LTrim(zw_parm)
                            Next
                        End If
                    Else
                        ' Runs for each line before the [Func] section, so a file with any leading
                        ' line switches slot 1 to code 1 "Fahrt" unless a later FN_NAME_GER entry
                        ' for function 1 overwrites it.
                        StaZi_SigFunCode(y, 1) = 1
                        StaZi_SigFunName(y, 1) = "Fahrt"
                    End If
                Loop
                Finally
                    SigDatei_or_Default.Close()
                End Try
            Else
                ' KzMarker limits this report to one per call, even if several signals are
                ' missing.
                If KzMarker = False Then                                            '     Fehlermeldung was Signal Existiert nicht
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "H"
                    Fehl_Code = "H-C01-P8000"
                    Fehl_Inserts(0) = StaZi_Signal(y)
                    Fehl_Inserts(1) = SigNameV_KoA
                    Fehl_Detail = True
                    P99_FehlerBehandlung()
                    KzFehler = True
                    KzMarker = True
                End If
                ' The substitute name is written back into StaZi_Signal(y), so later readers see
                ' it, and the file is then read again under that name.
                StaZi_Signal(y) = SigNameV_KoA
                ' If the substitute file is also missing, control jumps to fehler1. This leaves
                ' the loop, so later track rows are not processed.
                If KzSignalBetrifft_KoE = True Then GoTo fehler1
                KzSignalBetrifft_KoE = True
                GoTo SigDateiLesen
            End If
        Next
        Exit Sub
' Reached only when the substitute file is missing too, so Fehl_Inserts(0) holds the substitute
' name.
fehler1:
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "H"
        Fehl_Code = "H-C01-P8001"
        Fehl_Inserts(0) = StaZi_Signal(y)
        Fehl_Detail = True
        P99_FehlerBehandlung()
        KzFehler = True
    End Sub

    Public Shared Sub P80A_SignalDetailBockSignal()
        ' Signal-Details ermitteln in Abhängigkeit vom 
        Dim Signal_lesen_Zeile As String, SigDatei As String
        Dim SigDatei_or_Default As StreamReader
        ' Stays False when the file is missing or has no line starting with "[Func]".
        SigFuncBock = False                                            '     KoE Signal
        SigDatei = Pfad_EEP & "Signale\Signale\" & SigName_KoE & ".ini"
        '      Datei mit allen Zusatzfunktionen einlesen
        If File.Exists(SigDatei) Then GoTo SigDateiLesen
        ' When the file is missing, the error is reported and SigName_KoE is replaced by
        ' SigNameV_KoE, but the substitute file is not read.
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "H"
        Fehl_Code = "H-C01-P80A0"
        Fehl_Inserts(0) = SigName_KoE
        Fehl_Inserts(1) = SigNameV_KoE
        Fehl_Detail = True
        P99_FehlerBehandlung()
        KzFehler = True
        SigName_KoE = SigNameV_KoE
        Exit Sub
SigDateiLesen:
        SigDatei_or_Default = File.OpenText(SigDatei)
        Try
        Do While SigDatei_or_Default.Peek > -1
            Signal_lesen_Zeile = SigDatei_or_Default.ReadLine
            If Mid(Signal_lesen_Zeile, 1, 6) = "[Func]" Then SigFuncBock = True
        Loop
        Finally
            SigDatei_or_Default.Close()
        End Try
    End Sub

    '____________________________________________________________________________________________
    Public Shared Sub P81_SignalParameterSeparieren(ByVal zw_parmZeile As String, ByRef zw_parm As String)
        ' Trims the line, removes every space and double quote, and upper-cases the rest. Example:
        ' '  Fn_Name_Ger = "Halt" ' becomes "FN_NAME_GER=HALT". The Byte counter limits lines to
        ' 255 characters.
        Dim i As Byte
        zw_parmZeile = RTrim(zw_parmZeile)
        zw_parmZeile = LTrim(zw_parmZeile)
        zw_parm = Nothing
        For i = 1 To CByte(Len(zw_parmZeile))
            If Mid$(zw_parmZeile, i, 1) <> " " And Asc(Mid$(zw_parmZeile, i, 1)) <> 34 Then zw_parm = zw_parm & UCase(Mid$(zw_parmZeile, i, 1))
        Next
    End Sub

    Public Shared Sub P82_AllgemeineWeichenstrassenErmittlung()
        Dim g2 As Byte
        ' Pairs each track whose direction is "W" with every other "W" track among the filled
        ' rows; both scans stop at the first 255 marker.
        For g1 As Byte = 0 To 51                                    '     Gleisparameter verfügbar
            If StaZi_Gleis_X(g1) = 255 Then Exit For                '     keine Gleisparameter verfügbar
            If CStr(StaZi_GleisRicht(g1)) = "W" Then
                For g2 = 0 To 51                                    '     Gleisparameter verfügbar
                    If StaZi_Gleis_X(g2) = 255 Then Exit For        '     keine Gleisparameter verfügbar
                    If g1 <> g2 And CStr(StaZi_GleisRicht(g2)) = "W" Then
                    End If
                Next
            End If
        Next
    End Sub

    Public Shared Sub P83_DienstplanKonfliktePruefen()
        Dim KonflikBeschreib, KonflikStartGleis, KonflikZielGleise As String
        Dim z, w, x, y As Byte
        Dim bu As Char
        Dim KzAnschluss As Boolean
        '___________________________________________________________________________________________
        '     Normales Gleis oder Bahnsteiggleis
        If (GlAnl_GleisSymbol(Posx, Posy) = 0) Then
            If GlAnl_GleisSymbol(Posx + 1, Posy) = 255 Or GlAnl_GleisSymbol(Posx - 1, Posy) = 255 Then  'Anschluß an anderes Gleis
                P85_EinfuegungPruefen(KzAnschluss)
                If KzAnschluss = True Then GoTo fehler
            End If
        End If
        '___________________________________________________________________________________________
        '     Weichensymbol
        If GlAnl_GleisSymbol(Posx, Posy) = 2 Then
            ' Orientation 0 or 3 tests one diagonal pair of neighbours and any other orientation
            ' tests the opposite diagonal, matching the direction the switch branches.
            If (GlAnl_Ausrichtung(Posx, Posy) = 0 Or GlAnl_Ausrichtung(Posx, Posy) = 3) Then
                If GlAnl_GleisSymbol(Posx + 1, (Posy - 1)) = 255 Or GlAnl_GleisSymbol(Posx - 1, (Posy + 1)) = 255 Then  'Anschluß an anderes Gleis
                    P85_EinfuegungPruefen(KzAnschluss)
                    If KzAnschluss = True Then GoTo fehler
                End If
            Else
                If GlAnl_GleisSymbol(Posx + 1, Posy + 1) = 255 Or GlAnl_GleisSymbol(Posx - 1, Posy - 1) = 255 Then  'Anschluß an anderes Gleis
                    P85_EinfuegungPruefen(KzAnschluss)
                    If KzAnschluss = True Then GoTo fehler
                End If
            End If
        End If
        '___________________________________________________________________________________________
        '     Löschen oder zumindest ändern des Gleissymbols an dieser Stelle erforderlich ?  
        If (Symbol_Alt = 3) And (GlAnl_GleisSymbol(Posx, Posy) <> 3) Then GoTo fehler
        If (Symbol_Alt <> 3) And (GlAnl_GleisSymbol(Posx, Posy) = 3) Then GoTo fehler                 '     kein neuezeichnun Gleis da ungültig 
        If (Symbol_Alt = 12) And (GlAnl_GleisSymbol(Posx, Posy) <> 12) Then GoTo fehler
        If (Symbol_Alt <> 12) And (GlAnl_GleisSymbol(Posx, Posy) = 12) Then GoTo fehler
        '___________________________________________________________________________________________
        '     Löschen oder zumindest ändern  der Signalparameter an dieser Stelle erforderlich ?  
        '        Führt ein anderer Weg über diese Stelle ?
        If (GlAnl_GleisSymbol(Posx, Posy) = 12) Then                    ' aber Weichensymbol
            If Ausrichtung_Alt <> GlAnl_Ausrichtung(Posx, Posy) Then GoTo fehler
        End If
        '_______________________________________________________________________________________
        '         zwischen den Start-Nr und den Zielnummern  
        For z = 0 To DiPla_Index - 1
            If StaZi_Gleis_X(DiPla_StartGleis(z)) = Posx And StaZi_Gleis_Y(DiPla_StartGleis(z)) = Posy Then 'direkt an den Signalen
                GoTo fehler2
            End If
            For x = 0 To 7
                If DiPla_ZielGleise(z, x) = 255 Then Exit For '       Zielgleise
                If StaZi_Gleis_X(DiPla_ZielGleise(z, x)) = Posx And StaZi_Gleis_Y(DiPla_ZielGleise(z, x)) = Posy Then 'direkt an den Signalen
                    GoTo fehler2
                End If
                For w = 0 To DiPla_DimWeg
                    If DiPla_Weg_X(z, x, w) = Posx And DiPla_Weg_Y(z, x, w) = Posy Then 'an einer dazwischen liegenden Stelle
                        GoTo fehler2
                    End If
                Next
            Next
        Next
        Exit Sub
fehler2:
        P94_BuchstabenKennungErmitteln(DiPla_StartGleis(z), bu)
        KonflikStartGleis = bu
        P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(z, 0), bu)
        KonflikZielGleise = bu
        ' With DiPla_ZielGleisPlus set, the targets are written as "A+B" from the first two
        ' targets; otherwise they are written as a comma list. Example: start C with targets D and
        ' E gives "D,E".
        If DiPla_ZielGleisPlus(z) Then
            KonflikBeschreib = KonflikZielGleise & "+"
            P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(z, 1), bu)
            KonflikBeschreib = KonflikBeschreib & bu
            KonflikZielGleise = KonflikBeschreib
        Else
            For x = 1 To 7
                If DiPla_ZielGleise(z, x) = 255 Then Exit For
                P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(z, x), bu)
                KonflikZielGleise = KonflikZielGleise & "," & bu
            Next
        End If
        ' Fehler: Führung von Start Nr XX über X-Y eingleisige Strecke nicht möglich weil diese schon erfolgt ist
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "M"
        Fehl_Code = "M-C01-P8301"
        Fehl_Detail = True
        ' Route numbers are shown one-based, so row z = 2 is reported as "3".
        Fehl_Inserts(0) = (z + 1).ToString
        Fehl_Inserts(1) = KonflikStartGleis
        Fehl_Inserts(2) = KonflikZielGleise
        P99_FehlerBehandlung()
        DiPlaLoeschZeilen(z) = True
        Exit Sub
fehler:
        ' KzDiPlaLoeschen is set after the first warning and is not reset here, so later calls
        ' return silently at this point.
        If KzDiPlaLoeschen = True Then Exit Sub
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "W"
        Fehl_Code = "W-C01-P8302"
        Fehl_Detail = True
        P99_FehlerBehandlung()

        KzDiPlaLoeschen = True
    End Sub

End Class
