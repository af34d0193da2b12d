' Fills the ListView1 detail table from the automatic-route plans held in PlanEx_Main's DiPla
' arrays, and builds EEP reference tables from a layout XML file. P02 walks the plan entries. For
' each entry it calls P03 to format the trains, reversal, delay and priority columns, P04 to
' collect a path's switch list and P05 to add one row. Depending on the entry's shape, it yields a
' single row, three rows, or a header plus one row per target. P10 streams the XML into shared
' class fields track by track, hands finished tracks to P20, and uses P11 to swap decimal
' separators in coordinates.
Imports System.Xml

Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

#Region " Initialisierung und Variablen-Deklaration"

    ' --- deklarieren weiterer Variablen ---

    ' --- EEP-Elemente ---

    ' --- Plx-Elemente ---

#End Region

#Region "Allgemeine Routinen...."

    ''' <summary>
    ''' Adds rows for plan entries 0 to DiPla_Index. MaxSpalte caps how many train filters P03
    ''' lists: DiffBreite below 1 gives 10, 1 to 149 gives 15, and 150 or more gives 20. For
    ''' example, 0 gives 10 and 149 gives 15.
    ''' </summary>
    Private Sub P02_DetailsAnzeigen() ' 2017-02-14

        Dim SpalteZuege As String
        Dim SpalteWende As String
        Dim SpalteVerz As String
        Dim SpaltePrio As String
        Dim cStart As String

        Dim ix As String
        Dim x3 As Byte
        Dim xKF As Char
        Dim xZW As String

        Dim MaxSpalte As Byte
        Dim MaxWegSp As Short = PlanEx_Main.DiffBreite

        If MaxWegSp < 1 Then MaxSpalte = 10
        If 0 < MaxWegSp And MaxWegSp < 150 Then MaxSpalte = 15
        If MaxWegSp >= 150 Then MaxSpalte = 20

        ' ------------------------------------------------------- 2017-02-14
        P01_DetailAnzeigeVorbereiten()
        ' ------------------------------------------------------- 2017-02-14

        For x1 As Byte = 0 To PlanEx_Main.DiPla_Index ' 2018-02-08

            ' Exit Sub rather than Exit For ends the whole routine at the first entry whose start
            ' track is 255, so no later entry is shown.
            If PlanEx_Main.DiPla_StartGleis(x1) = 255 Then Exit Sub ' 2019-09-07
            ' cStart receives the letter identifier of the start track through the ByRef argument.
            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_StartGleis(x1), cStart)

            ' An entry with a second route gives three rows. The first carries start, target and
            ' columns but no switches, because P04 returns nothing for "G" here. The second,
            ' marked "1", lists the switches before the 128 marker of path 0. The third, marked
            ' "2", lists those after it.
            If PlanEx_Main.DiPla_ZweitWeg(x1) Then
                PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(x1, 0), ix) ' 2019-07-20
                P03_AufbereitenZuegeUmkehrPrio(x1, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, MaxSpalte)
                xKF = "" : xZW = ""
                P04_AufbereitenZielKonflikteWeichen("G", x1, 0, xZW)
                P05_AnzeigeZeileAusgeben(cStart, ix, xKF, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, xZW, x1)

                ' Start and target are cleared so the two follow-up rows show only the part marker
                ' and the switches.
                cStart = ""
                ix = ""
                xKF = "1" : xZW = ""
                P04_AufbereitenZielKonflikteWeichen("A", x1, 0, xZW)
                P05_AnzeigeZeileAusgeben(cStart, ix, xKF, " ", " ", " ", " ", xZW, x1)

                xKF = "2" : xZW = ""
                P04_AufbereitenZielKonflikteWeichen("Z", x1, 0, xZW)
                P05_AnzeigeZeileAusgeben(cStart, ix, xKF, " ", " ", " ", " ", xZW, x1)
            Else
                ' With only one target track (slot 1 holds 255), a single row shows the switches
                ' of the whole path 0.
                If PlanEx_Main.DiPla_ZielGleise(x1, 1) = 255 Then ' 2019-07-20
                    PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(x1, 0), ix) ' 2019-07-20
                    xKF = "1" : xZW = ""
                    P03_AufbereitenZuegeUmkehrPrio(x1, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, MaxSpalte)
                    P04_AufbereitenZielKonflikteWeichen("A", x1, 0, xZW)
                    P05_AnzeigeZeileAusgeben(cStart, ix, xKF, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, xZW, x1)
                Else ' 2019-07-20
                    ' Two targets give one row whose target reads like "A+B" and whose switch
                    ' column joins paths 0 and 1. Each P04 call restarts its separator with a
                    ' blank, so the two lists are divided by a blank rather than a comma.
                    If PlanEx_Main.DiPla_ZielGleisPlus(x1) Then ' 2019-07-20
                        PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(x1, 0), cBuchst1)
                        PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(x1, 1), cBuchst2)
                        ix = CStr(cBuchst1) & "+" & CStr(cBuchst2) ' 2019-07-20
                        xKF = "1" : xZW = ""
                        P03_AufbereitenZuegeUmkehrPrio(x1, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, MaxSpalte)
                        P04_AufbereitenZielKonflikteWeichen("A", x1, 0, xZW)
                        P04_AufbereitenZielKonflikteWeichen("A", x1, 1, xZW)
                        P05_AnzeigeZeileAusgeben(cStart, ix, xKF, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, xZW, x1)
                    Else ' 2019-07-20
                        ix = ""
                        xKF = "1" : xZW = ""
                        P03_AufbereitenZuegeUmkehrPrio(x1, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, MaxSpalte)
                        P04_AufbereitenZielKonflikteWeichen("G", x1, 0, xZW)
                        P05_AnzeigeZeileAusgeben(cStart, ix, xKF, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, "siehe Ziel-Zeilen", x1)
                        ' Clearing these makes the per-target rows show only the target letter and
                        ' its switches.
                        cStart = "" : xKF = "" : SpalteZuege = "" : SpalteWende = "" : SpalteVerz = "" : SpaltePrio = "" : x3 = 0
                        ' Targets end at the first slot holding 255. x3 above 7 also ends the
                        ' loop, so at most eight target rows (slots 0 to 7) appear.
                        Do Until PlanEx_Main.DiPla_ZielGleise(x1, x3) = 255 ' 2019-07-20
                            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(x1, x3), ix) ' 2019-07-20
                            xZW = ""
                            P04_AufbereitenZielKonflikteWeichen("A", x1, x3, xZW)
                            P05_AnzeigeZeileAusgeben(cStart, ix, xKF, SpalteZuege, SpalteWende, SpalteVerz, SpaltePrio, xZW, x1)
                            x3 += 1 : If x3 > 7 Then Exit Do
                        Loop
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Formats the train filter, reversal, delay and priority columns of entry d into the ByRef
    ''' strings that P02 then hands to P05.
    ''' </summary>
    Private Sub P03_AufbereitenZuegeUmkehrPrio(ByRef d As Byte, _
                                               ByRef SpalteZuege As String, _
                                               ByRef SpalteWende As String, _
                                               ByRef SpalteVerz As String, _
                                               ByRef SpaltePrio As String, _
                                               ByRef AnzElemente As Byte)

        Dim g As Byte

        ' In Visual Basic a string compared with Nothing is also equal when it is empty, so an
        ' empty first filter slot shows "alle" as well.
        If PlanEx_Main.DiPla_Filter(d, 0) = Nothing Then
            SpalteZuege = "alle"
        Else
            SpalteZuege = PlanEx_Main.DiPla_Filter(d, 0)
            ' Filter slots are joined with commas; a slot holding eight blanks ends the list
            ' early.
            For g = 1 To AnzElemente
                If PlanEx_Main.DiPla_Filter(d, g) = "        " Then Exit For
                SpalteZuege = SpalteZuege & "," & PlanEx_Main.DiPla_Filter(d, g)
            Next
            ' Only a loop that ran to completion leaves g at AnzElemente+1, so " ..." marks a list
            ' cut off at the cap. For example, AnzElemente 10 with slots 0 to 10 all filled shows
            ' eleven names followed by " ...".
            If g > AnzElemente Then SpalteZuege = SpalteZuege & " ..."
        End If

        ' ---------------------------------------------------------------- 2014-03-02
        If PlanEx_Main.DiPla_RichtUmkehr(d) Then
            SpalteWende = "ja"
        Else
            SpalteWende = "nein"
        End If
        ' "###0" prints at least one digit, so a delay of 0 shows "0" and 25 shows "25".
        SpalteVerz = PlanEx_Main.DiPla_Verzoegerung(d).ToString("###0")
        If PlanEx_Main.DiPla_Prioritaet(d) Then
            SpaltePrio = "ja"
        Else
            SpaltePrio = "nein"
        End If
        ' ---------------------------------------------------------------- 2014-03-02
    End Sub
    ''' <summary>
    ''' Appends the switches of path z of entry d to SpalteWeichen as "id(W)" items, so ids 4 and 9
    ''' with W values 1 and 0 give " 4(1),9(0)". In a path, an X value of 128 splits a second-route
    ''' path into a start part and a target part, and 255 ends the path. Only slots with V "A" and X
    ''' below 128 count as switches.
    ''' </summary>
    Private Sub P04_AufbereitenZielKonflikteWeichen(ByRef KzFunkt As Char, _
                                                    ByRef d As Byte, _
                                                    ByRef z As Byte, _
                                                    ByRef SpalteWeichen As String)

        ' --------------------------------------------------------------------------- neu 2017-08-24
        ' 2017-08-26
        Dim cStrich As Char = " "
        Dim x1 As Byte
        Dim x2 As Byte
        Dim r2 As Byte
        Dim r3 As Short

        ' With a second route, "Z" scans from one past the 128 marker to DiPla_DimWeg, "A" scans
        ' from 0 up to the marker, and any other code gives 0..0. Without a second route the code
        ' is ignored and the whole path is scanned.
        If PlanEx_Main.DiPla_ZweitWeg(d) Then
            Select Case KzFunkt
                Case "Z" ' Weg vom Ziel angesteuert
                    For x1 = 0 To PlanEx_Main.DiPla_DimWeg ' 2017-08-26
                        ' Raising x1 before Exit For makes the target part start after the marker.
                        ' If no marker is found, x1 ends at DiPla_DimWeg+1 and the range x1..x2 is
                        ' empty.
                        If PlanEx_Main.DiPla_Weg_X(d, z, x1) = 128 Then x1 = x1 + 1 : Exit For
                    Next
                    x2 = PlanEx_Main.DiPla_DimWeg ' 2017-08-26
                Case "A" ' Weg vom Start angesteuert
                    x1 = 0
                    For r2 = 0 To PlanEx_Main.DiPla_DimWeg ' 2017-08-26
                        ' r2 stops on the marker, which is then inside the range but skipped by
                        ' the below-128 test. With no marker, r2 ends at DiPla_DimWeg+1.
                        If PlanEx_Main.DiPla_Weg_X(d, z, r2) = 128 Then Exit For
                    Next
                    x2 = r2 ' 2017-08-26
                Case Else
                    x1 = 0 : x2 = 0 ' Ergänzung ...
            End Select
        Else
            x1 = 0
            x2 = PlanEx_Main.DiPla_DimWeg ' 2017-08-26
        End If

        ' A 0..0 range adds nothing. This covers "A" with the marker in slot 0, and a whole-path
        ' scan when DiPla_DimWeg is 0.
        If x1 = 0 And x2 = 0 Then Exit Sub

        For r3 = x1 To x2
            ' A 255 slot ends the path before x2 is reached.
            If PlanEx_Main.DiPla_Weg_X(d, z, r3) = 255 Then Exit For ' 2017-08-26
            If PlanEx_Main.DiPla_Weg_V(d, z, r3) = "A" And _
               PlanEx_Main.DiPla_Weg_X(d, z, r3) < 128 Then ' 2017-08-26 ' 2017-05-04
                ' The running switch number is looked up in GlAnl_LfdWeicheId from the switch's
                ' X/Y grid position.
                SpalteWeichen = SpalteWeichen & cStrich & PlanEx_Main.GlAnl_LfdWeicheId(PlanEx_Main.DiPla_Weg_X(d, z, r3), PlanEx_Main.DiPla_Weg_Y(d, z, r3)).ToString
                SpalteWeichen = SpalteWeichen & "(" & PlanEx_Main.DiPla_Weg_W(d, z, r3) & ")" ' 2017-04-17
                ' Only the first item gets a leading blank; every later one is preceded by a
                ' comma.
                cStrich = "," ' 2017-04-14
            End If
        Next
        ' --------------------------------------------------------------------------- neu 2017-08-24

    End Sub

    ''' <summary>
    ''' Adds one row to ListView1. The item text is the one-based entry number padded to three
    ''' digits, so d 4 gives "005". Eight subitems follow in the order start, target, part marker,
    ''' trains, reversal, delay, priority and switches.
    ''' </summary>
    Private Sub P05_AnzeigeZeileAusgeben(ByRef SpalteStart As String, _
                                         ByRef SpalteZiele As String, _
                                         ByRef SpalteWeg As String, _
                                         ByRef SpalteZuege As String, _
                                         ByRef SpalteWende As String, _
                                         ByRef SpalteVerz As String, _
                                         ByRef SpaltePrio As String, _
                                         ByRef SpalteWeichen As String, _
                                         ByRef d As Byte)

        Dim ListViewItem1 As ListViewItem

        With ListView1

            ListViewItem1 = New ListViewItem((d + 1).ToString("000")) ' 2016-04-27

            ' Column 8 holds the switch list; it is set left-aligned on every call.
            .Columns.Item(8).TextAlign = HorizontalAlignment.Left

            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_StartGleis(d), cBuchst1)
            ListViewItem1.SubItems.Add(SpalteStart)
            ListViewItem1.SubItems.Add(SpalteZiele)
            ListViewItem1.SubItems.Add(SpalteWeg)
            ListViewItem1.SubItems.Add(SpalteZuege)
            ListViewItem1.SubItems.Add(SpalteWende)
            ListViewItem1.SubItems.Add(SpalteVerz)
            ListViewItem1.SubItems.Add(SpaltePrio)
            ListViewItem1.SubItems.Add(SpalteWeichen)

            .Items.Add(ListViewItem1)
        End With

    End Sub

