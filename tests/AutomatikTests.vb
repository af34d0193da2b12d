Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.Reflection
Imports System.Xml

''' <summary>
''' Die exportierte Anlage für die Automatik, einmal für alle Tests vom Programm selbst gemacht:
''' Gleis-Editor (neue Anlage, sieben gerade Gleise, Endgleise A und B), Dienstplan (Zeile A -> B mit
''' Zug-Filter "ICE" und Sound), Export (Form33). Räumt danach die Dateien der Anlage wieder weg.
''' </summary>
Public Class AutomatikAnlage
    Implements IDisposable

    ''' <summary>
    ''' Base name shared by the saved layout, the EEP layout and the block folders, so Dispose can
    ''' find and delete them all.
    ''' </summary>
    Public Const Name As String = "AutoTest"
    ''' <summary>
    ''' Path of the saved layout after the export; the constructor asserts that this file contains "
    ''' EX ".
    ''' </summary>
    Public ReadOnly Plx As String
    ''' <summary>
    ''' Copy of the layout taken after the timetable was saved but before the export, so tests can
    ''' read a layout that was never exported.
    ''' </summary>
    Public ReadOnly PlxOhneExport As String

    ''' <summary>
    ''' Builds the layout through the program's own forms, in order: new layout, seven tracks,
    ''' timetable row, save, then export. Every dialog these steps open is answered by the
    ''' AutomatikDialoge handlers registered first.
    ''' </summary>
    Public Sub New()
        Einrichten()
        Using D As New AutomatikDialoge
            ' The name typed here becomes the file name for Plx, PlxOhneExport and the EEP layout.
            D.Bei(Of Form2_EditNeu)(Sub(f)
                                        f.TextBox1.Text = Name
                                        f.Button1.PerformClick()
                                    End Sub)
            ' Filter "ICE" and sound "Kontakt_Ton2.wav" set here are what the tests later expect
            ' as NameFilter "#ICE" and as SndName_1 in the options.
            D.Bei(Of Form9)(Sub(f)
                                f.TextBox1.Text = "ICE" : f.RadioButton3.Checked = True
                                f.CheckBox3.Checked = True : f.ComboBox5.Text = "Kontakt_Ton2.wav"
                                f.Button1.PerformClick()
                            End Sub)
            D.Bei(Of Form33)(Sub(f) f.Button1.PerformClick())
            Dim Ed As New Form1_EditMain
            Ed.Show()
            Ed.NeuePlanExAnlageToolStripMenuItem.PerformClick()
            ' Button1 followed by a click on cell (x, 3) places one track in each cell from 2 to 8
            ' of row 3, which gives seven tracks; cells 2 and 8 become start A and destination B
            ' below.
            For x = 2 To 8
                Ed.Button1.PerformClick()
                Maus(Ed.PictureBox8, x, 3)
            Next
            Ed.Button13.PerformClick()                                  ' speichern, zum Dienstplan
            Dim Di As New Form8_DienstPlan
            Di.Show()
            Maus(Di.PictureBox8, 2, 3)                                  ' Start A
            Maus(Di.PictureBox8, 8, 3)                                  ' Ziel B
            Di.Button4.PerformClick()                                   ' Zeile bestätigen (Form9)
            Di.PlanExAnlageSpeichernToolStripMenuItem.PerformClick()
            ' The copy must be taken before Button2 exports, because the export rewrites the same
            ' .plx file.
            PlxOhneExport = Pfad_PlanEx & "TempFile\" & Name & "_DI.plx"
            File.Copy(Pfad_PlanEx & "Anlagen_20\" & Name & ".plx", PlxOhneExport, True)
            Di.Button2.PerformClick()                                   ' Export (Form33)
            Di.Close()
        End Using
        Plx = Pfad_PlanEx & "Anlagen_20\" & Name & ".plx"
        ' The test requires the export marker in the file, otherwise no later test can read the
        ' layout.
        Assert.Contains(" EX ", File.ReadAllText(Plx))
    End Sub

    ''' <summary>
    ''' Calls the protected Control.OnMouseDown through reflection so no real mouse is needed. The
    ''' point is 2 pixels inside the grid cell, e.g. cell (2, 3) gives (2*GrPlanQua+2,
    ''' 3*GrPlanQua+2).
    ''' </summary>
    Private Shared Sub Maus(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, x * GrPlanQua + 2, y * GrPlanQua + 2, 0)})
    End Sub

    ''' <summary>
    ''' Removes the layout files and every folder named after the layout anywhere under Blocks, as
    ''' the export may nest them at any depth.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Plx)
        File.Delete(PlxOhneExport)
        File.Delete(Pfad_EEP & "Anlagen/" & Name & ".anl3")
        File.Delete(Pfad_EEP & "Anlagen/" & Name & "_Neu.anl3")
        For Each d In Directory.GetDirectories(Pfad_EEP & "Blocks", Name, SearchOption.AllDirectories)
            Directory.Delete(d, True)
        Next
    End Sub

