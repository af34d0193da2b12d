Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>
''' Hilfen für die Dienstplan- und Exporttests: Anlage mit dem Gleis-Editor bauen und zum
''' Dienstplan wechseln, Klicks ins Gleisbild, Dialoge beantworten, aufräumen.
''' </summary>
Public MustInherit Class DienstplanBasis

    ''' <summary>Zwei Gleise (Zeilen 3 und 5, x = 2 bis 11), zwei Weichenverbindungen von unten
    ''' nach oben: Weichen (4,5), (7,5) nach NO, Diagonalen (5,4), (8,4), Weichen (6,3), (9,3)
    ''' von SW. Start/Ziel: A (2,3), B (2,5), C (11,3), D (11,5). Spalten: x, y, Symbolknopf, Ausrichtung.</summary>
    Public Shared ReadOnly Leiter As Integer(,) = {
        {2, 3, 1, 0}, {3, 3, 1, 0}, {4, 3, 1, 0}, {5, 3, 1, 0}, {6, 3, 5, 3}, {7, 3, 1, 0}, {8, 3, 1, 0}, {9, 3, 5, 3}, {10, 3, 1, 0}, {11, 3, 1, 0},
        {2, 5, 1, 0}, {3, 5, 1, 0}, {4, 5, 5, 0}, {5, 5, 1, 0}, {6, 5, 1, 0}, {7, 5, 5, 0}, {8, 5, 1, 0}, {9, 5, 1, 0}, {10, 5, 1, 0}, {11, 5, 1, 0},
        {5, 4, 3, 0}, {8, 4, 3, 0}}

    ''' <summary>Gerades Gleis in Zeile 3 (x = 2 bis 12) mit einem Ausfahrsignal bei (6,3), nach
    ''' Osten gerichtet: Start/Ziel A (2,3), B (12,3), C = Signal (6,3).</summary>
    Public Shared ReadOnly MitSignal As Integer(,) = {
        {2, 3, 1, 0}, {3, 3, 1, 0}, {4, 3, 1, 0}, {5, 3, 1, 0}, {6, 3, 25, 0}, {7, 3, 1, 0}, {8, 3, 1, 0}, {9, 3, 1, 0}, {10, 3, 1, 0}, {11, 3, 1, 0}, {12, 3, 1, 0}}

    ''' <summary>
    ''' Collects the Fehl_Code of each Form28 that an Antworte rule picks up, in the order found.
    ''' Melden clears it before it starts and returns it afterwards, and Anlage clears it once the
    ''' layout is built.
    ''' </summary>
    Public Shared Codes As New List(Of String)
    ''' <summary>
    ''' Polling timer shared by all Antworte rules. It is Nothing while no rule is active, created
    ''' on the first Antworte call and removed by Aus.
    ''' </summary>
    Private Shared Uhr As Timer
    ''' <summary>
    ''' Ordered pairs of type-name prefix and action. For each form, the first rule whose prefix
    ''' matches wins, so registration order decides between overlapping prefixes.
    ''' </summary>
    Private Shared ReadOnly Regeln As New List(Of KeyValuePair(Of String, Action(Of Form)))
    ''' <summary>
    ''' Forms already handed to a rule, so a dialog that is still visible is not answered again on
    ''' the next tick. An entry is dropped once the form is hidden, so the same instance shown again
    ''' later is answered anew.
    ''' </summary>
    Private Shared ReadOnly Erledigt As New HashSet(Of Form)

    ''' <summary>
    ''' Calls the control's protected OnMouseDown through reflection, so its MouseDown handlers run
    ''' as for a real single click without moving the real mouse. x and y are client pixels of the
    ''' control.
    ''' </summary>
    Public Shared Sub Maus(ByVal c As Control, ByVal x As Integer, ByVal y As Integer, Optional ByVal Taste As MouseButtons = MouseButtons.Left)
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(Taste, 1, x, y, 0)})
    End Sub

    ''' <summary>Klick in die Zelle (x, y) des Gleisbilds.</summary>
    Public Shared Sub Zelle(ByVal c As Control, ByVal x As Integer, ByVal y As Integer, Optional ByVal Taste As MouseButtons = MouseButtons.Left)
        ' Aims two pixels inside the cell's top-left corner. Example: at a cell size GrPlanQua of
        ' 17, cell (2, 3) becomes the point (36, 53).
        Maus(c, x * GrPlanQua + 2, y * GrPlanQua + 2, Taste)
    End Sub

    ''' <summary>Klick auf ein Steuerelement ohne PerformClick (Bild, Gruppe, Beschriftung).</summary>
    Public Shared Sub Klick(ByVal c As Control)
        ' Same reflection approach as Maus, but through OnClick, so Click handlers also run on
        ' controls that have no PerformClick.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Beantwortet jedes sichtbare Fenster, dessen Typname mit Typ beginnt, mit Tun;
    ''' bei Form28 wird Fehl_Code in Codes festgehalten. Aus beendet alle Regeln.</summary>
    Public Shared Sub Antworte(ByVal Typ As String, ByVal Tun As Action(Of Form))
        ' Rules accumulate until Aus, and several calls share one timer.
        Regeln.Add(New KeyValuePair(Of String, Action(Of Form))(Typ, Tun))
        ' Only the first call after Aus creates the timer; later calls just add their rule.
        If Uhr IsNot Nothing Then Exit Sub
        ' A Tick-based timer is a Windows Forms timer, so its ticks arrive through the message
        ' loop. They therefore also fire while a modal dialog opened by the test is running its
        ' own loop, which is what lets rules answer dialogs at all.
        Uhr = New Timer With {.Interval = 40}
        AddHandler Uhr.Tick, Sub()
                                 ' Forgetting hidden forms lets a reused dialog instance be
                                 ' answered again the next time it is shown.
                                 Erledigt.RemoveWhere(Function(f) Not f.Visible)
                                 ' The snapshot copy is taken because answering can open or close
                                 ' forms while the loop is still running.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If Not f.Visible OrElse Erledigt.Contains(f) Then Continue For
                                     For Each r In Regeln.ToList()
                                         ' Prefix match on the runtime type name. Exit For below
                                         ' makes only the first matching rule act on a form per
                                         ' tick.
                                         If f.GetType().Name.StartsWith(r.Key) Then
                                             ' Fehl_Code is read when the message is first found,
                                             ' so it belongs to the message currently shown.
                                             If TypeOf f Is Form28 Then Codes.Add(Fehl_Code)
                                             Erledigt.Add(f)
                                             Dim Aktion = r.Value
                                             ' BeginInvoke queues the action so it runs after this
                                             ' tick returns, inside whichever message loop is
                                             ' current, often the dialog's own modal loop. This
                                             ' keeps the action from running inside the timer
                                             ' callback.
                                             f.BeginInvoke(Sub() Aktion.Invoke(f))
                                             Exit For
                                         End If
                                     Next
                                 Next
                             End Sub
        Uhr.Start()
    End Sub

    ''' <summary>
    ''' Ends every rule at once, not only the last one. Rules a test registers before calling Melden
    ''' or Bestaetigen are therefore gone when those return. Codes is left untouched so Melden can
    ''' still return it.
    ''' </summary>
    Public Shared Sub Aus()
        If Uhr IsNot Nothing Then Uhr.Stop() : Uhr.Dispose() : Uhr = Nothing
        Regeln.Clear()
        Erledigt.Clear()
    End Sub

    ''' <summary>Klickt den ersten sichtbaren, freigegebenen Knopf, dessen Text mit einem der Texte beginnt.</summary>
    Public Shared Sub Knopf(ByVal f As Form, ByVal ParamArray Texte() As String)
        ' Texts are tried in the given order and, for each text, all buttons. The first text that
        ' fits any visible, enabled button wins: Knopf(f, "OK", "Ja") clicks OK when both exist.
        ' If nothing fits, nothing is clicked and the dialog stays open.
        For Each t In Texte
            For Each b As Button In Alle(Of Button)(f)
                If b.Visible AndAlso b.Enabled AndAlso b.Text.StartsWith(t) Then b.PerformClick() : Exit Sub
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads a public or non-public instance field through reflection. For controls declared
    ''' WithEvents, VB keeps the control in a field whose name starts with an underscore, hence
    ''' names like "_Button1". If the name does not exist, GetField returns Nothing and the call
    ''' throws.
    ''' </summary>
    Public Shared Function Feld(Of T)(ByVal o As Object, ByVal Name As String) As T
        Return CType(o.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(o), T)
    End Function

    ''' <summary>
    ''' Watchdog timer kept apart from Uhr, so Aus does not stop it. It runs from the first Anlage
    ''' call until Schliessen.
    ''' </summary>
    Private Shared Wache As Timer
    ''' <summary>
    ''' Time at which each visible Form28 was first noticed by the watchdog. The entry is removed
    ''' when the watchdog dismisses that form.
    ''' </summary>
    Private Shared ReadOnly Gesehen As New Dictionary(Of Form, Date)
    ''' <summary>
    ''' Codes of messages the watchdog had to close itself. Schliessen turns a non-empty list into a
    ''' failed assertion.
    ''' </summary>
    Private Shared ReadOnly Unbeantwortet As New List(Of String)

    ''' <summary>Schließt jede Meldung (Form28), die kein Test beantwortet, nach 2 s mit OK/Nein,
    ''' damit kein modaler Dialog stehen bleibt; Schliessen lässt den Test dann scheitern.</summary>
    Private Shared Sub Wachen()
        ' Only one watchdog exists, so repeated Anlage calls reuse it.
        If Wache IsNot Nothing Then Exit Sub
        Wache = New Timer With {.Interval = 500}
        AddHandler Wache.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If Not f.Visible OrElse Not TypeOf f Is Form28 Then Continue For
                                       ' The first sighting only records the time. Dismissal
                                       ' happens on the first 500 ms tick more than 2 s later.
                                       ' That leaves the 40 ms Antworte timer ample time to answer
                                       ' the message first.
                                       If Not Gesehen.ContainsKey(f) Then Gesehen(f) = Date.Now
                                       If (Date.Now - Gesehen(f)).TotalSeconds > 2 Then
                                           Unbeantwortet.Add(Fehl_Code)
                                           Gesehen.Remove(f)
                                           ' OK comes first and Nein second, so a yes/no question
                                           ' is answered with Nein.
                                           Knopf(f, "OK", "Nein", "Abbrechen")
                                       End If
                                   Next
                               End Sub
        Wache.Start()
    End Sub

    ''' <summary>Baut mit dem Gleis-Editor eine neue Anlage aus Zellen (x, y, Symbolknopf,
    ''' Ausrichtung), wechselt mit "Dienstplan" (Button13) und öffnet den Dienstplan.</summary>
    Public Shared Function Anlage(ByVal Name As String, ByVal Zellen As Integer(,)) As Form8_DienstPlan
        ' The watchdog starts before anything can raise a message.
        Wachen()
        Dim Ed As New Form1_EditMain
        ' The editor is shown so its controls exist and its handlers run during the build.
        Ed.Show()
        Try
            ' Fills the name dialog of the new-layout command with Name and confirms it. Every
            ' message during building gets OK, or Ja where no OK exists.
            Antworte("Form2_EditNeu", Sub(f)
                                          CType(f, Form2_EditNeu).TextBox1.Text = Name
                                          CType(f, Form2_EditNeu).Button1.PerformClick()
                                      End Sub)
            Antworte("Form28", Sub(f) Knopf(f, "OK", "Ja"))
            Ed.NeuePlanExAnlageToolStripMenuItem.PerformClick()
            ' For each row, the symbol button _Button plus the symbol number is pressed, then the
            ' cell is clicked.
            For i = 0 To Zellen.GetUpperBound(0)
                Feld(Of Button)(Ed, "_Button" & Zellen(i, 2)).PerformClick()
                Zelle(Ed.PictureBox8, Zellen(i, 0), Zellen(i, 1))
                ' The alignment stored for the cell is compared with the wanted one only after
                ' placing, and the button 17 + alignment is pressed only if they differ. Example:
                ' row {6, 3, 5, 3} of Leiter presses _Button5, clicks cell (6, 3) and, unless that
                ' cell already has alignment 3, presses _Button20.
                If GlAnl_Ausrichtung(Zellen(i, 0), Zellen(i, 1)) <> Zellen(i, 3) Then
                    Feld(Of Button)(Ed, "_Button" & (17 + Zellen(i, 3))).PerformClick()
                End If
            Next
            ' This is still inside Try, so any question raised by the switch is answered by the
            ' rules above.
            Ed.Button13.PerformClick()
        Finally
            ' Rules end and the editor is disposed even when a step throws, so neither leaks into
            ' the test.
            Aus()
            Ed.Dispose()
        End Try
        ' Messages raised while building are discarded, so every test starts with an empty Codes.
        Codes.Clear()
        Dim Di As New Form8_DienstPlan
        Di.Show()
        ' DoEvents processes the messages the newly shown form has queued before the test starts
        ' clicking.
        Application.DoEvents()
        Return Di
    End Function

    ''' <summary>Plant eine Zeile von (sx, sy) nach (zx, zy) und bestätigt sie mit Form9 OK.</summary>
    Public Shared Sub Zeile(ByVal Di As Form8_DienstPlan, ByVal sx As Integer, ByVal sy As Integer, ByVal zx As Integer, ByVal zy As Integer)
        ' The first click picks the start, the second a target, in the same order
        ' Zeile_planen_mit_Start_und_zwei_Zielen checks.
        Zelle(Di.PictureBox8, sx, sy)
        Zelle(Di.PictureBox8, zx, zy)
        ' The default confirmation presses Form9's Button1 without changing any detail.
        Bestaetigen(Di, Sub(f) f.Button1.PerformClick())
    End Sub

    ''' <summary>Button4 "OK" und Form9 mit Tun beantworten.</summary>
    Public Shared Sub Bestaetigen(ByVal Di As Form8_DienstPlan, ByVal Tun As Action(Of Form9))
        ' The rule casts the matched form to Form9 for Tun. Aus in Finally removes this rule
        ' together with any others still active.
        Antworte("Form9", Sub(f) Tun(CType(f, Form9)))
        Try
            Di.Button4.PerformClick()
        Finally
            Aus()
        End Try
    End Sub

    ''' <summary>Anlage mit Dienstplan: A nach C und B nach D.</summary>
    Public Shared Function LeiterMitPlan(ByVal Name As String) As Form8_DienstPlan
        ' The rows end up as index 0 = A to C (start 0, target 2) and index 1 = B to D (start 1,
        ' target 3), as the save test asserts after reloading.
        Dim Di = Anlage(Name, Leiter)
        Zeile(Di, 2, 3, 11, 3)
        Zeile(Di, 2, 5, 11, 5)
        Return Di
    End Function

    ''' <summary>Beantwortet Form28 mit dem ersten passenden Knopf, führt Tun aus und gibt die Meldungen zurück.</summary>
    Public Shared Function Melden(ByVal Tun As Action, ByVal ParamArray Knoepfe() As String) As String()
        ' Cleared first, so only codes from messages raised during Tun are returned.
        Codes.Clear()
        ' This rule only answers; codes are added by Antworte's tick for each matched Form28, in
        ' the order they appear.
        Antworte("Form28", Sub(f) Knopf(f, Knoepfe))
        Try
            Tun()
        Finally
            Aus()
        End Try
        ' An empty array means Tun raised no Form28 that the rule caught. Messages the watchdog
        ' closes land in Unbeantwortet instead.
        Return Codes.ToArray()
    End Function

    ''' <summary>Zeile(n) der Weg-Tabelle einer Dienstplanzeile und eines Ziels als "x,y" bis zur Endmarke.</summary>
    Public Shared Function Weg(ByVal Zeile As Integer, Optional ByVal Ziel As Integer = 0) As List(Of String)
        Dim l As New List(Of String)
        For i = 0 To DiPla_DimWeg - 1
            ' An X of 255 ends the list. Only X is checked. A table filled through all
            ' DiPla_DimWeg entries is returned whole.
            If DiPla_Weg_X(Zeile, Ziel, i) = 255 Then Exit For
            l.Add(DiPla_Weg_X(Zeile, Ziel, i) & "," & DiPla_Weg_Y(Zeile, Ziel, i))
        Next
        Return l
    End Function

    ''' <summary>Schließt den Dienstplan ohne zu speichern, löscht die Anlagendatei und stellt
    ''' den Zustand wieder her, den die anderen Tests erwarten.</summary>
    Public Shared Sub Schliessen(ByVal Di As Form8_DienstPlan, ByVal ParamArray Namen() As String)
        ' Rules left behind by a failed test are ended first, so they cannot answer the closing
        ' question in the wrong way.
        Aus()
        ' Closing may ask whether to save. Nein is preferred so nothing is written; OK covers a
        ' plain message.
        Melden(Sub() Di.Close(), "Nein", "OK")
        Di.Dispose()
        For Each n In Namen
            ' File.Delete does not throw for a missing file, so names that were never saved are
            ' harmless. Block folders are deleted recursively, and only if they exist.
            File.Delete(Pfad_PlanEx & "Anlagen_20\" & n & ".plx")
            For Each d In {"Track_objects_Track\", "Track_objects_waterway\"}
                If Directory.Exists(Pfad_EEP & "Blocks\" & d & n) Then Directory.Delete(Pfad_EEP & "Blocks\" & d & n, True)
            Next
        Next
        ' Shared state read by later tests is reset: the changed flag, the requested form and the
        ' loaded layout name.
        KzVeraendert = False
        KzWunschForm = 0
        GlAnl_Name = Nothing
        ' The watchdog is stopped and its sightings cleared only here, so it covers the whole
        ' test.
        If Wache IsNot Nothing Then Wache.Stop() : Wache.Dispose() : Wache = Nothing
        Gesehen.Clear()
        ' The list is read and cleared before asserting, and the assertion comes last. Cleanup is
        ' finished before it can throw, and no code carries over into the next test.
        Dim Offen = String.Join(",", Unbeantwortet)
        Unbeantwortet.Clear()
        Assert.True(Offen = "", "Unbeantwortete Meldungen: " & Offen)
    End Sub

End Class

''' <summary>
''' Each test builds its own layout under its own name and calls Schliessen in Finally, which
''' removes the files and resets the shared globals.
''' </summary>
Public Class DienstplanTests
    Inherits DienstplanBasis

    ''' <summary>
    ''' xUnit creates a new instance for every test, so Einrichten runs before each one.
    ''' </summary>
    Public Sub New()
        Einrichten()
    End Sub

    <Fact>
    Public Sub Anlage_mit_Dienstplan_speichern_und_wieder_einlesen()
        Dim Di = LeiterMitPlan("TcSpeichern")
        Try
            Dim WegB = Weg(1)
            ' Non-default values on row 0 show later whether reloading restores them.
            DiPla_WendeVerz(0) = 15 : DiPla_SigFokmh(0) = 60
            ' Only messages whose code starts with H-C01-P66 are tolerated while saving; any other
            ' code fails the test.
            Assert.Empty(Melden(Sub() Di.PlanExAnlageSpeichernToolStripMenuItem.PerformClick(), "OK").Where(Function(c) Not c.StartsWith("H-C01-P66")))
            Dim Text = File.ReadAllText(Pfad_PlanEx & "Anlagen_20\TcSpeichern.plx")
            Assert.Contains("DienstPlanNextIndex=002", Text)
            Assert.Contains("DienstPlan=Index=001,StartGleis=001", Text)

            ' After P55_DienstPlanLoeschen, the file is opened through the dialog. The DialogForm
            ' rule presses Open with FileName preset, and Melden's Aus ends that rule too.
            P55_DienstPlanLoeschen(True)
            Antworte("DialogForm", Sub(f) Knopf(f, "Open"))
            Di.OpenFileDialog1.FileName = "TcSpeichern.plx"
            Melden(Sub() Di.PlanExAnlageEinlesenToolStripMenuItem.PerformClick(), "OK")

            ' Name, row count, starts, targets, paths and per-row values must all match what was
            ' saved.
            Assert.Equal("TcSpeichern", GlAnl_Name)
            Assert.Equal(2, CInt(DiPla_Index))
            Assert.Equal(2, Di.ListView1.Items.Count)
            Assert.Equal({0, 1}, {CInt(DiPla_StartGleis(0)), CInt(DiPla_StartGleis(1))})
            Assert.Equal({2, 3}, {CInt(DiPla_ZielGleise(0, 0)), CInt(DiPla_ZielGleise(1, 0))})
            Assert.Equal(WegB, Weg(1))
            ' The B to D path runs 3,5 through 10,5, so its eighth entry, index 7, is "10,5".
            Assert.Equal("10,5", Weg(1)(7))
            Assert.Equal({15, 60}, {CInt(DiPla_WendeVerz(0)), CInt(DiPla_SigFokmh(0))})
        Finally
            Schliessen(Di, "TcSpeichern")
        End Try
    End Sub

    <Fact>
    Public Sub Speichern_unter_legt_die_Anlage_unter_neuem_Namen_ab()
        Dim Di = LeiterMitPlan("TcUnter")
        ' Lang is 7 + 50 = 57 characters long.
        Dim Lang = "TcKopie" & New String("x"c, 50)
        Dim LangDatei = Pfad_PlanEx & "Anlagen_20\" & Lang & ".plx"
        ' A path in the temp folder, outside Anlagen_20.
        Dim Ausserhalb = Path.Combine(Path.GetTempPath(), "TcAusserhalb.plx")
        ' "Speichern unter": im Dialog wird der vorgeschlagene Name (Anfang Alt) durch Neu ersetzt
        Dim SpeichernUnter = Function(Alt As String, Neu As String) As String()
                                 ' Replaces the suggested name in any combo box whose text starts
                                 ' with Alt, then presses Save. Melden returns the codes and ends
                                 ' both rules.
                                 Antworte("DialogForm", Sub(f)
                                                            For Each c As ComboBox In Alle(Of ComboBox)(f)
                                                                If c.Text.StartsWith(Alt) Then c.Text = Neu
                                                            Next
                                                            Knopf(f, "Save")
                                                        End Sub)
                                 Return Melden(Sub() Di.PlanExAnlageSpeichernUnterToolStripMenuItem.PerformClick(), "OK")
                             End Function
        Try
            SpeichernUnter("TcUnter", "TcKopie.plx")
            ' After Save As, the loaded name, the group title and the file contents all follow the
            ' new name.
            Assert.Equal("TcKopie", GlAnl_Name)
            Assert.Equal("TcKopie", Di.GroupBox5.Text)
            Assert.Contains("Name=TcKopie", File.ReadAllText(Pfad_PlanEx & "Anlagen_20\TcKopie.plx"))

            ' ein Name über 50 Zeichen wird ganz übernommen
            SpeichernUnter("TcKopie", Lang & ".plx")
            Assert.Equal(Lang, GlAnl_Name)
            Assert.True(File.Exists(LangDatei))

            ' außerhalb von Anlagen_20 wird nach der Meldung nichts gespeichert
            File.Delete(LangDatei)
            ' Exactly one message is expected, and neither file may exist afterwards.
            Assert.Equal({"A-F08-P2200"}, SpeichernUnter("TcKopie", Ausserhalb))
            Assert.False(File.Exists(LangDatei))
            Assert.False(File.Exists(Ausserhalb))
        Finally
            Schliessen(Di, "TcUnter", "TcKopie", Lang)
        End Try
    End Sub

    <Fact>
    Public Sub Speichern_ohne_Anlage_meldet_und_schreibt_nichts()
        Dim Di = Anlage("TcOhne", Leiter)
        Try
            ' With the layout name cleared, both save commands are expected to give one message
            ' each.
            GlAnl_Name = Nothing
            Assert.Equal({"H-F08-P2400"}, Melden(Sub() Di.PlanExAnlageSpeichernToolStripMenuItem.PerformClick(), "OK"))
            Assert.Equal({"H-F08-P2500"}, Melden(Sub() Di.PlanExAnlageSpeichernUnterToolStripMenuItem.PerformClick(), "OK"))
        Finally
            Schliessen(Di, "TcOhne")
        End Try
    End Sub

    <Fact>
    Public Sub Zeile_planen_mit_Start_und_zwei_Zielen()
        Dim Di = Anlage("TcPlanen", Leiter)
        Try
            ' Clicking B (2,5) shows its letter in TextBox4 and stores start index 1 in row 0.
            Zelle(Di.PictureBox8, 2, 5)
            Assert.Equal("B", Di.TextBox4.Text)
            Assert.Equal(1, CInt(DiPla_StartGleis(0)))
            ' Targets keep their click order: D then C gives "D,C" and target indices 3 then 2.
            Zelle(Di.PictureBox8, 11, 5)
            Zelle(Di.PictureBox8, 11, 3)
            Assert.Equal("D,C", Di.TextBox5.Text)
            Assert.Equal({3, 2}, {CInt(DiPla_ZielGleise(0, 0)), CInt(DiPla_ZielGleise(0, 1))})
            ' The path to D runs straight along row 5. The path to C, in the second slot, passes
            ' the diagonal 8,4.
            Assert.Equal({"3,5", "4,5", "5,5", "6,5", "7,5", "8,5", "9,5", "10,5"}, Weg(0, 0).Take(8).ToArray())
            Assert.Contains("8,4", Weg(0, 1))
            Assert.Equal(Drawing.Color.Red, Di.Button4.ForeColor)
            ' After Button6, choosing A then D is expected to give exactly the message
            ' A-F08-P11F3.
            Assert.Equal({"A-F08-P11F3"}, Melden(Sub()
                                                     Di.Button6.PerformClick()
                                                     Zelle(Di.PictureBox8, 2, 3)
                                                     Zelle(Di.PictureBox8, 11, 5)
                                                 End Sub, "OK"))
        Finally
            Schliessen(Di, "TcPlanen")
        End Try
    End Sub

    <Fact>
    Public Sub Zielwahl_verweigert_Start_doppelte_Ziele_und_belegte_Gleise()
        Dim Di = Anlage("TcZielwahl", Leiter)
        Try
            Zelle(Di.PictureBox8, 2, 5)
            ' B is already the start, so choosing it as a target gives PB807.
            Assert.Equal({"E-F08-PB807"}, Melden(Sub() Zelle(Di.PictureBox8, 2, 5), "OK"))
            Zelle(Di.PictureBox8, 11, 5)
            ' Choosing D a second time gives PB808, after which Button4 turns gray.
            Assert.Equal({"E-F08-PB808"}, Melden(Sub() Zelle(Di.PictureBox8, 11, 5), "OK"))
            Assert.Equal(Drawing.Color.Gray, Di.Button4.ForeColor)
            Zelle(Di.PictureBox8, 11, 3)
            Assert.Equal("D,C", Di.TextBox5.Text)
            ' Confirms row 0 as B to D,C, so the row count becomes 1.
            Bestaetigen(Di, Sub(f) f.Button1.PerformClick())
            Assert.Equal(1, CInt(DiPla_Index))
            ' D, a target of row 0, refused as a start; row 1's start slot stays 255.
            Assert.Equal({"E-F08-PB804"}, Melden(Sub() Zelle(Di.PictureBox8, 11, 5), "OK"))
            Assert.Equal(255, CInt(DiPla_StartGleis(1)))
            Zelle(Di.PictureBox8, 2, 3)
            ' B, the start of row 0, refused as a target; row 1's first target slot stays 255.
            Assert.Equal({"E-F08-PB809"}, Melden(Sub() Zelle(Di.PictureBox8, 2, 5), "OK"))
            Assert.Equal(255, CInt(DiPla_ZielGleise(1, 0)))
        Finally
            Schliessen(Di, "TcZielwahl")
        End Try
    End Sub

    <Fact>
    Public Sub Speichern_verweigert_widerspruechlichen_Richtungswechsel()
        Dim Di = Anlage("TcWende", Leiter)
        Try
            ' Both rows run to C, from A and from B, with equal settings except CheckBox1, which
            ' is set only for the row from A. Start is read inside the lambda while that
            ' iteration's Bestaetigen runs.
            For Each Start In {3, 5}
                Zelle(Di.PictureBox8, 2, Start)
                Zelle(Di.PictureBox8, 11, 3)
                Bestaetigen(Di, Sub(f)
                                    f.RadioButton3.Checked = True
                                    f.TextBox1.Text = "ICE"
                                    f.CheckBox1.Checked = (Start = 3)
                                    f.Button1.PerformClick()
                                End Sub)
            Next
            ' Saving through PictureBox3 must give E-F08-P2404 and leave row 001 out of the file.
            Assert.Equal({"E-F08-P2404"}, Melden(Sub() Klick(Di.PictureBox3), "OK"))
            Assert.False(File.ReadAllText(Pfad_PlanEx & "Anlagen_20\TcWende.plx").Contains("DienstPlan=Index=001"))
            ' Once DiPla_RichtUmkehr(0) is cleared, the same save writes row 001.
            DiPla_RichtUmkehr(0) = False
            Melden(Sub() Klick(Di.PictureBox3), "OK")
            Assert.Contains("DienstPlan=Index=001", File.ReadAllText(Pfad_PlanEx & "Anlagen_20\TcWende.plx"))
        Finally
            Schliessen(Di, "TcWende")
        End Try
    End Sub

    <Fact>
    Public Sub Fahrstrassenwahl_bestimmt_die_Weiche_des_Weges()
        Dim Di = Anlage("TcWahl", Leiter)
        Try
            ' Without a chosen route, B to C passes 8,4 and not 5,4.
            Zelle(Di.PictureBox8, 2, 5)
            Zelle(Di.PictureBox8, 11, 3)
            Assert.Contains("8,4", Weg(0))
            Assert.DoesNotContain("5,4", Weg(0))
            Di.Button6.PerformClick()
            Zelle(Di.PictureBox8, 2, 5)
            ' Button10 is pressed after the start and before the target, so the target click
            ' computes the path with KzFahrStr_L set, which moves it onto 5,4.
            Di.Button10.PerformClick()
            Assert.True(Feld(Of Boolean)(Di, "KzFahrStr_L"))
            Zelle(Di.PictureBox8, 11, 3)
            Assert.Contains("5,4", Weg(0))
            Assert.DoesNotContain("8,4", Weg(0))
            ' Button11 sets M and clears L; Button12 sets R and clears M.
            Di.Button11.PerformClick()
            Assert.False(Feld(Of Boolean)(Di, "KzFahrStr_L"))
            Assert.True(Feld(Of Boolean)(Di, "KzFahrStr_M"))
            Di.Button12.PerformClick()
            Assert.True(Feld(Of Boolean)(Di, "KzFahrStr_R"))
            Assert.False(Feld(Of Boolean)(Di, "KzFahrStr_M"))
        Finally
            Schliessen(Di, "TcWahl")
        End Try
    End Sub

    <Fact>
    Public Sub Zweitweg_fuehrt_ueber_die_andere_Weichenverbindung()
        Dim Di = Anlage("TcZweit", Leiter)
        Try
            Zelle(Di.PictureBox8, 2, 5)
            Zelle(Di.PictureBox8, 11, 3)
            ' Button7 on B to C raises no message and sets DiPla_ZweitWeg(0).
            Assert.Empty(Melden(Sub() Di.Button7.PerformClick(), "OK"))
            Assert.True(DiPla_ZweitWeg(0))
            Dim w = Weg(0)
            ' The path is split at its first entry with x 128. Knoten > 0 needs at least one entry
            ' before it. 8,4 must lie before the split and 5,4 after it, so the two sections use
            ' different connections.
            Dim Knoten = w.FindIndex(Function(p) p.StartsWith("128,"))
            Assert.True(Knoten > 0)
            Assert.Contains("8,4", w.Take(Knoten))
            Assert.Contains("5,4", w.Skip(Knoten))
        Finally
            Schliessen(Di, "TcZweit")
        End Try
    End Sub

    <Fact>
    Public Sub Zweitweg_ohne_eigenen_Weg_wird_entfernt()
        Dim Di = Anlage("TcZweitNicht", Leiter)
        Try
            Zelle(Di.PictureBox8, 2, 3)
            Zelle(Di.PictureBox8, 11, 3)
            ' On A to C, Button7 gives exactly E-F08-P1700, the flag stays off and the path still
            ' ends at 10,3, the cell before C.
            Assert.Equal({"E-F08-P1700"}, Melden(Sub() Di.Button7.PerformClick(), "OK"))
            Assert.False(DiPla_ZweitWeg(0))
            Assert.Equal("10,3", Weg(0).Last())
        Finally
            Schliessen(Di, "TcZweitNicht")
        End Try
    End Sub

    <Fact>
    Public Sub Weichenstellung_legt_den_Weg_ueber_die_angeklickte_Weiche()
        Dim Di = Anlage("TcWeiche", Leiter)
        Try
            Zelle(Di.PictureBox8, 2, 5)
            Zelle(Di.PictureBox8, 11, 3)
            Assert.Contains("8,4", Weg(0))
            ' Clicking the switch at 4,5 stores "V" at the index of 4,5 in the recomputed path,
            ' which now takes 5,4.
            Zelle(Di.PictureBox8, 4, 5)
            Assert.Equal("V"c, DiPla_Weg_V(0, 0, Weg(0).IndexOf("4,5")))
            Assert.Contains("5,4", Weg(0))
            Assert.DoesNotContain("8,4", Weg(0))
            ' 5,4 is a diagonal, not a switch, so clicking it gives E-F08-P3500.
            Assert.Equal({"E-F08-P3500"}, Melden(Sub() Zelle(Di.PictureBox8, 5, 4), "OK"))
        Finally
            Schliessen(Di, "TcWeiche")
        End Try
    End Sub

    <Fact>
    Public Sub Zeile_bestaetigen_uebernimmt_die_Details_aus_Form9()
        Dim Di = Anlage("TcDetails", Leiter)
        Try
            Zelle(Di.PictureBox8, 2, 5)
            Zelle(Di.PictureBox8, 11, 5)
            Bestaetigen(Di, Sub(f)
                                f.RadioButton2.Checked = True
                                ' The filter text has an empty middle line. Only ICE and RE are
                                ' stored, and the third slot holds eight spaces.
                                f.TextBox1.Text = "ICE" & vbCrLf & vbCrLf & "RE"
                                f.CheckBox1.Checked = True
                                f.CheckBox2.Checked = True
                                f.NumericUpDown1.Value = 12
                                f.NumericUpDown2.Value = 5
                                f.NumericUpDown5.Value = 80
                                f.NumericUpDown3.Value = 40
                                f.CheckBox3.Checked = True
                                f.ComboBox5.SelectedIndex = 1
                                f.Button1.PerformClick()
                            End Sub)
            Assert.True(DiPla_StartZiel_OK)
            Assert.Equal(1, CInt(DiPla_Index))
            Assert.True(DiPla_RoutenFilter(0))
            Assert.False(DiPla_StandFilter(0))
            Assert.Equal({"ICE", "RE", "        "}, {DiPla_Filter(0, 0), DiPla_Filter(0, 1), DiPla_Filter(0, 2)})
            Assert.True(DiPla_RichtUmkehr(0))
            Assert.True(DiPla_Prioritaet(0))
            ' NumericUpDown1, 2, 5 and 3 arrive as delay, WendeVerz, StreGesch and Sigkmh of row
            ' 0, in that order.
            Assert.Equal({12, 5, 80, 40}, {CInt(DiPla_Verzoegerung(0)), CInt(DiPla_WendeVerz(0)), CInt(DiPla_StreGesch(0)), CInt(DiPla_Sigkmh(0))})
            Assert.True(DiPla_KzSoundH(0))
            ' ComboBox5 index 1 becomes Sounds(1). Only the H sound flag is set, not the F one.
            Assert.Equal(Sounds(1), DiPla_SoundNameH(0))
            Assert.False(DiPla_KzSoundF(0))
            ' After confirming, the row is listed, GroupBox2 is enabled and the target text is
            ' empty for the next row.
            Assert.Equal(1, Di.ListView1.Items.Count)
            Assert.True(Di.GroupBox2.Enabled)
            Assert.Equal("", Di.TextBox5.Text)
        Finally
            Schliessen(Di, "TcDetails")
        End Try
    End Sub

    <Fact>
    Public Sub Zeile_bestaetigen_mit_Abbrechen_laesst_die_Zeile_offen()
        Dim Di = Anlage("TcAbbrechen", Leiter)
        Try
            Zelle(Di.PictureBox8, 2, 3)
            Zelle(Di.PictureBox8, 11, 3)
            ' CheckBox2 is ticked, but Button2 cancels, so no row is added and nothing from the
            ' dialog is stored.
            Bestaetigen(Di, Sub(f)
                                f.CheckBox2.Checked = True
                                f.Button2.PerformClick()
                            End Sub)
            Assert.False(DiPla_StartZiel_OK)
            Assert.Equal(0, CInt(DiPla_Index))
            Assert.False(DiPla_Prioritaet(0))
            Assert.Equal(0, Di.ListView1.Items.Count)
        Finally
            Schliessen(Di, "TcAbbrechen")
        End Try
    End Sub

    <Fact>
    Public Sub Folgeziel_plant_vom_ersten_Ziel_weiter()
        Dim Di = Anlage("TcFolge", MitSignal)
        Try
            ' StaZi_Gleis_X(2) = 6 shows the signal cell (6,3) is the third start/target entry, C.
            Assert.Equal(6, CInt(StaZi_Gleis_X(2)))
            Zelle(Di.PictureBox8, 2, 3)
            Zelle(Di.PictureBox8, 6, 3)
            Assert.Equal("C", Di.TextBox5.Text)
            ' Button9 marks row 0 for a follow target. Confirming before one is chosen gives
            ' E-F08-PB400.
            Di.Button9.PerformClick()
            Assert.True(DiPla_ZielGleisPlus(0))
            Assert.Equal({"E-F08-PB400"}, Melden(Sub() Di.Button4.PerformClick(), "OK"))
            ' B as follow target gives "C+B" while the start stays A. The second path starts at
            ' 7,3, just past the signal, so it continues from C rather than from A.
            Zelle(Di.PictureBox8, 12, 3)
            Assert.Equal("C+B", Di.TextBox5.Text)
            Assert.Equal(0, CInt(DiPla_StartGleis(0)))
            Assert.Equal({2, 1}, {CInt(DiPla_ZielGleise(0, 0)), CInt(DiPla_ZielGleise(0, 1))})
            Assert.Equal("7,3", Weg(0, 1)(0))
            Dim Folge As Boolean
            ' Folge records whether Form9 enables GroupBox4 for this row; it is read after
            ' Bestaetigen returns.
            Bestaetigen(Di, Sub(f)
                                Folge = f.GroupBox4.Enabled
                                f.Button1.PerformClick()
                            End Sub)
            Assert.True(Folge)
            Assert.Equal({2, 1, 2, 1}, {CInt(DiPla_SigStHalt(0)), CInt(DiPla_SigStFahrt(0)), CInt(DiPla_SigStFoZiHalt(0)), CInt(DiPla_SigStFoZiFahrt(0))})
            Assert.Equal(1, CInt(DiPla_Index))
        Finally
            Schliessen(Di, "TcFolge")
        End Try
    End Sub

    <Fact>
    Public Sub Zeile_aendern_mit_FormAendDiePlaZeile()
        Dim Di = Anlage("TcAendern", Leiter)
        Try
            ' Row 0 is B to D then C, and row 1 is A to C. WegC is row 0's path to C.
            Zelle(Di.PictureBox8, 2, 5)
            Zelle(Di.PictureBox8, 11, 5)
            Zelle(Di.PictureBox8, 11, 3)
            Bestaetigen(Di, Sub(f) f.Button1.PerformClick())
            Zeile(Di, 2, 3, 11, 3)
            Dim WegC = Weg(0, 1)
            ' Focused and Selected are both set so Button5 acts on row 0.
            Di.ListView1.Items(0).Focused = True
            Di.ListView1.Items(0).Selected = True
            Antworte("FormAendDiePlaZeile", Sub(f)
                                                Dim a = CType(f, FormAendDiePlaZeile)
                                                a.CheckBox2.Checked = True
                                                a.NumericUpDown1.Value = 30
                                                ' Unchecking the first item removes target D from
                                                ' row 0.
                                                a.CheckedListBox1.SetItemChecked(0, False)
                                                a.Button1.PerformClick()
                                            End Sub)
            Try
                Di.Button5.PerformClick()
            Finally
                Aus()
            End Try
            Assert.True(DiPla_Prioritaet(0))
            Assert.Equal(30, CInt(DiPla_Verzoegerung(0)))
            ' C moves into slot 0 together with its path, slot 1 becomes 255 with an empty path,
            ' row 1 is untouched and the list shows only "C".
            Assert.Equal({2, 255}, {CInt(DiPla_ZielGleise(0, 0)), CInt(DiPla_ZielGleise(0, 1))})
            Assert.Equal(WegC, Weg(0, 0))
            Assert.Empty(Weg(0, 1))
            Assert.False(DiPla_Prioritaet(1))
            Assert.Equal(2, CInt(DiPla_Index))
            Assert.Equal("C", Di.ListView1.Items(0).SubItems(2).Text)
        Finally
            Schliessen(Di, "TcAendern")
        End Try
    End Sub

    <Fact>
    Public Sub Zeile_verschieben_mit_FormMoveDiePlaZeile()
        Dim Di = LeiterMitPlan("TcVerschieben")
        Try
            Dim WegB = Weg(1)
            ' WegB and the value 9 mark row 1, B to D, so it can be recognized after the move.
            DiPla_WendeVerz(1) = 9
            Antworte("FormMoveDiePlaZeile", Sub(f)
                                                Dim m = CType(f, FormMoveDiePlaZeile)
                                                ' Selects item 1 in the move dialog, sets
                                                ' NumericUpDown1 to 1, then presses Button1 and
                                                ' Button2.
                                                m.ListView1.Items(1).Selected = True
                                                m.NumericUpDown1.Value = 1
                                                m.Button1.PerformClick()
                                                m.Button2.PerformClick()
                                            End Sub)
            Try
                Klick(Di.PictureBox10)
            Finally
                Aus()
            End Try
            ' B to D now sits at index 0 with its path and WendeVerz 9, A to C at index 1, and the
            ' changed flag is set.
            Assert.Equal({1, 0}, {CInt(DiPla_StartGleis(0)), CInt(DiPla_StartGleis(1))})
            Assert.Equal(3, CInt(DiPla_ZielGleise(0, 0)))
            Assert.Equal(WegB, Weg(0))
            Assert.Equal({9, 0}, {CInt(DiPla_WendeVerz(0)), CInt(DiPla_WendeVerz(1))})
            Assert.True(KzVeraendert)
        Finally
            Schliessen(Di, "TcVerschieben")
        End Try
    End Sub

    <Fact>
    Public Sub Zeile_loeschen_mit_Button8_und_mit_Entf()
        Dim Di = LeiterMitPlan("TcLoeschen")
        Try
            ' The rows are now A-C, B-D and B-C.
            Zeile(Di, 2, 5, 11, 3)
            Assert.Equal(3, CInt(DiPla_Index))
            ' Rows 0 and 2 are marked with 7 and 3 so they can be followed through deletion.
            DiPla_WendeVerz(0) = 7 : DiPla_WendeVerz(2) = 3
            Di.ListView1.Items(0).Focused = True
            Di.ListView1.Items(0).Selected = True
            ' Deleting row 0 moves later rows up one slot together with their values: starts
            ' become 1,1 and WendeVerz becomes 0,3.
            Melden(Sub() Di.Button8.PerformClick(), "Ja", "OK")
            Assert.Equal(2, CInt(DiPla_Index))
            Assert.Equal({1, 1}, {CInt(DiPla_StartGleis(0)), CInt(DiPla_StartGleis(1))})
            Assert.Equal({0, 3}, {CInt(DiPla_WendeVerz(0)), CInt(DiPla_WendeVerz(1))})
            Assert.Equal(2, Di.ListView1.Items.Count)

            ' Delete is sent straight to the form's OnKeyDown through reflection. KeyPreview is
            ' checked because a real key press in the list reaches the form only with it set.
            Assert.True(Di.KeyPreview)
            Di.ListView1.Items(1).Focused = True
            Di.ListView1.Items(1).Selected = True
            GetType(Form).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Di, {New KeyEventArgs(Keys.Delete)})
            ' Row 1, B to C, is removed, leaving B to D with target 3.
            Assert.Equal(1, CInt(DiPla_Index))
            Assert.Equal(3, CInt(DiPla_ZielGleise(0, 0)))
        Finally
            Schliessen(Di, "TcLoeschen")
        End Try
    End Sub

    <Fact>
    Public Sub Gleisaenderung_auf_einem_Weg_nimmt_die_Zeile_beim_Speichern_heraus()
        Dim Di = LeiterMitPlan("TcKonflikt")
        DiPla_WendeVerz(1) = 7
        ' A second editor is opened on top of the loaded plan.
        Dim Ed As New Form1_EditMain
        Ed.Show()
        Try
            ' Cell 3,3 lies on the A to C path. Deleting, re-placing and saving it must drop that
            ' row with M-C01-P8301, leaving B to D as row 0 with WendeVerz 7.
            Dim Codes = Melden(Sub()
                                   Zelle(Ed.PictureBox8, 3, 3)                      ' Gleis auf dem Weg A-C markieren ...
                                   Ed.Button16.PerformClick()                       ' ... löschen ...
                                   Feld(Of Button)(Ed, "_Button1").PerformClick()
                                   Zelle(Ed.PictureBox8, 3, 3)                      ' ... und neu setzen
                                   Klick(Ed.PictureBox3)                            ' speichern
                               End Sub, "OK")
            Assert.Contains("M-C01-P8301", Codes)
            Assert.Equal(1, CInt(DiPla_Index))
            Assert.Equal({1, 7}, {CInt(DiPla_StartGleis(0)), CInt(DiPla_WendeVerz(0))})
        Finally
            ' The editor is disposed before Schliessen so it does not stay open.
            Ed.Dispose()
            Schliessen(Di, "TcKonflikt")
        End Try
    End Sub

    <Fact>
    Public Sub Ganzen_Dienstplan_loeschen_fragt_vorher()
        Dim Di = LeiterMitPlan("TcPlanWeg")
        Try
            ' Both attempts ask the same question. Nein keeps both rows; Ja empties the list and
            ' the start slots.
            Assert.Equal({"F-F08-P4001"}, Melden(Sub() Di.GanzenDienstplanLöschenToolStripMenuItem.PerformClick(), "Nein"))
            Assert.Equal(2, CInt(DiPla_Index))
            Assert.Equal({"F-F08-P4001"}, Melden(Sub() Di.GanzenDienstplanLöschenToolStripMenuItem.PerformClick(), "Ja"))
            Assert.Equal(0, CInt(DiPla_Index))
            Assert.Equal(0, Di.ListView1.Items.Count)
            Assert.Equal(255, CInt(DiPla_StartGleis(0)))
            ' On an empty plan, PictureBox1 reports H-F08-P4002.
            Assert.Equal({"H-F08-P4002"}, Melden(Sub() Klick(Di.PictureBox1), "OK"))
        Finally
            Schliessen(Di, "TcPlanWeg")
        End Try
    End Sub

    <Fact>
    Public Sub Weichenanzeige_schaltet_zwischen_Anzeigen_und_Loeschen()
        Dim Di = Anlage("TcWeichenAnz", Leiter)
        Try
            Zeile(Di, 2, 5, 11, 3)
            ' Assert.Same compares references, so the button must show exactly these shared image
            ' objects, and two presses return to the first one.
            Assert.Same(WeichenAnzeigeAktiv, Di.Button14.Image)
            Di.Button14.PerformClick()
            Assert.Same(WeichenAnzeigeLoeschen, Di.Button14.Image)
            Di.Button14.PerformClick()
            Assert.Same(WeichenAnzeigeAktiv, Di.Button14.Image)
        Finally
            Schliessen(Di, "TcWeichenAnz")
        End Try
    End Sub

    <Fact>
    Public Sub Detailanzeige_zeigt_das_angeklickte_Feld_in_Form13()
        Dim Di = Anlage("TcDetail", Leiter)
        Try
            Di.DetailAnzeigeEinschaltenToolStripMenuItem.PerformClick()
            Assert.Equal("Detail-Anzeige ist eingeschaltet", Di.GroupBox5.Text)
            Dim Zeilen As Integer = -1
            Dim Weiche As Boolean
            ' Zeilen and Weiche are captured in the dialog and read after Aus.
            Antworte("Form13", Sub(f)
                                   Dim d = CType(f, Form13)
                                   Zeilen = d.ListView1.Items.Count
                                   Weiche = d.Button3.Enabled
                                   d.Button1.PerformClick()
                               End Sub)
            Try
                ' With detail display on, clicking switch 4,5 opens Form13 instead of starting a
                ' row, so start slot 0 stays 255.
                Zelle(Di.PictureBox8, 4, 5)
            Finally
                Aus()
            End Try
            Assert.True(Zeilen > 0)
            Assert.True(Weiche)
            Assert.Equal(255, CInt(DiPla_StartGleis(0)))
            Di.DetailAnzeigeAusschaltenToolStripMenuItem.PerformClick()
            ' With detail display off, clicking A starts a row again with start 0.
            Zelle(Di.PictureBox8, 2, 3)
            Assert.Equal(0, CInt(DiPla_StartGleis(0)))
        Finally
            Schliessen(Di, "TcDetail")
        End Try
    End Sub

    <Fact>
    Public Sub Individuelle_Signale_ordnet_einem_Gleis_ein_Signal_zu()
        Dim Di = Anlage("TcSignale", Leiter)
        Try
            Assert.Equal(SigName_E, StaZi_Signal(2))
            ' Neu is the first name in Signale that differs from the default SigName_E.
            Dim Neu = Signale.First(Function(n) n <> SigName_E)
            Antworte("Form30", Sub(f)
                                   Dim s = CType(f, Form30)
                                   ' Selects list item 2, entry C, picks Neu, then presses Button1
                                   ' and Button2.
                                   s.ListView1.Items(2).Selected = True
                                   s.ComboBox1.SelectedIndex = s.ComboBox1.FindStringExact(Neu)
                                   s.Button1.PerformClick()
                                   s.Button2.PerformClick()
                               End Sub)
            Try
                Di.IndividuelleSignaleToolStripMenuItem.PerformClick()
            Finally
                Aus()
            End Try
            ' Only entry 2 changes, entry 1 keeps the default, and the changed flag is set.
            Assert.Equal(Neu, StaZi_Signal(2))
            Assert.Equal(SigName_E, StaZi_Signal(1))
            Assert.True(KzVeraendert)
        Finally
            Schliessen(Di, "TcSignale")
        End Try
    End Sub

    <Fact>
    Public Sub Grunddaten_der_Anlage_aendern_setzt_KzGruDaAend()
        Dim Di = Anlage("TcGrunddaten", Leiter)
        Try
            Dim Abstand = GlAnl_Abstand
            ' Closing Form4 with Button2 must leave KzGruDaAend unset.
            Antworte("Form4", Sub(f) CType(f, Form4).Button2.PerformClick())
            Try
                Di.GrunddatenDerAnlageÄndernToolStripMenuItem.PerformClick()
            Finally
                Aus()
            End Try
            Assert.False(KzGruDaAend)
            Antworte("Form4", Sub(f)
                                  Dim g = CType(f, Form4)
                                  ' Inverts the overhead-line box compared with GlAnl_Oberleitung.
                                  ' Melden answers the follow-up messages with OK or Ja and also
                                  ' ends this Form4 rule.
                                  g.CheckBox1.Checked = Not GlAnl_Oberleitung
                                  g.Button1.PerformClick()
                              End Sub)
            Dim Oberleitung = GlAnl_Oberleitung
            Melden(Sub() Di.GrunddatenDerAnlageÄndernToolStripMenuItem.PerformClick(), "OK", "Ja")
            Assert.True(KzGruDaAend)
            Assert.NotEqual(Oberleitung, GlAnl_Oberleitung)
            Assert.Equal(Abstand, GlAnl_Abstand)
        Finally
            ' Reset here because Schliessen does not reset this flag.
            KzGruDaAend = False
            Schliessen(Di, "TcGrunddaten")
        End Try
    End Sub

    <Fact>
    Public Sub Gleisparameter_berechnen_laesst_die_Anlage_unveraendert()
        Dim Di = Anlage("TcParameter", Leiter)
        Try
            Dim Laenge = GlAnl_LaengeObj
            Dim Zeilen, Falsch As Integer
            ' The first Button1 run lists 14 rows. With "2,0" in TextBox1, the second run lists
            ' none and raises E-F23-BT100, which Melden answers. Button2 then closes the dialog.
            Antworte("Form23", Sub(f)
                                   Dim g = CType(f, Form23)
                                   g.Button1.PerformClick()
                                   Zeilen = g.ListView1.Items.Count
                                   g.TextBox1.Text = "2,0"
                                   g.Button1.PerformClick()
                                   Falsch = g.ListView1.Items.Count
                                   g.Button2.PerformClick()
                               End Sub)
            Assert.Equal({"E-F23-BT100"}, Melden(Sub() Di.GleisParameterBerechnenToolStripMenuItem.PerformClick(), "OK"))
            Assert.Equal(14, Zeilen)
            Assert.Equal(0, Falsch)
            ' The stored object length must not change.
            Assert.Equal(Laenge, GlAnl_LaengeObj)
        Finally
            Schliessen(Di, "TcParameter")
        End Try
    End Sub

    <Fact>
    Public Sub Protokolldatei_listet_jede_Dienstplanzeile()
        Dim Di = Anlage("TcProtokoll", Leiter)
        Try
            ' With no rows yet, the protocol command reports H-F08-P9501.
            Assert.Equal({"H-F08-P9501"}, Melden(Sub() Di.DienstplanProtokollDateiToolStripMenuItem.PerformClick(), "OK"))
            Zeile(Di, 2, 3, 11, 3)
            Zeile(Di, 2, 5, 11, 5)
            ' PictureBox9 writes Dienstplan\TcProtokoll.txt and reports H-F08-P9502.
            Assert.Equal({"H-F08-P9502"}, Melden(Sub() Klick(Di.PictureBox9), "OK"))
            Dim Zeilen = File.ReadAllLines(Pfad_PlanEx & "Dienstplan\TcProtokoll.txt")
            Assert.Equal("Dienstplan der Anlage: TcProtokoll", Zeilen(0))
            ' Six lines: the header first, rows A-C and B-D last, and the B-D line reads "Alle
            ' Züge".
            Assert.Equal(6, Zeilen.Length)
            Assert.StartsWith("1           A     C", Zeilen(4))
            Assert.StartsWith("2           B     D", Zeilen(5))
            Assert.Contains("Alle Züge", Zeilen(5))
        Finally
            File.Delete(Pfad_PlanEx & "Dienstplan\TcProtokoll.txt")
            Schliessen(Di, "TcProtokoll")
        End Try
    End Sub

    <Fact>
    Public Sub Einstellungen_fragen_und_setzen_den_Dienstplan_zurueck()
        Dim Di = LeiterMitPlan("TcEinstellungen")
        Try
            ' PictureBox5 asks W-F08-P4100, and Nein keeps both rows.
            Assert.Equal({"W-F08-P4100"}, Melden(Sub() Klick(Di.PictureBox5), "Nein"))
            Assert.Equal(2, CInt(DiPla_Index))
            Dim Offen As Boolean
            ' With Ja, Form5 opens and is closed by the rule. The plan is emptied while start
            ' entry 0 keeps x = 2.
            Antworte("Form5", Sub(f)
                                  Offen = True
                                  f.Close()
                              End Sub)
            Melden(Sub() Di.ProgrammEinstellungenToolStripMenuItem.PerformClick(), "Ja")
            Assert.True(Offen)
            Assert.Equal(0, CInt(DiPla_Index))
            Assert.Equal(2, CInt(StaZi_Gleis_X(0)))
        Finally
            Schliessen(Di, "TcEinstellungen")
        End Try
    End Sub

    <Fact>
    Public Sub Zoom_vergroessert_und_verkleinert_das_Gleisbild()
        Dim Di = Anlage("TcZoom", Leiter)
        ' The global zoom level is saved and restored after Schliessen because it outlives the
        ' test.
        Dim Stufe = ZoomStufe
        Try
            ZoomStufe = 2
            ' From level 2, one zoom-in gives level 3, cell size 51 and the disabled plus icon. A
            ' further click stays at 3.
            Klick(Di.PictureBox7)
            Assert.Equal(3, CInt(ZoomStufe))
            Assert.Equal(51, CInt(GrPlanQua))
            Assert.Same(Sym_ZoomPlus_Deakt, Di.PictureBox7.Image)
            Klick(Di.PictureBox7)
            Assert.Equal(3, CInt(ZoomStufe))
            ' Two zoom-outs from 3 reach level 1 with cell size 17.
            Klick(Di.PictureBox6)
            Klick(Di.PictureBox6)
            Assert.Equal(1, CInt(ZoomStufe))
            Assert.Equal(17, CInt(GrPlanQua))
            ' At size 17, Zelle aims at (36, 53), which still picks A as start 0.
            Zelle(Di.PictureBox8, 2, 3)
            Assert.Equal(0, CInt(DiPla_StartGleis(0)))
            ' The mouse moves at x = 34 to y = 51, then to y = -51. Both times the fields must
            ' read 002 and 003.
            For Each y In {3 * GrPlanQua, -3 * GrPlanQua}   ' über dem Gleisbild, dann darüber hinaus gezogen
                GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Di.PictureBox8, {New MouseEventArgs(MouseButtons.Left, 0, 2 * GrPlanQua, y, 0)})
                Assert.Equal({"002", "003"}, {Di.TextBox2.Text, Di.TextBox1.Text})
            Next
        Finally
            Schliessen(Di, "TcZoom")
            ZoomStufe = Stufe
        End Try
    End Sub

    <Fact>
    Public Sub Blaettern_verschiebt_die_Bearbeitungszeile_unter_die_Liste()
        Dim Di = LeiterMitPlan("TcBlaettern")
        Try
            Zeile(Di, 2, 5, 11, 3)
            ' Four rows keep Button16 disabled; a fifth enables it.
            Zeile(Di, 2, 3, 11, 3)
            Assert.False(Di.Button16.Enabled)
            Zeile(Di, 2, 5, 11, 5)
            Assert.True(Di.Button16.Enabled)
            Dim y = Di.GroupBox6.Top
            ' Each Button16 press adds 75 pixels to the list and moves GroupBox6 down by the same
            ' amount: after two presses the values are 247 and 285. Button13 steps back to 172,
            ' Button17 returns to 97 and disables Button13, and Button18 steps forward again.
            Di.Button16.PerformClick()
            Di.Button16.PerformClick()
            Assert.Equal(97 + 2 * 75, Di.ListView1.Height)
            Assert.Equal(135 + 2 * 75, Di.GroupBox6.Top)
            Di.Button13.PerformClick()
            Assert.Equal(97 + 75, Di.ListView1.Height)
            Di.Button17.PerformClick()
            Assert.Equal(97, Di.ListView1.Height)
            Assert.False(Di.Button13.Enabled)
            Di.Button18.PerformClick()
            Assert.Equal(97 + 75, Di.ListView1.Height)
        Finally
            Schliessen(Di, "TcBlaettern")
        End Try
    End Sub

    <Fact>
    Public Sub Hilfe_oeffnet_die_Handbuecher_im_PDF_Leser()
        Dim Di = Anlage("TcHilfe", Leiter)
        Dim Log = Path.GetTempFileName()
        Try
            ' The test expects two lines to appear in the file named by PDFREADER_LOG after both
            ' help commands.
            Environment.SetEnvironmentVariable("PDFREADER_LOG", Log)
            Di.KurzanleitungToolStripMenuItem.PerformClick()
            Di.HandbuchToolStripMenuItem.PerformClick()
            Dim sw = Diagnostics.Stopwatch.StartNew()
            ' Polls for up to 5 s, pumping messages, until the log holds two non-empty lines.
            While File.ReadAllText(Log).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length < 2 And sw.ElapsedMilliseconds < 5000
                Application.DoEvents()
            End While
            Dim Text = File.ReadAllText(Log)
            For Each Handbuch In {"PlanExKuAnGes20.pdf", "PlanEx20.pdf"}
                ' Each manual must appear as a full path under Pfad_PlanEx, after a space and
                ' ending with LF.
                Assert.Contains(" " & Path.Combine(Path.GetFullPath(Pfad_PlanEx.TrimEnd("\"c)), Handbuch) & vbLf, Text)
            Next
        Finally
            ' The variable is cleared and the log deleted even when the test fails.
            Environment.SetEnvironmentVariable("PDFREADER_LOG", Nothing)
            File.Delete(Log)
            Schliessen(Di, "TcHilfe")
        End Try
    End Sub

    <Fact>
    Public Sub Zurueck_zum_Gleis_Editor_fragt_nach_dem_Speichern()
        Dim Di = LeiterMitPlan("TcZurueck")
        Try
            ' Button1 asks F-F08-B0100. Nein hides the form, sets KzWunschForm to 1 and empties
            ' the plan.
            Assert.Equal({"F-F08-B0100"}, Melden(Sub() Di.Button1.PerformClick(), "Nein"))
            Assert.False(Di.Visible)
            Assert.Equal(1, CInt(KzWunschForm))
            Assert.Equal(0, CInt(DiPla_Index))
        Finally
            Schliessen(Di, "TcZurueck")
        End Try
    End Sub

End Class
