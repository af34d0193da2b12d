' Converts the track file PlxTemp2.Xml into a new EEP layout file, copying every node it
' recognises and rebuilding each top-level "Gleis" element on the way. A Gleis section is first
' held in the shared Xml_NodeType/Xml_Name/Xml_Value/Xml_KzLeer tables; at its end tag the section
' is adjusted by style, circuit, contacts and GBS symbols, replayed, and followed by the contacts
' queued in Plx_Kontakte. P31 sends each matching contact record to a builder by type, and P40
' fills KonParmValue for switch contacts and appends them to Plx_Kontakte. P28 fills the
' switch-signal table from the GBS entries, and P32 collects the sound names that signals in DiPla
' need.
Option Strict Off
Option Explicit On
Imports System.Xml
Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    'Anlagendaten einlesen (aus Xml-Datei "Xml_Read_EEP") (Externdefinition EEP)

    'Sounds EEP-Formatierung

    '----------------------------------------------------------------------
    'Deklaration/Dimensionierung Xml-Teil

    'Weichen Grundstellung

    'Kontakte aufbereiten

    Private Sub P28_TabelleGBSSignale()

        ' For each GBS entry 1..GBS_Index, gives it the next free key id and contact-target number
        ' from EEP_KeyId_High and EEP_KoZiel_High, then copies signal number, key id, track and
        ' target into the SchaSig tables at SchaSig_Index. P25_NaechsterTabPlatzSchalterSignale is
        ' called after each copy to move on to the next table slot.
        Dim i2 As Byte
        Dim Txt As String

        For i1 As Short = 1 To PlanEx_Main.GBS_Index

            'KeyId-Nummer addieren
            PlanEx_Main.GBS_KeyIdNr(i1) = ""
            ' "###0" writes the number without group separators or padding, e.g. 57 gives "57".
            ' The loop copies characters up to the first space, so the whole string is taken.
            Txt = EEP_KeyId_High.ToString("###0")
            For i2 = 1 To Len(Txt)
                If Mid(Txt, i2, 1) = " " Then Exit For
                PlanEx_Main.GBS_KeyIdNr(i1) = PlanEx_Main.GBS_KeyIdNr(i1) & Mid(Txt, i2, 1)
            Next
            'KontaktZiel-Nummer
            PlanEx_Main.GBS_KoZiNr(i1) = ""
            Txt = EEP_KoZiel_High.ToString("###0")
            For i2 = 1 To Len(Txt)
                If Mid(Txt, i2, 1) = " " Then Exit For
                PlanEx_Main.GBS_KoZiNr(i1) = PlanEx_Main.GBS_KoZiNr(i1) & Mid(Txt, i2, 1)
            Next

            ' The signal number is zero-padded to four digits, e.g. 12 becomes "0012".
            SchaSigNr(SchaSig_Index) = PlanEx_Main.GBS_SigNr(i1).ToString("0000")
            SchaSigId(SchaSig_Index) = PlanEx_Main.GBS_KeyIdNr(i1)
            SchaSigGlNr(SchaSig_Index) = PlanEx_Main.GBS_GleisNr(i1)
            SchaSigKonZi(SchaSig_Index) = PlanEx_Main.GBS_KoZiNr(i1)
            P25_NaechsterTabPlatzSchalterSignale()

            ' Both counters move up once per GBS entry, so three entries starting at 57 use ids
            ' 57, 58 and 59 and leave the counter at 60.
            EEP_KeyId_High = EEP_KeyId_High + 1S
            EEP_KoZiel_High = EEP_KoZiel_High + 1S
        Next i1

    End Sub

    ''' <summary>
    ''' Streams PlxTemp2.Xml node by node into the new file. Nodes outside a Gleis section are
    ''' written directly. Nodes inside one are buffered, then rewritten at the Gleis end tag
    ''' together with the contacts built for it. A set KzFehler after contact building or the
    ''' compatibility check stops the run.
    ''' </summary>
    Private Sub P30_NeueEEPAnlageAufbauen(ByRef DSN As String)

        Dim GlAnlNew As String = ""
        Dim enc As New System.Text.UTF8Encoding

        ' These are Static, so their values persist between calls; the assignments below reset
        ' them so a run starts outside any Gleis or Kollektor.
        Static KzOff, KzGleisAbschn, KzKollektor As Boolean

        'Xml-reader/writer deklarieren
        Dim xmlread As XmlTextReader

        Dim xmlwrite As XmlTextWriter = Nothing
        Dim i1 As Long
        Dim NodeType As XmlNodeType
        Dim KzLeer As Boolean

        KzKollektor = False
        KzOff = False

        KzGleisAbschn = False
        KzKollektor = False

        '----------------------------------------------------------------------
        'Name der neuen Anlagendatei ermitteln
        If HoechsteZugID = 0 Then
            'Test-Modus
            PlanEx_Main.P98_FehlerBehandlungGrundstellen()
            PlanEx_Main.Fehl_Art = "H"c
            PlanEx_Main.Fehl_Code = "H-F12-P3001"
            PlanEx_Main.Fehl_Detail = True
            PlanEx_Main.P99_FehlerBehandlung()

            ' In test mode an "H" message is raised first, then "_Neu" is inserted before every
            ' dot of the layout name, e.g. "Anlage.anl3" becomes "Anlage_Neu.anl3" and "a.b.c"
            ' becomes "a_Neu.b_Neu.c".
            For i1 = 1 To Len(PlanEx_Main.GlAnl_EEPAnlage)
                If Mid(PlanEx_Main.GlAnl_EEPAnlage, i1, 1) = "." Then
                    GlAnlNew = GlAnlNew & "_Neu"
                End If
                GlAnlNew = GlAnlNew & Mid(PlanEx_Main.GlAnl_EEPAnlage, i1, 1)
            Next i1
        Else
            'Normal-Modus
            GlAnlNew = PlanEx_Main.Pfad_PlanEx & "TempFile\PlxTemp3.Xml"
        End If

        '----------------------------------------------------------------------
        'Deklaration/Dimensionierung Xml-Teil (Datenzugriff)
        ReDim Xml_NodeType(1)
        ' The buffer tables restart with two slots; Xml_Index counts the nodes stored for the
        ' current Gleis, and P13_NaechsterTabellenPlatz is given Xml_Index and Xml_Dim after each
        ' stored node.
        ReDim Xml_Name(1)
        ReDim Xml_Value(1)
        ReDim Xml_KzLeer(1)

        Xml_Dim = 1
        Xml_Index = 0

        '---------------------------------------------------------------------
        'xml-reader (öffnen); xml-writer deklarieren
        xmlread = New XmlTextReader(PlanEx_Main.Pfad_PlanEx & "TempFile\PlxTemp2.Xml")
        Try
        ' With no resolver the reader does not fetch external resources such as DTDs referenced by
        ' the input.
        xmlread.XmlResolver = Nothing
        ' A UTF8Encoding built with no arguments writes no byte-order mark.
        xmlwrite = New XmlTextWriter(GlAnlNew, enc)

        '----------------------------------------------------------------------
        'Einlesen EEP-Gleisabschnitts-Definition
        KzLeer = xmlread.IsEmptyElement
        AnzReads = 0
        xmlwrite.WriteStartDocument()

        ' Each node is routed by type; the Kollektor and Gleis flags decide whether it is written
        ' at once or buffered.
        Do While xmlread.Read

            AnzReads = AnzReads + 1

            Select Case xmlread.NodeType
                Case XmlNodeType.EndElement

                    ' A Gleis end tag inside a Kollektor is not a section end; it falls through to
                    ' the Else branch below and is written directly.
                    If xmlread.Name = "Gleis" And KzKollektor = False Then
                        'Gleis-Ende erreicht

                        KzGleisAbschn = False
                        Plx_KontInd = 0

                        'Stil-Nummer separieren
                        P14_EEPStilNummerSeparieren()

                        ' Only these four style numbers get the track, switch, height and contact
                        ' processing; other Gleis sections are still checked and replayed
                        ' unchanged.
                        If (EEP_Stil = "101" Or EEP_Stil = "127" Or EEP_Stil = "319" Or EEP_Stil = "320") Then
                            'zur Zeit nur Weichen in die Planung einfließen lassen

                            'Bearbeitung: Gleisabschnitt
                            'Gleisnummer separieren
                            P15_PlxGleisNummerSeparieren()

                            'Plx-Gleisnummer und Schaltkreis (M oder L) ermitteln
                            P21_PlxGLeisNrErmitteln()

                            'Stil einsetzen (Weiche)
                            P53_GleisStilEinsetzen()

                            If Plx_SchaltKreis = "M" Then
                                'Grundstellung ermitteln
                                P51_WeichenGrundstSKMVeraendern()
                            End If

                            'Ausstreigsgleis: EEP-Adressen-Versatz hinzufügen
                            If Plx_SchaltKreis = "G" Then
                                'EEP-Adressversatz einfüügen
                                P55_AdressVersatzUndOberleitung()

                                'Laternen-Standorte verändern
                                P58_LaternenPositionenVeraendern()
                            End If

                            'Kontakte und Signale des aktuellen Gleises hinzufügen
                            For i1 = 0 To PlanEx_Main.Tak_Index
                                ' A contact record belongs to this track when its address type
                                ' equals the circuit letter and its address equals the track
                                ' number. P31 clears KzFehler before building, so the flag read
                                ' here reflects only the contact just built.
                                If PlanEx_Main.Tak_KontaktAdresseTyp(i1) = Plx_SchaltKreis And PlanEx_Main.Tak_KontaktAdresse(i1) = Plx_GleisNr Then
                                    P31_KontakteUndSignaleErstellen(i1)
                                    If PlanEx_Main.KzFehler = True Then Exit Do
                                End If
                            Next i1
                            'GBS-Höhe auf BergAnfHöhe runden
                            P56_GleisHoeheEinsetzen()

                            ' GBS symbols are placed only for circuit "B", and only for GBS
                            ' entries whose track number equals the current one.
                            If Plx_SchaltKreis = "B" Then
                                For i1 = 1 To PlanEx_Main.GBS_Index
                                    'GBS-Symbole aufbereiten
                                    If PlanEx_Main.GBS_GleisNr(i1) = Plx_GleisNr Then
                                        P45A_GBS_SymboleAufstellen(i1)
                                    End If
                                Next
                            End If
                            If PlanEx_Main.GBS_Gewuenscht = True Then
                                P57_GBSHoeheEinsetzen()
                            End If
                        End If


                        'Gleisabschnitt-Fehlerauswertung
                        P59_UnverträglichkeitenPruefen()
                        ' Leaving the loop here ends the conversion; the Finally block still
                        ' closes both reader and writer.
                        If PlanEx_Main.KzFehler = True Then Exit Do

                        'write: Gleis, aufbereitet
                        '--------------------------------
                        'Node 0 bis Gleis-ende ausschreiben (Attribute bis 'Xml_index - 1')
                        For i1 = 0 To Xml_Index - 1
                            ' Replays buffered nodes in read order. Element and attribute slots of
                            ' an empty element close it after its last attribute, because
                            ' XmlTextReader reports no end tag for an empty element.
                            Select Case Xml_NodeType(i1)
                                Case XmlNodeType.Element
                                    'Elementeigenschaft ausschreiben (<Element)
                                    xmlwrite.WriteStartElement(Xml_Name(i1))
                                    ' For an empty element with attributes, the close is deferred
                                    ' to the last attribute; without attributes it closes here.
                                    If Xml_NodeType(i1 + 1) <> XmlNodeType.Attribute And Xml_KzLeer(i1) = True Then
                                        xmlwrite.WriteEndElement()
                                    End If

                                Case XmlNodeType.Attribute
                                    'Attributeigenschaft ausschreiben (Ename="Werte")
                                    xmlwrite.WriteAttributeString(Xml_Name(i1), Xml_Value(i1))

                                    If Xml_NodeType(i1 + 1) <> XmlNodeType.Attribute And Xml_KzLeer(i1) = True Then
                                        xmlwrite.WriteEndElement()
                                    End If

                                Case XmlNodeType.Text
                                    'Textzeile ausschreiben
                                    If KzKollektor = True And Xml_Name(i1 - 1) = "KontaktZiel" Then
                                        xmlwrite.WriteString(EEP_KontaktZiel)
                                    Else
                                        xmlwrite.WriteString(Xml_Value(i1))
                                    End If

                                Case XmlNodeType.EndElement
                                    'End-Element ausschreiben (</Element ..>)
                                    xmlwrite.WriteEndElement()

                            End Select
                        Next i1

                        'ab hier Kontakt ausschreiben
                        '------------------------------------
                        For i1 = 0 To Plx_KontInd - 2 Step 2
                            ' Plx_Kontakte holds name/value pairs, so the loop steps by two: a
                            ' marker opens Kontakt, Meldung, Signal or KontaktZiel, "*End*" closes
                            ' it, and any other name becomes an attribute of the open element. For
                            ' "*AnfZie*" the value is written as the element's text.
                            Select Case Plx_Kontakte(i1)
                                Case "*AnfKon*"
                                    xmlwrite.WriteStartElement("Kontakt")
                                Case "*AnfMel*"
                                    xmlwrite.WriteStartElement("Meldung")
                                Case "*AnfSig*"
                                    xmlwrite.WriteStartElement("Signal")
                                Case "*AnfZie*"
                                    xmlwrite.WriteStartElement("KontaktZiel")
                                    xmlwrite.WriteString(Plx_Kontakte(i1 + 1))
                                Case "*End*"
                                    xmlwrite.WriteEndElement()
                                Case Else
                                    xmlwrite.WriteAttributeString(Plx_Kontakte(i1), Plx_Kontakte(i1 + 1))
                            End Select
                        Next
                        ' Closes the Gleis element itself; its end tag was not buffered, so the
                        ' contacts above end up as its last children.
                        xmlwrite.WriteEndElement()
                    Else
                        ' Inside a Gleis section a nested end tag is buffered; outside one it
                        ' closes the element written directly.
                        If KzGleisAbschn = True Then
                            'GleisAbschnitt ausfüllen
                            Xml_NodeType(Xml_Index) = xmlread.NodeType
                            Xml_Name(Xml_Index) = xmlread.Name
                            Xml_Value(Xml_Index) = xmlread.Value
                            Xml_KzLeer(Xml_Index) = KzLeer
                            P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim) 'Xml-Tabellenplatz addieren
                        Else
                            'Kollektor-Daten ausschreiben
                            xmlwrite.WriteEndElement()
                        End If
                    End If

                    ' Checked after the end tag has been handled, so the Kollektor end tag itself
                    ' is treated as still inside the Kollektor.
                    If xmlread.Name = "Kollektor" Then
                        KzKollektor = False
                    End If

                Case XmlNodeType.Element
                    ' IsEmptyElement must be read before the attribute moves below; it is stored
                    ' with the element and with each of its attributes for the replay.
                    KzLeer = xmlread.IsEmptyElement
                    If xmlread.Name = "Kollektor" Then KzKollektor = True

                    ' A Gleis start outside a Kollektor opens a new section: all slots 0..Xml_Dim
                    ' are marked None, so the replay's look-ahead finds no stale Attribute entry,
                    ' and storing restarts at slot 0.
                    If xmlread.Name = "Gleis" And KzKollektor = False Then
                        'Gleis-Bereich beginnt
                        '---------------------------
                        KzGleisAbschn = True

                        For Xml_Index = 0 To Xml_Dim
                            Xml_NodeType(Xml_Index) = XmlNodeType.None
                        Next
                        Xml_Index = 0
                    End If

                    If KzGleisAbschn = True Then
                        Xml_NodeType(Xml_Index) = xmlread.NodeType
                        Xml_Name(Xml_Index) = xmlread.Name
                        Xml_Value(Xml_Index) = xmlread.Value
                        Xml_KzLeer(Xml_Index) = KzLeer

                        P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)

                        ' Each attribute gets its own slot directly after its element, which is
                        ' the layout the replay's "next is not Attribute" test relies on.
                        While xmlread.MoveToNextAttribute
                            Xml_NodeType(Xml_Index) = xmlread.NodeType
                            Xml_Name(Xml_Index) = xmlread.Name
                            Xml_Value(Xml_Index) = xmlread.Value
                            Xml_KzLeer(Xml_Index) = KzLeer

                            P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                        End While
                    Else
                        'Daten ausschreiben
                        '--------------------
                        xmlwrite.WriteStartElement(xmlread.Name)

                        ' Outside a section the element is copied with all attributes and, if
                        ' empty, closed at once.
                        While xmlread.MoveToNextAttribute
                            xmlwrite.WriteAttributeString(xmlread.Name, xmlread.Value)
                        End While

                        If KzLeer = True Then xmlwrite.WriteEndElement()
                    End If

                ' Text is buffered inside a section and written directly elsewhere.
                Case XmlNodeType.Text
                    'CR ausschreiben
                    If KzGleisAbschn = True Then
                        'in Xml-Tabelle übertragen
                        Xml_NodeType(Xml_Index) = xmlread.NodeType
                        Xml_Name(Xml_Index) = xmlread.Name
                        Xml_Value(Xml_Index) = xmlread.Value
                        Xml_KzLeer(Xml_Index) = KzLeer

                        P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                    Else
                        'ausschreiben
                        xmlwrite.WriteString(xmlread.Value)
                    End If

                ' Whitespace, comments, CDATA, processing instructions and the input's XML
                ' declaration are not copied; WriteStartDocument already supplied a declaration.
                Case Else
            End Select
        Loop

        Finally
            'xml-reader und-writer schließen
            xmlread.Close()
            ' The writer may still be Nothing if the reader or writer setup failed, so it is
            ' closed only when created.
            If xmlwrite IsNot Nothing Then xmlwrite.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Clears KzFehler, then hands contact record x to the builder for its type letter; letters not
    ''' listed, and signal functions not listed, produce nothing. Builders append to Plx_Kontakte,
    ''' which P30 writes after the track.
    ''' </summary>
    Private Sub P31_KontakteUndSignaleErstellen(ByRef x As Short)

        ' The flag is cleared for every contact. The caller stops at the first contact of a
        ' track that sets it.
        PlanEx_Main.KzFehler = False

        Select Case PlanEx_Main.Tak_Typ(x)
            Case "W"c 'Kontakt-Weiche
                'Kontakt-Weiche aufbereiten
                Call P40_WeichenKontaktAufbereiten(x)

            Case "S"c, "Y"c 'Kontakt-Signal / Kontakt-Zuordnung / Kontaktfeld-Signal -> Signal und Kontakt aufbereiten
                ' For types "S" and "Y" the function letter chooses the builder: 1-4, F, H, N, O
                ' and W go to P41; K and U go to P42.
                Select Case PlanEx_Main.Tak_Funktion(x)

                    Case "1"c, "2"c, "3"c, "4"c, "F"c, "H"c, "N"c, "O"c, "W"c
                        Call P41_SignalUndKontaktAufbereiten(x)

                    Case "K"c, "U"c
                        Call P42_KopfSignalAufbereiten(x)
                    Case Else

                End Select

            Case "X"c
                'Schalter-Signal (alleine)
                P44_SchalterSignaleSteuerstrecken(x)

            Case "B"c 'GBS- / Schalttafel-Symbol
                Call P45B_GBS_SymboleSchalten(x)

            Case "G"c
                'Stecken / Gleis-Geschwindigkeit
                Call P48_KontakteStreckenGeschwindigkeit(x)

            Case "O"c 'Sound-Kontakt aufbereiten
                Call P49_KontakteSounds(x)

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' For each DiPla entry 0..DiPla_Index-1, adds its main-signal sound (flag H) and route-signal
    ''' sound (flag F) to EEP_SoundName when not yet listed, marking each added name in
    ''' EEP_SoundNeu. The list is 1-based up to EEP_SoundAnz and is searched linearly.
    ''' </summary>
    Private Sub P32_SoundsErmitteln()

        Dim i2 As Byte
        Dim Kz As Boolean


        For i1 As Byte = 0 To PlanEx_Main.DiPla_Index - 1

            Kz = False

            'Hauptzugsignal
            'jeweilige Soundnames durchmustern
            If PlanEx_Main.DiPla_KzSoundH(i1) = True Then
                ' Names added earlier in this run are in the list too, so a name shared by several
                ' signals is added once: with list ["A"] and H = F = "B", H adds "B" as entry 2
                ' and F then finds it.
                For i2 = 1 To EEP_SoundAnz
                    If EEP_SoundName(i2) = PlanEx_Main.DiPla_SoundNameH(i1) Then
                        Kz = True
                        Exit For
                    End If
                Next
                If Kz = False Then
                    'neuen Eintrag aufnehmen
                    EEP_SoundAnz = EEP_SoundAnz + 1
                    ' Both arrays grow by one with Preserve, keeping earlier entries and their
                    ' flags aligned by index.
                    ReDim Preserve EEP_SoundName(EEP_SoundAnz)
                    ReDim Preserve EEP_SoundNeu(EEP_SoundAnz)
                    EEP_SoundName(EEP_SoundAnz) = PlanEx_Main.DiPla_SoundNameH(i1)
                    EEP_SoundNeu(EEP_SoundAnz) = True
                End If
            End If

            'Fahrstrassen-Signal
            'jeweilige Soundnames durchmustern
            Kz = False
            ' Kz was reset above so the result of the main-signal search does not carry over.
            If PlanEx_Main.DiPla_KzSoundF(i1) = True Then
                For i2 = 1 To EEP_SoundAnz
                    If EEP_SoundName(i2) = PlanEx_Main.DiPla_SoundNameF(i1) Then
                        Kz = True
                        Exit For
                    End If
                Next
                If Kz = False Then
                    'neuen Eintrag aufnehmen
                    EEP_SoundAnz = EEP_SoundAnz + 1
                    ReDim Preserve EEP_SoundName(EEP_SoundAnz)
                    ReDim Preserve EEP_SoundNeu(EEP_SoundAnz)
                    EEP_SoundName(EEP_SoundAnz) = PlanEx_Main.DiPla_SoundNameF(i1)
                    EEP_SoundNeu(EEP_SoundAnz) = True
                End If
            End If

        Next i1

    End Sub


    ''' <summary>
    ''' Builds the parameter set of switch contact x in KonParmValue and appends it to Plx_Kontakte
    ''' between "*AnfKon*" and "*End*". A "$" in third position of Route or Filter marks a reset
    ''' contact: P80 records it and the two-character prefix and "$" are cut off. A lock contact
    ''' ("S" second) for a train not in ZugTab produces no contact.
    ''' </summary>
    Private Sub P40_WeichenKontaktAufbereiten(ByVal x As Short)
        Dim Zi1 As Short
        Dim KoLen As Short
        Dim Durchm As Single
        Dim V1 As Byte
        Dim Kz As Boolean
        Dim DurchmTx As String
        Dim MaxDurchm As Single
        Dim Txt1 As String
        'Kontakt-Parameter aufbereiten -> Zusätzlich Postscript

        'Vorgaben
        If (PlanEx_Main.Tak_Filter(x) = "" Or PlanEx_Main.Tak_Filter(x) = Nothing) And (PlanEx_Main.Tak_Route(x) = "" Or PlanEx_Main.Tak_Route(x) = Nothing) Then
        ElseIf PlanEx_Main.Tak_Filter(x) = "" Or PlanEx_Main.Tak_Filter(x) = Nothing Then
            ' Route is used only when Filter is empty; Filter, when present, takes this branch's
            ' place.
            If Len(RTrim(PlanEx_Main.Tak_Route(x))) > 2 Then
                'Lösch-Kontakt für Flankensteuerung auf Weichen-Stellung
                If Mid(PlanEx_Main.Tak_Route(x), 3, 1) = "$" Then
                    ' KoLen is the trimmed length minus the three prefix characters, e.g. "xx$123"
                    ' gives 3 and leaves Route as "123".
                    KoLen = Len(RTrim(PlanEx_Main.Tak_Route(x))) - 3

                    Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Route(x), KoLen)
                    PlanEx_Main.Tak_Route(x) = Mid(PlanEx_Main.Tak_Route(x), 4, KoLen)
                End If
            End If
        ElseIf Len(RTrim(PlanEx_Main.Tak_Filter(x))) > 2 Then
            'Lösch-Kontakt für Flankensteuerung auf Zug-Relation
            If Mid(PlanEx_Main.Tak_Filter(x), 3, 1) = "$" Then
                KoLen = Len(RTrim(PlanEx_Main.Tak_Filter(x))) - 3
                ' A second character "S" makes this a lock contact, which goes through the train
                ' check before being recorded.
                If Mid(PlanEx_Main.Tak_Filter(x), 2, 1) = "S" Then GoTo Sperre_Kontakt

                Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Filter(x), KoLen)
                PlanEx_Main.Tak_Filter(x) = Mid(PlanEx_Main.Tak_Filter(x), 4, KoLen)
            End If
        End If
        GoTo Kontakt_Aufbereiten

