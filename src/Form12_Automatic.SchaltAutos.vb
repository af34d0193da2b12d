' Builds and rewrites the XML data for a loaded layout: it adds a switch-car train, inserts sound
' entries, finds route numbers, and records contacts per train and for version control. P61 and
' P63 append name/value pairs to Plx_Kontakte through P54_Plx_KontIndErhoehen. P62 streams
' PlxTemp1.Xml into PlxTemp2.Xml and writes P63's pairs into the buffered Options element. P90
' resets the shared tables and loads a layout chosen in a dialog. P91, P92 and P94 scan a chosen
' XML file for train names, the highest ZugID and the highest switch-car number, and P61 then
' builds on HoechsteZugID and HoechsteSchAutoNr.
Imports System.Xml
Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    'Var für Routenübertragung
    'Var für Soundübertragung
    'Var für Umspeicherung alte auf neue Anlage
    'NEU für PlanEx
    'Les/Schreib-Var. für Zugverbandparameter
    'Var. für Versionskontrolle
    Public Shared VersKon_Gleise() As String        'Kontaktadresse der Zugverbandteile auf Gleisen
    ''' <summary>
    ''' Next free slot in VersKon_Gleise. P90 sets it to 0 and P95 advances it. Because it is a
    ''' Byte, P95 stops storing once any of the three indices passes 24.
    ''' </summary>
    Public Shared VersKon_Gleise_Ind As Byte
    Public Shared VersKon_SKA() As String            'Kopplungskontakt am Ende eines Zugverbandteils
    Public Shared VersKon_SKA_Ind As Byte
    Public Shared VersKon_SKG() As String            'Kopplungskontakt am Anfang eines Zugverbandteils
    Public Shared VersKon_SKG_Ind As Byte
    'Tabelle für die Kontakte je Zug: zum Einlesen in PlanEx
    ''' <summary>
    ''' Rows 0-51 are fixed by P80, one per letter; columns grow in steps of 10.
    ''' </summary>
    Public Shared Koinf_Zug(,) As String       'Tabelle für die Plx-Kontaktadressen je Zug
    ''' <summary>
    ''' Parallel to Koinf_Zug, with the same dimensions. P80 stores one character here for each
    ''' contact string it stores there and grows both tables together.
    ''' </summary>
    Public Shared Koinf_SIR(,) As Char

    ''' <summary>
    ''' Writes one complete train block into Plx_Kontakte, starting at Plx_KontInd, as consecutive
    ''' name/value pairs. Section markers such as "*AnfOrt*" carry an empty value, and the fixed
    ''' order of markers and "*End*" entries is the structure the reader of this list expects. Val
    ''' yields 0 for a non-numeric address, so no block is written then.
    ''' </summary>
    Private Sub P61_SchaltAutosErstellen()
        Dim AbIndex As Byte
        ' prüfen, ob Schaltauto eingegeben wurde
        If Val(EEP_AdrSchAuto) = 0 Then Exit Sub

        ' Der Zugverband 'AnlageX' wird als Schaltauto angenommen
        HoechsteZugID = HoechsteZugID + 1
        ' The new train takes the next ID above the highest one P92 found. For example,
        ' HoechsteZugID 12 becomes 13, and "##0" formats it as "13".
        ZvbParmValue(0) = HoechsteZugID.ToString("##0")       'Parameter ID
        ' The number comes from P94, which returns the highest suffix found plus one. With an
        ' existing "#SchaltAuto;003" the value is 4, so the name becomes "#SchaltAuto;004". If
        ' only a plain "#SchaltAuto" exists, the value is 1 and the name is "#SchaltAuto;001". If
        ' no switch car exists, the value is 0 and the plain name is used.
        If HoechsteSchAutoNr > 0 Then
            'Name==#SchaltAuto --> automatisch gefunden
            ZvbParmValue(10) = "#SchaltAuto;" + HoechsteSchAutoNr.ToString("000")       'Parameter n1
            RolParmValue(9) = "SchaltAuto;" + HoechsteSchAutoNr.ToString("000")
        Else
            ZvbParmValue(10) = "#SchaltAuto"       'Parameter n1
            RolParmValue(9) = "SchaltAuto"
        End If
        ' Raised so that a second call in the same run produces the next suffix instead of a
        ' duplicate name.
        HoechsteSchAutoNr = HoechsteSchAutoNr + 1  'Nr für den nächsten Zug
        OrtParmValue(1) = EEP_AdrSchAuto

        'Anfangskontakt
        Plx_Kontakte(Plx_KontInd) = "*AnfZvb*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        ' The first twelve train parameters, including the ID at index 0 and the name at index 10
        ' set above.
        For AbIndex = 0 To 11
            Plx_Kontakte(Plx_KontInd) = ZvbParmName(AbIndex)       'Z-Parameter
            Plx_Kontakte(Plx_KontInd + 1) = ZvbParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Anfang Ort-Parameter
        Plx_Kontakte(Plx_KontInd) = "*AnfOrt*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For AbIndex = 0 To 3
            Plx_Kontakte(Plx_KontInd) = OrtParmName(AbIndex)
            Plx_Kontakte(Plx_KontInd + 1) = OrtParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Ende Ort-Parameter
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Role=SchaltAuto
        Plx_Kontakte(Plx_KontInd) = "*AnfRol*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        ' The role block is not closed directly after its sixteen parameters. The motor, gear and
        ' gear-step blocks below are written inside it.
        For AbIndex = 0 To 15
            Plx_Kontakte(Plx_KontInd) = RolParmName(AbIndex)       'Rolle = SchaltAuto
            Plx_Kontakte(Plx_KontInd + 1) = RolParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Anfang Zugsammelmeldung
        Plx_Kontakte(Plx_KontInd) = "*AnfZgm*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For AbIndex = 0 To 1
            Plx_Kontakte(Plx_KontInd) = ZgmParmName(AbIndex)
            Plx_Kontakte(Plx_KontInd + 1) = ZgmParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Anfang Motor
        Plx_Kontakte(Plx_KontInd) = "*AnfMot*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For AbIndex = 0 To 3
            Plx_Kontakte(Plx_KontInd) = MotParmName(AbIndex)
            Plx_Kontakte(Plx_KontInd + 1) = MotParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Ende Motor
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Getriebe
        Plx_Kontakte(Plx_KontInd) = "*AnfGtr*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        ' The gear section has a single parameter pair and no loop.
        Plx_Kontakte(Plx_KontInd) = GtrParmName
        Plx_Kontakte(Plx_KontInd + 1) = GtrParmValue
        P54_Plx_KontIndErhoehen()
        'Anfang Gang -2
        Plx_Kontakte(Plx_KontInd) = "*AnfGng*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = GngParmName
        Plx_Kontakte(Plx_KontInd + 1) = "-2"
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Gang -4
        Plx_Kontakte(Plx_KontInd) = "*AnfGng*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = GngParmName
        Plx_Kontakte(Plx_KontInd + 1) = "-4"
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Gang =4
        Plx_Kontakte(Plx_KontInd) = "*AnfGng*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = GngParmName
        Plx_Kontakte(Plx_KontInd + 1) = "4"
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Gang +2
        Plx_Kontakte(Plx_KontInd) = "*AnfGng*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = GngParmName
        Plx_Kontakte(Plx_KontInd + 1) = "2"
        P54_Plx_KontIndErhoehen()
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Ende Getriebe
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Ende Rolle
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Mode
        Plx_Kontakte(Plx_KontInd) = "*AnfMod*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Anschluss
        Plx_Kontakte(Plx_KontInd) = "*AnfAch*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For AbIndex = 0 To 1
            Plx_Kontakte(Plx_KontInd) = AchParmName(AbIndex)       'Modus 1 Anschluss A
            Plx_Kontakte(Plx_KontInd + 1) = AchParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Ende Anschluss A
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Anfang Anschluss
        Plx_Kontakte(Plx_KontInd) = "*AnfAch*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        For AbIndex = 0 To 1
            Plx_Kontakte(Plx_KontInd) = AchParmName(AbIndex)       'Modus 1 Anschluss A
            Plx_Kontakte(Plx_KontInd + 1) = AchParmValue(AbIndex)
            P54_Plx_KontIndErhoehen()
        Next
        'Ende Anschluss B
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Ende Modus 1
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Ende Modus 2
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()
        'Ende Zugverband
        Plx_Kontakte(Plx_KontInd) = "*End*"
        Plx_Kontakte(Plx_KontInd + 1) = ""
        P54_Plx_KontIndErhoehen()

    End Sub
    ''' <summary>
    ''' Copies PlxTemp1.Xml to PlxTemp2.Xml node by node. When the Options element is reached, that
    ''' element, its attributes and the text that follows are held in the Xml_* tables instead of
    ''' being written. At the next element start, the held entries are replayed and the new sound
    ''' pairs are added as attributes before the element is closed. The start tag and attributes of
    ''' the element that ends the buffering are not copied.
    ''' </summary>
    Private Sub P62_SoundsEinfuegen()
        'Einfügen von Sounds in die Xmlvorlage
        '-------------------------------------
        Dim I, A, AnmKontName As String
        Dim ElementLeer As Boolean
        Dim SKontOk As Boolean
        Dim SchleifeAuslesen, SchleifeEinfuegen As Long
        Dim enc As New System.Text.UTF8Encoding()      'Das Encoding wird benötigt, weil die Datei ggf. Umlaute enthalten kann
        Dim ZeichenOk As Boolean

        SKontOk = False
        ZeichenOk = False
        ElementLeer = False
        ' With XmlResolver set to Nothing, the reader resolves no external DTDs or entities.
        Dim reader As New XmlTextReader(Pfad_PlanEx + "TempFile\PlxTemp1.Xml")
        reader.XmlResolver = Nothing
        Dim writer As New XmlTextWriter(Pfad_PlanEx + "TempFile\PlxTemp2.Xml", enc)
        Try

        ElementLeer = reader.IsEmptyElement
        ' AnzReads counts every node read from the template.
        AnzReads = 0
        writer.WriteStartDocument()
        Do While reader.Read()
            AnzReads = AnzReads + 1
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    If ZeichenOk Then
                        ZeichenOk = False
                        'Vorher muss die Sub(Plx_ParameterAendern) aufgerufen werden!
                        '------------------------------------------------------------
                        Plx_KontInd = 0 'Index für Sounds
                        ' Plx_KontInd restarts at 0, so Plx_Kontakte is reused for the sound pairs
                        ' only. With no sounds, Plx_KontInd stays 0 and the loop at 243 runs from
                        ' 0 to -2, so it adds nothing.
                        If EEP_SoundAnz > 0 Then P63_SoundsErstellen()

                        ' Xml_Index holds the number of buffered entries. Node type 1 is Element,
                        ' 2 is Attribute and 15 is EndElement, matching XmlNodeType.
                        For SchleifeEinfuegen = 0 To Xml_Index - 1
                            Select Case Xml_NodeType(SchleifeEinfuegen)
                                Case 1
                                    writer.WriteStartElement(Xml_Name(SchleifeEinfuegen))
                                Case 2
                                    If Xml_Name(SchleifeEinfuegen) = "SoundItems" Then
                                        ' The SoundItems attribute is replaced with the total
                                        ' sound count, for example "3" for three sounds. P63 only
                                        ' writes pairs for the sounds flagged as new.
                                        Xml_Value(SchleifeEinfuegen) = EEP_SoundAnz.ToString()
                                    End If
                                    writer.WriteAttributeString(Xml_Name(SchleifeEinfuegen), Xml_Value(SchleifeEinfuegen))
                                Case 15
                                    writer.WriteEndElement()
                            End Select
                        Next
                        'Neue Sounds einfügen
                        '-------------------------------------------------------------
                        For SchleifeEinfuegen = 0 To Plx_KontInd - 2 Step 2
                            writer.WriteAttributeString(Plx_Kontakte(SchleifeEinfuegen), Plx_Kontakte(SchleifeEinfuegen + 1))
                        Next
                        writer.WriteEndElement()

                    Else
                        If reader.Name = "Local" Then ElementLeer = False Else ElementLeer = reader.IsEmptyElement
                        If reader.Name = "Options" Then
                            ZeichenOk = True
                            ' Clears the node types of all slots 0..Xml_Dim. Xml_Index serves as
                            ' the loop variable here, so it must be reset to 0 afterwards.
                            For Xml_Index = 0 To Xml_Dim
                                Xml_NodeType(Xml_Index) = 0
                            Next
                            Xml_Index = 0

                        End If
                        If ZeichenOk Then
                            ' P13_NaechsterTabellenPlatz is called after each stored entry to move
                            ' Xml_Index to the next slot. It runs once for the element and once
                            ' for each attribute.
                            Xml_NodeType(Xml_Index) = reader.NodeType
                            Xml_Name(Xml_Index) = reader.Name
                            Xml_Value(Xml_Index) = reader.Value
                            Xml_KzLeer(Xml_Index) = ElementLeer
                            P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                            Do While reader.MoveToNextAttribute()
                                Xml_NodeType(Xml_Index) = reader.NodeType
                                Xml_Name(Xml_Index) = reader.Name
                                Xml_Value(Xml_Index) = reader.Value
                                Xml_KzLeer(Xml_Index) = ElementLeer
                                P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                            Loop
                        Else
                            writer.WriteStartElement(reader.Name)
                            Do While reader.MoveToNextAttribute()
                                writer.WriteAttributeString(reader.Name, reader.Value)
                            Loop
                            ' XmlTextReader reports no EndElement for a self-closing element, so
                            ' such an element is closed here right after its attributes.
                            If ElementLeer Then writer.WriteEndElement()
                        End If
                    End If
                Case XmlNodeType.Text
                    If ZeichenOk Then
                        Xml_NodeType(Xml_Index) = reader.NodeType
                        Xml_Name(Xml_Index) = reader.Name
                        Xml_Value(Xml_Index) = reader.Value
                        Xml_KzLeer(Xml_Index) = ElementLeer
                        P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                    Else
                        writer.WriteString(reader.Value)
                    End If
                Case XmlNodeType.EndElement
                    writer.WriteEndElement()
            End Select
        Loop
        Finally
            ' The Finally block closes both files even when reading or writing throws.
            ' PlxTemp2.Xml may then be incomplete.
            reader.Close()
            writer.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Adds two pairs for each sound flagged in EEP_SoundNeu, scanning indices 0 through
    ''' EEP_SoundAnz inclusive. The attribute suffix is one less than the index. For example,
    ''' flagged index 3 gives "SndId_2"="3" and "SndName_2"=EEP_SoundName(3).
    ''' </summary>
    Private Sub P63_SoundsErstellen()
        Dim SIndex As Byte
        Dim Value1, Value2, Value3, Value4 As String

        For SIndex = 0 To EEP_SoundAnz
            If EEP_SoundNeu(SIndex) Then
                Value1 = "SndId_" + (SIndex - 1).ToString()
                Value2 = SIndex.ToString
                Value3 = "SndName_" + (SIndex - 1).ToString()
                Value4 = EEP_SoundName(SIndex)

                Plx_Kontakte(Plx_KontInd) = Value1
                Plx_Kontakte(Plx_KontInd + 1) = Value2
                P54_Plx_KontIndErhoehen()
                Plx_Kontakte(Plx_KontInd) = Value3
                Plx_Kontakte(Plx_KontInd + 1) = Value4
                P54_Plx_KontIndErhoehen()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Does a linear search over the 1-based EEP_RoutenName up to EEP_RoutenAnz, ignoring trailing
    ''' blanks on both sides, and the first match wins. For example, "Nord  " matching entry 2
    ''' "Nord" returns "2". When no entry matches, the result is "0".
    ''' </summary>
    Private Sub P70_RoutenNummerErmitteln(ByRef n As String, ByRef EEP_RoutenNummer As String)
        Dim RI As Byte
        For RI = 1 To EEP_RoutenAnz
            If RTrim(n) = RTrim(EEP_RoutenName(RI)) Then
                EEP_RoutenNummer = RI.ToString()
                Exit Sub
            End If
        Next
        EEP_RoutenNummer = "0"        'Route wurde nicht mehr in EEP gefunden
    End Sub
    ''' <summary>
    ''' The first character picks the table row. Uppercase A–Z (65–90) map to rows 0–25, and
    ''' lowercase a–z (97–122) map to 26–51; for example, "b" gives 98-71 = 27. Character 2 goes to
    ''' Koinf_SIR, and FiLen characters from position 4 go to Koinf_Zug, at the row's next free
    ''' column Koinf_Ind(tx). A first character below "A" makes tx negative, and assigning that to
    ''' the Byte throws an OverflowException.
    ''' </summary>
    Private Sub P80_GesetzteKontakteMerken(ByRef x As Short, ByRef FiOderRou As String, ByRef FiLen As Short)
        'FiOderRou = Fahrstrasse oder Fahrstrasse mit Parameter
        'Die gesetzten Kaontakte je "Fz" werden gemerkt
        Dim tx As Byte
        Dim AscZei As Byte

        AscZei = Asc(Mid(FiOderRou, 1, 1))
        If AscZei < 97 Then
            tx = AscZei - 65
        Else
            tx = AscZei - 71
        End If
        Koinf_Zug(tx, Koinf_Ind(tx)) = Mid(FiOderRou, 4, FiLen)
        Koinf_SIR(tx, Koinf_Ind(tx)) = CChar(Mid(FiOderRou, 2, 1))
        Koinf_Ind(tx) = Koinf_Ind(tx) + 1
        ' When a row's index reaches Koinf_Dim, all rows get ten more columns. For example,
        ' storing at column 9 with Koinf_Dim 10 raises it to 20. ReDim Preserve can only change
        ' the last dimension, which is why the 52 rows stay fixed.
        If Koinf_Ind(tx) > Koinf_Dim - 1 Then
            Koinf_Dim = Koinf_Dim + 10
            ReDim Preserve Koinf_Zug(51, Koinf_Dim)
            ReDim Preserve Koinf_SIR(51, Koinf_Dim)
        End If
    End Sub
    ''' <summary>
    ''' The tables, the duty plan, the validation table and the three version-control counters are
    ''' reset before the dialog opens, so they are cleared even if the user cancels.
    ''' </summary>
    Private Sub P90_AnlageEinlesen()
        Dim TextZeile As String

        P57_GleisTabellenGrundstellen()
        KzGeneralStop = False
        P55_DienstPlanLoeschen(True)
        P58_ValidierungsTabEinlesen()
        VersKon_Gleise_Ind = 0
        VersKon_SKA_Ind = 0
        VersKon_SKG_Ind = 0

        '>>> Aufruf Dialog Anlageauswahl <<<<
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            TextZeile = OpenFileDialog1.FileName
            P53_AnlagenLaden(TextZeile, "F12")
            P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)
            ' KzGeneralStop can be set during loading. In that case, or for a layout flagged by
            ' KzRel1X_Anlage, the form closes without drawing anything.
            If KzGeneralStop Then
                Me.Close()
                Exit Sub
            End If
            If KzRel1X_Anlage Then
                ' -------------------------
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"c
                Fehl_Code = "A-F12-P9000"
                Fehl_Detail = True
                P99_FehlerBehandlung()
                ' -------------------------
                Me.Close()
                Exit Sub
            End If
            'Das Fenster "Schaltplan der Anlage aufbauen
            GroupBox4.Text = "Schaltplan der Anlage " + GlAnl_Name
            Button4.ForeColor = Color.Black     'die beiden Kontakte ADS und KDS
            Button5.ForeColor = Color.Black
            Button5.BackColor = Color.LawnGreen
            Button7.Image = Sym_Ausricht_Aktiv
            KzAusricht = True
            P01_DetailAnzeigeVorbereiten()         'Grenzabstände um die gelesenen Bez. in der Detailzeichng.
            P02_DetailsAnzeigen()
            Refresh()
            ' The counter starts from zero after loading, so HoechsteZugID only reflects the IDs
            ' P92 later finds in the chosen file.
            HoechsteZugID = 0

            KzAusrichtErfolgt = False
            KzFensterAnmKont = False
            InfoZuDenAnmeldeKontaktenToolStripMenuItem.ForeColor = Color.Gray
        End If
    End Sub
    ''' <summary>
    ''' After the file is chosen, it scans the path for "Anlagen\" or "Anlagen/" and shows the rest
    ''' of the path without its last five characters. For "D:\Anlagen\Demo.abcd", the match is at
    ''' position 4, and Mid takes 20-4-12 = 4 characters from position 12, giving "Demo". The loop
    ''' keeps scanning, so the last match wins. On cancel, no trains are read.
    ''' </summary>
    Private Sub P91_EEPAnlageAuswaehlen(ByRef KzFehlerSchaltauto As Boolean)
        Dim ABSchleife, ABEnde As Short
        If OpenFileDialog2.ShowDialog() = DialogResult.OK Then
            GlAnl_EEPAnlage = OpenFileDialog2.FileName
            For ABSchleife = 1 To Len(GlAnl_EEPAnlage)
                If Mid(GlAnl_EEPAnlage, ABSchleife, 8) = "Anlagen\" Or Mid(GlAnl_EEPAnlage, ABSchleife, 8) = "Anlagen/" Then
                    TextBox1.Text = Mid(GlAnl_EEPAnlage, ABSchleife + 8, Len(RTrim(GlAnl_EEPAnlage)) - ABSchleife - 12)
                End If
            Next
        Else
            Exit Sub
        End If

        KontakteErmittelnToolStripMenuItem.ForeColor = Color.Black
        P92_ZuegeErmitteln(KzFehlerSchaltauto)
        KzZuege = True
        Button8.Image = Sym_Zug_Aktiv

    End Sub
    Private Sub P92_ZuegeErmitteln(ByRef KzFehlerSchaltauto As Boolean)

        Dim TexZuege As String
        Dim VBZuName As String
        Dim FZId As Byte
        Dim ZugID As Short

        TexZuege = GlAnl_EEPAnlage
        Dim reader As New XmlTextReader(TexZuege)
        reader.XmlResolver = Nothing
        Try
        'Xmlvorlage nach EEP-FZG durchsuchen und einlesen
        '------------------------------------------------
        ZugInd = 0
        ' Select Case on reader.Name also matches end tags. Those have no attributes, so their
        ' inner loops do nothing.
        Do While reader.Read()
            Select Case reader.Name

                Case "Fuhrpark"
                    Do While reader.MoveToNextAttribute()
                        If reader.Name = "FuhrparkID" Then
                            ' The string attribute converts implicitly to Byte. A non-numeric or
                            ' out-of-range value throws, and Finally still closes the reader.
                            FZId = reader.Value
                        End If
                    Loop
                Case "Zugverband"
                    Do While reader.MoveToNextAttribute()
                        Select Case reader.Name
                            Case "name"
                                VBZuName = reader.Value
                                ' Only names under the fleet with FuhrparkID 1 are collected. A
                                ' name counts as a switch car when it starts with "#SchaltAuto".
                                ' Every other name is added to ZugTab.
                                If FZId = 1 Then
                                    If Len(LTrim(VBZuName)) > 10 And Mid(VBZuName, 1, 11) = "#SchaltAuto" Then

                                        P94_NaechsteSchAutoNr(VBZuName, KzFehlerSchaltauto)
                                    Else
                                        ZugTab(ZugInd) = VBZuName
                                        P93_IndexZugInd()
                                    End If
                                End If
                            Case "ZugID"
                                ' The highest ZugID is tracked for every Zugverband, whatever its
                                ' fleet.
                                ZugID = reader.Value
                                If ZugID > HoechsteZugID Then HoechsteZugID = ZugID

                        End Select
                    Loop

            End Select

        Loop
        Finally
            reader.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Grows ZugTab by ten slots before ZugInd reaches its last slot. For example, with ZugDim 10
    ''' and ZugInd 9, ZugDim becomes 20, ZugTab is redimensioned to upper bound 20, and ZugInd
    ''' becomes 10.
    ''' </summary>
    Private Sub P93_IndexZugInd()
        If ZugInd = ZugDim - 1 Then
            ZugDim = ZugDim + 10
            ReDim Preserve ZugTab(ZugDim)
        End If
        ZugInd = ZugInd + 1
    End Sub
    ''' <summary>
    ''' Turns a switch-car name into the next free number and keeps the highest one in
    ''' HoechsteSchAutoNr. For example, "#SchaltAuto;007" reads "007" and gives 8, while an exact
    ''' "#SchaltAuto" gives 1. A longer name without ";" at position 12 leaves SANr at 0.
    ''' </summary>
    Private Sub P94_NaechsteSchAutoNr(ByRef ZugName As String, ByRef KzFehlerSchaltauto As Boolean)
        Dim SANr As Byte
        Dim ZNLen As Integer
        ZNLen = Len(ZugName)

        If ZNLen > 11 Then
            If Mid(ZugName, 12, 1) = ";" Then
                Try
                    ' A non-numeric suffix, or 255 (where 256 overflows CByte), sets the error
                    ' flag and returns without changing HoechsteSchAutoNr.
                    SANr = CByte((CByte(Mid(ZugName, 13, 3)) + 1))
                Catch
                    KzFehlerSchaltauto = True
                    Exit Sub
                End Try
            End If

        ElseIf ZNLen = 11 Then
            SANr = 1
        Else
            SANr = 0                               'Schaltauto mit Name = '#SchaltAuto', aber das '#SchaltAuto' ist abgängig
        End If
        If SANr > HoechsteSchAutoNr Then HoechsteSchAutoNr = SANr
    End Sub
    ''' <summary>
    ''' Files a version-control contact by the first character of Plx_VersNr: "0" for track, "1" for
    ''' coupling end, "2" for coupling start. Characters 2–7 are stored. Any other first character
    ''' stores nothing and reports no error. Storing succeeds while all three indices are at most
    ''' 24, so each array gets at most 25 entries, at indices 0–24. After that, error A-F12-P9501 is
    ''' raised and KzFehler is set.
    ''' </summary>
    Private Sub P95_InfoVersionsKontrolle(ByRef KzFehler As Boolean)
        Dim VersInfo As String
        KzFehler = False
        If VersKon_Gleise_Ind > 24 Or VersKon_SKA_Ind > 24 Or VersKon_SKG_Ind > 24 Then
            ' -------------------------
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F12-P9501"
            Fehl_Detail = True
            P99_FehlerBehandlung()
            ' -------------------------
            KzFehler = True
            Exit Sub
        End If
        VersInfo = Mid(Plx_VersNr, 1, 1)
        If VersInfo = "0" Then              '0 = Gleiskontakt
            VersKon_Gleise(VersKon_Gleise_Ind) = Mid(Plx_VersNr, 2, 6)
            VersKon_Gleise_Ind = VersKon_Gleise_Ind + 1
        ElseIf VersInfo = "1" Then          ' 1 = Kopplungsende Schaltauto
            VersKon_SKA(VersKon_SKA_Ind) = Mid(Plx_VersNr, 2, 6)
            VersKon_SKA_Ind = VersKon_SKA_Ind + 1
        ElseIf VersInfo = "2" Then          ' 2 = Kopplungsstart Schaltauto
            VersKon_SKG(VersKon_SKG_Ind) = Mid(Plx_VersNr, 2, 6)
            VersKon_SKG_Ind = VersKon_SKG_Ind + 1
        End If
    End Sub

End Class
