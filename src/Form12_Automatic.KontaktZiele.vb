' Assigns EEP contact target numbers and key ids to the tracks of a layout XML, then checks the
' references. P12 streams the DSN file into a temporary copy. Nodes outside a track are copied as
' read. Each Gleis outside a Kollektor is buffered in the shared Xml_* arrays and replayed at its
' end tag, with its KontaktZiel text replaced when P16 matched it against the Tak_* target table.
' P16 draws numbers from the running counters EEP_KoZiel_High and EEP_KeyId_High and records key
' ids in the SchaSig_* table. P19 rereads a "_Neu" variant of the layout file to count definitions
' and references per number, while P18 and P23 check the Tak_* table for missing targets and
' unknown routes.
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Convert
Imports System.Text
Imports System.Xml

Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies DSN into PlxTemp1.Xml node by node. A track element is held back in Xml_NodeType,
    ''' Xml_Name, Xml_Value and Xml_KzLeer until its end tag, because its stil and GleisID
    ''' attributes decide whether and how it is written. KzFehler is only set by P95 here; when it
    ''' comes back True the loop is left, and both files are still closed by the Finally block.
    ''' </summary>
    Private Sub P12_KontaktZieleVergeben(ByRef DSN As String, ByRef KzFehler As Boolean)

        Dim KzGleis As Boolean = False
        Dim KzKontZiel As Boolean
        Dim KzKeyId As Boolean
        Dim KzKollektor As Boolean = False
        ' Empty flag of the most recently read element; it is copied to every buffered entry so
        ' the replay knows where to close an empty element.
        Dim KzLeer As Boolean
        Dim VI As Short

        Dim XmlRead As XmlTextReader = New XmlTextReader(DSN)
        XmlRead.XmlResolver = Nothing
        Dim XmlWrite As XmlTextWriter = New XmlTextWriter(Pfad_PlanEx & "TempFile\PlxTemp1.Xml", XMLCodeAuswahl)
        Try
        KzLeer = XmlRead.IsEmptyElement
        AnzReads = 0
        Plx_VersNr = Nothing
        XmlWrite.WriteStartDocument()

        Do While XmlRead.Read
            AnzReads = AnzReads + 1

            Select Case XmlRead.NodeType

                Case XmlNodeType.EndElement
                    ' The Gleis end tag itself is never buffered; it triggers evaluation and
                    ' replay of the buffered element. Inside a Kollektor, Gleis elements are
                    ' copied directly like any other node.
                    If XmlRead.Name = "Gleis" And Not KzKollektor Then
                        KzGleis = False
                        KzKontZiel = False
                        P14_EEPStilNummerSeparieren()

                        ' Only stil 101, 127, 319 and 320 get a track number derived from the Pos
                        ' entry. When P21 leaves no version (a negative id), they also get a
                        ' contact target check.
                        If EEP_Stil = "101" Or EEP_Stil = "127" Or EEP_Stil = "319" Or EEP_Stil = "320" Then
                            P15_PlxGleisNummerSeparieren()      'Plx-GleisNummer aus Gleis-Id separieren
                            P21_PlxGLeisNrErmitteln()           'Form1-GLeisNummer ermitteln
                            If Plx_VersNr = Nothing Then             'Bei Nichtbeachtung nachfolgende Aktionen NICHT ausführen
                                P16_KontaktZielErfordernisPruefen(KzKontZiel, KzKeyId)      'benutztes Kontakt-Ziel / KeyId prüfen
                                If EEP_Stil = "127" Then
                                    P22_GleisIdFuerSchaltAutos()             'Bei Schaltgleisautos die EEPGleisId bereitstellen (für P-Prozedur "04"
                                End If
                            End If
                        End If

                        ' And binds tighter than Or, so the track is replayed when its stil is
                        ' outside the four styles, when P21 left no version, or when characters 2
                        ' and 3 of the version are "00" (e.g. 125 formatted as "000,125").
                        ' Otherwise the buffered track is not written and P95 is called instead.
                        If EEP_Stil <> "101" And EEP_Stil <> "127" And EEP_Stil <> "319" And EEP_Stil <> "320" _
                        Or Plx_VersNr = Nothing Or Mid(Plx_VersNr, 2, 2) = "00" Then

                            For VI = 0 To Xml_Index - 1
                                Select Case Xml_NodeType(VI)
                                    Case XmlNodeType.Element
                                        XmlWrite.WriteStartElement(Xml_Name(VI))
                                        ' An empty element yields no EndElement node from the
                                        ' reader, so it is closed here after its last attribute.
                                        ' The look-ahead at VI + 1 works because P13 always keeps
                                        ' a slot past Xml_Index, and each track start resets the
                                        ' node types to None.
                                        If Xml_NodeType(VI + 1) <> XmlNodeType.Attribute And Xml_KzLeer(VI) Then XmlWrite.WriteEndElement()
                                    Case XmlNodeType.Attribute
                                        XmlWrite.WriteAttributeString(Xml_Name(VI), Xml_Value(VI))
                                        If Xml_NodeType(VI + 1) <> XmlNodeType.Attribute And Xml_KzLeer(VI) Then
                                            XmlWrite.WriteEndElement()
                                        End If
                                    Case XmlNodeType.Text
                                        ' The text following a KontaktZiel element is replaced by
                                        ' the number prepared in P17 when P16 found a target for
                                        ' this track.
                                        If KzKontZiel And Xml_Name(VI - 1) = "KontaktZiel" Then
                                            XmlWrite.WriteString(EEP_KontaktZiel)
                                        Else
                                            XmlWrite.WriteString(Xml_Value(VI))
                                        End If
                                    Case XmlNodeType.EndElement
                                        XmlWrite.WriteEndElement()
                                End Select
                            Next

                            ' Closes the Gleis element whose end tag was not buffered.
                            XmlWrite.WriteEndElement()

                        ElseIf EEP_Stil = "101" Or EEP_Stil = "127" Or EEP_Stil = "319" Or EEP_Stil = "320" Then
                            P95_InfoVersionsKontrolle(KzFehler)             'Info zu nicht beachteten GleisId's
                            Plx_VersNr = Nothing
                            ' Leaving with GoTo still runs the Finally block, so both files are
                            ' closed.
                            If KzFehler Then GoTo Rücksprung

                        End If

                    Else
                        If KzGleis Then
                            Xml_NodeType(Xml_Index) = XmlRead.NodeType
                            Xml_Name(Xml_Index) = XmlRead.Name
                            Xml_Value(Xml_Index) = XmlRead.Value
                            Xml_KzLeer(Xml_Index) = KzLeer
                            P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                        Else
                            ' Outside a track, end tags are written at once; the writer closes
                            ' whichever element is currently open.
                            XmlWrite.WriteEndElement()
                        End If
                    End If
                    ' Reset only after the Kollektor end tag was handled, so every Gleis end tag
                    ' inside it went through the direct-copy branch.
                    If XmlRead.Name = "Kollektor" Then KzKollektor = False

                Case XmlNodeType.Element
                    ' Read before MoveToNextAttribute, since IsEmptyElement is false once the
                    ' reader stands on an attribute.
                    KzLeer = XmlRead.IsEmptyElement
                    If XmlRead.Name = "Kollektor" Then KzKollektor = True
                    If XmlRead.Name = "Gleis" And Not KzKollektor Then
                        KzGleis = True
                        Xml_Index = 0
                        ' Clears node types up to Xml_Dim so entries left by a longer previous
                        ' track cannot look like attributes in the replay look-ahead.
                        Do Until Xml_Index > Xml_Dim
                            Xml_NodeType(Xml_Index) = Nothing
                            Xml_Index = Xml_Index + 1
                        Loop
                        Xml_Index = 0
                    End If
                    If KzGleis Then
                        ' The element and each of its attributes take one entry each, all carrying
                        ' the element's empty flag.
                        Xml_NodeType(Xml_Index) = XmlRead.NodeType
                        Xml_Name(Xml_Index) = XmlRead.Name
                        Xml_Value(Xml_Index) = XmlRead.Value
                        Xml_KzLeer(Xml_Index) = KzLeer
                        P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                        Do While XmlRead.MoveToNextAttribute
                            Xml_NodeType(Xml_Index) = XmlRead.NodeType
                            Xml_Name(Xml_Index) = XmlRead.Name
                            Xml_Value(Xml_Index) = XmlRead.Value
                            Xml_KzLeer(Xml_Index) = KzLeer
                            P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                        Loop
                    Else
                        XmlWrite.WriteStartElement(XmlRead.Name)            'Nodetype = element
                        Do While XmlRead.MoveToNextAttribute
                            XmlWrite.WriteAttributeString(XmlRead.Name, XmlRead.Value)      'NodeType = attribute
                        Loop
                        If KzLeer Then XmlWrite.WriteEndElement()                           'NodeType = endElement (bei empty)
                    End If

                Case XmlNodeType.Text
                    If KzGleis Then
                        Xml_NodeType(Xml_Index) = XmlRead.NodeType
                        Xml_Name(Xml_Index) = XmlRead.Name
                        Xml_Value(Xml_Index) = XmlRead.Value
                        Xml_KzLeer(Xml_Index) = KzLeer
                        P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                    Else
                        XmlWrite.WriteString(XmlRead.Value)      'NodeType = Text
                    End If
            End Select
        Loop

        Finally
            XmlRead.Close()

            XmlWrite.Close()
        End Try

