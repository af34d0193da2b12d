' Adjusts one track element held in shared tables, then writes a new layout file from a temporary
' XML file. Xml_Name, Xml_Value, Xml_NodeType and Xml_KzLeer hold an element as a run of entries,
' with its attributes following it in order, so the adjustment methods reach attributes by fixed
' offsets from a matching entry such as "Vektor". P55 to P59 edit those entries in place,
' switching decimal points to commas for parsing and back for storage. P60 copies the XML file,
' buffering each Fuhrpark block into the same tables and replaying it with elements built from
' Plx_Kontakte.
Imports System.Xml

Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shifts the first Pos vector by Plx_Diff_X and Plx_Diff_Y, each scaled by 100. When
    ''' GlAnl_Oberleitung is set, it also sets the first data entry to "1"; the offsets Ix+1 and
    ''' Ix+2 are the vector's X and Y attributes, and Ix+4 is its kind.
    ''' </summary>
    Private Sub P55_AdressVersatzUndOberleitung()
        Dim X As Single
        Dim Y As Single
        Dim Ix, Ixnz As Int16

        Ixnz = Xml_Index - 1
        For Ix = 0 To Ixnz
            If Xml_Name(Ix) = "Vektor" And Xml_Value(Ix + 4) = "Pos" Then
                Call P11_PunktKommaWandlung("PtoK", Xml_Value(Ix + 1))
                X = Convert.ToSingle(Xml_Value(Ix + 1))
                ' Example: "150.5" is parsed as 150,5; with Plx_Diff_X = 2 it becomes 350.5 and is
                ' stored in point form again.
                X = X + Plx_Diff_X * 100
                Xml_Value(Ix + 1) = X.ToString
                Call P11_PunktKommaWandlung("KtoP", Xml_Value(Ix + 1))
                Call P11_PunktKommaWandlung("PtoK", Xml_Value(Ix + 2))
                Y = Convert.ToSingle(Xml_Value(Ix + 2))
                Y = Y + Plx_Diff_Y * 100
                Xml_Value(Ix + 2) = Y.ToString
                Call P11_PunktKommaWandlung("KtoP", Xml_Value(Ix + 2))
                Exit For
            End If
        Next Ix
        ' When GlAnl_Oberleitung is False, the data entry keeps its value; otherwise only the
        ' first data entry found is changed.
        If Not GlAnl_Oberleitung Then Exit Sub

        Ixnz = Xml_Index - 1
        For Ix = 0 To Ixnz
            If Xml_Name(Ix) = "data" Then
                Xml_Value(Ix) = "1"
                Exit Sub
            End If
        Next Ix

    End Sub

    ''' <summary>
    ''' Sets the height attribute (Ix+3) of the first Pos vector: GlAnl_GlHoehe when Plx_SchaltKreis
    ''' is "G", and the fixed string "-5000" for any other value.
    ''' </summary>
    Private Sub P56_GleisHoeheEinsetzen()
        Dim Ix, Ixnz As Int16

        Ixnz = Xml_Index - 1
        For Ix = 0 To Ixnz
            If Xml_Name(Ix) = "Vektor" And Xml_Value(Ix + 4) = "Pos" Then
                If CStr(Plx_SchaltKreis) = "G" Then
                    Xml_Value(Ix + 3) = GlAnl_GlHoehe.ToString
                Else
                    Xml_Value(Ix + 3) = "-5000"
                End If
                Exit For
            End If
        Next Ix
    End Sub

    ''' <summary>
    ''' For Plx_SchaltKreis "B", writes a running height GBS_HoeheOben into the first Pos vector.
    ''' The height is lowered by one step when the Charakteristik value lies in the 580 to 620
    ''' window. The height and the GBS_NeueZeile flag live outside this method, so the height keeps
    ''' dropping across successive calls.
    ''' </summary>
    Private Sub P57_GBSHoeheEinsetzen()
        Dim Y, GBS_delta As Double
        Dim Ix, Ixnz As Int16
        Dim lx As Byte
        Dim Spans As String
        Dim Wink As Double

        ' The step is 2·sin(60°)·100, about 173.205, so a height of 1000 becomes about 826.795.
        Wink = Math.PI / 180 * 60.0#
        GBS_delta = 2 * Math.Sin(Wink) * 100

        Ixnz = Xml_Index - 1
        For Ix = 0 To Ixnz
            If Xml_Name(Ix) = "Charakteristik" Then
                If CStr(Plx_SchaltKreis) = "B" Then
                    Spans = Xml_Value(Ix + 4)
                    For lx = 1 To Len(Spans)
                        If Mid(Spans, lx, 1) = "." Then Mid(Spans, lx, 1) = ","
                    Next
                    Y = Convert.ToDouble(Spans)
                    ' Only the lower bound is inclusive: 580 sets the flag and 620 does not. The
                    ' first Charakteristik of a "B" element ends the scan.
                    If Y >= 580 And Y < 620 Then GBS_NeueZeile = True
                    Exit For
                End If
            End If
        Next Ix

        Ixnz = Xml_Index - 1
        For Ix = 0 To Ixnz
            If Xml_Name(Ix) = "Vektor" Then
                If Xml_Value(Ix + 4) = "Pos" Then
                    If CStr(Plx_SchaltKreis) = "B" Then
                        ' Clearing the flag here makes one qualifying Charakteristik lower the
                        ' height exactly once.
                        If GBS_NeueZeile Then
                            GBS_HoeheOben = GBS_HoeheOben - GBS_delta
                            GBS_NeueZeile = False
                        End If
                        Xml_Value(Ix + 3) = GBS_HoeheOben.ToString
                        Call P11_PunktKommaWandlung("KtoP", Xml_Value(Ix + 3))
                        Exit For
                    End If
                End If
            End If
        Next Ix


    End Sub

    ''' <summary>
    ''' Recodes each data entry once for every Lat_ record whose Lat_GleisNr equals Plx_GleisNr,
    ''' according to Lat_Parm. L gives 9 or 8, R gives 5 or 4, and V gives 3 or 2: the odd code when
    ''' the entry was "1", the even one otherwise. Any other letter leaves the entry unchanged. For
    ''' example, "1" with R becomes "5". A second matching record sees the changed value, which is
    ''' no longer "1", so it yields the even code of its own letter.
    ''' </summary>
    Private Sub P58_LaternenPositionenVeraendern()
        Dim Ix, IxNz As Byte
        Dim ix2 As Int16
        Dim Pos As Char

        IxNz = Xml_Index - 1
        For Ix = 0 To IxNz
            If Xml_Name(Ix) = "data" Then
                For ix2 = 1 To Lat_Ind
                    If Lat_GleisNr(ix2) = Plx_GleisNr Then
                        Pos = Lat_Parm(ix2)
                        Select Case Pos
                            Case "L"
                                If Xml_Value(Ix) = "1" Then
                                    Xml_Value(Ix) = "9"
                                Else
                                    Xml_Value(Ix) = "8"
                                End If
                            Case "R"
                                If Xml_Value(Ix) = "1" Then
                                    Xml_Value(Ix) = "5"
                                Else
                                    Xml_Value(Ix) = "4"
                                End If
                            Case "V"
                                If Xml_Value(Ix) = "1" Then
                                    Xml_Value(Ix) = "3"
                                Else
                                    Xml_Value(Ix) = "2"
                                End If
                        End Select
                    End If
                Next ix2
            End If
        Next Ix

    End Sub

    ''' <summary>
    ''' Parses the Charakteristik, Kontakt and Meldung values of the buffered element. A Kontakt or
    ''' Meldung that is not smaller than the Charakteristik value is clamped to half of it. An
    ''' unparsable value reports an E error with the current Gleis and the raw text, sets KzFehler
    ''' and stops at once, keeping clamps already made.
    ''' </summary>
    Private Sub P59_UnverträglichkeitenPruefen()
        Dim Ix, Ixnz As Int16
        Dim lx As Byte
        Dim Gleis As String
        Dim Spans, spane As String
        Dim Spang, SpaneWert As Single
        Dim Span As String
        Dim Spangr As Single

        KzFehler = False

        Ixnz = Xml_Index - 1
        For Ix = 0 To Ixnz
            ' Gleis keeps the last Gleis value seen and is used only as an insert in error
            ' messages.
            If Xml_Name(Ix) = "Gleis" Then Gleis = Xml_Value(Ix + 1)
            ' Spang keeps the most recent Charakteristik value, so each Kontakt or Meldung is
            ' compared with the Charakteristik before it in the table. Before any Charakteristik
            ' is read, Spang is 0.
            If Xml_Name(Ix) = "Charakteristik" Then
                Spans = Xml_Value(Ix + 4)
                For lx = 1 To Len(Spans)
                    If Mid(Spans, lx, 1) = "." Then Mid(Spans, lx, 1) = ","
                Next
                Try
                    Spang = Convert.ToSingle(Spans)
                Catch
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "E"
                    Fehl_Code = "E-F12-P5903"
                    Fehl_Inserts(0) = Gleis
                    Fehl_Inserts(1) = Xml_Value(Ix + 4)
                    P99_FehlerBehandlung()
                    KzFehler = True
                    Exit Sub
                End Try
            End If
            If Xml_Name(Ix) = "Kontakt" Then
                spane = Xml_Value(Ix + 1)
                For lx = 1 To Len(spane)
                    If Mid(spane, lx, 1) = "." Then Mid(spane, lx, 1) = ","
                Next
                Try
                    SpaneWert = Convert.ToSingle(spane)
                Catch
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "E"
                    Fehl_Code = "E-F12-P5904"
                    Fehl_Inserts(0) = Gleis
                    Fehl_Inserts(1) = Xml_Value(Ix + 1)
                    P99_FehlerBehandlung()
                    KzFehler = True
                    Exit Sub
                End Try
                ' Example: Charakteristik 10 and Kontakt 12 give "5.000000". The format yields six
                ' decimals, and the loop below turns a decimal comma back into a point.
                If SpaneWert >= Spang Then
                    Xml_Value(Ix + 1) = (Spang / 2).ToString("######0.000000")
                    For lx = 1 To Len(Xml_Value(Ix + 1))
                        If Mid(Xml_Value(Ix + 1), lx, 1) = "," Then Mid(Xml_Value(Ix + 1), lx, 1) = "."
                    Next
                    ' For Kontakt, the H hint with old values and the new value is reported only
                    ' when sTest is set. Meldung below always reports its hint.
                    If sTest Then
                        P98_FehlerBehandlungGrundstellen()
                        Fehl_Art = "H"
                        Fehl_Code = "H-F12-P5901"
                        Fehl_Inserts(0) = Spans
                        Fehl_Inserts(1) = spane
                        Fehl_Inserts(2) = Xml_Value(Ix + 1)
                        Fehl_Detail = True
                        P99_FehlerBehandlung()
                    End If
                End If
            End If
            If Xml_Name(Ix) = "Meldung" Then
                Span = Xml_Value(Ix + 1)
                For lx = 1 To Len(Span)
                    If Mid(Span, lx, 1) = "." Then Mid(Span, lx, 1) = ","
                Next
                Try
                    Spangr = Convert.ToSingle(Span)
                Catch
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "E"
                    Fehl_Code = "E-F12-P5905"
                    Fehl_Inserts(0) = Gleis
                    Fehl_Inserts(1) = Xml_Value(Ix + 1)
                    P99_FehlerBehandlung()
                    KzFehler = True
                    Exit Sub
                End Try
                If Spangr >= Spang Then
                    Xml_Value(Ix + 1) = (Spang / 2).ToString("######0.000000")
                    For lx = 1 To Len(Xml_Value(Ix + 1))
                        If Mid(Xml_Value(Ix + 1), lx, 1) = "," Then Mid(Xml_Value(Ix + 1), lx, 1) = "."
                    Next
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "H"
                    Fehl_Code = "H-F12-P5902"
                    Fehl_Inserts(0) = Spans
                    Fehl_Inserts(1) = Span
                    Fehl_Inserts(2) = Xml_Value(Ix + 1).ToString
                    Fehl_Detail = True
                    P99_FehlerBehandlung()
                End If
            End If
        Next Ix
    End Sub

    ''' <summary>
    ''' Copies PlxTemp3.Xml node by node into a new file named after GlAnl_EEPAnlage. Each Fuhrpark
    ''' block is held in the Xml_ tables, handed to P61_SchaltAutosErstellen when it ends, then
    ''' written from the tables, followed by the elements listed in Plx_Kontakte. Only Element,
    ''' EndElement and Text nodes are copied, so whitespace and comments are dropped. The writer
    ''' emits its own XML declaration.
    ''' </summary>
    Private Sub P60_SchaltAutosEinfuegen(ByRef DSN As String)
        Dim Dn As String = ""
        Dim kopf, kopfKz, KopfKz1 As Boolean
        Dim JxOld, Zix1 As Int64
        Dim Empty As Boolean
        Dim UTF8 As New System.Text.UTF8Encoding()

        Empty = False
        kopfKz = False
        kopf = False
        KopfKz1 = False
        ' Inserts "_Neu" before every point, so "Anlage.anl" becomes "Anlage_Neu.anl".
        For Zix1 = 1 To Len(GlAnl_EEPAnlage)
            If Mid(GlAnl_EEPAnlage, Zix1, 1) = "." Then Dn = Dn & "_Neu"
            Dn = Dn & Mid(GlAnl_EEPAnlage, Zix1, 1)
        Next Zix1

        Dim myXmlTextReader As New XmlTextReader(Pfad_PlanEx & "TempFile\PlxTemp3.Xml")
        ' Without a resolver, external DTDs and entities named in the input are not fetched.
        myXmlTextReader.XmlResolver = Nothing
        Dim myXmlTextWriter As New XmlTextWriter(Dn, UTF8)
        Try

        Empty = myXmlTextReader.IsEmptyElement

        AnzReads = 0

        myXmlTextWriter.WriteStartDocument()

        Do While (myXmlTextReader.Read())
            AnzReads = AnzReads + 1

            Select Case (myXmlTextReader.NodeType)

                ' kopf is cleared before the Fuhrpark end tag could be buffered. That end tag is
                ' written last, after the replay and the Plx_Kontakte elements, which therefore
                ' become children of Fuhrpark.
                Case XmlNodeType.EndElement
                    If myXmlTextReader.Name = "Fuhrpark" Then
                        kopf = False
                        Plx_KontInd = 0
                        ' Plx_KontInd is reset so the Plx_Kontakte walk below covers only what
                        ' P61_SchaltAutosErstellen sets up for this block.
                        P61_SchaltAutosErstellen()

                        For JxOld = 0 To Xml_Index - 1
                            Select Case Xml_NodeType(JxOld)
                                Case XmlNodeType.Element
                                    myXmlTextWriter.WriteStartElement(Xml_Name(JxOld))
                                    ' An element flagged empty is closed after its last attribute,
                                    ' or at once if it has none. Checking JxOld + 1 relies on the
                                    ' clearing at the block start, which leaves unused slots with
                                    ' node type 0, never Attribute.
                                    If Xml_NodeType(JxOld + 1) <> XmlNodeType.Attribute And Xml_KzLeer(JxOld) Then myXmlTextWriter.WriteEndElement()
                                Case XmlNodeType.Attribute
                                    myXmlTextWriter.WriteAttributeString(Xml_Name(JxOld), Xml_Value(JxOld))
                                    If Xml_NodeType(JxOld + 1) <> XmlNodeType.Attribute And Xml_KzLeer(JxOld) Then myXmlTextWriter.WriteEndElement()
                                Case XmlNodeType.Text
                                    If kopfKz = True And Xml_Name(JxOld - 1) = "KontaktZiel" Then
                                        myXmlTextWriter.WriteString(EEP_KontaktZiel)
                                    Else
                                        myXmlTextWriter.WriteString(Xml_Value(JxOld))
                                    End If
                                Case XmlNodeType.EndElement
                                    myXmlTextWriter.WriteEndElement()
                            End Select

                        Next JxOld
                        ' Plx_Kontakte is read in pairs. A marker such as "*AnfZvb*" opens the
                        ' element named in its branch, and "*End*" closes the innermost open
                        ' element. Any other string is an attribute name whose value is in the
                        ' next slot. Example: "*AnfZvb*", "", "Name", "A", "*End*", "" writes a
                        ' Zugverband element with Name="A".
                        For JxOld = 0 To Plx_KontInd - 2
                            If Plx_Kontakte(JxOld) = "*AnfZvb*" Then myXmlTextWriter.WriteStartElement("Zugverband") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfOrt*" Then myXmlTextWriter.WriteStartElement("Gleisort") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfRol*" Then myXmlTextWriter.WriteStartElement("Rollmaterial") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfZgm*" Then myXmlTextWriter.WriteStartElement("Zugmaschine") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfMot*" Then myXmlTextWriter.WriteStartElement("Motor") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfGtr*" Then myXmlTextWriter.WriteStartElement("Getriebe") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfGng*" Then myXmlTextWriter.WriteStartElement("Gang") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfMod*" Then myXmlTextWriter.WriteStartElement("Modell") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*AnfAch*" Then myXmlTextWriter.WriteStartElement("Achse") : GoTo Weiter
                            If Plx_Kontakte(JxOld) = "*End*" Then myXmlTextWriter.WriteEndElement() : GoTo Weiter
                            myXmlTextWriter.WriteAttributeString(Plx_Kontakte(JxOld), Plx_Kontakte(JxOld + 1))
Weiter:
                            ' Together with Next, this advances by two, skipping the slot after
                            ' each marker or attribute name.
                            JxOld = JxOld + 1
                        Next JxOld
                        myXmlTextWriter.WriteEndElement()
                    Else
                        ' Inside a Fuhrpark block, end tags are stored instead of written,
                        ' carrying the Empty flag of the last element read.
                        If kopf Then
                            Xml_NodeType(Xml_Index) = myXmlTextReader.NodeType
                            Xml_Name(Xml_Index) = myXmlTextReader.Name
                            Xml_Value(Xml_Index) = myXmlTextReader.Value
                            Xml_KzLeer(Xml_Index) = Empty
                            Call P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                        Else
                            myXmlTextWriter.WriteEndElement()
                        End If
                    End If

                Case XmlNodeType.Element
                    Empty = myXmlTextReader.IsEmptyElement
                    ' Clearing all node types from 0 to Xml_Dim keeps entries of an earlier block
                    ' from being read as attributes during replay.
                    If myXmlTextReader.Name = "Fuhrpark" Then
                        kopf = True
                        Xml_Index = 0
                        For JxOld = 0 To Xml_Dim
                            Xml_NodeType(Xml_Index) = 0
                            Xml_Index = Xml_Index + 1
                        Next JxOld

                        Xml_Index = 0
                    End If
                    ' The element is stored with all its attributes in order, which gives the
                    ' fixed offsets used by the adjustment methods.
                    If kopf Then
                        Xml_NodeType(Xml_Index) = myXmlTextReader.NodeType
                        Xml_Name(Xml_Index) = myXmlTextReader.Name
                        Xml_Value(Xml_Index) = myXmlTextReader.Value
                        Xml_KzLeer(Xml_Index) = Empty
                        Call P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)

                        While (myXmlTextReader.MoveToNextAttribute())
                            Xml_NodeType(Xml_Index) = myXmlTextReader.NodeType
                            Xml_Name(Xml_Index) = myXmlTextReader.Name
                            Xml_Value(Xml_Index) = myXmlTextReader.Value
                            Xml_KzLeer(Xml_Index) = Empty
                            Call P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                        End While
                    Else
                        myXmlTextWriter.WriteStartElement(myXmlTextReader.Name)

                        While (myXmlTextReader.MoveToNextAttribute())
                            myXmlTextWriter.WriteAttributeString(myXmlTextReader.Name, myXmlTextReader.Value)
                        End While
                        ' The reader yields no EndElement for a self-closing element, so it is
                        ' closed here.
                        If Empty Then
                            myXmlTextWriter.WriteEndElement()
                        End If
                    End If

                Case XmlNodeType.Text
                    If kopf Then
                        Xml_NodeType(Xml_Index) = myXmlTextReader.NodeType
                        Xml_Name(Xml_Index) = myXmlTextReader.Name
                        Xml_Value(Xml_Index) = myXmlTextReader.Value
                        Xml_KzLeer(Xml_Index) = Empty
                        Call P13_NaechsterTabellenPlatz(Xml_Index, Xml_Dim)
                    Else
                        myXmlTextWriter.WriteString(myXmlTextReader.Value)
                    End If
            End Select

        Loop

        Finally
            ' Closing both readers in Finally releases the files even when reading or writing
            ' throws.
            myXmlTextReader.Close()
            myXmlTextWriter.Close()
        End Try
    End Sub

End Class
