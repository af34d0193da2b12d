Option Strict Off
Option Explicit On

''' <summary>
''' Each test builds a layout through the DienstplanBasis helpers and drives the export from the
''' duty-plan window. It then checks the block files written under Pfad_EEP and the window state.
''' Every test hands its layout name to Schliessen in a Finally block, so cleanup runs even when an
''' assertion fails.
''' </summary>
Public Class ExportTests
    Inherits DienstplanBasis

    ''' <summary>
    ''' xUnit creates a new instance for every Fact, so Einrichten runs once before each test.
    ''' </summary>
    Public Sub New()
        Einrichten()
    End Sub

    ''' <summary>Export über "Start" (Button2): Form33 läuft im Laden durch und wird mit
    ''' "Schließen" beendet; Form29 (bei GBS) mit Knopf beantwortet. Gibt die Meldungen zurück.</summary>
    Private Shared Function Exportieren(ByVal Di As Form8_DienstPlan, Optional ByVal Form29Knopf As String = "Export starten", Optional ByVal MitGBS As Boolean = False) As String()
        ' Offen records each dialog a handler served and is appended after the messages returned
        ' by Melden. A plain export therefore yields {"Form33"}, and a GBS export yields
        ' {"Form29", "Form33"}.
        Dim Offen As New List(Of String)
        Antworte("Form33", Sub(f)
                               Offen.Add("Form33")
                               ' Inside the handler, DoEvents keeps the form's own work running.
                               ' The loop waits until Button1 is enabled, the form is hidden, or
                               ' 20 s have passed.
                               Dim Ende = Diagnostics.Stopwatch.StartNew()
                               While Not CType(f, Form33).Button1.Enabled And f.Visible And Ende.ElapsedMilliseconds < 20000
                                   Application.DoEvents()
                               End While
                               ' If Button1 never became enabled, the form is closed directly, so
                               ' an export that hangs cannot block the test.
                               If CType(f, Form33).Button1.Enabled Then Knopf(f, "Schließen") Else f.Close()
                           End Sub)
        Antworte("Form27", Sub(f)
                               ' The item count goes into the entry, so a test can tell an empty
                               ' conflict list ("Form27:0") from a filled one.
                               Offen.Add("Form27:" & CType(f, Form27).ListView1.Items.Count)
                               Knopf(f, "Schließen")
                           End Sub)
        Antworte("Form29", Sub(f)
                               Offen.Add("Form29")
                               ' Both radio buttons are set explicitly, so the choice never
                               ' depends on the form's default.
                               CType(f, Form29).RadioButton1.Checked = MitGBS
                               CType(f, Form29).RadioButton2.Checked = Not MitGBS
                               Knopf(f, Form29Knopf)
                           End Sub)
        ' The handlers above must be registered before this click, because the dialogs open while
        ' the click is still running.
        Dim m = Melden(Sub() Di.Button2.PerformClick(), "OK", "Ja")
        Return m.Concat(Offen).ToArray()
    End Function

    ''' <summary>Was der Start bei freigeschaltetem Gleisbildstellwerk einrichtet (Form3_Main).</summary>
    Private Shared Sub GbsFreigeben()
        Dim KzFehler As Boolean
        ' GBS_Verfuegbar is shared global state, so every test that calls this sets it back to
        ' False in its Finally block.
        GBS_Verfuegbar = True
        P47_GBS_SymbolTabelleAufbauen(KzFehler)
        ' A failed symbol table stops the test here instead of surfacing later as an unclear
        ' export failure.
        Assert.False(KzFehler)
    End Sub

    ''' <summary>
    ''' ReadAllBytes throws if the export did not write the file, which fails the test at the point
    ''' of the read.
    ''' </summary>
    Private Shared Function Blockdatei(ByVal Teil As String) As Byte()
        Return File.ReadAllBytes(Pfad_EEP & "Blocks\" & Teil)
    End Function

    <Fact>
    Public Sub Anlage_mit_Dienstplan_speichern_einlesen_und_exportieren()
        Dim Di = LeiterMitPlan("TcExport")
        Try
            ' The layout is saved first, so a .plx file exists to read back.
            Melden(Sub() Di.PlanExAnlageSpeichernToolStripMenuItem.PerformClick(), "OK")
            ' The plan is deleted before reading, so the read-in itself must restore it.
            P55_DienstPlanLoeschen(True)
            ' The file dialog's answer and FileName are set before the menu click that opens the
            ' dialog.
            Antworte("DialogForm", Sub(f) Knopf(f, "Open"))
            Di.OpenFileDialog1.FileName = "TcExport.plx"
            Melden(Sub() Di.PlanExAnlageEinlesenToolStripMenuItem.PerformClick(), "OK")
            Assert.Equal(2, CInt(DiPla_Index))

            ' A single "Form33" means neither the GBS question (Form29) nor the conflict list
            ' (Form27) came up.
            Assert.Equal({"Form33"}, Exportieren(Di))

            ' Gleisblock: Kennung "BLK6", Rahmen, Immobilien, Anzahl Gleise, dann je Gleis 37 Werte zu 4 Byte
            Dim b = Blockdatei("Track_objects_Track\TcExport\TcExport_01.bl6")
            Assert.Equal(910904386, BitConverter.ToInt32(b, 0))
            Assert.True(BitConverter.ToInt32(b, 4) > 400)
            Assert.True(BitConverter.ToInt32(b, 8) < 0)
            Assert.Equal(0, BitConverter.ToInt32(b, 12))
            Dim Gleise = BitConverter.ToInt32(b, 16)
            Assert.True(Gleise >= 22)
            ' Each track record is 37 values of 4 bytes, which is 148 bytes, after a 20-byte
            ' header. With 22 tracks the file must be 20 + 22 * 148 = 3276 bytes long.
            Assert.Equal(20 + Gleise * 148, b.Length)
            ' Offset 24 is the second value of the first record (20 + 4). It must hold the low bit
            ' of GlAnl_Oberleitung.
            Assert.Equal(CInt(GlAnl_Oberleitung) And 1, BitConverter.ToInt32(b, 24))

            ' Steuerstrecken: Kennung "BLK9", Datensätze im selben Format
            Dim s = Blockdatei("Track_objects_waterway\TcExport\TcExport_STA.bl9")
            Assert.Equal(961236034, BitConverter.ToInt32(s, 0))
            Assert.True(BitConverter.ToInt32(s, 16) > 0)
            ' This only checks that the data after the 20-byte header is a whole number of
            ' 148-byte records. It does not match that number against the count at offset 16.
            Assert.Equal(0, (s.Length - 20) Mod 148)

            ' Die Anlage ist mit Steuerungsdaten neu geschrieben
            Dim Text = File.ReadAllText(Pfad_PlanEx & "Anlagen_20\TcExport.plx")
            ' In .NET, ".*" does not cross a line break, so " EX " must follow the version on the
            ' same line.
            Assert.Matches("Version=PLX261.* EX ", Text)
            Assert.Contains("DienstPlanNextIndex=002", Text)
            Assert.Contains("Kontakt=Nr=00000", Text)

            ' After a successful export the export group and PictureBox11 (the analysis opener
            ' used in a later test) are enabled, while PictureBox10 stays disabled.
            Assert.True(Di.GroupBox2.Enabled)
            Assert.True(Di.PictureBox11.Enabled)
            Assert.False(Di.PictureBox10.Enabled)

            ' Die neu geschriebene Anlage lässt sich wieder einlesen
            Antworte("DialogForm", Sub(f) Knopf(f, "Open"))
            Dim Meldungen = Melden(Sub() Di.PlanExAnlageEinlesenToolStripMenuItem.PerformClick(), "OK")
            ' Messages whose code starts with "H" are tolerated. Any other message returned by the
            ' read-in fails the test.
            Assert.Empty(Meldungen.Where(Function(c) Not c.StartsWith("H")))
            Assert.Equal(2, CInt(DiPla_Index))
            Assert.Equal(2, Di.ListView1.Items.Count)
        Finally
            Schliessen(Di, "TcExport")
        End Try
    End Sub

    <Fact>
    Public Sub Export_ist_ohne_Dienstplan_gesperrt()
        Dim Di = Anlage("TcExportLeer", Leiter)
        Try
            ' Exportieren still clicks Button2 here. The empty result shows that no dialog or
            ' message came up, and the missing folder shows that nothing was written.
            Assert.False(Di.GroupBox2.Enabled)
            Assert.Empty(Exportieren(Di))
            Assert.False(Directory.Exists(Pfad_EEP & "Blocks\Track_objects_Track\TcExportLeer"))
            ' Adding one row enables the group, which ties the lock to the plan being empty.
            Zeile(Di, 2, 3, 11, 3)
            Assert.True(Di.GroupBox2.Enabled)
        Finally
            Schliessen(Di, "TcExportLeer")
        End Try
    End Sub

    <Fact>
    Public Sub Export_mit_Widerspruch_zeigt_Form27_und_exportiert_nicht()
        Dim Di = Anlage("TcWiderspruch", Leiter)
        Try
            ' The two rows share their first three arguments and differ only in the last, which
            ' the export must reject as a contradiction.
            Zeile(Di, 2, 5, 11, 5)
            Zeile(Di, 2, 5, 11, 3)
            Dim r = Exportieren(Di)
            ' Only Form27 may appear (no Form33), and its list must contain at least one entry.
            Assert.Single(r)
            Assert.StartsWith("Form27:", r(0))
            Assert.NotEqual("Form27:0", r(0))
            Assert.False(Di.GroupBox2.Enabled)
            Assert.False(Directory.Exists(Pfad_EEP & "Blocks\Track_objects_Track\TcWiderspruch"))
        Finally
            Schliessen(Di, "TcWiderspruch")
        End Try
    End Sub

    <Fact>
    Public Sub Export_mit_Gleisbildstellwerk_fragt_vorher_mit_Form29()
        Dim Di = LeiterMitPlan("TcGBS")
        GbsFreigeben()
        Try
            ' Answering Form29 with "Abbrechen" stops before Form33 opens and sets
            ' KzExportAbbruch.
            Assert.Equal({"Form29"}, Exportieren(Di, "Abbrechen"))
            Assert.True(KzExportAbbruch)
            Assert.False(Directory.Exists(Pfad_EEP & "Blocks\Track_objects_Track\TcGBS"))

            ' With MitGBS True, RadioButton1 is checked. The export then runs on to Form33 and
            ' sets GBS_Gewuenscht.
            Assert.Equal({"Form29", "Form33"}, Exportieren(Di, "Export starten", True))
            Assert.True(GBS_Gewuenscht)
            Dim g = Blockdatei("Track_objects_waterway\TcGBS\TcGBS_GBS.bl9")
            Assert.Equal(961236034, BitConverter.ToInt32(g, 0))
            Assert.Equal(20 + BitConverter.ToInt32(g, 16) * 148, g.Length)
            ' jede Verknüpfung (Anfang: Wert 25/26, Ende: 28/29) trägt die Signatur (Wert 23) des Gleises mit dieser ID (Wert 24)
            Dim Signatur As New Dictionary(Of Integer, Integer)
            ' The upper bound g.Length - 148 is the start of the last complete record.
            For r = 20 To g.Length - 148 Step 148
                Signatur(BitConverter.ToInt32(g, r + 24 * 4)) = BitConverter.ToInt32(g, r + 23 * 4)
            Next
            For r = 20 To g.Length - 148 Step 148
                ' For k = 25 the ID comes from index 26 and the signature from index 25. For k =
                ' 28 they come from 29 and 28.
                For Each k In {25, 28}
                    Dim Id = BitConverter.ToInt32(g, r + (k + 1) * 4)
                    ' IDs with no record in the table are skipped, so only links to existing
                    ' records are checked.
                    If Signatur.ContainsKey(Id) Then Assert.Equal(Signatur(Id), BitConverter.ToInt32(g, r + k * 4))
                Next
            Next

            ' Strassen starts at -1, so the final assertion fails if Form36 never opened.
            Dim Strassen As Integer = -1
            Antworte("Form36", Sub(f)
                                   Dim w = CType(f, Form36)
                                   Strassen = w.ListBox1.Items.Count
                                   ' The first route is selected only when the list has any, so
                                   ' Button1 is pressed on an empty list without an exception.
                                   If Strassen > 0 Then w.ListBox1.SelectedIndex = 0
                                   w.Button1.PerformClick()
                               End Sub)
            Try
                Di.GBSWeichenstraßenToolStripMenuItem.PerformClick()
            Finally
                ' Aus runs in Finally, so it happens even if the menu click throws.
                Aus()
            End Try
            Assert.True(Strassen > 0)
        Finally
            ' Both GBS flags are shared globals. Resetting them here keeps later tests from
            ' starting with GBS enabled or requested.
            GBS_Verfuegbar = False
            GBS_Gewuenscht = False
            Schliessen(Di, "TcGBS")
        End Try
    End Sub

    <Fact>
    Public Sub GBS_Ausschluss_und_Analogie_schalten_im_Menue()
        Dim Di = LeiterMitPlan("TcAusschluss")
        GbsFreigeben()
        Try
            ' Saving and reading back first means the menu state comes from a freshly read layout.
            Melden(Sub() Di.PlanExAnlageSpeichernToolStripMenuItem.PerformClick(), "OK")
            Antworte("DialogForm", Sub(f) Knopf(f, "Open"))
            Di.OpenFileDialog1.FileName = "TcAusschluss.plx"
            Melden(Sub() Di.PlanExAnlageEinlesenToolStripMenuItem.PerformClick(), "OK")
            Assert.True(Di.GBSDienstplanAnalogieToolStripMenuItem.Available)
            Assert.False(GlAnl_GBS_DiPlaAnalogie)

            ' The first click turns exclusion mode on. KzWeiStrAus is read by name through Feld,
            ' and GroupBox5 turns blue as its visible sign.
            Di.GBSWeichenstraßenAusschließenToolStripMenuItem.PerformClick()
            Assert.True(Feld(Of Boolean)(Di, "KzWeiStrAus"))
            Assert.Equal(Drawing.Color.Blue, Di.GroupBox5.BackColor)
            ' In exclusion mode, a click on cell (11, 3) toggles entry 2 of StaZi_GBS_Ausschluss:
            ' on here, then off again on the second click.
            Zelle(Di.PictureBox8, 11, 3)
            Assert.True(StaZi_GBS_Ausschluss(2))
            Assert.Equal(255, CInt(DiPla_StartGleis(DiPla_Index)))
            Zelle(Di.PictureBox8, 11, 3)
            Assert.False(StaZi_GBS_Ausschluss(2))
            Zelle(Di.PictureBox8, 11, 5)
            Assert.True(StaZi_GBS_Ausschluss(3))
            ' Leaving exclusion mode keeps the flags already set, so entry 3 is still True
            ' afterwards.
            Di.GBSWeichenstraßenAusschließenToolStripMenuItem.PerformClick()
            Assert.False(Feld(Of Boolean)(Di, "KzWeiStrAus"))
            Assert.True(StaZi_GBS_Ausschluss(3))

            Di.GBSDienstplanAnalogieToolStripMenuItem.PerformClick()
            Assert.True(GlAnl_GBS_DiPlaAnalogie)
            ' The menu text shows the current state and offers the opposite action.
            Assert.Equal("GBS-DiPlan-Analogie ist ein - AUSSCHALTEN", Di.GBSDienstplanAnalogieToolStripMenuItem.Text)
            Di.GBSDienstplanAnalogieToolStripMenuItem.PerformClick()
            Assert.False(GlAnl_GBS_DiPlaAnalogie)
        Finally
            GBS_Verfuegbar = False
            Schliessen(Di, "TcAusschluss")
        End Try
    End Sub

    <Fact>
    Public Sub Steuerstrecken_und_Konfliktanzeige_nach_dem_Export()
        Dim Di = LeiterMitPlan("TcSteuer")
        Try
            Di.SteuerStreckenAnzeigenToolStripMenuItem.PerformClick()
            Assert.Equal({"Form33"}, Exportieren(Di))

            Dim Text As String = Nothing
            Antworte("Form34", Sub(f)
                                   ' All label texts are joined, so the track count is found
                                   ' wherever it sits on the form.
                                   Text = String.Join(" ", Alle(Of Label)(f).Select(Function(l) l.Text))
                                   Knopf(f, "Schließen")
                               End Sub)
            Try
                Di.SteuerStreckenAnzeigenToolStripMenuItem.PerformClick()
            Finally
                Aus()
            End Try
            Assert.Contains("Steuergleise: " & AnzSteuerGleise, Text)

            ' Assert.Same checks reference identity, so the buttons must show the shared image
            ' objects themselves.
            Assert.Same(ZielKonfliktAnzeigeAktiv, Di.Button15.Image)
            ' The two displays exclude each other. Switching one on puts the other's button back
            ' to its "Aktiv" image, as the clicks on Button3 and then Button15 show.
            Di.Button15.PerformClick()
            Assert.Same(ZielKonfliktAnzeigeAnzLoe, Di.Button15.Image)
            Assert.Same(ZielKnotenAnzeigeAnzLoe, Di.Button3.Image)
            Di.Button3.PerformClick()
            Assert.Same(ZielKonfliktAnzeigeAktiv, Di.Button15.Image)
            Di.Button3.PerformClick()
            Assert.Same(ZielKnotenAnzeigeAnzLoe, Di.Button3.Image)
            Di.Button15.PerformClick()
            Assert.Same(ZielKnotenAnzeigeAktiv, Di.Button3.Image)
        Finally
            Schliessen(Di, "TcSteuer")
        End Try
    End Sub

    <Fact>
    Public Sub Analyse_zeigt_Fahrwege_und_gemeinsam_belegte_Knoten()
        Dim Di = Anlage("TcAnalyse", Leiter)
        Try
            ' Each pass adds a row through the confirmation dialog: RadioButton3 is chosen and the
            ' train name is entered. This gives two rows with the same cells, one for "ICE" and
            ' one for "RE".
            For Each Zug In {"ICE", "RE"}
                Zelle(Di.PictureBox8, 2, 5)
                Zelle(Di.PictureBox8, 11, 3)
                Bestaetigen(Di, Sub(f)
                                    f.RadioButton3.Checked = True
                                    f.TextBox1.Text = Zug
                                    f.Button1.PerformClick()
                                End Sub)
            Next
            ' A third row via Zeile applies to all trains and is reported as "Alle Züge".
            Zeile(Di, 2, 3, 11, 3)
            Assert.Equal({"Form33"}, Exportieren(Di))
            Dim Zeilen As New List(Of String)
            Dim Paare As New List(Of String)
            Antworte("FormDiPlaAnalyse", Sub(f)
                                             Dim a = CType(f, FormDiPlaAnalyse)
                                             For Each it As ListViewItem In a.ListView1.Items
                                                 ' Each row of ListView1 becomes its subitem texts
                                                 ' joined with "|", so prefixes can be compared as
                                                 ' plain strings.
                                                 Zeilen.Add(String.Join("|", it.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(x) x.Text)))
                                             Next
                                             For Each it As ListViewItem In a.ListView2.Items
                                                 ' Each pair from ListView2 is written as
                                                 ' "first-second:third".
                                                 Paare.Add(it.SubItems(0).Text & "-" & it.SubItems(1).Text & ":" & it.SubItems(2).Text)
                                             Next
                                             a.Button1.PerformClick()
                                         End Sub)
            Try
                Klick(Di.PictureBox11)
            Finally
                Aus()
            End Try
            ' There are three rows, one per plan row. Exactly one pair, 001 and 002 (the two train
            ' rows on the same cells), shares nodes.
            Assert.Equal(3, Zeilen.Count)
            Assert.StartsWith("001|B|C|I =  ICE|8|nein|", Zeilen(0))
            Assert.StartsWith("003|A|C|Alle Züge|8|nein||", Zeilen(2))
            Assert.Equal(1, Paare.Count)
            Assert.StartsWith("001-002:", Paare(0))
        Finally
            Schliessen(Di, "TcAnalyse")
        End Try
    End Sub

End Class