#End Region

#Region "Allgemeine Routinen für alle EEP-Versionen"

    ''' <summary>
    ''' Streams the XML file DSN once. It collects each track's attributes and position into shared
    ''' EEP_/Plx_ fields and keeps the highest Key_Id and KontaktZiel seen. It also fills the route
    ''' and sound name arrays from the Options attributes. Tracks of stil 101, 127, 319 or 320 are
    ''' handed to P20.
    ''' </summary>
    Private Sub P10_ReferenzTabellenAufbauen(ByRef DSN As String)

        Dim xrf As XmlTextReader = New XmlTextReader(DSN)
        Try
        ' With no resolver, external resources referenced by the file, such as a DTD, are not
        ' fetched.
        xrf.XmlResolver = Nothing
        Dim ix As Byte
        Dim h6 As Int16

        Do While xrf.Read

            ' AnzReads counts every node read; it is not reset in this routine.
            AnzReads = AnzReads + 1

            Select Case xrf.Name

                Case "Gleissystem"
                    EEP_XMLObjektName = ""
                    Do While xrf.MoveToNextAttribute
                        Select Case xrf.Name
                            Case "GleissystemID"
                                EEP_GleisSystemId = xrf.Value
                        End Select
                    Loop

                ' This check runs before the fields are cleared, so it acts on the track values
                ' gathered since the previous "Gleis" hit. Values still pending at the end of the
                ' file are handled by the same check after the loop.
                Case "Gleis"
                    EEP_XMLObjektName = xrf.Name

                    ' ------------------------------------------------ Änderung  1.8.3
                    If EEP_Stil = "101" _
                    Or EEP_Stil = "127" _
                    Or EEP_Stil = "319" _
                    Or EEP_Stil = "320" Then
                        P20_ReferenzTabellenFuellen()
                    End If
                    ' ------------------------------------------------ Änderung  1.8.3

                    EEP_GleisId = ""
                    EEP_KeyId = ""
                    EEP_Stil = ""
                    Plx_GleisId = ""
                    Do While xrf.MoveToNextAttribute
                        Select Case xrf.Name
                            Case "GleisID"
                                EEP_GleisId = xrf.Value

                            Case "stil"
                                EEP_Stil = xrf.Value

                            Case "Key_Id"
                                EEP_KeyId = xrf.Value
                                ' CType to Int16 throws on non-numeric text or on values beyond
                                ' 32767. EEP_KeyId_High keeps the largest value seen.
                                h6 = CType(EEP_KeyId, Int16)
                                If h6 > EEP_KeyId_High Then EEP_KeyId_High = h6
                        End Select
                    Loop

                Case "Meldung"

                    Do While xrf.MoveToNextAttribute
                        Select Case xrf.Name
                            Case "Key_Id"
                                EEP_KeyId = xrf.Value
                                h6 = CType(EEP_KeyId, Int16)
                                If h6 > EEP_KeyId_High Then EEP_KeyId_High = h6
                        End Select
                    Loop

                Case "KontaktZiel"
                    ' ReadElementString reads the element's text and moves past it. The round trip
                    ' through Int16 normalizes the number, so "007" becomes "7".
                    EEP_KontaktZiel = CType(CType(xrf.ReadElementString, Int16), String)
                    ' The string is compared with the Int16 high value through implicit numeric
                    ' conversion.
                    If EEP_KontaktZiel > EEP_KoZiel_High Then EEP_KoZiel_High = CType(EEP_KontaktZiel, Int16)

                Case "Vektor"
                    Do While xrf.MoveToNextAttribute
                        Select Case xrf.Name
                            Case "x"
                                EEP_X = xrf.Value
                                ' Dots become commas because Convert.ToSingle below parses with
                                ' the current culture, so "1234.5" becomes "1234,5".
                                P11_PunktKommaWandlung("PtoK", EEP_X)

                            Case "y"
                                EEP_Y = xrf.Value
                                P11_PunktKommaWandlung("PtoK", EEP_Y)

                            Case "z"
                                EEP_Z = xrf.Value
                                P11_PunktKommaWandlung("PtoK", EEP_Z)
                        End Select
                    Loop
                    ' The element's text names the vector kind; only the "Pos" vector inside a
                    ' track sets that track's position.
                    EEP_Vektor = xrf.ReadString
                    If EEP_XMLObjektName = "Gleis" And EEP_Vektor = "Pos" Then
                        Plx_GleisId = EEP_Z
                        If EEP_GleisSystemId = "1" Then ' --------------------------------- Änderung 1.8.1
                            ' Only track system "1" stores a position, scaled by 1/100. Under a
                            ' comma culture, "1234,5" gives 12.345.
                            Plx_Pos_X = Convert.ToSingle(EEP_X) / 100
                            Plx_Pos_Y = Convert.ToSingle(EEP_Y) / 100
                        End If
                    End If

                Case "Options"
                    Dim Teil As String

                    Do While xrf.MoveToNextAttribute
                        ' Names are matched by prefix, so any attribute starting with the prefix
                        ' matches, whatever follows it.
                        Teil = Mid(xrf.Name, 1, 7)
                        Select Case Teil

                            ' The count sizes the name array to indexes 0..count. A later id above
                            ' the count grows the array and keeps the names already stored.
                            Case "RouteIt"
                                EEP_RoutenAnz = CType(xrf.Value, Byte)
                                ReDim EEP_RoutenName(EEP_RoutenAnz)
                            Case "RouteId"
                                ix = CType(xrf.Value, Byte)
                                If ix > EEP_RoutenAnz Then
                                    EEP_RoutenAnz = ix
                                    ReDim Preserve EEP_RoutenName(EEP_RoutenAnz)
                                End If
                            ' The name goes to the index of the most recent RouteId, so a RouteId
                            ' attribute must come before its RouteNa.
                            Case "RouteNa"
                                EEP_RoutenName(ix) = xrf.Value
                        End Select

                        ' Sounds follow the same scheme with six-character prefixes, and each
                        ' stored name is marked False in EEP_SoundNeu.
                        Teil = Mid(xrf.Name, 1, 6)
                        Select Case Teil
                            Case "Soundi"
                                EEP_SoundAnz = CType(xrf.Value, Byte)
                                ReDim EEP_SoundName(EEP_SoundAnz)
                                ReDim EEP_SoundNeu(EEP_SoundAnz)
                            Case "SndId_"
                                ix = CType(xrf.Value, Byte)
                                If ix > EEP_SoundAnz Then
                                    EEP_SoundAnz = ix
                                    ReDim Preserve EEP_SoundName(EEP_SoundAnz)
                                    ReDim Preserve EEP_SoundNeu(EEP_SoundAnz)
                                End If
                            Case "SndNam"
                                EEP_SoundName(ix) = xrf.Value
                                EEP_SoundNeu(ix) = False
                        End Select

                    Loop

            End Select

        Loop
        Finally
            ' Finally closes the file even when parsing or a conversion throws.
            xrf.Close()
        End Try


        ' ------------------------------------------------ Änderung  1.8.3 ?

        If EEP_Stil = "101" _
        Or EEP_Stil = "127" _
        Or EEP_Stil = "319" _
        Or EEP_Stil = "320" Then
            ' Hands over track values still pending when the file ended.
            P20_ReferenzTabellenFuellen()
        End If
        ' ------------------------------------------------ Änderung  1.8.3


        ' Hilfs-Max-Werte um 1 erhöhen, dann stimmt dim'ing mit max index überein
        EEP_KoZiel_High += 1
        EEP_KeyId_High += 1

        ' P32 runs only after the sound arrays have been filled from the file.
        P32_SoundsErmitteln()

    End Sub

    ''' <summary>
    ''' Swaps decimal separators in S in place. "PtoK" turns every dot into a comma, and any other
    ''' code turns every comma into a dot, so "12.5" becomes "12,5". Because S is ByRef and is
    ''' changed with the Mid statement, the caller's variable holds the result.
    ''' </summary>
    Private Sub P11_PunktKommaWandlung(ByRef KzFunkt As String, _
                                       ByRef S As String)

        Dim x As Byte
        Dim xx As Byte

        If KzFunkt = "PtoK" Then

            For x = 1 To Len(S)
                If Mid(S, x, 1) = "." Then Mid(S, x, 1) = ","
            Next
        Else
            For xx = 1 To Len(S)
                If Mid(S, xx, 1) = "," Then Mid(S, xx, 1) = "."
            Next
        End If
    End Sub

#End Region

End Class
