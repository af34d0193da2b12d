' Loads program settings and overview-symbol tables from fixed text files in the Einstellungen
' folder into shared fields, and counts the tracks on the current layout grid. P44 reads
' Parameter_20.txt line by line, passes each line to P45 to split it into name and value, and
' assigns the value to the matching shared field; afterwards it may copy a frame definition file
' into the Pfad_EEP tree. P47 reads GBS_Parm.txt, a fixed-column file, into twenty-three parallel
' two-dimensional arrays indexed by the row and column codes at the start of each line. P46 sums
' per-cell track counts over the grid using lookup tables filled elsewhere. Pfad_PlanEx must end
' with a path separator, since file names are appended to it directly, and a fixed default folder
' is used when it is empty.
Partial Public Class PlanEx_Main

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Programmteil       : P44_ParameterLesen
    'Funktion           : Lesen der allgemeinen Einstellungsparameter (Einstellungen\Parameter_*.txt)
    '                     
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Parameterübergabe  : -
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Sub P44_ParameterLesen(ByRef KzFehler As Boolean, ByRef MyForm As Form3_Main)
        Dim Parameter As String
        Dim ParmInhalt As String
        Dim SDirectory As String
        '.........................................................................................
SR:
        ' Only reset here; nothing below sets it to True, so a missing file or an unconvertible
        ' number surfaces as an exception from OpenText or the conversions instead.
        KzFehler = False

        'Beschreibungsdatei ..\PlanEx\Einstellungen\Parameter_**.txt zum Lesen öffnen
        If Pfad_PlanEx = Nothing Or Pfad_PlanEx = "" Then
            SDirectory = "C:\Programme\PlanEx\Einstellungen\Parameter_20.txt"
        Else
            SDirectory = Pfad_PlanEx & "Einstellungen\Parameter_20.txt"
        End If


        ' Cleared before reading so that a file without a PathReader line, or with the one skipped
        ' reader path, leaves Pfad_PDF empty rather than keeping a value from an earlier call.
        Pfad_PDF = ""

        ' The signal names are reset for the same reason, so after a reload only names present in
        ' this file are set.
        SigNameV_E = Nothing
        SigNameV_A = Nothing
        SigNameV_KoE = Nothing
        SigNameV_KoA = Nothing
        SigNameV_Unsi = Nothing

        Dim ObjReader As IO.StreamReader
        ObjReader = IO.File.OpenText(SDirectory)
        Try
        ' Peek returns -1 at end of stream. Lines whose name matches no Case, including blank
        ' lines, which P45 turns into an empty name, are ignored.
        While ObjReader.Peek() > -1
            Dim MyString As String
            MyString = ObjReader.ReadLine()

            ' Both outputs are overwritten on every call. Values keep any leading blank, so
            ' "Oberleitg = J" arrives as " J" and does not match "J" below.
            P45_ParmSeparieren(MyString, Parameter, ParmInhalt)

            Select Case Parameter
                Case "PathPlanEx"
                    ' Applies only when Pfad_PlanEx was empty on entry; SDirectory is already
                    ' built, so the file being read does not change, but the GBS copy after the
                    ' loop uses the new folder.
                    If Pfad_PlanEx = Nothing Or Pfad_PlanEx = "" Then
                        Pfad_PlanEx = ParmInhalt
                    End If
                Case "PathEEP"
                    ' Recognised but ignored, so Pfad_EEP keeps whatever value it held before this
                    ' call.
                    Exit Select
                Case "PathReader"
                    ' A reader path equal to this one literal is not taken over, leaving Pfad_PDF
                    ' empty from the reset above.
                    If Not (ParmInhalt = "C:\Programme\Adobe\Reader 8.0\Reader\AcroRd32.exe") Then
                        Pfad_PDF = ParmInhalt
                    End If
                Case "PathDarkTr"
                    Pfad_DarkTr = ParmInhalt
                Case "PathShop"
                    Pfad_Shop = ParmInhalt
                Case "PathFM"
                    Pfad_FM = ParmInhalt
                Case "PlanColor"
                    ' CByte and the CShort conversions below throw if the value is not numeric or
                    ' is outside the target range; the read then ends, and Finally still closes
                    ' the file.
                    GrundFarbeNr = CByte(ParmInhalt)
                Case "EigColor"
                    EigColor = ParmInhalt
                Case "KonstRast"
                    ' Yes/no flags compare against "J" exactly: any other text, including "j" or "
                    ' J", gives False.
                    If ParmInhalt = "J" Then
                        KonstRaster = True
                    Else
                        KonstRaster = False
                    End If
                Case "ZoomStufe"
                    ZoomStufe = CByte(ParmInhalt)
                Case "BSAufl"
                    BSAufl = CChar(ParmInhalt)
                Case "TempGlId"
                    TempGleisId = ParmInhalt
                Case "TempStrId"
                    TempStrGlId = ParmInhalt
                Case "SteuStrId"
                    SteuStrId = ParmInhalt
                Case "WendeStrId"
                    WendeStrId = ParmInhalt
                Case "TemWeStrId"
                    TempWendeStrId = ParmInhalt
                Case "SigNameE"
                    SigNameV_E = ParmInhalt
                Case "SigNameA"
                    SigNameV_A = ParmInhalt
                Case "SigNameKoE"
                    SigNameV_KoE = ParmInhalt
                Case "SigNameKoA"
                    SigNameV_KoA = ParmInhalt
                Case "SigNameUns"
                    SigNameV_Unsi = ParmInhalt
                Case "WendeVerz"
                    ' Each delay is stored twice, as the Vor_ default and as the currently
                    ' selected value, so both start equal after loading.
                    Vor_WendeVerz = CShort(ParmInhalt)
                    WendeVerzAuswahl = CShort(ParmInhalt)
                Case "AnmeldVerz"
                    Vor_AnmeldeVerz = CShort(ParmInhalt)
                    AnmeldeVerzAuswahl = CShort(ParmInhalt)
                Case "SignalVerz"
                    Vor_SignalFreigVerz = CShort(ParmInhalt)
                    SignalFreigVerz = CShort(ParmInhalt)
                Case "GlStilId"
                    Vor_GleisId = CShort(ParmInhalt)
                Case "GlHoehe"
                    Vor_GlHoehe = CShort(ParmInhalt)
                Case "Winkel"
                    ' Convert.ToSingle parses with the current culture, so the decimal separator
                    ' in the file must match the system settings.
                    Vor_Winkel = Convert.ToSingle(ParmInhalt)
                Case "Abstand"
                    Vor_Abstand = Convert.ToSingle(ParmInhalt)
                Case "Radius"
                    Vor_Radius = Convert.ToSingle(ParmInhalt)
                Case "LgBahnst"
                    Vor_LgBahnst = CShort(ParmInhalt)
                Case "MaxLaenge"
                    Vor_MaxLaenge = CShort(ParmInhalt)
                Case "MaxBreite"
                    Vor_MaxBreite = CShort(ParmInhalt)
                Case "BauAusPrae"
                    Vor_Bauausprae = CByte(ParmInhalt)
                Case "Oberleitg"
                    If ParmInhalt = "J" Then
                        Vor_Oberleitg = True
                    Else
                        Vor_Oberleitg = False
                    End If
                Case "GBS"
                    Exit Select
                Case "GBSIdNr"
                    GBS_GleisID = CShort(ParmInhalt)
                Case "GBSHoehe"
                    GBS_Hoehe = CShort(ParmInhalt)
                Case "GBSSynch"
                    GBS_SynchronZeit = CByte(ParmInhalt)
                Case "GBSDiPlaAn"
                    ' Unlike the J flags this goes through CBool, so the value must read True,
                    ' False or a number; "J" would throw.
                    GBS_DiePlaAnalogie = CBool(ParmInhalt)
                Case "PaWeSchalt"
                    If ParmInhalt = "J" Then
                        KzPassWeichenSchalten = True
                    Else
                        KzPassWeichenSchalten = False
                    End If
                Case "KeineStMkm"
                    If ParmInhalt = "J" Then
                        ' Inverted: "J" for KeineStMkm switches KzStandardMerkmale off, and any
                        ' other value switches it on.
                        KzStandardMerkmale = False
                    Else
                        KzStandardMerkmale = True
                    End If
                Case "PlxOrdner"
                    If ParmInhalt = "J" Then
                        KzPlanExOrdner = True
                    Else
                        KzPlanExOrdner = False
                    End If
                Case "SigStoppA"
                    If ParmInhalt = "J" Then
                        KzSignalStopp = True
                    Else
                        KzSignalStopp = False
                    End If
                Case "LateVerst"
                    If ParmInhalt = "J" Then
                        KzLaternenVerstecken = True
                    Else
                        KzLaternenVerstecken = False
                    End If
                Case "BS1DKWLat"
                    If ParmInhalt = "J" Then
                        BS1_DKW_Laterne = True
                    Else
                        BS1_DKW_Laterne = False
                    End If
            End Select
        End While
        Finally
            ' In Finally so the file handle is released even when a conversion throws mid-file.
            ObjReader.Close()
        End Try

        ' The copy is skipped whenever sTest is True.
        If sTest = True Then
        Else
            If GBS_Verfuegbar Then
                If IO.File.Exists(Pfad_PlanEx & "Einstellungen\PlanExGBS_Rahmen.def") Then
                    ' The third argument True overwrites an existing target file; the target is
                    ' built from Pfad_EEP, which this method does not assign.
                    My.Computer.FileSystem.CopyFile(Pfad_PlanEx & "Einstellungen\PlanExGBS_Rahmen.def", Pfad_EEP & "Gleisstile\Gleise\PlanExGBS_Rahmen.def", True)
                End If
            End If
        End If

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Programmteil       : 45_ParmSeparieren
    'Funktion           : Separieren von Parametername und Parameterinhalt
    '                     
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Parameterübergabe  : - Parmsatz        Parametersatz, bestehend aus Parameter und Inhalt
    '                     - Parameter       Parametername
    '                     - ParmInhalt      Inhalt des Parameters
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Sub P45_ParmSeparieren(ByRef Parmsatz As String, ByRef Parameter As String, ByRef ParmInhalt As String)
        ' Splits one settings line of the form name=value. The name is everything before the first
        ' "=" or the first double blank; the value runs from after the "=" to the next double
        ' blank or line end, so text after two blanks acts as a trailing remark.
        Dim I, K, Z As Int16
        Dim KzEndeParameter As Int16
        Dim Dummy As String
        '........................................................................
        Dummy = "                    "
        Z = 1
        ' The loop ends at Len-1, so the last character is never part of the name. Copying starts
        ' at position 1 without skipping, so Z ends equal to the index where scanning stopped.
        For I = 1 To CShort(Len(Parmsatz) - 1)
            If Mid(Parmsatz, I, 1) = "=" Or Mid(Parmsatz, I, 2) = "  " Then
                Exit For
            Else
                Mid(Dummy, Z, 1) = Mid(Parmsatz, I, 1)
                Z = Z + 1
            End If
        Next I
        ' The name is built in a 20-blank buffer; RTrim removes the unused padding. An empty line
        ' gives an empty name.
        Parameter = RTrim(Dummy)

        '---------------------------------------------------
        KzEndeParameter = Z

        ' Resumes where the name ended, which matters when it stopped at a double blank: for
        ' "Radius  = 5" the scan continues to the "=". If no "=" is found, Dummy still holds the
        ' name, so ParmInhalt receives the name as well.
        For I = KzEndeParameter To CShort(Len(Parmsatz) - 1)
            If Mid(Parmsatz, I, 1) = "=" Then
                Dummy = " "
                Dummy = Dummy.PadRight(250, " "c)
                Z = 1

                ' Worked example "PlanColor=3": Len is 11, the "=" is at 10, Parameter becomes
                ' "PlanColor", K runs from 11 to 11 and copies "3", so ParmInhalt is "3". The
                ' value buffer is 250 blanks wide.
                For K = CShort(I + 1) To CShort(Len(Parmsatz))
                    If Mid(Parmsatz, K, 2) = "  " Then
                        Exit For
                    Else
                        Mid(Dummy, Z, 1) = Mid(Parmsatz, K, 1)
                        Z = Z + 1
                    End If
                Next K
                Exit For
            End If
        Next I

        ParmInhalt = RTrim(Dummy)

    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Programmteil       : P46_AnzGleiseErmitteln
    'Funktion           : ermitteln der aktuellen Anzahl der Gleise
    '                     
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Sub P46_AnzGleiseErmitteln()
        ' Sets GlAnl_AnzGleiseAkt to the sum, over every grid cell between the Glx and Gly bounds,
        ' of GlSym_AnzGlTyp looked up by the cell's symbol and orientation. For example, two cells
        ' whose table entries are 1 and 2 give 3.
        Dim KzGleisTyp, KzAuszeichen As Byte
        '........................................................................
        GlAnl_AnzGleiseAkt = 0
        For KoordX As Byte = Glx_Low To Glx_High
            For KoordY As Byte = Gly_Low To Gly_High
                KzGleisTyp = GlAnl_GleisSymbol(KoordX, KoordY)
                KzAuszeichen = GlAnl_Ausrichtung(KoordX, KoordY)
                ' Cells whose symbol is 255 add nothing, and their orientation byte is not used as
                ' an index.
                If KzGleisTyp <> 255 Then
                    ' The running total is converted to Short on each step, so it must stay within
                    ' the Int16 range.
                    GlAnl_AnzGleiseAkt = CShort(GlAnl_AnzGleiseAkt + GlSym_AnzGlTyp(KzGleisTyp, KzAuszeichen))
                End If
            Next KoordY
        Next KoordX
    End Sub

    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Programmteil       : P47_GBS_SymbolTabelleAufbauen
    'Funktion           : Symboltabelle zum Zeichnen der GBS-Symbole in den
    '                     Übersichtsplänen aufbauen
    '                     
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'Parameterübergabe  : - KzFehler      Kennzeichen, ob die Datei ordnungsgemäss
    '                                     geöffnt werden konnte
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Sub P47_GBS_SymbolTabelleAufbauen(ByRef KzFehler As Boolean)
        ' KzFehler is set to True only when the file is missing; on success it keeps the caller's
        ' value, so callers reset it first.
        Dim MyString As String
        Dim GBSSym_Zeile, GBSSym_Spalte As Byte
        Dim SDirectory As String

        'Beschreibungsdatei ..\PlanEx\Einstellungen\....txt zum Lesen öffnen
        If Pfad_PlanEx = Nothing Or Pfad_PlanEx = "" Then
            SDirectory = "C:\Programme\PlanEx\Einstellungen\GBS_Parm.txt"
        Else
            SDirectory = Pfad_PlanEx & "Einstellungen\GBS_Parm.txt"
        End If

        ' The check comes before the ReDim, so a missing file leaves earlier table contents
        ' untouched.
        If IO.File.Exists(SDirectory) = False Then
            KzFehler = True
            Exit Sub
        End If

        ' ReDim without Preserve discards earlier contents and gives indices 0..40 by 0..3, with
        ' every entry Nothing or 0; positions the file does not mention stay that way.
        ReDim GBSSym_Nr(40, 3)
        ReDim GBSSym_Name(40, 3)
        ReDim GBSSym_Typ(40, 3)

        ReDim GBSSym_GGA(40, 3)
        ReDim GBSSym_GWF(40, 3)
        ReDim GBSSym_GWA(40, 3)
        ReDim GBSSym_GWX(40, 3)
        ReDim GBSSym_GKG(40, 3)
        ReDim GBSSym_GKD(40, 3)
        ReDim GBSSym_GKAG(40, 3)
        ReDim GBSSym_GKGA(40, 3)
        ReDim GBSSym_GDO(40, 3)
        ReDim GBSSym_GDU(40, 3)

        ReDim GBSSym_RGA(40, 3)
        ReDim GBSSym_RWF(40, 3)
        ReDim GBSSym_RWA(40, 3)
        ReDim GBSSym_RWX(40, 3)
        ReDim GBSSym_RKG(40, 3)
        ReDim GBSSym_RKD(40, 3)
        ReDim GBSSym_RKAG(40, 3)
        ReDim GBSSym_RKGA(40, 3)
        ReDim GBSSym_RDO(40, 3)
        ReDim GBSSym_RDU(40, 3)

        ' Same path as computed above.
        If Pfad_PlanEx = Nothing Or Pfad_PlanEx = "" Then
            SDirectory = "C:\Programme\PlanEx\Einstellungen\GBS_Parm.txt"
        Else
            SDirectory = Pfad_PlanEx & "Einstellungen\GBS_Parm.txt"
        End If

        Dim ObjReader As IO.StreamReader
        ObjReader = IO.File.OpenText(SDirectory)
        Try
        While ObjReader.Peek() > -1
            MyString = ObjReader.ReadLine()
            ' Lines beginning with "-" are skipped; every other line must follow the column
            ' layout.
            If Not Mid(MyString, 1, 1) = "-" Then
                ' Columns 1-2 give the row and column 3 the column, so "053" addresses row 5,
                ' column 3. A row above 40 or a column above 3 throws IndexOutOfRangeException on
                ' the assignments below.
                GBSSym_Zeile = CByte(Mid(MyString, 1, 2))
                GBSSym_Spalte = CByte(Mid(MyString, 3, 1))
                ' The three-character code is kept as text; the name comes from columns 5-49 with
                ' trailing blanks trimmed and the type from columns 50-52.
                GBSSym_Nr(GBSSym_Zeile, GBSSym_Spalte) = Mid(MyString, 1, 3)
                GBSSym_Name(GBSSym_Zeile, GBSSym_Spalte) = RTrim(Mid(MyString, 5, 45))
                GBSSym_Typ(GBSSym_Zeile, GBSSym_Spalte) = Mid(MyString, 50, 3)

                ' Twenty one-digit fields sit every four columns from 56 to 132, ten for the G
                ' arrays, then ten for the R arrays. A blank leaves the 0 from ReDim; a digit d is
                ' stored as d+1, so "3" in column 56 gives GGA = 4 and "0" stays distinguishable
                ' from an absent entry. Each line must reach column 132: beyond the end, Mid
                ' returns an empty string, which is not a blank, and CByte then throws.
                If Not Mid(MyString, 56, 1) = " " Then
                    GBSSym_GGA(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 56, 1)) + 1
                End If

                If Not Mid(MyString, 60, 1) = " " Then
                    GBSSym_GWF(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 60, 1)) + 1
                End If

                If Not Mid(MyString, 64, 1) = " " Then
                    GBSSym_GWA(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 64, 1)) + 1
                End If

                If Not Mid(MyString, 68, 1) = " " Then
                    GBSSym_GWX(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 68, 1)) + 1
                End If

                If Not Mid(MyString, 72, 1) = " " Then
                    GBSSym_GKG(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 72, 1)) + 1
                End If

                If Not Mid(MyString, 76, 1) = " " Then
                    GBSSym_GKD(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 76, 1)) + 1
                End If

                If Not Mid(MyString, 80, 1) = " " Then
                    GBSSym_GKAG(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 80, 1)) + 1
                End If

                If Not Mid(MyString, 84, 1) = " " Then
                    GBSSym_GKGA(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 84, 1)) + 1
                End If

                If Not Mid(MyString, 88, 1) = " " Then
                    GBSSym_GDO(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 88, 1)) + 1
                End If

                If Not Mid(MyString, 92, 1) = " " Then
                    GBSSym_GDU(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 92, 1)) + 1
                End If

                If Not Mid(MyString, 96, 1) = " " Then
                    ' Same blank-or-digit+1 scheme for the R group, starting at column 96.
                    GBSSym_RGA(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 96, 1)) + 1
                End If

                If Not Mid(MyString, 100, 1) = " " Then
                    GBSSym_RWF(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 100, 1)) + 1
                End If

                If Not Mid(MyString, 104, 1) = " " Then
                    GBSSym_RWA(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 104, 1)) + 1
                End If

                If Not Mid(MyString, 108, 1) = " " Then
                    GBSSym_RWX(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 108, 1)) + 1
                End If

                If Not Mid(MyString, 112, 1) = " " Then
                    GBSSym_RKG(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 112, 1)) + 1
                End If

                If Not Mid(MyString, 116, 1) = " " Then
                    GBSSym_RKD(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 116, 1)) + 1
                End If

                If Not Mid(MyString, 120, 1) = " " Then
                    GBSSym_RKAG(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 120, 1)) + 1
                End If

                If Not Mid(MyString, 124, 1) = " " Then
                    GBSSym_RKGA(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 124, 1)) + 1
                End If

                If Not Mid(MyString, 128, 1) = " " Then
                    GBSSym_RDO(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 128, 1)) + 1
                End If

                If Not Mid(MyString, 132, 1) = " " Then
                    GBSSym_RDU(GBSSym_Zeile, GBSSym_Spalte) = CByte(Mid(MyString, 132, 1)) + 1
                End If

            End If
        End While
        Finally
            ' In Finally so the file is closed even when a line fails to convert.
            ObjReader.Close()
        End Try

    End Sub

End Class