End Class

''' <summary>
''' Beantwortet die AutomatikDialoge, die sich öffnen: je Typ mit der angegebenen Aktion, sonst einen modalen
''' Dialog mit "OK" bzw. "Open" (Dateiauswahl). Gesehen hält je Dialog Typ und Fehl_Code.
''' </summary>
Public Class AutomatikDialoge
    Implements IDisposable

    ''' <summary>
    ''' One entry per dialog that was answered, made of its type name and the current Fehl_Code,
    ''' e.g. "Form28 A-F12-BU200"; Hat searches these entries.
    ''' </summary>
    Public ReadOnly Gesehen As New List(Of String)
    ''' <summary>
    ''' Actions keyed by the exact form type. Registering a second action for the same type replaces
    ''' the first.
    ''' </summary>
    Private ReadOnly Tun As New Dictionary(Of Type, Action(Of Form))
    ''' <summary>
    ''' A 50 ms WinForms timer; its ticks still fire while a modal dialog runs its own message loop,
    ''' so dialogs opened with ShowDialog get answered.
    ''' </summary>
    Private ReadOnly Uhr As New Timer With {.Interval = 50}

    Public Sub New()
        AddHandler Uhr.Tick, AddressOf Tick
        Uhr.Start()
    End Sub

    ''' <summary>
    ''' Wraps the typed action so the dictionary can hold actions for different form types side by
    ''' side.
    ''' </summary>
    Public Sub Bei(Of T As Form)(ByVal a As Action(Of T))
        Tun(GetType(T)) = Sub(f) a(CType(f, T))
    End Sub

    ''' <summary>
    ''' Each tick answers at most one dialog and then returns, so a dialog opened by that answer is
    ''' handled on a later tick.
    ''' </summary>
    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Reversed so that the most recently opened form is checked first. The list is copied
        ' because answering a dialog can close forms while the loop runs.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
            If Not f.Visible Then Continue For
            ' A registered action takes precedence over the OK/Open fallback, even for a form that
            ' is not modal.
            If Tun.ContainsKey(f.GetType()) Then
                Gesehen.Add(f.GetType().Name & " " & Fehl_Code)
                Tun(f.GetType())(f)
                Exit Sub
            End If
            ' Non-modal forms without an action are left alone, so the main windows under test are
            ' never clicked.
            If f.Modal Then
                Dim b = Alle(Of Button)(f).FirstOrDefault(Function(k) k.Visible And (k.Text = "OK" Or k.Text = "Open"))
                ' A modal dialog with no visible OK or Open button is skipped and stays open.
                If b Is Nothing Then Continue For
                Gesehen.Add(f.GetType().Name & " " & Fehl_Code)
                b.PerformClick()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Substring match, so "Form28" matches any message and "Form28 A-F12-P1801" matches only that
    ''' code.
    ''' </summary>
    Public Function Hat(ByVal Teil As String) As Boolean
        Return Gesehen.Any(Function(s) s.Contains(Teil))
    End Function

    ''' <summary>
    ''' After Dispose no more dialogs are answered; tests therefore check Hat and Gesehen inside the
    ''' Using block.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Uhr.Stop()
        Uhr.Dispose()
    End Sub

End Class

Public Class AutomatikTests
    Implements IClassFixture(Of AutomatikAnlage)

    ''' <summary>
    ''' xUnit shares this fixture, built once, across all tests of the class.
    ''' </summary>
    Private ReadOnly Anl As AutomatikAnlage
    Private ReadOnly Anlagen As String
    ''' <summary>
    ''' Path of the EEP layout that the automatic run writes; each test checks its own output there.
    ''' </summary>
    Private ReadOnly Neu As String
    ''' <summary>GleisID der Gleise in der zuletzt geschriebenen EEP-Anlage, z. B. "G1", "M24".</summary>
    Private ReadOnly GleisId As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' xUnit creates a new instance for every test, so Neu is deleted before each test, and
    ''' File.Exists(Neu) in a test refers only to that test's run.
    ''' </summary>
    Public Sub New(ByVal a As AutomatikAnlage)
        Einrichten()
        Anl = a
        ' Normalized to forward slashes because the tests compare it with GlAnl_EEPAnlage and
        ' build XPath results from it.
        Anlagen = (Pfad_EEP & "Anlagen/").Replace("\", "/")
        Neu = Anlagen & AutomatikAnlage.Name & "_Neu.anl3"
        File.Delete(Neu)
    End Sub

    Private Function Automatik() As Form12_Automatic
        Dim A As New Form12_Automatic
        A.Show()
        Return A
    End Function

    Private Sub Einlesen(ByVal A As Form12_Automatic, Optional ByVal Plx As String = Nothing)
        ' With no Plx given, the exported layout of the fixture is used. The dialog's file name is
        ' preset before Button1 opens it.
        A.OpenFileDialog1.FileName = If(Plx, Anl.Plx).Replace("\", "/")
        A.Button1.PerformClick()
    End Sub

    Private Sub Waehlen(ByVal A As Form12_Automatic, ByVal Anl3 As String)
        A.OpenFileDialog2.FileName = Anl3
        A.Button2.PerformClick()
    End Sub

    ''' <summary>
    ''' Die EEP-Anlage, wie sie der Anwender in EEP aus den exportierten Blöcken baut: je Ziel- und
    ''' Kontakt-Adresse der eingelesenen Kontakt-Tabelle ein Gleis, dessen Pos z die Gleisnummer trägt
    ''' (G n: -(1000+n)/10, M n: -(20000+n)/10), die Weichen mit Element KontaktZiel, das Gleis des
    ''' Schaltautos (Stil 127), die Versionsmarken der Blöcke (TT.zzz aus Anlage_Version: Gleis-Block
    ''' 0TT.zzz, SK-Ablauf 1TT.zzz), ein Fuhrpark und die Optionen.
    ''' </summary>
    Private Function Gastanlage(Optional ByVal Zug As Boolean = True, Optional ByVal Marken As Boolean = True, Optional ByVal Ohne As String = "") As String
        ' Offsets per address type, e.g. "G1" gives -(1000+1)/10 = -100.1 and "M18" gives
        ' -(20000+18)/10 = -2001.8.
        Dim Basis As New Dictionary(Of Char, Integer) From {{"G"c, 1000}, {"M"c, 20000}, {"A"c, 50000}, {"B"c, 60000}}
        Dim Gleise As New List(Of String)
        Dim Weichen As New List(Of String)
        ' Reads the contact table that Einlesen filled, so Einlesen must run first; with nothing
        ' read, the loop runs from 0 up to whatever Tak_Index holds.
        For i = 0 To Tak_Index
            Gleise.Add(Tak_ZielTyp(i) & Tak_ZielAdresse(i))
            Gleise.Add(Tak_KontaktAdresseTyp(i) & Tak_KontaktAdresse(i))
            If Tak_Typ(i) = "W"c Then Weichen.Add(Tak_ZielTyp(i) & Tak_ZielAdresse(i))
        Next
        ' The switching car's track is always added, even though no row of the table names it.
        Gleise.Add("M" & AdrSchaltAuto)
        Dim Z As New List(Of Double)
        Dim Namen As New List(Of String)
        ' Distinct avoids writing a track twice when a destination and a contact share an address.
        ' Ohne drops one track so a test can simulate a track missing from the layout.
        For Each g In Gleise.Distinct().Where(Function(s) s <> Ohne)
            Z.Add(-(Basis(g(0)) + CInt(g.Substring(1))) / 10.0)
            Namen.Add(g)
            ' Z.Count right after Add is the 1-based position that becomes this track's GleisID.
            GleisId(g) = Z.Count
        Next
        ' Builds the mark value from two-digit fields at fixed positions of Anlage_Version; the
        ' fields at 51 and 54 give how many track-block and SK marks to add.
        Dim Kennung As Integer = CInt(Mid(Anlage_Version, 31, 2)) * 1000 + CInt(Mid(Anlage_Version, 42, 2)) * 10 _
                               + CInt(Mid(Anlage_Version, 45, 2)) * 10 + CInt(Mid(Anlage_Version, 48, 2))
        If Marken Then
            ' Marks come after the named tracks, so they get IDs above Namen.Count and an empty
            ' name when written.
            For i = 1 To CInt(Mid(Anlage_Version, 51, 2)) : Z.Add(Kennung / 10.0) : Next
            For i = 1 To CInt(Mid(Anlage_Version, 54, 2)) : Z.Add((100000 + Kennung) / 10.0) : Next
        End If
        Dim x As New Text.StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><Anlage><Gleissystem GleissystemID=""1"">")
        ' GleisID and Key_Id are the index i, x is i*1000 and z carries the encoded number. Style
        ' 127 marks the switching car's track and 101 every other track; only switch tracks get a
        ' KontaktZiel of 0.
        For i = 1 To Z.Count
            Dim g = If(i <= Namen.Count, Namen(i - 1), "")
            x.AppendFormat(CultureInfo.InvariantCulture, "<Gleis GleisID=""{0}"" stil=""{1}"" Key_Id=""{0}""><Dreibein><Vektor x=""{2}"" y=""-200"" z=""{3}"">Pos</Vektor></Dreibein>{4}</Gleis>",
                           i, If(g = "M" & AdrSchaltAuto, "127", "101"), i * 1000, Z(i - 1), If(Weichen.Contains(g), "<KontaktZiel>0</KontaktZiel>", ""))
        Next
        ' With Zug false the fleet is empty, which
        ' Ohne_Zug_laeuft_die_Automatik_im_Testmodus_ohne_Schaltauto relies on.
        x.Append("</Gleissystem><Fuhrpark FuhrparkID=""1"">" & If(Zug, "<Zugverband name=""#Zug_1"" ZugID=""1""/>", "") & "</Fuhrpark>")
        x.Append("<Options RouteItems=""1"" RouteId_1=""1"" RouteName_1=""Alle"" SoundItems=""1"" SndId_0=""1"" SndName_0=""Kontakt_Ton1.wav""/><Ende/></Anlage>")
        ' Overwrites the same .anl3 on every call; the fixture's Dispose deletes it.
        File.WriteAllText(Anlagen & AutomatikAnlage.Name & ".anl3", x.ToString())
        Return Anlagen & AutomatikAnlage.Name & ".anl3"
    End Function

    ''' <summary>Liest die Anlage, wählt die EEP-Anlage dazu und startet die Automatik (Button5).</summary>
    Private Sub Lauf(ByVal A As Form12_Automatic, Optional ByVal Zug As Boolean = True, Optional ByVal Marken As Boolean = True, Optional ByVal Ohne As String = "", Optional ByVal Plx As String = Nothing)
        ' Einlesen must come before Gastanlage, which builds its tracks from the contact table the
        ' reading fills.
        Einlesen(A, Plx)
        Waehlen(A, Gastanlage(Zug, Marken, Ohne))
        A.Button5.PerformClick()
    End Sub

    Private Function Ergebnis() As XmlDocument
        Dim d As New XmlDocument
        ' Throws if the run wrote no new layout, so tests that expect no output check File.Exists
        ' instead.
        d.Load(Neu)
        Return d
    End Function

    <Fact>
    Public Sub PlanEx_Anlage_einlesen_zeigt_den_Schaltplan()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            Einlesen(A)
        End Using
        ' The fixture has exactly one timetable row, A to B with filter ICE.
        Assert.Equal("Schaltplan der Anlage " & AutomatikAnlage.Name, A.GroupBox4.Text)
        Assert.Equal(1, A.ListView1.Items.Count)
        Dim Zeile = A.ListView1.Items(0).SubItems
        Assert.Equal({"001", "A", "B", "ICE", "nein"}, {Zeile(0).Text, Zeile(1).Text, Zeile(2).Text, Zeile(4).Text, Zeile(5).Text})
        Assert.Equal(Drawing.Color.LawnGreen, A.Button5.BackColor)
        A.Close()
    End Sub

    <Fact>
    Public Sub EEP_Anlage_auswaehlen_liest_die_Zuege_ohne_Schaltautos()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            Waehlen(A, Anlagen & "Beispiel.anl3")
        End Using
        ' The chosen path is kept in GlAnl_EEPAnlage, and its name without extension is shown in
        ' TextBox1.
        Assert.Equal(Anlagen & "Beispiel.anl3", GlAnl_EEPAnlage)
        Assert.Equal("Beispiel", A.TextBox1.Text)
        ' Exactly one entry in the train table after reading Beispiel.anl3, "#Zug_1".
        Assert.Equal(1, ZugInd)
        Assert.Equal("#Zug_1", ZugTab(0))
        Assert.Equal(Drawing.Color.Black, A.KontakteErmittelnToolStripMenuItem.ForeColor)
        A.Close()
    End Sub

    <Fact>
    Public Sub Schaltauto_mit_ungueltigem_Namen_meldet_BU200_und_schliesst()
        ' A fleet holding only a Zugverband named "#SchaltAuto;x1", used to trigger the BU200
        ' message.
        File.WriteAllText(Anlagen & "Ungueltig.anl3", "<Anlage><Fuhrpark FuhrparkID=""1""><Zugverband name=""#SchaltAuto;x1"" ZugID=""3""/></Fuhrpark></Anlage>")
        Dim A = Automatik()
        Try
            Using D As New AutomatikDialoge
                Waehlen(A, Anlagen & "Ungueltig.anl3")
                Assert.True(D.Hat("Form28 A-F12-BU200"))
            End Using
            ' After the message the automatic form has closed itself.
            Assert.False(A.Visible)
        Finally
            File.Delete(Anlagen & "Ungueltig.anl3")
        End Try
    End Sub

    <Fact>
    Public Sub Automatik_schreibt_Kontakte_und_Schaltauto_in_die_neue_EEP_Anlage()
        Dim A = Automatik()
        ' One second earlier, so a file time with coarse resolution still counts as written during
        ' this run.
        Dim Start = Date.Now.AddSeconds(-1)
        Using D As New AutomatikDialoge
            Lauf(A)
            Assert.True(D.Hat("Form18"))
            Assert.False(D.Hat("Form28"))
        End Using
        Assert.False(A.Visible)
        For i = 1 To 3
            ' All three temporary files must have been written during this run.
            Assert.True(File.GetLastWriteTime(Pfad_PlanEx & "TempFile\PlxTemp" & i & ".Xml") > Start)
        Next
        Dim N = Ergebnis()
        ' die Weichen-Gleise halten ihr Kontakt-Ziel, die Kontakte schalten es, Filter der Dienstplanzeile
        Dim Weiche = N.SelectSingleNode("//Gleis[@GleisID='" & GleisId("M18") & "']/KontaktZiel").InnerText
        ' Gastanlage wrote 0 here, so a non-zero value shows the run gave the switch its own
        ' contact target.
        Assert.NotEqual("0", Weiche)
        Assert.NotEmpty(N.SelectNodes("//Kontakt[@KontaktZiel='" & Weiche & "']").Cast(Of XmlNode))
        Assert.NotEmpty(N.SelectNodes("//Kontakt[@NameFilter='#ICE']").Cast(Of XmlNode))
        Assert.NotEmpty(N.SelectNodes("//Meldung[@name='" & SigName_Unsi & "']").Cast(Of XmlNode))
        ' Schaltauto auf dem Schaltgleis, neuer Sound in den Optionen
        Dim Auto = N.SelectSingleNode("//Fuhrpark/Zugverband[@name='#SchaltAuto']")
        Assert.Equal(GleisId("M" & AdrSchaltAuto).ToString, Auto.SelectSingleNode("Gleisort/@gleisID").Value)
        ' ZugID 2 because "#Zug_1" in the fleet already holds ID 1.
        Assert.Equal("2", Auto.Attributes("ZugID").Value)
        Assert.Equal("Kontakt_Ton2.wav", N.SelectSingleNode("//Options/@SndName_1").Value)
    End Sub

    <Fact>
    Public Sub Ohne_Zug_laeuft_die_Automatik_im_Testmodus_ohne_Schaltauto()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            Lauf(A, Zug:=False)
            ' Without a train the run reports H-F12-P3001 but still finishes (Form18) and writes
            ' contacts.
            Assert.True(D.Hat("Form28 H-F12-P3001"))
            Assert.True(D.Hat("Form18"))
        End Using
        Dim N = Ergebnis()
        Assert.NotEmpty(N.SelectNodes("//Kontakt").Cast(Of XmlNode))
        Assert.Empty(N.SelectNodes("//Zugverband").Cast(Of XmlNode))
    End Sub

    <Fact>
    Public Sub Versionskontrolle_zeigt_Form24_und_bricht_ab()
        ' nicht exportierte Anlage (Phase DI) und exportierte Anlage ohne die Versionsmarken der Blöcke
        For Each Fall In {(Anl.PlxOhneExport, True, 1), (Anl.Plx, False, 2)}
            Dim A = Automatik()
            Dim Details As Boolean = False
            Using D As New AutomatikDialoge
                D.Bei(Of Form24)(Sub(f)
                                     ' Records whether Form24 shows its detail text box; only case
                                     ' 2 expects it.
                                     Details = f.TextBox1.Visible
                                     f.Button1.PerformClick()
                                 End Sub)
                Lauf(A, Marken:=Fall.Item2, Plx:=Fall.Item1)
                Assert.True(D.Hat("Form24"))
                Assert.False(D.Hat("Form18"))
            End Using
            ' Ftext is shared state that the version check leaves behind, so it is read after the
            ' dialogs are closed.
            Assert.Equal(CByte(Fall.Item3), Form12_Automatic.Ftext)
            Assert.Equal(Fall.Item3 = 2, Details)
            Assert.False(File.Exists(Neu))
            Assert.False(A.Visible)
        Next
    End Sub

    <Fact>
    Public Sub Fehlendes_Zielgleis_meldet_P1801_und_schreibt_nichts()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            ' Leaves out track M18, so the destination track cannot be found.
            Lauf(A, Ohne:="M18")
            Assert.True(D.Hat("Form28 A-F12-P1801"))
        End Using
        ' The message's first insert carries the missing track number, 18.
        Assert.Equal("18", Fehl_Inserts(0))
        Assert.False(File.Exists(Neu))
    End Sub

    <Fact>
    Public Sub Ohne_EEP_Anlage_meldet_die_Automatik_BU501()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            Einlesen(A)
            ' Cleared after reading so that only the EEP layout is missing when Button5 is
            ' pressed.
            GlAnl_EEPAnlage = Nothing
            A.Button5.PerformClick()
            Assert.True(D.Hat("Form28 A-F12-BU501"))
        End Using
        ' Unlike the errors that end the run, BU501 keeps the form open.
        Assert.True(A.Visible)
        A.Close()
    End Sub

    <Fact>
    Public Sub Ausrichtung_verschiebt_die_Gleise_auf_die_neue_Position()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            D.Bei(Of Form17)(Sub(f)
                                 f.ComboBox1.SelectedIndex = 0                 ' Startgleis A = Gleis 1
                                 ' Comma decimal, as in the program's own entries; the check below
                                 ' expects 50 to become "5000" and -7,5 to become "-750" on track
                                 ' G1.
                                 f.TextBox1.Text = "50" : f.TextBox2.Text = "-7,5"
                                 f.Button1.PerformClick()
                             End Sub)
            Einlesen(A)
            A.Button7.PerformClick()
            Assert.True(D.Hat("Form17"))
            Assert.True(Form12_Automatic.KzAusrichtErfolgt)
            Waehlen(A, Gastanlage())
            A.Button5.PerformClick()
            Assert.True(D.Hat("Form18"))
        End Using
        ' These positions are shared fields and would shift the tracks in every later run.
        Form12_Automatic.Plx_NeuePos_X = 0 : Form12_Automatic.Plx_NeuePos_Y = 0        ' gilt sonst für spätere Läufe
        Dim Pos = Ergebnis().SelectSingleNode("//Gleis[@GleisID='" & GleisId("G1") & "']/Dreibein/Vektor")
        Assert.Equal({"5000", "-750"}, {Pos.Attributes("x").Value, Pos.Attributes("y").Value})
    End Sub

    <Fact>
    Public Sub Zuege_zeigt_und_ergaenzt_die_Zugliste()
        Dim A = Automatik()
        Dim Liste As String() = Nothing
        Using D As New AutomatikDialoge
            D.Bei(Of Form20)(Sub(f)
                                 Liste = f.ListBox1.Items.Cast(Of String).ToArray()
                                 f.TextBox1.Text = "#ICE"
                                 f.Button1.PerformClick()
                                 f.Button2.PerformClick()
                             End Sub)
            A.Button8.PerformClick()
            ' Without an EEP layout Button8 opens no Form20.
            Assert.False(D.Hat("Form20"))                                   ' ohne EEP-Anlage keine Züge
            Waehlen(A, Anlagen & "Beispiel.anl3")
            A.Button8.PerformClick()
            Assert.True(D.Hat("Form20"))
        End Using
        Assert.Equal({"#Zug_1"}, Liste)
        ' Adding "#ICE" in Form20 raises ZugInd from 1 to 2 and stores the name at index 1.
        Assert.Equal(2, ZugInd)
        Assert.Equal("#ICE", ZugTab(1))
        A.Close()
    End Sub

    <Fact>
    Public Sub Grunddaten_aendern_setzt_die_Gleishoehe()
        Dim A = Automatik()
        Using D As New AutomatikDialoge
            D.Bei(Of Form4)(Sub(f)
                                ' Height "1,50" is stored as 150 in GlAnl_GlHoehe, and KzGruDaAend
                                ' marks the base data as changed.
                                f.TextBox1.Text = "1,50"
                                f.Button1.PerformClick()
                            End Sub)
            Einlesen(A)
            A.Button4.PerformClick()
            Assert.True(D.Hat("Form4"))
        End Using
        Assert.Equal(150S, GlAnl_GlHoehe)
        Assert.True(KzGruDaAend)
        A.Close()
    End Sub

    <Fact>
    Public Sub Kontakte_ermitteln_listet_die_Kontakte_der_EEP_Anlage()
        ' Track 5 holds switch target 7, track 6 has contacts to 7 (filter #ICE) and to 8, and
        ' track 9 carries a Meldung with Key_Id 14 and target 8. Both contacts on track 6 resolve
        ' to "Weiche 5" and "Signal 14".
        File.WriteAllText(Anlagen & "Kontakte.anl3", "<Anlage><Gleissystem GleissystemID=""1"">" &
            "<Gleis GleisID=""5"" stil=""10""><KontaktZiel>7</KontaktZiel></Gleis>" &
            "<Gleis GleisID=""6"" stil=""10""><Kontakt Position=""100"" KontaktZiel=""7"" NameFilter=""#ICE""/><Kontakt Position=""200"" KontaktZiel=""8""/></Gleis>" &
            "<Gleis GleisID=""9"" stil=""10""><Meldung Key_Id=""14""><KontaktZiel>8</KontaktZiel></Meldung></Gleis></Gleissystem></Anlage>")
        Dim A = Automatik()
        Dim Zeilen As New List(Of String)
        Try
            Using D As New AutomatikDialoge
                D.Bei(Of Form19)(Sub(f)
                                     For Each Z As ListViewItem In f.ListView1.Items : Zeilen.Add(Z.SubItems(2).Text & ":" & Z.SubItems(5).Text) : Next
                                     f.TextBox1.Text = "5"
                                     f.Button1.PerformClick()
                                     ' After filtering by "5" one row remains.
                                     Zeilen.Add(f.ListView1.Items.Count.ToString)
                                     f.Button2.PerformClick()
                                 End Sub)
                Waehlen(A, Anlagen & "Kontakte.anl3")
                A.KontakteErmittelnToolStripMenuItem.PerformClick()
            End Using
            Assert.Equal({"6:Weiche 5", "6:Signal 14", "1"}, Zeilen.ToArray())
        Finally
            File.Delete(Anlagen & "Kontakte.anl3")
            A.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Anmelde_Kontakte_zeigt_die_Zug_Filter_des_Laufs()
        Dim A = Automatik()
        Dim Zeilen As New List(Of String)
        Using D As New AutomatikDialoge
            D.Bei(Of Form26)(Sub(f)
                                 For Each Z As ListViewItem In f.ListView1.Items : Zeilen.Add(Z.Text & " " & Z.SubItems(1).Text & " " & Z.SubItems(2).Text) : Next
                                 f.Button1.PerformClick()
                             End Sub)
            A.InfoZuDenAnmeldeKontaktenToolStripMenuItem.PerformClick()
            ' Before a run there is nothing to show, so Form26 does not open.
            Assert.False(D.Hat("Form26"))                                   ' erst nach dem Lauf
            Lauf(A)
            A.InfoZuDenAnmeldeKontaktenToolStripMenuItem.PerformClick()     ' Stand, den der Lauf hinterlässt
            Assert.True(D.Hat("Form26"))
        End Using
        Assert.NotEmpty(Zeilen)
        ' Every row must show start A with the row's train filter ICE.
        Assert.All(Zeilen, Sub(z) Assert.Equal("A Zug-Filter ICE", z))
    End Sub

    <Fact>
    Public Sub Hilfe_oeffnet_die_Handbuecher_und_die_Info()
        Dim Protokoll As String = Path.GetTempFileName()
        Dim Leser As String = Pfad_PDF
        ' The PDF reader at Pfad_PDF writes each path it gets into this log file.
        Environment.SetEnvironmentVariable("PDFREADER_LOG", Protokoll)
        Dim A = Automatik()
        Try
            Using D As New AutomatikDialoge
                D.Bei(Of Form22)(Sub(f) f.Button1.PerformClick())
                For Each m In {A.KurzanleitungToolStripMenuItem, A.HandbuchToolStripMenuItem, A.TechnicalManualToolStripMenuItem, A.DemoAnlagenToolStripMenuItem, A.InfoToolStripMenuItem}
                    m.PerformClick()
                Next
                Assert.True(D.Hat("Form22"))
                ' An invalid reader path must produce E-C01-P9200 instead of starting a process.
                Pfad_PDF = Leser & ".fehlt"
                A.HandbuchToolStripMenuItem.PerformClick()
                Assert.True(D.Hat("Form28 E-C01-P9200"))
            End Using
            Dim t = Date.Now.AddSeconds(5)
            ' The reader runs as separate processes, so the test waits up to 5 seconds for the
            ' four manual paths to reach the log.
            Do While File.ReadAllLines(Protokoll).Length < 4 And Date.Now < t : Threading.Thread.Sleep(50) : Loop
            Dim Text = File.ReadAllText(Protokoll)
            For Each h In {"PlanExKuAnGes20.pdf", "PlanEx20.pdf", "PlanExTeMa20.pdf", "PlanExDemoAnl20.pdf"}
                ' Compared with forward slashes, the form SystemPfad produces off Windows.
                Assert.Contains((Pfad_PlanEx & h).Replace("\", "/"), Text)
            Next
        Finally
            ' Pfad_PDF and the environment variable are shared state and are restored even if an
            ' assertion fails.
            Pfad_PDF = Leser
            Environment.SetEnvironmentVariable("PDFREADER_LOG", Nothing)
            File.Delete(Protokoll)
            A.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Beenden_schliesst_das_Fenster_zum_Hauptprogramm()
        ' Runs the same checks for Button3 and for the Beenden menu item.
        For Each Wie As Action(Of Form12_Automatic) In {Sub(f As Form12_Automatic) f.Button3.PerformClick(), Sub(f As Form12_Automatic) f.BeendenToolStripMenuItem.PerformClick()}
            Dim A = Automatik()
            ' Set to a non-zero value beforehand so that the reset to 0 on closing can be seen.
            KzWunschForm = 4
            Wie(A)
            Assert.False(A.Visible)
            Assert.Equal(0, KzWunschForm)
        Next
    End Sub

End Class