' Txt1 is "#" plus the filter after the prefix, e.g. "?S$ICE" gives "#ICE".
Sperre_Kontakt:
        'Sperr-Kontakt nur, wenn der Zug in der Zugtabelle vorhanden ist
        Txt1 = "#" & Mid(PlanEx_Main.Tak_Filter(x), 4, KoLen)
        For Zi1 = 0 To PlanEx_Main.ZugInd - 1
            If Len(Txt1) <= Len(RTrim(PlanEx_Main.ZugTab(Zi1))) Then
                ' The match is a prefix test on the ZugTab entry, so "#ICE" also matches an entry
                ' beginning "#ICE2".
                If Txt1 = Mid(PlanEx_Main.ZugTab(Zi1), 1, Len(Txt1)) Then
                    Call P80_GesetzteKontakteMerken(x, PlanEx_Main.Tak_Filter(x), KoLen)
                    PlanEx_Main.Tak_Filter(x) = Mid(PlanEx_Main.Tak_Filter(x), 4, KoLen)
                    GoTo Kontakt_Aufbereiten
                End If
            End If
        Next Zi1
        ' No train matched: nothing is recorded or queued for this contact.
        Exit Sub

Kontakt_Aufbereiten:

        'Durchmesser berechnen
        Durchm = PlanEx_Main.Tak_AdrInGleis(x) * 100.0F

        '----------------------------------------------------------------------
        'Kontakte sortieren
        DurchmTx = Durchm.ToString
        ' The position is scaled by 100, e.g. 0.5 gives 50; P11 with "KtoP" turns a culture
        ' decimal comma into a point for the EEP file.
        P11_PunktKommaWandlung("KtoP", DurchmTx) 'Komma --> Punkt konvertieren
        KonParmValue(0) = DurchmTx 'Durchmesser übertragen (wandeln und übertragen)

        ' Direction 0 sets flags 1/0 in slots 2 and 3, any other value 0/1.
        If PlanEx_Main.Tak_Richtung(x) = 0 Then 'STW-Förderrichtung richtig
            KonParmValue(2) = "1"
            KonParmValue(3) = "0"
        Else
            KonParmValue(2) = "0"
            KonParmValue(3) = "1"
        End If

        'Kontaktanfang oder Kontaktende
        If PlanEx_Main.Tak_AnfangOderEnde(x) = "A" Then
            KonParmValue(6) = "0"
        Else
            KonParmValue(6) = "1"
        End If

        'Route ?
        '---------
        If PlanEx_Main.Tak_Route(x) = "" Then
            ' An empty route gives "0"; otherwise P70 resolves the (possibly stripped) route text
            ' to an EEP route number.
            KonParmValue(7) = "0"
        Else
            P70_RoutenNummerErmitteln(PlanEx_Main.Tak_Route(x), EEP_RoutenNummer)
            KonParmValue(7) = EEP_RoutenNummer
        End If

        'Verzögerung
        DurchmTx = PlanEx_Main.Tak_Verzoegerung(x).ToString
        P11_PunktKommaWandlung("KtoP", DurchmTx) 'Komma --> Punkt konvertieren
        KonParmValue(10) = DurchmTx 'Verzögerung übertragen (wandeln und übertragen)

        'weitere Parameter übertragen
        Select Case PlanEx_Main.Tak_Funktion(x)

            ' F, A and K map to 1, 2 and 3; any other letter leaves slot 19 with whatever it held
            ' before this call.
            Case "F"c 'Fahr- / Rangier-Weichen - Haupt- / Beipkontakt
                KonParmValue(19) = "1"
            Case "A"c 'Stellwerk-Weichen - Haupt- / Beipkontakt
                KonParmValue(19) = "2"
            Case "K"c 'Anlagen-Weichen - Haupt- / Beipkontakt
                KonParmValue(19) = "3"
        End Select
        ' A slot 19 value below "0" or above "9" raises message A-F12-P4001 with the record index
        ' and the value; the contact is still queued afterwards.
        If KonParmValue(19) < "0" Or KonParmValue(19) > "9" Then
            PlanEx_Main.P98_FehlerBehandlungGrundstellen()
            PlanEx_Main.Fehl_Art = "A"c
            PlanEx_Main.Fehl_Code = "A-F12-P4001"
            PlanEx_Main.Fehl_Inserts(0) = x.ToString
            PlanEx_Main.Fehl_Inserts(1) = KonParmValue(19)
            PlanEx_Main.Fehl_Detail = True
            PlanEx_Main.P99_FehlerBehandlung()

            ' The caller in P30 stops the conversion when it sees this flag.
            PlanEx_Main.KzFehler = True
        End If

        'Kontakt - Filter aufbereiten
        If RTrim(PlanEx_Main.Tak_Filter(x)) <> "" Then
            ' A non-empty filter is written with a leading "#", trailing blanks removed.
            KonParmValue(23) = "#" & RTrim(PlanEx_Main.Tak_Filter(x))
        Else
            KonParmValue(23) = ""
        End If

        'Kontakt - Bedingung ermitteln und aufbereiten
        If PlanEx_Main.Tak_BedSchaltNr(x) = 0 Then
            ' Condition 0 means no condition; otherwise P46 returns its text through DurchmTx,
            ' which is reused here.
            KonParmValue(25) = 0
        Else
            P46_KontaktBedingungAufbereiten(x, DurchmTx)

            P11_PunktKommaWandlung("KtoP", DurchmTx) 'Komma --> Punkt konvertieren
            KonParmValue(25) = DurchmTx
        End If

        'weitere Parameter übertragen

        DurchmTx = PlanEx_Main.Tak_EEPKontaktZiel(x).ToString
        ' The EEP contact target is converted like the other numbers.
        P11_PunktKommaWandlung("KtoP", DurchmTx) 'Komma --> Punkt konvertieren
        KonParmValue(26) = DurchmTx

        'gültigen Variablen übersteuern - Kontakt-Vorsatz übertragen
        Plx_Kontakte(Plx_KontInd) = "*AnfKon*"
        ' Each contact starts with a marker pair whose value is empty, so the writer in P30 opens
        ' a Kontakt element.
        Plx_Kontakte(Plx_KontInd + 1) = ""
        Call P54_Plx_KontIndErhoehen()
        ' Parameter slots 0 to 28 become name/value pairs, including slots not set in this method,
        ' which keep their earlier values.
        For V1 = 0 To 28 'alle bis auf "KzOs1" - "KzOs3" - "Objektdaten"
            Plx_Kontakte(Plx_KontInd) = KonParmName(V1)
            Plx_Kontakte(Plx_KontInd + 1) = KonParmValue(V1)
            Call P54_Plx_KontIndErhoehen()
        Next V1
        ' The closing marker makes the writer end the Kontakt element.
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        Call P54_Plx_KontIndErhoehen()
    End Sub

End Class
