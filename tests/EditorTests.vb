Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>
''' The track editor (Form1_EditMain) and its dialogs Form2_EditNeu, Form5, Form6, Form13, Form14
''' and Form32, driven the way a user drives them: buttons, menu items, clicks into the plan.
''' </summary>
Public Class EditorTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for every Fact, so Einrichten runs again before
    ''' each test body.
    ''' </summary>
    Public Sub New()
        Einrichten()
    End Sub

#Region "Bedienung"

    ''' <summary>Raises a control's protected event method (OnClick, OnMouseDown ...) as a user's action would.</summary>
    Private Shared Sub Ausloesen(ByVal c As Control, ByVal Ereignis As String, ByVal e As EventArgs)
        ' GetMethod with NonPublic Or Instance also finds protected On… methods inherited from
        ' Control, so the event runs through the control's own handlers just as a real input
        ' would. A misspelt name makes GetMethod return Nothing, and Invoke then throws.
        c.GetType.GetMethod(Ereignis, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>A mouse click into the middle of grid square x/y of the plan (PictureBox8).</summary>
    Private Shared Sub Klick(ByVal f As Form1_EditMain, ByVal x As Integer, ByVal y As Integer, Optional ByVal Taste As MouseButtons = MouseButtons.Left)
        ' The point is the centre of the square at the current zoom. With GrPlanQua = 12 (zoom
        ' stage 0), square 5 gives 5·12 + 12\2 = 66 on both axes. Clicks is 1 and Delta is 0.
        Ausloesen(f.PictureBox8, "OnMouseDown", New MouseEventArgs(Taste, 1, x * GrPlanQua + GrPlanQua \ 2, y * GrPlanQua + GrPlanQua \ 2, 0))
    End Sub

    ''' <summary>Chooses a symbol with its button and places it with a click on square x/y.</summary>
    Private Shared Sub Setzen(ByVal f As Form1_EditMain, ByVal Knopf As Button, ByVal x As Integer, ByVal y As Integer)
        ' The symbol button only selects the symbol; nothing is placed until the click into the
        ' plan that follows.
        Knopf.PerformClick()
        Klick(f, x, y)
    End Sub

    ''' <summary>Two straight tracks side by side from x/y: the smallest layout the save validation (P52) accepts.</summary>
    Private Shared Sub Zeile(ByVal f As Form1_EditMain, ByVal x As Integer, ByVal y As Integer)
        ' Both calls use Button1, so the two pieces lie on squares x and x+1 of the same row.
        Setzen(f, f.Button1, x, y)
        Setzen(f, f.Button1, x + 1, y)
    End Sub

    ''' <summary>Runs Aktion once on the first visible form for which Passt is true. It waits 10 s at
    ''' most, so a dialog that never came is not taken for one of a later test.</summary>
    Private Shared Sub Bedienen(ByVal Passt As Func(Of Form, Boolean), ByVal Aktion As Action(Of Form))
        ' This is a WinForms timer, so it ticks only while a message loop runs, for example inside
        ' a modal dialog's ShowDialog. Callers must therefore register the handler before the
        ' action that opens the dialog. 100 ticks of 100 ms give the 10 s limit.
        Dim Uhr As New Timer With {.Interval = 100}
        Dim Rest As Integer = 100
        AddHandler Uhr.Tick, Sub()
                                 Rest -= 1
                                 ' On the hundredth tick the timer is stopped, but that same tick
                                 ' still scans the open forms one last time.
                                 If Rest = 0 Then Uhr.Stop() : Uhr.Dispose()
                                 For Each f As Form In Application.OpenForms
                                     If f.Visible AndAlso Passt(f) Then
                                         ' The timer is stopped before Aktion runs, because Aktion
                                         ' may open another modal dialog and block. A running
                                         ' timer would then fire again and could run Aktion a
                                         ' second time.
                                         Uhr.Stop() : Uhr.Dispose()
                                         Aktion(f)
                                         ' Exit Sub leaves the tick handler after the first match,
                                         ' so Aktion never runs on two forms from one tick.
                                         Exit Sub
                                     End If
                                 Next
                             End Sub
        Uhr.Start()
    End Sub

    ''' <summary>Runs Aktion once on the first visible dialog of type T.</summary>
    Private Shared Sub Bedienen(Of T As Form)(ByVal Aktion As Action(Of T))
        ' This only adds a type test and a cast around the predicate overload, so it has the same
        ' 10 s limit and runs once.
        Bedienen(Function(f) TypeOf f Is T, Sub(f) Aktion(CType(f, T)))
    End Sub

    ''' <summary>Types Name into the file name box of the open or save dialog with this title and
    ''' confirms; the save dialog asks before it creates a new file (CreatePrompt), which is confirmed too.</summary>
    Private Shared Sub DateiWaehlen(ByVal Titel As String, ByVal Name As String)
        Bedienen(Function(f) f.Text = Titel,
                 Sub(d)
                     ' Only a box whose runtime type is exactly ComboBox is taken, and any box
                     ' whose text contains "*.plx" is skipped.
                     Alle(Of ComboBox)(d).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso Not c.Text.Contains("*.plx")).Text = Name
                     ' This second watcher is queued before the accept button is pressed. Pressing
                     ' it can show a MessageBoxForm modally, and the watcher must already exist to
                     ' answer it.
                     Bedienen(Function(f) f.GetType.Name = "MessageBoxForm", Sub(m) m.AcceptButton.PerformClick())
                     d.AcceptButton.PerformClick()
                 End Sub)
    End Sub

    ''' <summary>
    ''' This is the single message watcher shared by Quittieren, Aufhoeren and Schliessen. At most
    ''' one runs at a time, because Quittieren stops the previous one first.
    ''' </summary>
    Private Uhr28 As Timer

    ''' <summary>Answers every message (Form28) with the first of the buttons Knoepfe it shows and
    ''' records Fehl_Code of each message; the validation list (Form7) is closed and its code recorded.</summary>
    Private Function Quittieren(ByVal ParamArray Knoepfe() As String) As List(Of String)
        ' The list is returned at once and filled later by the tick handler. Callers therefore
        ' read it only after the actions that raise messages, and the order of entries is the
        ' order in which the messages appeared.
        Dim Codes As New List(Of String)
        ' A second running watcher would also answer the same message and record its code twice.
        Aufhoeren()
        ' Unlike Bedienen, this watcher has no time limit. It keeps answering until Aufhoeren or
        ' Schliessen stops it, even across several actions of one test.
        Uhr28 = New Timer With {.Interval = 50}
        AddHandler Uhr28.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       ' Form7 is checked before Form28 within each form, and each
                                       ' tick handles at most one form. A list and a message open
                                       ' together therefore take two ticks.
                                       If TypeOf f Is Form7 AndAlso f.Visible Then
                                           Codes.Add(CType(f, Form7).TextBox1.Text)
                                           CType(f, Form7).Button1.PerformClick()
                                           Exit Sub
                                       End If
                                       If TypeOf f Is Form28 AndAlso f.Visible Then
                                           ' The order of Knoepfe sets the priority. With ("Ja",
                                           ' "OK"), a message offering "Ja" gets "Ja", and one
                                           ' that offers only "OK" gets "OK".
                                           For Each k In Knoepfe
                                               For Each b As Button In Alle(Of Button)(f)
                                                   If b.Visible AndAlso b.Text = k Then
                                                       ' Fehl_Code is read before the click, while it still
                                                       ' belongs to the message that is shown.
                                                       Codes.Add(Fehl_Code)
                                                       b.PerformClick()
                                                       Exit Sub
                                                   End If
                                               Next
                                           Next
                                       End If
                                   Next
                               End Sub
        Uhr28.Start()
        Return Codes
    End Function

    Private Sub Aufhoeren()
        ' When no watcher runs, this does nothing, so Schliessen and a test's Finally can both
        ' call it.
        If Uhr28 IsNot Nothing Then Uhr28.Stop() : Uhr28.Dispose() : Uhr28 = Nothing
    End Sub

    ''' <summary>Opens an empty editor (not modal, so the test can drive it).</summary>
    Private Shared Function Editor() As Form1_EditMain
        ' Clearing the name and the change flag keeps an earlier test's layout from leaking in. A
        ' flag left True would make the editor ask about saving (see the Beenden test) with no
        ' answer queued.
        GlAnl_Name = Nothing
        KzVeraendert = False
        Dim f As New Form1_EditMain
        ' Show returns at once. The test keeps control and drives the editor on its own message
        ' loop through the timers.
        f.Show()
        Return f
    End Function

    ''' <summary>New layout through the editor's "Neu" picture and Form2_EditNeu with its defaults.</summary>
    Private Shared Sub NeueAnlage(ByVal f As Form1_EditMain, ByVal Name As String, Optional ByVal Eingaben As Action(Of Form2_EditNeu) = Nothing)
        ' The handler is registered first because the click on PictureBox1 shows Form2_EditNeu
        ' modally and does not return until Button1 closes it.
        Bedienen(Of Form2_EditNeu)(Sub(d)
                                       d.TextBox1.Text = Name
                                       If Eingaben IsNot Nothing Then Eingaben(d)
                                       d.Button1.PerformClick()
                                   End Sub)
        Ausloesen(f.PictureBox1, "OnClick", EventArgs.Empty)
    End Sub

    Private Shared Function Datei(ByVal Name As String) As String
        ' For example, Name "Kopie" gives Pfad_PlanEx & "Anlagen_20\Kopie.plx". Pfad_PlanEx is
        ' expected to end with a backslash, as the TrimEnd in the help test also shows.
        Return Pfad_PlanEx & "Anlagen_20\" & Name & ".plx"
    End Function

    ''' <summary>Closes the editor without a save prompt and removes the layout files of the test.</summary>
    Private Sub Schliessen(ByVal f As Form1_EditMain, ByVal ParamArray Anlagen() As String)
        ' The watcher is stopped first so that a late tick cannot answer a message in the next
        ' test.
        Aufhoeren()
        ' Clearing the flag before Close keeps the editor from asking about saving. Nothing would
        ' answer that question once the watcher is stopped.
        KzVeraendert = False
        f.Close()
        f.Dispose()
        For Each a In Anlagen
            ' Names that were never saved are simply skipped, so tests can list every file they
            ' might have created.
            If File.Exists(Datei(a)) Then File.Delete(Datei(a))
        Next
    End Sub

    ''' <summary>All occupied squares as "x/y:symbol/orientation".</summary>
    Private Shared Function Belegung() As List(Of String)
        Dim l As New List(Of String)
        ' All 101 × 101 squares are scanned, and 255 marks an empty square. Because x is the outer
        ' loop, entries come ordered by x and then y, so "10/21" precedes "11/10" in the expected
        ' arrays.
        For x = 0 To 100
            For y = 0 To 100
                If GlAnl_GleisSymbol(x, y) <> 255 Then l.Add(x & "/" & y & ":" & GlAnl_GleisSymbol(x, y) & "/" & GlAnl_Ausrichtung(x, y))
            Next
        Next
        Return l
    End Function

#End Region

    <Fact>
    Public Sub Anlage_von_Grund_auf_bauen_speichern_und_wieder_laden()
        Dim f = Editor()
        ' Every message in this test is answered with OK, and its code is collected for the final
        ' check.
        Dim Codes = Quittieren("OK")
        Try
            NeueAnlage(f, "Editortest")
            Setzen(f, f.Button1, 10, 10)                ' gerades Gleis
            ' Button35 copies the marked square to its right neighbour and moves the position
            ' there, so the second press starts from 11/10.
            f.Button35.PerformClick()                   ' nach rechts kopieren: 11/10
            f.Button35.PerformClick()                   ' 12/10
            ' Button19 turns the straight track at 12/10 to orientation 2, the only turn besides 0
            ' allowed for it (see the Drehen test).
            f.Button19.PerformClick()                   ' 12/10 drehen
            Setzen(f, f.Button2, 13, 10)                ' Bogen nach Nordost
            Setzen(f, f.Button2, 14, 9)                 ' Gegenbogen ...
            f.Button20.PerformClick()                   ' ... in Ausrichtung 3 gedreht
            Setzen(f, f.Button1, 15, 9)
            Setzen(f, f.Button4, 16, 9)                 ' Prellbock
            Klick(f, 10, 9, MouseButtons.Right)         ' Block 10/9 - 16/10 ...
            Klick(f, 16, 10, MouseButtons.Right)
            Bedienen(Of Form6)(Sub(d)
                                   d.RadioButton2.Checked = True
                                   d.Button1.PerformClick()
                               End Sub)
            Klick(f, 10, 20, MouseButtons.Right)        ' ... nach 10/20 kopieren
            ' Copying the block with its top-left corner from 10/9 to 10/20 adds 11 to each y. For
            ' example, 14/9 gives 14/20 and 10/10 gives 10/21, while the originals stay.
            Dim Gebaut = Belegung()
            ' The track count is kept so it can be compared after reloading.
            Dim Gleise = f.TextBox6.Text
            Assert.Equal({"10/10:0/0", "10/21:0/0", "11/10:0/0", "11/21:0/0", "12/10:0/2", "12/21:0/2", "13/10:1/0", "13/21:1/0",
                          "14/9:1/3", "14/20:1/3", "15/9:0/0", "15/20:0/0", "16/9:3/0", "16/20:3/0"}, Gebaut.ToArray())

            Ausloesen(f.PictureBox3, "OnClick", EventArgs.Empty)   ' speichern
            Assert.True(File.Exists(Datei("Editortest")))
            ' Saving clears the change flag. Because of that, the following new layout "Leer"
            ' raises no save question and adds no code.
            Assert.False(KzVeraendert)

            ' Starting an empty layout first proves that the grid after loading comes from the
            ' file, not from what was left over.
            NeueAnlage(f, "Leer")
            Assert.Empty(Belegung())
            DateiWaehlen("PlanEx-Gleis-Plan einlesen", "Editortest.plx")
            Ausloesen(f.PictureBox2, "OnClick", EventArgs.Empty)   ' laden
            Assert.Equal(Gebaut, Belegung())
            Assert.Equal("Editortest", GlAnl_Name)
            Assert.Equal("Editortest", f.GroupBox4.Text)
            Assert.Equal(Gleise, f.TextBox6.Text)
            ' The single code is the one recorded for the save. Creating "Leer" and loading the
            ' file answered no message.
            Assert.Equal({"H-C01-P5100"}, Codes.ToArray())
        Finally
            Schliessen(f, "Editortest")
        End Try
    End Sub

    <Fact>
    Public Sub Neue_Anlage_uebernimmt_die_Eingaben_aus_Form2()
        Dim f = Editor()
        Try
            Bedienen(Of Form2_EditNeu)(Sub(d)
                                           d.TextBox1.Text = "Gleisfeld"
                                           ' The decimal comma is part of the input. The expected
                                           ' height of 125 shows "1,25" is read as 1.25 and stored
                                           ' times 100.
                                           d.TextBox3.Text = "1,25"
                                           d.CheckBox1.Checked = True
                                           d.RadioButton2.Checked = True      ' Abstand aus Objektlänge und Winkel
                                           d.TextBox5.Text = "30"
                                           d.TextBox11.Text = "9"
                                           d.TextBox4.Text = "250"
                                           d.TextBox2.Text = "500" : d.CheckBox2.Checked = True : d.TextBox6.Text = "400"
                                           d.TextBox7.Text = "60" : d.CheckBox3.Checked = True : d.TextBox8.Text = "50"
                                           d.RadioButton6.Checked = True
                                           d.Button1.PerformClick()
                                       End Sub)
            ' The menu item opens the same Form2_EditNeu as the "Neu" picture, so the queued
            ' handler fills it in.
            f.NeuePlanExAnlageToolStripMenuItem.PerformClick()
            Assert.Equal("Gleisfeld", GlAnl_Name)
            Assert.Equal("Gleisfeld", f.GroupBox4.Text)
            Assert.Equal("PlanEx Gleis", GlAnl_Stil)
            Assert.Equal("0010", GlAnl_StilId)
            Assert.Equal("PlanEx Gleis", f.TextBox8.Text)
            Assert.Equal(125, GlAnl_GlHoehe)
            Assert.Equal("1,25", f.TextBox7.Text)
            Assert.True(GlAnl_Oberleitung)
            Assert.Equal(9.0, GlAnl_Winkel, 3)
            ' With 30 and 9°, the distance is 30·tan 9° ≈ 4.751. TextBox2 shows it rounded to one
            ' decimal as "4,8".
            Assert.Equal(30 * Math.Tan(9 * Math.PI / 180), GlAnl_Abstand, 3)
            Assert.Equal(3000, GlAnl_LaengeObj, 0)
            Assert.Equal("4,8/9,0/100", f.TextBox2.Text)
            Assert.Equal(250, GlAnl_LaengeBahnst)
            Assert.Equal({500D, 400D, 60D, 50D}, {GlAnl_LaengeMax, GlAnl_LaengeWarnung, GlAnl_BreiteMax, GlAnl_BreiteWarnung})
            Assert.True(GlAnl_LaengeWarnKz And GlAnl_BreiteWarnKz)
            Assert.Equal(2, BauAuspraegung)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Neue_Anlage_weist_falsche_Zahlen_und_unmoegliche_Gleisflaeche_zurueck()
        Dim f = Editor()
        Dim Codes = Quittieren("OK")
        Dim Offen As New List(Of Boolean)
        Try
            Bedienen(Of Form2_EditNeu)(Sub(d)
                                           d.TextBox1.Text = "Falsch"
                                           d.TextBox3.Text = "1,x"
                                           d.Button1.PerformClick()
                                           ' Visible is read after each OK press. True shows that
                                           ' a rejected input keeps the dialog open for
                                           ' correction.
                                           Offen.Add(d.Visible)
                                           ' The height is now valid, but the values in TextBox10,
                                           ' TextBox11 and TextBox12 should give the second
                                           ' rejection, an impossible track area.
                                           d.TextBox3.Text = "0"
                                           d.TextBox10.Text = "3" : d.TextBox11.Text = "19" : d.TextBox12.Text = "1000"
                                           d.Button1.PerformClick()
                                           Offen.Add(d.Visible)
                                           ' Button2 cancels the dialog, so the name "Falsch" must
                                           ' never be taken over.
                                           d.Button2.PerformClick()
                                       End Sub)
            Ausloesen(f.PictureBox1, "OnClick", EventArgs.Empty)
            ' There is one code per rejected OK press, in the order of the two attempts.
            Assert.Equal({"E-F02-BT101", "E-C01-P9500"}, Codes.ToArray())
            Assert.Equal({True, True}, Offen.ToArray())
            Assert.NotEqual("Falsch", GlAnl_Name)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Oeffnen_fragt_bei_geaenderter_Anlage_nach_dem_Speichern()
        Dim f = Editor()
        ' The question about the changed layout gets "Ja", which saves "Alt" first. The load that
        ' follows then reads that very file.
        Dim Codes = Quittieren("Ja", "OK")
        Try
            NeueAnlage(f, "Alt")
            Zeile(f, 5, 5)
            DateiWaehlen("PlanEx-Gleis-Plan einlesen", "Alt.plx")
            f.PlanExAnlageEinlesenToolStripMenuItem.PerformClick()
            ' The first code belongs to the save question and the second to the save it caused.
            Assert.Equal({"F-F01-P0100", "H-C01-P5100"}, Codes.ToArray())
            Assert.Equal({"5/5:0/0", "6/5:0/0"}, Belegung().ToArray())
            Assert.Equal("Alt", f.GroupBox4.Text)
            Assert.Equal("PlanEx Gleis", f.TextBox8.Text)
            ' "4,5/9,0/100" is the default shown when Form2 was confirmed without changes, which
            ' differs from the 4,8 in the Form2 test.
            Assert.Equal("4,5/9,0/100", f.TextBox2.Text)
            Assert.False(KzVeraendert)

            ' "Nein" verwirft die Änderung, Abbrechen im Dialog lässt den Editor leer
            Codes = Quittieren("Nein")
            Setzen(f, f.Button1, 7, 5)
            ' Cancelling the file dialog leaves the editor empty instead of restoring "Alt", as
            ' the next assertion checks.
            Bedienen(Function(d) d.Text = "PlanEx-Gleis-Plan einlesen", Sub(d) d.CancelButton.PerformClick())
            Ausloesen(f.PictureBox2, "OnClick", EventArgs.Empty)
            Assert.Equal({"F-F01-P0100"}, Codes.ToArray())
            Assert.Empty(Belegung())
            ' The file was written before 7/5 was placed. No line for x 007 shows that "Nein"
            ' really skipped saving.
            Assert.DoesNotContain(File.ReadAllLines(Datei("Alt")), Function(z) z.StartsWith("GleisSymbol=X=007"))
        Finally
            Schliessen(f, "Alt")
        End Try
    End Sub

    <Fact>
    Public Sub Speichern_unter_legt_die_Anlage_unter_neuem_Namen_ab()
        Dim Ausserhalb = Path.Combine(Path.GetTempPath(), "Ausserhalb.plx")
        Dim f = Editor()
        Dim Codes = Quittieren("OK")
        Try
            NeueAnlage(f, "Vorlage")
            Zeile(f, 5, 5)
            ' The name is given without an extension. The file is still expected under Anlagen_20
            ' as Kopie.plx.
            DateiWaehlen("PlanEx-Anlagen-Datei speichern", "Kopie")
            Ausloesen(f.PictureBox4, "OnClick", EventArgs.Empty)
            Assert.Equal("Kopie", GlAnl_Name)
            Assert.Equal("Kopie", f.GroupBox4.Text)
            Assert.Contains("Name=Kopie", File.ReadAllLines(Datei("Kopie")))
            ' "Vorlage" itself was never saved. Save-as writes only the new name.
            Assert.False(File.Exists(Datei("Vorlage")))
            ' danach speichert "Speichern" unter dem neuen Namen
            File.Delete(Datei("Kopie"))
            f.PlanExAnlageSpeichernToolStripMenuItem.PerformClick()
            Assert.True(File.Exists(Datei("Kopie")))
            Assert.Equal({"H-C01-P5100", "H-C01-P5100"}, Codes.ToArray())

            ' außerhalb von Anlagen_20 lässt sich kein Anlagenname ableiten
            Codes = Quittieren("OK")
            ' A full path outside Anlagen_20 is typed into the save dialog.
            DateiWaehlen("PlanEx-Anlagen-Datei speichern", Ausserhalb)
            f.PlanExAnlageSpeichernUnterToolStripMenuItem.PerformClick()
            ' Only the first code is checked. The layout name must stay "Kopie" because no name
            ' could be derived from that path.
            Assert.Equal("A-C01-P5000", Codes(0))
            Assert.Equal("Kopie", GlAnl_Name)
        Finally
            If File.Exists(Ausserhalb) Then File.Delete(Ausserhalb)
            Schliessen(f, "Kopie", "Vorlage")
        End Try
    End Sub

    <Fact>
    Public Sub Speichern_weist_eine_Anlage_mit_offenen_Gleisenden_zurueck()
        Dim f = Editor()
        Dim Codes = Quittieren("OK")
        Try
            NeueAnlage(f, "Offen")
            ' The track has two open ends, and saving must refuse.
            Setzen(f, f.Button1, 5, 5)          ' ein einzelnes Gleis hat zwei offene Enden
            f.PlanExAnlageSpeichernToolStripMenuItem.PerformClick()
            Assert.Equal({"H-C01-P5201"}, Codes.ToArray())
            ' GlAnl_FehlerNr keeps the last open end found for the square, here 3.
            Assert.Equal(3, GlAnl_FehlerNr(5, 5))   ' zuletzt: östliches Ende offen
            Assert.False(File.Exists(Datei("Offen")))
            ' The refused save leaves the change flag set, so closing would still ask about
            ' saving.
            Assert.True(KzVeraendert)
            ' ein offenes Diagonalgleis in der obersten Zeile wird ebenso gemeldet
            Setzen(f, f.Button3, 8, 0)
            f.PlanExAnlageSpeichernToolStripMenuItem.PerformClick()
            Assert.Equal({"H-C01-P5201", "H-C01-P5201"}, Codes.ToArray())
            Assert.False(File.Exists(Datei("Offen")))
        Finally
            Schliessen(f, "Offen")
        End Try
    End Sub

    <Fact>
    Public Sub Oeffnen_einer_Datei_mit_unbekanntem_Eintrag_meldet_ihn_und_schliesst_den_Editor()
        ' The file has a valid name line followed by a key the loader does not know.
        File.WriteAllLines(Datei("Kaputt"), {"Name=Kaputt", "Unbekannt=1"})
        GlAnl_Name = Nothing
        KzVeraendert = False
        ' modal wie im Programm (Form3_Main): Close verbirgt den Editor dann nur
        Dim f As New Form1_EditMain
        Dim Codes = Quittieren("OK")
        Dim Offen As Boolean
        Try
            ' This runs inside ShowDialog's message loop once the editor is visible. There,
            ' DateiWaehlen queues its own watcher before the load is triggered.
            Bedienen(Of Form1_EditMain)(Sub(e)
                                            DateiWaehlen("PlanEx-Gleis-Plan einlesen", "Kaputt.plx")
                                            Ausloesen(e.PictureBox2, "OnClick", EventArgs.Empty)
                                            Offen = e.Visible
                                            ' If the editor stayed visible, it is closed so
                                            ' ShowDialog returns and the test does not hang.
                                            If Offen Then e.Close()
                                        End Sub)
            f.ShowDialog()
            Assert.Equal({"A-C01-P5300"}, Codes.ToArray())
            ' The rejected key name is passed to the message as its first insert.
            Assert.Equal("Unbekannt", Fehl_Inserts(0))
            Assert.False(Offen)
        Finally
            ' The general stop flag is reset before cleanup so later tests start with it cleared.
            KzGeneralStop = False
            Schliessen(f, "Kaputt")
        End Try
    End Sub

    <Fact>
    Public Sub Ausrichtung_waehlen_bestimmt_die_Ausrichtung_des_gesetzten_Symbols()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Ausrichtung")
            ' Direction West with position Links gives orientation 3. The next cases trace the
            ' other combinations: West/Rechts gives 2, Ost/Rechts gives 1 and Ost/Links gives 0.
            f.RadioButton2.PerformClick()       ' Links (West), Lage Links
            Setzen(f, f.Button9, 5, 5)
            f.RadioButton4.PerformClick()       ' Lage Rechts
            Setzen(f, f.Button9, 7, 5)
            f.RadioButton1.PerformClick()       ' Rechts (Ost)
            Setzen(f, f.Button9, 9, 5)
            f.RadioButton3.PerformClick()       ' Lage Links
            Setzen(f, f.Button9, 11, 5)
            Assert.Equal({"5/5:8/3", "7/5:8/2", "9/5:8/1", "11/5:8/0"}, Belegung().ToArray())
            Assert.True(f.RadioButton1.Checked And f.RadioButton3.Checked)
        Finally
            ' This selects the East/Lage Links combination asserted at the end, even when an
            ' earlier assertion failed.
            f.RadioButton1.PerformClick() : f.RadioButton3.PerformClick()
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Klick_markiert_ein_bebautes_Quadrat_und_ein_leeres_bleibt_leer()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Markieren")
            Setzen(f, f.Button1, 5, 5)          ' gesetzt und markiert
            ' Placing a symbol marks its square, and a click on the marked square toggles the mark
            ' off. Copying (KoSym_KzAktiviert(6)) is then disabled.
            Klick(f, 5, 5)                      ' Markierung weg
            Assert.Equal(0, GlAnl_Markiert(5, 5))
            Assert.False(KoSym_KzAktiviert(6))
            Klick(f, 5, 5)                      ' wieder markiert, Kopieren möglich
            Assert.Equal(1, GlAnl_Markiert(5, 5))
            Assert.True(KoSym_KzAktiviert(6))
            Assert.Equal({"005", "005"}, {f.TextBox9.Text, f.TextBox10.Text})
            ' Dragging to x = −3·GrPlanQua leaves the grid. The shown position must stay at
            ' 005/005 rather than go negative.
            Ausloesen(f.PictureBox8, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, -3 * GrPlanQua, 2, 0))   ' Ziehen über den linken Rand
            Assert.Equal({"005", "005"}, {f.TextBox9.Text, f.TextBox10.Text})
            ' A click on an empty square with no symbol chosen keeps Posx/Posy at 5/5 but drops
            ' the mark.
            Klick(f, 8, 8)                      ' leer: Position bleibt 5/5
            Assert.Equal({5, 5}, {CInt(Posx), CInt(Posy)})
            Assert.Equal(0, GlAnl_Markiert(5, 5))
            f.Button1.PerformClick()
            ' A click on the form beside the symbols drops the chosen symbol, so the click at 8/8
            ' places nothing.
            Ausloesen(f, "OnClick", EventArgs.Empty)   ' Klick neben die Symbole verwirft die Wahl
            Klick(f, 8, 8)
            Assert.Equal({"5/5:0/0"}, Belegung().ToArray())
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Kopieren_zum_Nachbarn_in_acht_Richtungen_aber_nicht_ueber_den_Rand()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Kopieren")
            Setzen(f, f.Button1, 0, 50)
            ' At x = 0 the left copy is refused, so the grid keeps its single entry.
            f.Button33.PerformClick()           ' links: am Rand gesperrt
            Assert.Equal({"0/50:0/0"}, Belegung().ToArray())
            Dim Wege As New List(Of String)
            ' The path goes right, down, down-right, up-right, up, up-left, down-left and left.
            ' Posx/Posy follow each copy, so the positions form a loop from 0/50 back to 0/50.
            For Each b In {f.Button35, f.Button36, f.Button40, f.Button38, f.Button34, f.Button37, f.Button39, f.Button33}
                b.PerformClick()
                Wege.Add(Posx & "/" & Posy)
            Next
            Assert.Equal({"1/50", "1/51", "2/52", "3/51", "3/50", "2/49", "1/50", "0/50"}, Wege.ToArray())
            ' The last two copies land on squares already occupied, so only seven squares are
            ' filled, not nine.
            Assert.Equal({"0/50:0/0", "1/50:0/0", "1/51:0/0", "2/49:0/0", "2/52:0/0", "3/50:0/0", "3/51:0/0"}, Belegung().ToArray())
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Drehen_nur_in_erlaubte_Ausrichtungen_und_Block_spiegeln()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Drehen")
            Setzen(f, f.Button1, 5, 5)
            ' For a straight track Button17, Button18 and Button20 are refused here. The
            ' orientation stays 0 until Button19 gives 2.
            f.Button17.PerformClick()           ' gerades Gleis: 0, 1 und 3 gesperrt
            f.Button18.PerformClick()
            f.Button20.PerformClick()
            Assert.Equal(0, GlAnl_Ausrichtung(5, 5))
            f.Button19.PerformClick()
            Assert.Equal(2, GlAnl_Ausrichtung(5, 5))
            f.Button17.PerformClick()
            Assert.Equal(0, GlAnl_Ausrichtung(5, 5))

            Setzen(f, f.Button2, 6, 5)
            Klick(f, 5, 5, MouseButtons.Right)
            Klick(f, 6, 5, MouseButtons.Right)
            ' In the block 5/5–6/5, mirroring in x swaps the contents of the two squares. It also
            ' sets orientation 2 on both: the curve moves to 5/5 and the straight track to 6/5.
            f.Button20.PerformClick()           ' Block vertikal spiegeln (in x)
            Assert.Equal({"5/5:1/2", "6/5:0/2"}, Belegung().ToArray())
            Klick(f, 5, 5, MouseButtons.Right)
            Klick(f, 6, 5, MouseButtons.Right)
            f.Button19.PerformClick()           ' Block horizontal spiegeln (in y)
            ' Mirroring in y then sets orientation 3 on both squares, with no change of position.
            Assert.Equal({"5/5:1/3", "6/5:0/3"}, Belegung().ToArray())
            ' Blockx_Low at 255 shows the block selection is cleared after the mirror.
            Assert.Equal(255, Blockx_Low)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Loeschen_mit_Knopf_mit_Entf_und_als_Block()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Loeschen")
            Setzen(f, f.Button1, 5, 5)
            ' Button16 deletes the square that was just placed and marked.
            f.Button16.PerformClick()
            Setzen(f, f.Button1, 6, 6)
            ' Pressing the Delete key on the form removes the marked square the same way.
            Ausloesen(f, "OnKeyDown", New KeyEventArgs(Keys.Delete))
            Assert.Empty(Belegung())
            Assert.Equal("0", f.TextBox6.Text)
            ' With nothing marked, the button does nothing. This press must neither throw nor
            ' change the grid.
            f.Button16.PerformClick()           ' nichts markiert: gesperrt

            Setzen(f, f.Button1, 5, 5)
            Setzen(f, f.Button1, 6, 5)
            Setzen(f, f.Button1, 7, 5)
            Klick(f, 5, 5, MouseButtons.Right)
            Klick(f, 6, 5, MouseButtons.Right)
            f.Button16.PerformClick()
            Assert.Equal({"7/5:0/0"}, Belegung().ToArray())
            ' After deleting 5/5 and 6/5 as a block, the count shown equals that of the one
            ' straight track left at 7/5.
            Assert.Equal(GlSym_AnzGlTyp(0, 0).ToString, f.TextBox6.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Block_mit_Form6_verschieben_spiegeln_abbrechen_und_Ziel_loeschen()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Block")
            Setzen(f, f.Button1, 5, 5)
            Setzen(f, f.Button2, 6, 5)
            Setzen(f, f.Button1, 20, 21)
            Setzen(f, f.Button1, 30, 31)

            Dim Ecken As String() = Nothing
            Klick(f, 5, 5, MouseButtons.Right)
            Klick(f, 6, 6, MouseButtons.Right)
            Bedienen(Of Form6)(Sub(d)
                                   ' Form6 shows the block corners 5/5 and 6/6 and the target
                                   ' 20/20 given by the third right-click.
                                   Ecken = {d.TextBox1.Text, d.TextBox2.Text, d.TextBox3.Text, d.TextBox4.Text, d.TextBox5.Text, d.TextBox6.Text}
                                   ' Cancelling must leave all four pieces where they were.
                                   d.Button2.PerformClick()        ' Abbrechen
                               End Sub)
            Klick(f, 20, 20, MouseButtons.Right)
            Assert.Equal({"5", "5", "6", "6", "20", "20"}, Ecken)
            Assert.Equal({"5/5:0/0", "6/5:1/0", "20/21:0/0", "30/31:0/0"}, Belegung().ToArray())

            Klick(f, 5, 5, MouseButtons.Right)
            Klick(f, 6, 6, MouseButtons.Right)
            Bedienen(Of Form6)(Sub(d)
                                   d.RadioButton1.Checked = True        ' verschieben
                                   d.RadioButton5.Checked = True        ' vertikal spiegeln
                                   d.Button1.PerformClick()
                               End Sub)
            ' Moving the 2×2 block 5/5–6/6 to 20/20 and mirroring it in x sends the straight track
            ' from 5/5 to 21/20 and the curve from 6/5 to 20/20. The track already at 20/21 is
            ' mirrored along to 21/21.
            Klick(f, 20, 20, MouseButtons.Right)
            ' gespiegelt wird der ganze Zielbereich, auch was dort schon stand
            Assert.Equal({"20/20:1/2", "21/20:0/2", "21/21:0/2", "30/31:0/0"}, Belegung().ToArray())

            Klick(f, 20, 20, MouseButtons.Right)
            Klick(f, 21, 21, MouseButtons.Right)
            Bedienen(Of Form6)(Sub(d)
                                   d.RadioButton2.Checked = True        ' kopieren
                                   d.CheckBox1.Checked = True           ' Zielbereich vorher löschen
                                   d.Button1.PerformClick()
                               End Sub)
            ' Because the target area 30/30–31/31 is cleared first, the old track at 30/31 is
            ' gone. Only the mirrored copy stays, and the source at 20/20 is kept.
            Klick(f, 30, 30, MouseButtons.Right)
            Assert.Equal({"20/20:1/2", "21/20:0/2", "21/21:0/2", "30/30:1/2", "31/30:0/2", "31/31:0/2"}, Belegung().ToArray())
            Assert.True(KzVeraendert)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Zoom_in_vier_Stufen_und_Scrollen()
        ' Die Zoomstufe 0 passt das Raster nur bis 1280 Bildpunkte Breite in den Ausschnitt
        ' (P10_ZoomStufenEinst); das ist die größte Auflösung, die Form5 anbietet.
        Dim Aufloesung = {BildBreite, BildHöhe}
        ' A resolution of 1280 × 996 lets zoom stage 0 fit the grid, as the stage-0 grid size of
        ' 12 below relies on.
        BildBreite = 1280 : BildHöhe = 996
        Dim f = Editor()
        ' The starting zoom stage is kept so the Finally block can restore it.
        Dim Stufe = ZoomStufe
        Try
            NeueAnlage(f, "Zoom")
            Setzen(f, f.Button1, 5, 5)
            For i = 1 To 4 : Ausloesen(f.PictureBox6, "OnClick", EventArgs.Empty) : Next
            Assert.Equal({3, 51}, {CInt(ZoomStufe), CInt(GrPlanQua)})
            ' After four zoom-in steps the stage is 3 with squares of 51 pixels, and the zoom-in
            ' picture shows its disabled image.
            Assert.Same(Sym_ZoomPlus_Deakt, f.PictureBox6.Image)
            For i = 1 To 4 : Ausloesen(f.PictureBox5, "OnClick", EventArgs.Empty) : Next
            Assert.Equal({0, 12}, {CInt(ZoomStufe), CInt(GrPlanQua)})
            Assert.Same(Sym_ZoomMinus_Deakt, f.PictureBox5.Image)
            Assert.Same(Sym_ZoomPlus_Aktiv, f.PictureBox6.Image)
            ' At stage 0 the click lands at 5·12 + 6 = 66 on both axes, which still hits square
            ' 5/5.
            Klick(f, 5, 5)                      ' das Raster folgt der Zoomstufe
            Assert.Equal(1, GlAnl_Markiert(5, 5))
            Assert.Equal({5, 5}, {CInt(Posx), CInt(Posy)})

            ' Setting Value does not raise the Scroll event, so OnScroll is called with the same
            ' value. The plan then moves to −100/−50.
            f.HScrollBar3.Value = 100
            Ausloesen(f.HScrollBar3, "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, 100))
            f.VScrollBar1.Value = 50
            Ausloesen(f.VScrollBar1, "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbPosition, 50))
            Assert.Equal(New Drawing.Point(-100, -50), f.PictureBox8.Location)
        Finally
            ' The test ends at stage 0, so only zooming in is needed to reach the stored stage.
            Do While ZoomStufe < Stufe : Ausloesen(f.PictureBox6, "OnClick", EventArgs.Empty) : Loop
            Schliessen(f)
            BildBreite = Aufloesung(0) : BildHöhe = Aufloesung(1)
        End Try
    End Sub

    <Fact>
    Public Sub Statistik_zeigt_Laenge_Breite_und_Gleise()
        Dim f = Editor()
        Try
            NeueAnlage(f, "Statistik")
            Setzen(f, f.Button1, 5, 5)
            Setzen(f, f.Button1, 7, 5)
            Setzen(f, f.Button1, 7, 6)
            ' The tracks span x 5 to 7, which is 3 squares. Each square counts
            ' GlAnl_LaengeObj/100.
            Assert.Equal((3 * GlAnl_LaengeObj / 100).ToString("###0.000"), f.TextBox3.Text)
            ' Rows 5 and 6 give a width of 2 rows × the default distance of 4.5.
            Assert.Equal((2 * 4.5).ToString("###0.000"), f.TextBox4.Text)
            Assert.Equal((3 * GlSym_AnzGlTyp(0, 0)).ToString, f.TextBox6.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Grenzen_warnen_und_stoppen_den_Bau()
        Dim f = Editor()
        Dim Codes = Quittieren("OK")
        Try
            NeueAnlage(f, "Grenzen", Sub(d)
                                         ' The limits set are length 60 with a warning at 30, and
                                         ' width 8 with a warning at 4.
                                         d.TextBox2.Text = "60" : d.CheckBox2.Checked = True : d.TextBox6.Text = "30"
                                         d.TextBox7.Text = "8" : d.CheckBox3.Checked = True : d.TextBox8.Text = "4"
                                     End Sub)
            Setzen(f, f.Button1, 5, 5)          ' Breite 4,5 > 4: Warnung
            Setzen(f, f.Button1, 6, 5)          ' Länge 2 Felder > 30: Warnung
            Setzen(f, f.Button1, 7, 5)          ' Länge 3 Felder > 60: Fehler, nicht gebaut
            Setzen(f, f.Button1, 5, 6)          ' Breite 9 > 8: Fehler, nicht gebaut
            ' Each placement checks length before width. The second track warns on both, the third
            ' stops on length and the fourth warns on length and then stops on width.
            Assert.Equal({"W-C01-P2003", "W-C01-P2001", "W-C01-P2003", "E-C01-P2000", "W-C01-P2001", "E-C01-P2002"}, Codes.ToArray())
            Assert.Equal({"5/5:0/0", "6/5:0/0"}, Belegung().ToArray())
            ' Only the two tracks actually built are counted.
            Assert.Equal((2 * GlSym_AnzGlTyp(0, 0)).ToString, f.TextBox6.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Detailanzeige_zeigt_Form13_und_daraus_Bauplan_und_Laternen()
        Dim f = Editor()
        Dim Zeilen, Bauplan As Integer
        Try
            NeueAnlage(f, "Details")
            Setzen(f, f.Button5, 5, 5)          ' Weiche
            f.DetailAnzeigeEinschaltenToolStripMenuItem.PerformClick()
            Assert.Equal("Detail-Anzeige ist eingeschaltet", f.GroupBox4.Text)
            ' Form13 appears on the click at 5/5 while detail display is on. Inside it, each
            ' sub-dialog's watcher is queued before the button that opens it.
            Bedienen(Of Form13)(Sub(d)
                                    Zeilen = d.ListView1.Items.Count
                                    Bedienen(Of Form14)(Sub(b)
                                                            Bauplan = b.ListView1.Items.Count
                                                            b.Button1.PerformClick()
                                                        End Sub)
                                    d.Button2.PerformClick()
                                    Bedienen(Of Form32)(Sub(l)
                                                            ' Choosing the second lamp option in Form32 should
                                                            ' store "LAAA1---" for the switch.
                                                            l.RadioButton2.Checked = True
                                                            l.Button1.PerformClick()
                                                        End Sub)
                                    d.Button3.PerformClick()
                                    d.Button1.PerformClick()
                                End Sub)
            ' Button1 is chosen, but in detail mode the click only shows the square. The switch
            ' stays as 4/0.
            f.Button1.PerformClick()
            Klick(f, 5, 5)                      ' zeigt nur an, setzt nichts
            Assert.True(Zeilen > 1)
            Assert.True(Bauplan > 0)
            Assert.Equal("LAAA1---", GlAnl_Laterne(5, 5))
            Assert.Equal({"5/5:4/0"}, Belegung().ToArray())
            f.DetailAnzeigeAusschaltenToolStripMenuItem.PerformClick()
            Assert.Equal("Details", f.GroupBox4.Text)
        Finally
            Schliessen(f)
        End Try
    End Sub

    <Fact>
    Public Sub Einstellungen_schreiben_Parameter_20()
        Dim Parameter = Pfad_PlanEx & "Einstellungen\Parameter_20.txt"
        ' The whole parameter file is kept as text so the Finally block can write it back
        ' unchanged.
        Dim Vorher = File.ReadAllText(Parameter)
        Dim f = Editor()
        Dim Codes = Quittieren("OK")
        Dim Standard As String = Nothing
        Try
            NeueAnlage(f, "Einstellung")
            Bedienen(Of Form5)(Sub(d)
                                   d.TextBox9.Text = "300"
                                   ' Button5 loads the defaults, which replace the 300 just typed
                                   ' with "200".
                                   d.Button5.PerformClick()        ' Standardwerte
                                   Standard = d.TextBox9.Text
                                   d.TextBox9.Text = "250"
                                   d.CheckBox2.Checked = True      ' Oberleitung
                                   ' The colour dialog is cancelled, so the stored colour stays
                                   ' White.
                                   Bedienen(Function(c) c.Text = "Color", Sub(c) c.CancelButton.PerformClick())
                                   d.Button4.PerformClick()        ' Farbe wählen, abgebrochen
                                   d.Button1.PerformClick()
                               End Sub)
            Ausloesen(f.PictureBox7, "OnClick", EventArgs.Empty)
            Assert.Equal({"H-F01-P0300"}, Codes.ToArray())
            Assert.Equal("200", Standard)
            Assert.Contains("LgBahnst  =250", File.ReadAllLines(Parameter))
            Assert.Contains("Oberleitg =J", File.ReadAllLines(Parameter))
            Assert.Contains("EigColor  =White", File.ReadAllLines(Parameter))
            Assert.Contains("PlanColor =1", File.ReadAllLines(Parameter))     ' Standardwerte: RadioButton1
            Assert.Equal(250, Vor_LgBahnst)
        Finally
            Schliessen(f)
            File.WriteAllText(Parameter, Vorher)
            Dim KzFehler As Boolean
            ' After restoring the file, it is read again and colours and resolution are reapplied.
            ' This keeps the program's globals equal to the file for later tests.
            P44_ParameterLesen(KzFehler, Hauptform)
            P91_HandbuchReader(KzFehler, Hauptform)
            P42_GrundfarbenEinstellen()
            P41_BildschirmAufloesung()
        End Try
    End Sub

    <Fact>
    Public Sub Wechsel_zum_Dienstplan_speichert_und_schliesst_den_Editor()
        Dim Codes = Quittieren("OK")
        Try
            ' These four controls all switch to the duty roster. Each pass must save the layout,
            ' hide the editor and request form 2.
            For Each Knopf In {"Button13", "GroupBox2", "Label1", "Label12"}
                Dim f = Editor()
                NeueAnlage(f, "Wechsel")
                Zeile(f, 5, 5)
                ' Controls.Find with True also searches nested containers such as group boxes.
                Ausloesen(f.Controls.Find(Knopf, True)(0), "OnClick", EventArgs.Empty)
                Assert.False(f.Visible, Knopf)
                Assert.Equal(2, KzWunschForm)
                Assert.True(File.Exists(Datei("Wechsel")), Knopf)
                File.Delete(Datei("Wechsel"))
                ' The request is reset each pass so the next control's assertion sees only its own
                ' value.
                KzWunschForm = 0
                f.Dispose()
            Next
            ' One watcher serves the whole loop, and each of the four saves records one code.
            Assert.Equal(4, Codes.Count)
        Finally
            Aufhoeren()
            KzWunschForm = 0
        End Try
    End Sub

    <Fact>
    Public Sub Beenden_fragt_nach_dem_Speichern()
        Dim f = Editor()
        Dim Codes = Quittieren("Ja", "OK")
        Try
            NeueAnlage(f, "Ende")
            Zeile(f, 5, 5)
            f.BeendenToolStripMenuItem.PerformClick()
            Assert.False(f.Visible)
            ' The exit question gets "Ja", so the exit leads to a save. KzWunschForm stays 0
            ' because no other form is requested.
            Assert.Equal({"F-F01-P9900", "H-C01-P5100"}, Codes.ToArray())
            Assert.True(File.Exists(Datei("Ende")))
            Assert.Equal(0, KzWunschForm)

            ' f is replaced here, so the Finally block closes only this second editor, while it
            ' still deletes both files.
            f = Editor()
            Codes = Quittieren("Nein")
            NeueAnlage(f, "Verwerfen")
            Setzen(f, f.Button1, 5, 5)
            f.BeendenToolStripMenuItem.PerformClick()
            Assert.False(f.Visible)
            Assert.Equal({"F-F01-P9900"}, Codes.ToArray())
            ' With "Nein" the layout is discarded and no file is written.
            Assert.False(File.Exists(Datei("Verwerfen")))
        Finally
            Schliessen(f, "Ende", "Verwerfen")
        End Try
    End Sub

    <Fact>
    Public Sub Hilfe_und_Info_starten_Leser_und_Infofenster()
        Dim Log = Path.GetTempFileName()
        Dim Leser = Pfad_PDF
        Dim Gbs = GBS_Verfuegbar
        GBS_Verfuegbar = True                   ' mit GBS gibt es auch dessen Handbuch
        Dim f = Editor()
        Dim Codes = Quittieren("OK")
        ' The test expects the program at Pfad_PDF to append one line per start to the file named
        ' by this variable.
        Environment.SetEnvironmentVariable("PDFREADER_LOG", Log)
        Try
            Assert.True(File.Exists(Pfad_PDF))
            For Each m In {f.KurzanleitungToolStripMenuItem, f.HandbuchToolStripMenuItem, f.TechnicalManualToolStripMenuItem, f.DemoAnlagenToolStripMenuItem, f.GBSHandbuchToolStripMenuItem}
                m.PerformClick()
            Next
            Dim Zeilen As String() = {}
            ' The log is polled up to 100 × 50 ms, 5 s in all, for the five starts. The manuals
            ' are opened by separate processes that may finish late.
            For i = 1 To 100
                Zeilen = File.ReadAllLines(Log)
                If Zeilen.Length >= 5 Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Assert.True(5 = Zeilen.Length, String.Join(" | ", Zeilen))
            For Each Handbuch In {"PlanExKuAnGes20.pdf", "PlanEx20.pdf", "PlanExTeMa20.pdf", "PlanExDemoAnl20.pdf", "PlanEx_GBS.pdf"}
                Dim Pfad = Path.Combine(Path.GetFullPath(Pfad_PlanEx.TrimEnd("\"c)), Handbuch)
                Assert.True(File.Exists(Pfad))
                ' Each line must end with a space and the manual's full path, which is built from
                ' Pfad_PlanEx without its trailing backslash.
                Assert.Contains(Zeilen, Function(z) z.EndsWith(" " & Pfad))
            Next

            ' With a reader path that does not exist, opening the manual must show exactly one
            ' message instead of starting anything.
            Pfad_PDF = Pfad_PlanEx & "kein_Leser"
            f.HandbuchToolStripMenuItem.PerformClick()
            Assert.Single(Codes)

            Dim Info As Boolean
            ' The watcher is queued before the menu click because the info window may be shown
            ' modally.
            Bedienen(Of Form22)(Sub(d)
                                    Info = True
                                    d.Close()
                                End Sub)
            f.InfoToolStripMenuItem.PerformClick()
            Assert.True(Info)
        Finally
            ' Clearing the variable and restoring the reader path and GBS flag keeps later tests
            ' from logging or using the test values.
            Environment.SetEnvironmentVariable("PDFREADER_LOG", Nothing)
            File.Delete(Log)
            Pfad_PDF = Leser
            GBS_Verfuegbar = Gbs
            Schliessen(f)
        End Try
    End Sub

End Class