Rücksprung:

    End Sub

    ''' <summary>
    ''' Advances the buffer index x and grows the four Xml_* arrays by ten when x reaches d - 1, so
    ''' a free slot always remains after the last entry. Example: d = 10 and x = 9 give d = 20, an
    ''' array upper bound of 20, and x = 10.
    ''' </summary>
    Private Sub P13_NaechsterTabellenPlatz(ByRef x As Long, ByRef d As Long)

        If x = d - 1 Then
            d += 10
            ReDim Preserve Xml_NodeType(d), Xml_Name(d), Xml_Value(d), Xml_KzLeer(d)
        End If
        x += 1
    End Sub

    ''' <summary>
    ''' Scans the buffered track for the stil and GleisID attributes; the last occurrence wins.
    ''' EEP_Stil is cleared first, so a track without stil matches none of the styles, while
    ''' EEP_GleisId keeps its previous value when absent.
    ''' </summary>
    Private Sub P14_EEPStilNummerSeparieren()

        Dim VI As Short

        EEP_Stil = Nothing

        For VI = 0 To Xml_Index - 1
            Select Case Xml_Name(VI)
                Case "stil"
                    EEP_Stil = Xml_Value(VI)
                Case "GleisID"
                    EEP_GleisId = Xml_Value(VI)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Takes the value of the entry just before the one whose value is "Pos" as Plx_GleisId.
    ''' Without such an entry, Plx_GleisId keeps its previous value.
    ''' </summary>
    Private Sub P15_PlxGleisNummerSeparieren()

        Dim VI As Short

        For VI = 0 To Xml_Index - 1
            If Xml_Value(VI) = "Pos" Then Plx_GleisId = Xml_Value(VI - 1)
        Next
    End Sub

    ''' <summary>
    ''' Searches the Tak_* table from 0 to Tak_Index for targets with a nonzero number whose type
    ''' and address equal the current track's switching circuit and number. Every match gets the
    ''' same number EEP_KoZiel_High, so one contact target serves all targets on the track, and the
    ''' counter rises only once. Type W always gets a contact target; type X also gets a key id;
    ''' other types get a target only when their function is not K.
    ''' </summary>
    Private Sub P16_KontaktZielErfordernisPruefen(ByRef KzKontZiel As Boolean, ByRef KzKeyId As Boolean)

        Dim TZ As Short
        Dim TZNr As Short
        Dim TZAdr As Short
        Dim TZTyp As Char
        Dim TZ_Typ As Char
        Dim KeyIdMast As Short
        Dim Pos As Short

        KzKontZiel = False
        KzKeyId = False

        For TZ = 0 To Tak_Index
            TZNr = Tak_ZielNr(TZ)
            TZTyp = Tak_ZielTyp(TZ)
            TZAdr = Tak_ZielAdresse(TZ)
            TZ_Typ = Tak_Typ(TZ)

            If Tak_ZielNr(TZ) <> 0 Then
                If Tak_ZielTyp(TZ) = Plx_SchaltKreis And Tak_ZielAdresse(TZ) = Plx_GleisNr Then

                    Select Case Tak_Typ(TZ)

                        Case "W"
                            If Not KzKeyId Then Pos = TZ
                            KzKontZiel = True
                            Tak_EEPKontaktZiel(TZ) = EEP_KoZiel_High
                        Case "X"
                            Pos = TZ
                            KzKeyId = True
                            Tak_EEPKeyId(TZ) = EEP_KeyId_High
                            KzKontZiel = True
                            Tak_EEPKontaktZiel(TZ) = EEP_KoZiel_High
                            ' The switch/signal table receives the contact target number here, not
                            ' the key id.
                            KeyIdMast = EEP_KoZiel_High
                        Case Else
                            If Not KzKeyId Then Pos = TZ
                            If Tak_Funktion(TZ) <> "K" Then
                                KzKontZiel = True
                                Tak_EEPKontaktZiel(TZ) = EEP_KoZiel_High
                            End If

                    End Select

                End If
            End If
        Next

        ' Pos is the "X" entry if one matched, else the last matching entry, and stays 0 when nothing matched. TZNr and TZAdr are used
        ' only when a key id was assigned.
        TZNr = Tak_ZielNr(Pos)
        TZAdr = Tak_ZielAdresse(Pos)

        If KzKontZiel Then
            P17_KontaktZielAufbereiten()
            ' Incremented only after P17 has formatted the current value, so the next matching
            ' track gets the following number.
            EEP_KoZiel_High += 1
        End If

        If KzKeyId Then
            ' Every X match received the same key id, but only one row, for the last X entry, goes
            ' into the SchaSig_* table.
            P24_TabelleSchalterSignale(TZNr, TZAdr, KeyIdMast)
            EEP_KeyId_High += 1
        End If

    End Sub


    ''' <summary>
    ''' Turns EEP_KoZiel_High into the digit string EEP_KontaktZiel (e.g. 42 gives "42"); copying
    ''' stops at the first space.
    ''' </summary>
    Private Sub P17_KontaktZielAufbereiten()

        Dim Lng As Byte
        Dim Pos As Byte

        EEP_KontaktZiel = ""

        Dim Wert As String = EEP_KoZiel_High.ToString("####0")
        Lng = Len(Wert)
        For Pos = 1 To Lng
            If Mid(Wert, Pos, 1) = " " Then Exit Sub
            EEP_KontaktZiel = EEP_KontaktZiel & Mid(Wert, Pos, 1)
        Next

    End Sub


    ''' <summary>
    ''' Checks Tak_* entries 1 to Tak_Index: every entry whose function is not K, U or X must have
    ''' received a contact target. The first gap sets KzFehler and returns its address in
    ''' FehlZielAdr, which is otherwise left unchanged.
    ''' </summary>
    Private Sub P18_KontaktZielVollstaendigkeitPruefen(ByRef KzFehler As Boolean, ByRef FehlZielAdr As Short)

        Dim TZ As Short

        KzFehler = False

        For TZ = 1 To Tak_Index
            If Tak_Funktion(TZ) <> "K" And Tak_Funktion(TZ) <> "U" And Tak_Funktion(TZ) <> "X" Then
                If Tak_EEPKontaktZiel(TZ) = Nothing Then
                    FehlZielAdr = Tak_ZielAdresse(TZ)
                    KzFehler = True
                    Exit Sub
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Counts definitions and references for each contact target number 1 to EEP_KoZiel_High in the
    ''' rewritten layout, remembering the last GleisID seen for each. Definitions (primary) are the
    ''' text of KontaktZiel elements. References (secondary) are KontaktZiel attributes and
    ''' SignalData values above 65535. A number that is referenced but never defined, or defined
    ''' more than once, is reported through P19A and ends the check with KzFehler True.
    ''' </summary>
    Private Sub P19_ReferenzenAbgleich(ByRef DSN As String, ByRef KzFehler As Boolean)
        Const FNr0004 As Byte = 1
        Const FNr0008 As Byte = 2
        Const FNrUeb As Byte = 3

        Dim ZielNr As Long
        Dim SigDat As Long
        Dim KzKoZiBeleg As Short = 0

        ' Indexed by contact target number, 0 to EEP_KoZiel_High.
        Dim AnzKoZi_Prim(EEP_KoZiel_High) As Short
        Dim AnzKoZi_Sek(EEP_KoZiel_High) As Short
        Dim GlIdKoZi_Prim(EEP_KoZiel_High) As String
        Dim GlIdKoZi_Sek(EEP_KoZiel_High) As String
        Dim AbgleichKo(EEP_KoZiel_High) As Short

        Dim VZ As Long
        Dim FNr As Byte
        Dim GlIdAkt As String

        Dim DS As String

        Dim XmlRead As XmlTextReader

        For VZ = 0 To EEP_KoZiel_High
            AnzKoZi_Prim(VZ) = Nothing
            AnzKoZi_Sek(VZ) = Nothing

        Next

        DS = ""

        ' Inserts "_Neu" before each dot of the layout name, e.g. "Anlage.anl" becomes
        ' "Anlage_Neu.anl".
        For VZ = 1 To Len(GlAnl_EEPAnlage)
            If Mid(GlAnl_EEPAnlage, VZ, 1) = "." Then DS += "_Neu"
            DS += Mid(GlAnl_EEPAnlage, VZ, 1)
        Next

        XmlRead = New XmlTextReader(DS)
        Try
        XmlRead.XmlResolver = Nothing

        Do While XmlRead.Read

            Select Case XmlRead.NodeType

                Case XmlNodeType.Element

                    If XmlRead.Name = "Gleis" Then
                        Do While XmlRead.MoveToNextAttribute
                            ' GlIdAkt keeps the id of the latest Gleis and is credited to every
                            ' contact target found until the next one.
                            If XmlRead.Name = "GleisID" Then GlIdAkt = XmlRead.Value
                        Loop
                    End If

                    If XmlRead.Name = "KontaktZiel" Then
                        ' ReadElementString returns the element's text, the defined number, and
                        ' moves the reader past the KontaktZiel element.
                        VZ = CShort(XmlRead.ReadElementString)
                        AnzKoZi_Prim(VZ) += 1
                        GlIdKoZi_Prim(VZ) = GlIdAkt
                    End If

                    Do While XmlRead.MoveToNextAttribute
                        If XmlRead.Name = "KontaktZiel" Then
                            VZ = CShort(XmlRead.Value)
                            AnzKoZi_Sek(VZ) += 1
                            GlIdKoZi_Sek(VZ) = GlIdAkt
                        End If

                        If XmlRead.Name = "SignalData" Then
                            ' Values above 65535 encode a key id. Above 131071 the value is
                            ' reduced by 131071, otherwise by 65536, so 65540 gives 4 and 131080
                            ' gives 9. P47 maps that key id to a contact target number, which is
                            ' counted only when in range.
                            ZielNr = ToInt32(XmlRead.Value)
                            If ZielNr > 65535 Then
                                If ZielNr > 131071 Then
                                    SigDat = ZielNr - 131071
                                Else
                                    SigDat = ZielNr - 65536
                                End If

                                P47_KontaktAdresseAusKeyId(SigDat, VZ)
                                If VZ <= EEP_KoZiel_High Then AnzKoZi_Sek(VZ) += 1
                            End If

                        End If
                    Loop

            End Select
        Loop

        Finally
            XmlRead.Close()
        End Try

        KzFehler = False
        ' Number 0 is skipped, and only the first error found is reported.
        For VZ = 1 To EEP_KoZiel_High
            FNr = Nothing
            Select Case AnzKoZi_Prim(VZ)

                Case 0                               'Alle Kontaktziele exitpot, deshalb auf Null

                    If AnzKoZi_Sek(VZ) <> Nothing Then
                        FNr = FNr0004
                        P19A_FehlerAnzeige(FNr, VZ, AnzKoZi_Sek(VZ), GlIdKoZi_Sek(VZ))
                        KzFehler = True
                        GoTo QuelBereichErreicht
                    End If

                Case 1                              'Alle SetSensKontaktziele exitpot
                    If AnzKoZi_Sek(VZ) = Nothing Then FNr = FNr0008

                Case Else
                    FNr = FNrUeb
                    P19A_FehlerAnzeige(FNr, VZ, Nothing, GlIdKoZi_Prim(VZ))
                    KzFehler = True
                    GoTo QuelBereichErreicht
            End Select

        Next

QuelBereichErreicht:

    End Sub

    ''' <summary>
    ''' Fills the shared error fields for one of three codes after P98 resets them, then reports
    ''' through P99. The constants must keep the same values as in P19. FNr0004 passes the number,
    ''' the reference count and the GleisID; FNr0008 passes the number only, as a warning; FNrUeb
    ''' passes the number and the GleisID.
    ''' </summary>
    Private Sub P19A_FehlerAnzeige(ByVal FNr As Byte, ByVal x As Short, ByVal zV As Short, ByVal GleisID As String)

        Const FNr0004 As Byte = 1
        Const FNr0008 As Byte = 2
        Const FNrUeb As Byte = 3

        Select Case FNr

            Case FNr0004
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"c
                Fehl_Code = "A-F12-P1901"
                Fehl_Inserts(0) = CStr(x)
                Fehl_Inserts(1) = CStr(zV)
                Fehl_Inserts(2) = GleisID
                Fehl_Detail = True
                P99_FehlerBehandlung()
            Case FNr0008
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "W"c
                Fehl_Code = "W-F12-P1902"
                Fehl_Inserts(0) = CStr(x)
                Fehl_Detail = True
                P99_FehlerBehandlung()
            Case FNrUeb
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"c
                Fehl_Code = "A-F12-P1903"
                Fehl_Inserts(0) = CStr(x)
                Fehl_Inserts(1) = GleisID
                Fehl_Detail = True
                P99_FehlerBehandlung()
        End Select

    End Sub


    ''' <summary>
    ''' Works out the current track number; a track that carries a version gets no further handling.
    ''' For circuit G, when the track is the end track at the StaZi coordinates of Plx_Endgleis, the
    ''' offset between the new and old position is stored per axis whenever a new position is set or
    ''' alignment has taken place.
    ''' </summary>
    Private Sub P20_ReferenzTabellenFuellen()

        P21_PlxGLeisNrErmitteln()             'Form1-GLeisNummer ermitteln

        If Plx_VersNr <> Nothing Then Exit Sub 'Bei Nichtbeachtung keine weiteren Aktionen 
        If Plx_SchaltKreis = "G" Then

            If Plx_GleisNr = GlAnl_GleisNummer(StaZi_Gleis_X(Plx_Endgleis), StaZi_Gleis_Y(Plx_Endgleis)) Then
                If Plx_NeuePos_X <> Nothing Or KzAusrichtErfolgt Then Plx_Diff_X = Plx_NeuePos_X - Plx_Pos_X
                If Plx_NeuePos_Y <> Nothing Or KzAusrichtErfolgt Then Plx_Diff_Y = Plx_NeuePos_Y - Plx_Pos_Y
            End If
        End If

    End Sub


    ''' <summary>
    ''' Parses Plx_GleisId as a number times ten, after turning dots into commas in place. ToSingle
    ''' uses the current culture, so the comma must be that culture's decimal separator. A positive
    ''' value becomes the version string Plx_VersNr. A negative value clears the version and splits
    ''' its magnitude, by range, into a track number and the letters for track system and switching
    ''' circuit.
    ''' </summary>
    Private Sub P21_PlxGLeisNrErmitteln()

        Dim Pos As Byte
        Dim Lng As Byte
        Dim Wert As Single

        Lng = Len(Plx_GleisId)
        For Pos = 1 To Lng
            If Mid(Plx_GleisId, Pos, 1) = "." Then Mid(Plx_GleisId, Pos, 1) = ","
        Next
        Wert = ToSingle(Plx_GleisId) * 10        'Mögliches Trennzeichen überspringen

        If Wert > 0 Then
            Plx_VersNr = Wert.ToString("000,000")
        Else
            Plx_VersNr = Nothing
            ' Example: "-2512.3" gives 25123, which falls in the second range: track 5123, system
            ' S, circuit M.
            Wert = ToSingle(CDbl(Plx_GleisId) * -1) * 10

            Select Case Wert
                Case Is < 20001
                    Plx_GleisNr = Wert - 1000
                    Plx_GleisSystem = "G"
                    Plx_SchaltKreis = "G"
                Case Is < 50001
                    Plx_GleisNr = Wert - 20000
                    Plx_GleisSystem = "S"
                    Plx_SchaltKreis = "M"
                Case Is < 60001
                    Plx_GleisNr = Wert - 50000
                    Plx_GleisSystem = "B"
                    Plx_SchaltKreis = "A"
                Case Else
                    Plx_GleisNr = Wert - 60000
                    Plx_GleisSystem = "B"
                    Plx_SchaltKreis = "B"
            End Select

        End If

    End Sub


    ''' <summary>
    ''' EEP_GleisId is copied only for circuit M and only when the track number equals
    ''' AdrSchaltAuto.
    ''' </summary>
    Private Sub P22_GleisIdFuerSchaltAutos()

        'Bereitstellung EEP-GleisId Schaltgleisauto als Schaltadresse "K..." für alle SchaltKreise

        If Plx_SchaltKreis = "M" Then If AdrSchaltAuto = Plx_GleisNr Then EEP_AdrSchAuto = EEP_GleisId
    End Sub


    ''' <summary>
    ''' Checks that the route named in each Tak_Route entry 1 to Tak_Index exists among
    ''' EEP_RoutenName 1 to EEP_RoutenAnz; the name starts at character 4. Example: "R: Nord" has
    ''' length 7, so Lng is 4 and "Nord" is compared. The first unknown route sets KzFehler and
    ''' FehlerRoute. KzFehler is not cleared here, so a True passed in stays True.
    ''' </summary>
    Private Sub P23_RoutenPruefung(ByRef KzFehler As Boolean, ByRef FehlerRoute As String)

        Dim Ziel As Short
        Dim Lng As Short
        Dim Re As Byte

        For Ziel = 1 To Tak_Index
            If Len(RTrim(Tak_Route(Ziel))) <> Nothing Then
                Lng = Len(RTrim(Tak_Route(Ziel))) - 3
                For Re = 1 To EEP_RoutenAnz
                    If Mid(Tak_Route(Ziel), 4, Lng) = RTrim(EEP_RoutenName(Re)) Then GoTo RouteOK
                Next
                KzFehler = True
                FehlerRoute = RTrim(Mid(Tak_Route(Ziel), 4, Lng))
                Exit For
            End If
