' Reads node, switch and optional DKW text definitions from fixed-column text files under
' Pfad_PlanEx into form-level tables, grows the two-dimensional control-route tables, appends GBS
' track-plan records to the file named by GlAnl_PfadName, and hands out internal target numbers.
' In every definition file, a line starting with "-" is a comment. Counter overruns are reported
' by calling P98_FehlerBehandlungGrundstellen, setting the Fehl_ fields, calling
' P99_FehlerBehandlung and then setting KzFehler.
Imports System.IO

Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    'dim's für Parameter übergabe Form Vorbereitungen Erstmaliges Einlesen
    'Weichen
    'Texte für Schattierungsscheibe DKW

    'Steuerungstabelle


#Region "  Steuerdaten übertragung "

    '------------------------------------------------------------------------------------------------------------------------------------------
    'Einlesen von Festlegungsdaten
    Private Sub P94_SteuerungsTabellenEinlesen()

        Dim Zeile As String
        Dim Pfadname As String

        Dim StreamReaderDatei As StreamReader
        ' Index shared by the three node files; it restarts at 0 for each file, so the n-th data
        ' line of each file fills the same node slot.
        Dim KnotNrZ As Byte = 0

        'Lesen KnotenNummern
        Pfadname = Pfad_PlanEx & "Einstellungen\KnotenDef1.txt"

        ' File.OpenText runs before Try, so a missing file throws out of the whole method and the
        ' files after it are not read.
        StreamReaderDatei = File.OpenText(Pfadname)
        Try
        While StreamReaderDatei.Peek() > -1
            Zeile = StreamReaderDatei.ReadLine
            ' An empty line gives Mid = "", which is not "-", so blank lines still count as data
            ' lines and use up a node slot.
            If (Mid(Zeile, 1, 1) <> "-") Then
                ' Columns 1-3 hold the key and column 4 is a separator; the rest of the line from
                ' column 5 becomes the text.
                Kno_Q(KnotNrZ) = Mid(Zeile, 1, 3)
                Kno_Z(KnotNrZ) = Mid(Zeile, 5)
                KnotNrZ += 1
            End If
        End While
        Finally
        StreamReaderDatei.Close()
        End Try

        'Lesen Knoten Suchbezeichnungen und Querfahrstrassen
        Pfadname = Pfad_PlanEx & "Einstellungen\KnotenDef2.txt"

        StreamReaderDatei = File.OpenText(Pfadname)
        Try
        KnotNrZ = 0
        While StreamReaderDatei.Peek() > -1
            Zeile = StreamReaderDatei.ReadLine
            If (Mid(Zeile, 1, 1) <> "-") Then
                ' Columns 1-6 hold the search area, then four groups A to D of two characters
                ' each, at 8/9, 11/12, 14/15 and 17/18; the first character of each pair goes to
                ' the Fu array and the second to the Ls array.
                Kno_Sarea(KnotNrZ) = Mid(Zeile, 1, 6)
                Kno_QAFu(KnotNrZ) = CChar(Mid(Zeile, 8, 1))
                Kno_QBFu(KnotNrZ) = CChar(Mid(Zeile, 11, 1))
                Kno_QCFu(KnotNrZ) = CChar(Mid(Zeile, 14, 1))
                Kno_QDFu(KnotNrZ) = CChar(Mid(Zeile, 17, 1))
                Kno_QALs(KnotNrZ) = CChar(Mid(Zeile, 9, 1))
                Kno_QBLs(KnotNrZ) = CChar(Mid(Zeile, 12, 1))
                Kno_QCLs(KnotNrZ) = CChar(Mid(Zeile, 15, 1))
                Kno_QDLs(KnotNrZ) = CChar(Mid(Zeile, 18, 1))
                KnotNrZ += 1
            End If
        End While
        Finally
            StreamReaderDatei.Close()
        End Try

        'Lesen Knoten Symbolart und GART
        Pfadname = Pfad_PlanEx & "Einstellungen\KnotenDef3.txt"

        StreamReaderDatei = File.OpenText(Pfadname)
        Try
        KnotNrZ = 0
        While StreamReaderDatei.Peek() > -1
            Zeile = StreamReaderDatei.ReadLine
            If (Mid(Zeile, 1, 1) <> "-") Then
                Kno_SymAQ(KnotNrZ) = Mid(Zeile, 1, 4)
                Kno_GART(KnotNrZ) = Mid(Zeile, 6, 4)
                KnotNrZ += 1
            End If
        End While
        Finally
            StreamReaderDatei.Close()
        End Try

        'Lesen Weichen Bezeichnung und Stellbedingungen
        Pfadname = Pfad_PlanEx & "Einstellungen\WeichenDef.txt"


        StreamReaderDatei = File.OpenText(Pfadname)
        Try

        While StreamReaderDatei.Peek() > -1
            Zeile = StreamReaderDatei.ReadLine
            If (Mid(Zeile, 1, 1) <> "-") Then
                ' The Mid statement never changes the length of the target string, so each entry
                ' first gets a 56-space buffer that the fixed positions below can overwrite.
                WeichenTab(WeichenTab_Ind) = "                                                        "
                ' Target layout: 1-3 from columns 1-3, 4 from 5, 5-6 from 7-8, 7-9 from 10-12,
                ' 10-12 from 14-16, 13-41 from 29-57, and 42-44 from 20-22. When the input line is
                ' short, Mid copies fewer characters and the rest stays as spaces.
                Mid(WeichenTab(WeichenTab_Ind), 1, 3) = Mid(Zeile, 1, 3)
                Mid(WeichenTab(WeichenTab_Ind), 4, 1) = Mid(Zeile, 5, 1)
                Mid(WeichenTab(WeichenTab_Ind), 5, 2) = Mid(Zeile, 7, 2)
                Mid(WeichenTab(WeichenTab_Ind), 7, 3) = Mid(Zeile, 10, 3)
                Mid(WeichenTab(WeichenTab_Ind), 10, 3) = Mid(Zeile, 14, 3)
                Mid(WeichenTab(WeichenTab_Ind), 13, 29) = Mid(Zeile, 29, 29)
                Mid(WeichenTab(WeichenTab_Ind), 42, 3) = Mid(Zeile, 20, 3)
                ' WeichenTab_Ind is not reset here, unlike KnotNrZ; the next slot depends on
                ' P73_WeichenTabErhoehen, which is called after each record.
                P73_WeichenTabErhoehen()
            End If
        End While
        Finally
            StreamReaderDatei.Close()
        End Try

        'Lesen Texte für Schattierungsscheibe DKW
        If (BS1_DKW_Laterne = False) Then
        Else
            ' Runs only when BS1_DKW_Laterne is True. ReDim without Preserve gives a fresh array
            ' of 64 entries (0-63), which drops any texts from an earlier call.
            ReDim SchaScheDKW(63)
            KnotNrZ = 0
            Pfadname = Pfad_PlanEx & "Einstellungen\SchaScheDKW.txt"
            StreamReaderDatei = File.OpenText(Pfadname)
            Try
            While StreamReaderDatei.Peek() > -1
                Zeile = StreamReaderDatei.ReadLine
                If (Mid(Zeile, 1, 1) <> "-") Then
                    SchaScheDKW(KnotNrZ) = Trim(Zeile)
                    KnotNrZ += 1
                End If
            End While
            Finally
                StreamReaderDatei.Close()
            End Try
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------ 
    'ZielNummern erhöhen 

    'Steuerungstabelle X erhöhen
    Private Sub P95_SteuStreckXErhoehen(ByVal Anz As Byte, ByVal d As Byte)
        ' StX advances by Anz even when the limit of 240 is passed, so later calls keep reporting
        ' the error.
        StX += Anz
        If (StX > 240) Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F33-P9501"
            Fehl_Detail = True
            ' d is passed to the error text as d + 1, so the message shows a number that counts
            ' from 1.
            Fehl_Inserts(0) = (d + 1).ToString
            P99_FehlerBehandlung()
            Me.Refresh()
            KzFehler = True
        Else
        End If
    End Sub

    'Steuerungstabelle Y erhöhen
    Private Sub P96_SteuStreckYErhoehen(ByVal Anz As Short)
        Dim a As Short
        Dim b As Short
        Dim c As Short
        Dim d As Short
        ' Keeps the old upper bound so that, after a resize, only the newly added columns get
        ' default values.
        a = StreuStreck_Dim

        ' c is still 0 here, so on first use this sets column 0 of all 256 rows; the fill loop
        ' below starts at a + 1 and would skip column 0.
        If StreuStreck_Dim = 0 Then
            For b = 0 To 255
                SteuStreck_Symbol(b, c) = 255
                SteuStreck_Ausrichtung(b, c) = 0
                SteuStreck_Typ(b, c) = "A"c
                SteuStreck_WSGleisNr(b, c) = 0
                SteuStreck_WSWeicheNr(b, c) = 0
                SteuStreck_BedArt(b, c) = "N"c
                SteuStreck_BedValue1(b, c) = 0
                SteuStreck_BedValue2(b, c) = 0
                SteuStreck_BedRicht(b, c) = " "c
                SteuStreck_BedGrust(b, c) = "A"c
                SteuStreck_OhneNaba(b, c) = "N"c
            Next b
        End If
        StY += Anz
        ' The table grows in steps of 5 until StY is within the bound minus 20, then gets 20 more.
        ' Example: bound 0 and StY 3 give 5, 10, 15, 20, 25 (3 > 5 fails), then 45.
        If StY >= StreuStreck_Dim - 20 Then
            Do
                StreuStreck_Dim = StreuStreck_Dim + 5
            Loop While StY > StreuStreck_Dim - 20
            StreuStreck_Dim = StreuStreck_Dim + 20

            ' ReDim Preserve may only change the last dimension, so the first dimension stays
            ' fixed at 0-255.
            ReDim Preserve SteuStreck_Symbol(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_Ausrichtung(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_Typ(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_WSGleisNr(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_WSWeicheNr(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_BedArt(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_BedValue1(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_BedValue2(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_BedRicht(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_BedGrust(255, StreuStreck_Dim)
            ReDim Preserve SteuStreck_OhneNaba(255, StreuStreck_Dim)

            ' New columns get the same defaults as column 0: symbol 255, type "A", condition kind
            ' "N", direction blank, and so on.
            For b = 0 To 255
                For c = a + 1 To StreuStreck_Dim
                    SteuStreck_Symbol(b, c) = 255
                    SteuStreck_Ausrichtung(b, c) = 0
                    SteuStreck_Typ(b, c) = "A"c
                    SteuStreck_WSGleisNr(b, c) = 0
                    SteuStreck_WSWeicheNr(b, c) = 0
                    SteuStreck_BedArt(b, c) = "N"c
                    SteuStreck_BedValue1(b, c) = 0
                    SteuStreck_BedValue2(b, c) = 0
                    SteuStreck_BedRicht(b, c) = " "c
                    SteuStreck_BedGrust(b, c) = "A"c
                    SteuStreck_OhneNaba(b, c) = "N"c
                Next c
            Next b

        Else
        End If
    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------ 
    'Suchtabelle
    Private Sub P97_GBS_GleisPlanAusgeben()

        Dim GBSZeile As String
        Dim GBSIndex As Short

        ' Template with fixed placeholder positions: plan number at 12-15, track at 26-30,
        ' position at 40-44, signal number at 52-55 and name from 65. The 44 padding spaces bring
        ' the line to 109 characters so the name fits.
        Const TmpGleis As String = "GBSPlan=Nr=nnnn,GBSGleis=nnnnn,AdrInGl=nn.nn,SigNr=nnnn,SigName=x"
        GBSZeile = TmpGleis & "                                            "

        'Verbindung zur Datei bilden
        Dim file As New System.IO.FileStream(GlAnl_PfadName, System.IO.FileMode.Append)
        Dim sw As New System.IO.StreamWriter(file)
        Try

        'alle Positionen nach einander abarbeiten
        For GBSIndex = 1 To GBS_Index
            ' Clears the name tail left by the previous record. Only 44 characters exist from
            ' column 66 on, so Mid copies no more than that.
            Mid(GBSZeile, 66, 45) = "                                             "
            Mid(GBSZeile, 12, 4) = GBSIndex.ToString("0000")    'GBS Plan-Nr
            Mid(GBSZeile, 26, 5) = GBS_GleisNr(GBSIndex).ToString("00000")    'Gleis Nummer
            Mid(GBSZeile, 40, 5) = GBS_PosInGleis(GBSIndex).ToString("00.00")    'Pos im Gleis
            Mid(GBSZeile, 52, 4) = GBS_SigNr(GBSIndex).ToString("0000")    'GBS Sig Nummer
            Mid(GBSZeile, 65, Len(Trim(GBS_Name(GBSIndex)))) = GBS_Name(GBSIndex)   'SignalName
            sw.WriteLine(GBSZeile)
        Next GBSIndex

        'Erstellung GBS-Höhe
        If GBS_Verfuegbar = True Then
            ' Blanks the reused line buffer before writing the height line. "GBSHoehe=" takes 9
            ' characters and the 5-digit height takes 5, which gives the 14 columns.
            Mid(GBSZeile, 1, 99) = "                                                                                                  "
            Mid(GBSZeile, 1, 14) = "GBSHoehe=" & GBS_Hoehe.ToString("00000")  'GBS Signal Höhe
            sw.WriteLine(GBSZeile)
        End If

        Finally
            sw.Close()
        End Try

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------
    'interne ZielNummern vergeben
    Private Sub P98_InterneZielNummernVergabe(ByVal NrKreis As Char)
        ' "S" counts up to 9999 and "G" up to 9000. On overflow the counter stays unchanged and
        ' the error is reported. Any other character does nothing.
        Select Case NrKreis
            Case "S"c
                If SteuerGleisZielNr > 9998 Then               'Signal im Block
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "A"c
                    Fehl_Code = "A-F33-P9801"
                    Fehl_Detail = True
                    P99_FehlerBehandlung()
                    KzFehler = True
                Else
                    SteuerGleisZielNr = SteuerGleisZielNr + 1
                End If
            Case "G"c
                If GBSGleisZielNr > 8999 Then               'GBS Signal im Block
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "A"c
                    Fehl_Code = "A-F33-P9802"
                    Fehl_Detail = True
                    P99_FehlerBehandlung()
                    KzFehler = True
                Else
                    GBSGleisZielNr = GBSGleisZielNr + 1
                End If
        End Select
    End Sub

#End Region


End Class