RouteOK:
        Next

    End Sub


    ''' <summary>
    ''' Formats EEP_KeyId_High into EEP_KeyId and appends a row to the SchaSig_* table: the target
    ''' number as four digits (7 gives "0007"), the key id, the track number and the contact target.
    ''' P25 then advances the index.
    ''' </summary>
    Private Sub P24_TabelleSchalterSignale(ByVal ZielNr As Short, ByVal ZielGleisNr As Short, ByVal KontaktZiel As Short)

        EEP_KeyId = ""
        Dim Pos As Byte
        Dim Lng As Byte

        Dim Wert As String = EEP_KeyId_High.ToString("###0")

        Lng = Len(Wert)
        For Pos = 1 To Lng
            If Mid(Wert, Pos, 1) = " " Then GoTo Fuellen
            EEP_KeyId = EEP_KeyId & Mid(Wert, Pos, 1)
        Next

Fuellen:
        SchaSigNr(SchaSig_Index) = ZielNr.ToString("0000")
        SchaSigId(SchaSig_Index) = CShort(EEP_KeyId)
        SchaSigGlNr(SchaSig_Index) = ZielGleisNr
        SchaSigKonZi(SchaSig_Index) = KontaktZiel
        P25_NaechsterTabPlatzSchalterSignale()

    End Sub

    ''' <summary>
    ''' Moves to the next row and grows the four arrays by ten once the index passes their upper
    ''' bound, so SchaSig_Index always names a writable free row.
    ''' </summary>
    Private Sub P25_NaechsterTabPlatzSchalterSignale()

        SchaSig_Index += 1

        If SchaSig_Index > SchaSig_Dim Then
            SchaSig_Dim += 10
            ReDim Preserve SchaSigNr(SchaSig_Dim), SchaSigId(SchaSig_Dim), SchaSigGlNr(SchaSig_Dim), SchaSigKonZi(SchaSig_Dim)
        End If

    End Sub

    ''' <summary>
    ''' Appends one line signal and its key id, then advances through P27 the same way P25 does for
    ''' the switch table.
    ''' </summary>
    Private Sub P26_TabelleStreckenSignale(ByVal StreSig As String, ByVal StreSigKeyId As Short)

        StreSigNr(StreSig_Index) = StreSig
        StreSigId(StreSig_Index) = StreSigKeyId
        P27_NaechsterTabPlatzStreckenSignale()

    End Sub

    Private Sub P27_NaechsterTabPlatzStreckenSignale()

        StreSig_Index += 1

        If StreSig_Index > StreSig_Dim Then
            StreSig_Dim += 10
            ReDim Preserve StreSigNr(StreSig_Dim), StreSigId(StreSig_Dim)
        End If

    End Sub

End Class
