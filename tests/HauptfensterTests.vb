Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>
''' These tests drive the main window, the startup and unlock check, the message form and the menus.
''' Ablauf serves the modal dialogs that open while a called method is still blocking. Files,
''' registry keys, environment variables and globals that a test changes are restored in its Finally
''' block.
''' </summary>
Public Class HauptfensterTests

    Public Sub New()
        Einrichten()
    End Sub

#Region "Bedienung"

    ''' <summary>A step of Ablauf: the form it waits for and what the user does there.</summary>
    Private Class Schritt
        ''' <summary>
        ''' Passt decides whether an open form is the one this step waits for. Name is added to
        ''' Ablauf's result, and Tun performs the user's actions on that form.
        ''' </summary>
        Public Passt As Func(Of Form, Boolean)
        Public Name As String
        Public Tun As Action(Of Form)
    End Class

    ''' <summary>
    ''' TypeOf also matches subclasses of T. The step's name is the type name, which is what tests
    ''' compare against, such as "Form37".
    ''' </summary>
    Private Shared Function S(Of T As Form)(ByVal Tun As Action(Of T)) As Schritt
        Return New Schritt With {.Passt = Function(f) TypeOf f Is T, .Name = GetType(T).Name, .Tun = Sub(f) Tun(CType(f, T))}
    End Function

    ''' <summary>
    ''' There is a single timer field, so tests call Halt before starting another Ablauf. That way
    ''' only one timer serves dialogs at a time.
    ''' </summary>
    Private Uhr As Timer

    ''' <summary>Does the steps in order, each once its form shows; a message (Form28) that no step
    ''' waits for is answered "Nein" or "OK". Returns the names of the forms served and the codes
    ''' of the messages answered, in the order they came. After 30 s the open dialogs are closed.</summary>
    Private Function Ablauf(ByVal ParamArray Schritte() As Schritt) As List(Of String)
        ' Gesehen is returned at once and filled by later ticks. Callers read it only after the
        ' blocking call has returned.
        Dim Gesehen As New List(Of String)
        Dim i As Integer = 0
        Dim Bis As Date = Date.Now.AddSeconds(30)
        ' A Windows Forms timer ticks on the UI thread, including inside a modal dialog's message
        ' loop. That is how dialogs opened by a blocking call get served.
        Uhr = New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 Dim Offen = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso Not f.IsDisposed).ToArray()
                                 ' After the deadline, every tick adds "Zeitueberschreitung" and
                                 ' closes the modal forms. Any comparison of the result then
                                 ' fails.
                                 If Date.Now > Bis Then
                                     Gesehen.Add("Zeitueberschreitung")
                                     For Each f In Offen.Where(Function(d) d.Modal)
                                         f.Close()
                                     Next
                                     Exit Sub
                                 End If
                                 ' Only step i is tried, so steps are served strictly in order. i
                                 ' moves on before Tun runs, so the step is consumed even if its
                                 ' action is still pending.
                                 If i < Schritte.Length Then
                                     For Each f In Offen
                                         If Schritte(i).Passt(f) Then
                                             Dim k = Schritte(i)
                                             i += 1
                                             Gesehen.Add(k.Name)
                                             ' outside the tick, so that a dialog it opens is served too
                                             f.BeginInvoke(New MethodInvoker(Sub() k.Tun(f)))
                                             ' At most one action happens per tick. The next form
                                             ' is looked for 50 ms later.
                                             Exit Sub
                                         End If
                                     Next
                                 End If
                                 ' A Form28 that no step claimed gets the first visible button of
                                 ' Button2, Button5, Button1. The code recorded is the global
                                 ' Fehl_Code at that moment, not text read from the form.
                                 For Each f In Offen.OfType(Of Form28)()
                                     For Each b In {f.Button2, f.Button5, f.Button1}
                                         If b.Visible Then Gesehen.Add(Fehl_Code) : b.PerformClick() : Exit Sub
                                     Next
                                 Next
                             End Sub
        Uhr.Start()
        Return Gesehen
    End Function

    Private Sub Halt()
        ' Halt stops and disposes the timer and clears the field, so a second call does nothing.
        If Uhr IsNot Nothing Then Uhr.Stop() : Uhr.Dispose() : Uhr = Nothing
    End Sub

    ''' <summary>A click on a control that has no PerformClick (label, picture).</summary>
    Private Shared Sub Klicken(ByVal c As Control)
        ' OnClick is protected on Control, so it is called through reflection. It raises Click as
        ' a user click would.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Waits up to 5 s for n lines in the file.</summary>
    Private Shared Function Zeilen(ByVal Datei As String, ByVal n As Integer) As String()
        ' 100 tries of 50 ms give the 5 s wait.
        For t = 1 To 100
            If File.Exists(Datei) AndAlso File.ReadAllLines(Datei).Length >= n Then Exit For
            Threading.Thread.Sleep(50)
        Next
        ' Whatever exists is returned, possibly fewer than n lines, or an empty array if the file
        ' never appeared. The assertion then shows the actual content.
        Return If(File.Exists(Datei), File.ReadAllLines(Datei), New String() {})
    End Function

#End Region

#Region "Start und Freischaltung"

    <Fact>
    Public Sub Start_ohne_Freischaltungsdatei_fragt_nach_dem_Antrag_und_beendet()
        Dim Fsc As String = Pfad_PlanEx & "Plx261.fsc"
        ' Renaming the unlock file makes it look missing; Finally moves it back.
        File.Move(Fsc, Fsc & ".weg")
        Try
            Dim KzFehler As Boolean
            Antworten(Of Form37)("Abbrechen")
            P90_RegistryEintraege(KzFehler, Hauptform)
            Assert.True(KzFehler)
            ' Cancelling the request dialog leaves CIDArt at "A" and reports failure through
            ' KzFehler.
            Assert.Equal("A"c, CIDArt)
        Finally
            Ende()
            File.Move(Fsc & ".weg", Fsc)
        End Try
    End Sub

    <Fact>
    Public Sub Start_ohne_EEP_meldet_die_nicht_unterstuetzte_Version()
        Dim Schluessel As String = "Software\Software Untergrund\EEXP"
        Dim k = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(Schluessel)
        ' Both values are saved before the whole key tree is deleted, so Finally can rebuild the
        ' key.
        Dim ResBase = k.GetValue("ResBase"), Version = k.GetValue("VERSION")
        k.Close()
        Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(Schluessel)
        Try
            Dim KzFehler As Boolean
            Dim Codes = Antworten(Of Form28)("OK")
            P90_RegistryEintraege(KzFehler, Hauptform)
            Assert.True(KzFehler)
            ' Exactly one message is expected, with this code.
            Assert.Equal({"A-C01-P9000"}, Codes.ToArray())
        Finally
            Ende()
            k = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(Schluessel)
            k.SetValue("ResBase", ResBase)
            ' VERSION is written back as a DWord. ResBase gets the kind SetValue infers from the
            ' type of the saved value.
            k.SetValue("VERSION", Version, Microsoft.Win32.RegistryValueKind.DWord)
            k.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Start_ohne_Freischaltungsdatei_beantragt_per_EMail_und_schliesst_das_Hauptfenster()
        Dim Fsc As String = Pfad_PlanEx & "Plx261.fsc"
        Dim Antrag As String = "", Lizenz As String = ""
        ' Sichern saves the state that Zuruecksetzen restores at the end.
        Dim Vorher = Sichern()
        ' The main form is created before the file is moved. Its Load runs at Show and performs
        ' the startup check.
        Dim f As New Form3_Main
        File.Move(Fsc, Fsc & ".weg")
        Try
            Dim Gesehen = Ablauf(S(Of Form37)(Sub(d) d.Button1.PerformClick()),
                                 S(Of Form38)(Sub(d)
                                                  d.TextBox2.Text = "Max" : d.TextBox3.Text = "Muster" : d.TextBox4.Text = "max@example.org"
                                                  d.Button2.PerformClick()
                                                  ' The request and license texts are read after
                                                  ' Button2 and before Button3, while the form still
                                                  ' holds them.
                                                  Antrag = d.TextBox5.Text : Lizenz = d.TextBox1.Text
                                                  d.Button3.PerformClick()
                                              End Sub))
            Try
                f.Show()
            Catch ex As ObjectDisposedException
                ' Mono still shows the form after its Load closed it (see My.MyApplication.OnRun).
            End Try
            ' Load closes the form when the unlock file is missing, so it must be disposed
            ' afterwards.
            Assert.True(f.IsDisposed)
            Assert.Equal({"Form37", "Form38"}, Gesehen)
            Assert.Equal("M"c, CIDArt)
            Assert.Equal("00000000000", Lizenz)                  ' letzte Zeile von FS_Setup_PLX261.txt
            ' Lizenz # Gerät # Kennung # Vorname # Name # Adresse # Rechnerkennung #, in Hex
            Dim Teile = Antrag.Split("#"c)
            Assert.Equal(8, Teile.Length)
            Assert.Equal("", Teile(7))
            ' At two hex digits per character, the fields have fixed lengths. A three-letter first
            ' name, for example, gives six digits.
            Assert.Equal({12, 2, 12, 6, 12, 30}, Teile.Take(6).Select(Function(t) t.Length).ToArray())
            Assert.Equal("44", Teile(1))                           ' "D" Desktop, nicht verschlüsselt
            Assert.Matches("^([0-9A-F]{2})+$", Teile(6))
            ' The full request text is also placed on the clipboard.
            Assert.Equal(Antrag, Clipboard.GetText())
        Finally
            Halt()
            File.Move(Fsc & ".weg", Fsc)
            For Each Start In Application.OpenForms.OfType(Of Form11)().ToArray()
                Start.Close()                                      ' das Programm wäre beendet
            Next
            Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub Antrag_per_Post_wird_mit_allen_Angaben_gedruckt()
        Dim Fsc As String = Pfad_PlanEx & "Plx261.fsc"
        Dim Antrag As String = "", Gedruckt As String = ""
        Dim Ablage = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")   ' cups-pdf, stubs/setup.sh
        ' Frueher lists the PDFs present before the test, so only files printed by this test are
        ' examined.
        Dim Frueher = If(Directory.Exists(Ablage), Directory.GetFiles(Ablage), New String() {})
        File.Move(Fsc, Fsc & ".weg")
        Try
            ' Schlüsselteile wie in Form3_Main_Load vor P90
            CIDSL1 = "057007646119" : CIDSL2 = "191010086736"
            Dim Gesehen = Ablauf(S(Of Form37)(Sub(d) d.Button2.PerformClick()),
                                 S(Of Form39)(Sub(d)
                                                  d.TextBox2.Text = "Erika" : d.RadioButton2.Checked = True
                                                  d.Button1.PerformClick()
                                                  Antrag = d.TextBox5.Text
                                                  d.Button3.PerformClick()
                                              End Sub),
                                 New Schritt With {.Name = "Drucken", .Passt = Function(d) d.Modal AndAlso d.Text = "Print",
                                                   .Tun = Sub(d) d.AcceptButton.PerformClick()})
            Dim KzFehler As Boolean
            ' Here P90 is called directly rather than through the main form's Load.
            P90_RegistryEintraege(KzFehler, Hauptform)
            Assert.True(KzFehler)
            Assert.Equal("P"c, CIDArt)
            Assert.Equal({"Form37", "Form39", "Drucken"}, Gesehen)
            Assert.Equal("4E", Antrag.Split("#"c)(1))              ' "N" Notebook
            Assert.Equal(10, Antrag.Split("#"c)(3).Length)
            ' Der Ausdruck hält den ganzen Antragstext; was über den Seitenrand liefe, ließe pdftotext weg.
            For Warten = 1 To 60
                Threading.Thread.Sleep(500)
                Dim Neu = If(Directory.Exists(Ablage), Directory.GetFiles(Ablage).Except(Frueher).ToArray(), New String() {})
                If Neu.Length = 0 Then Continue For
                Dim p = Process.Start(New ProcessStartInfo("pdftotext", """" & Neu(0) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Gedruckt = p.StandardOutput.ReadToEnd() : p.WaitForExit()
                If Gedruckt.Contains("Antragstext") Then File.Delete(Neu(0)) : Exit For
            Next
            ' Spaces and line feeds are removed, because the printed request may be broken across
            ' lines.
            Assert.Contains(Antrag, Gedruckt.Replace(" ", "").Replace(vbLf, ""))
        Finally
            Halt()
            File.Move(Fsc & ".weg", Fsc)
        End Try
    End Sub

    <Fact>
    Public Sub Start_mit_fremder_Freischaltungsdatei_zeigt_das_Hauptfenster_mit_der_Meldung()
        Dim Fehler As New List(Of Exception)
        ' Exceptions thrown on the UI thread are collected instead of shown, so the test can
        ' assert there were none.
        Dim Melden As Threading.ThreadExceptionEventHandler = Sub(s, e) Fehler.Add(e.Exception)
        Dim Vorher = Sichern()
        Dim f As New Form3_Main
        ' Both globals are cleared first, so the assertions prove that this start set them.
        Vor_Winkel = 0 : GlSym_Grund = Nothing
        AddHandler Application.ThreadException, Melden
        ' These steps close the editor or plan window if a click opens one. The empty Gesehen at
        ' the end proves that none opened.
        Dim Gesehen = Ablauf(S(Of Form1_EditMain)(Sub(d) d.Close()), S(Of Form8_DienstPlan)(Sub(d) d.Close()))
        Try
            f.Show()
            Assert.Empty(Fehler)
            Assert.True(f.Visible)
            Assert.False(Application.OpenForms.OfType(Of Form11).Any())   ' Startfenster geschlossen
            Assert.True(Vor_Winkel > 0)                                    ' P44
            Assert.NotNull(GlSym_Grund(0))                                 ' P01
            Assert.NotNull(f.PictureBox1.Image)
            Assert.True(f.Label13.Visible)
            Assert.EndsWith("altet", f.Label13.Text)
            ' Ohne Freischaltung öffnen Bilder und Texte nichts.
            Klicken(f.PictureBox1) : Klicken(f.Label2) : Klicken(f.PictureBox4)
            ' DoEvents processes the messages queued by the clicks before Gesehen is checked.
            Application.DoEvents()
            Assert.Empty(Gesehen)
            f.BeendenToolStripMenuItem.PerformClick()
            Assert.True(f.IsDisposed)
        Finally
            Halt()
            RemoveHandler Application.ThreadException, Melden
            ' If the Beenden menu item did not close the form, it is closed here so later tests
            ' don't see it.
            If Not f.IsDisposed Then f.Close()
            Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub Neue_Freischaltung_loescht_die_Datei_erst_nach_Ja()
        Dim Fsc As String = Pfad_PlanEx & "Plx261.fsc"
        Try
            ' The first run answers "Nein", which must keep the file.
            Dim Codes = Antworten(Of Form28)("Nein")
            Hauptform.NeueFreischaltungToolStripMenuItem.PerformClick()
            Assert.True(File.Exists(Fsc))
            ' Codes is replaced, so only the code from the confirmed second run is compared.
            Codes = Antworten(Of Form28)("Ja")
            Hauptform.NeueFreischaltungToolStripMenuItem.PerformClick()
            Assert.Equal({"F-F03-ME005"}, Codes.ToArray())
            Assert.False(File.Exists(Fsc))
        Finally
            Ende()
            ' The unlock file is recreated, so later tests find it.
            File.WriteAllText(Fsc, "TEST" & vbCrLf)
        End Try
    End Sub

#End Region

#Region "Meldungen"

    <Fact>
    Public Sub Meldung_gibt_die_gewaehlte_Option_an_den_Aufrufer()
        ' P98 resets all message fields first, so nothing left over from earlier tests affects the
        ' options.
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "F"c
        Fehl_Code = "F-F08-P4001"
        Fehl_KzOpt1 = True : Fehl_TextOpt1 = "Ja"
        Fehl_KzOpt2 = True : Fehl_TextOpt2 = "Nein"
        Dim Codes = Antworten(Of Form28)("Nein")
        P99_FehlerBehandlung()
        Ende()
        Assert.Equal({"F-F08-P4001"}, Codes.ToArray())
        Assert.False(Fehl_RetOpt1)
        ' Choosing "Nein", the text of the second option, sets only Fehl_RetOpt2.
        Assert.True(Fehl_RetOpt2)
    End Sub

    <Fact>
    Public Sub Meldung_zeigt_den_Text_des_Codes_mit_den_Einsetzungen()
        Dim Text As String = "", Art As String = "", Knoepfe As String = ""
        P98_FehlerBehandlungGrundstellen()
        Fehl_Art = "A"c
        Fehl_Code = "A-C01-P5303"
        ' The inserts fill the placeholders of the code's text in order, as the expected sentence
        ' below shows.
        Fehl_Inserts(0) = "Gleis" : Fehl_Inserts(1) = "7" : Fehl_Inserts(2) = "Zahl erwartet"
        Fehl_Detail = True
        Ablauf(S(Of Form28)(Sub(d)
                                Text = d.Label3.Text : Art = d.Label1.Text
                                Knoepfe = String.Join(",", Alle(Of Button)(d).Where(Function(b) b.Visible).Select(Function(b) b.Text))
                                d.Button5.PerformClick()
                            End Sub))
        Try
            P99_FehlerBehandlung()
        Finally
            Halt()
            ' Fehl_Inserts is shared, so the inserts are cleared so later messages don't pick them
            ' up.
            Fehl_Inserts(1) = Nothing : Fehl_Inserts(2) = Nothing
        End Try
        Assert.Equal("Abbruch", Art)
        Assert.Equal("Fehler beim Lesen der Anlagendatei im Parameter ""Gleis"" (7): Zahl erwartet. Das Laden der Anlage wird abgebrochen.", Text)
        ' With Fehl_Detail set, a "Details kopieren" button is visible next to OK.
        Assert.Equal("Details kopieren,OK", Knoepfe)
    End Sub

#End Region

#Region "Menüs des Hauptfensters"

    <Fact>
    Public Sub Dateimenue_oeffnet_Editor_Dienstplan_und_Automatik_und_wechselt_zwischen_ihnen()
        ' leerer Editor, wie nach dem Start
        P57_GleisTabellenGrundstellen()
        ' Clearing the name, the change flag and the extents gives an empty editor, as after the
        ' start.
        GlAnl_Name = Nothing : KzVeraendert = False
        Glx_Low = 0 : Glx_High = 0 : Gly_Low = 0 : Gly_High = 0
        Try
            ' Editor -> "zum Dienstplan" -> "zum Editor" -> Beenden
            Dim Gesehen = Ablauf(S(Of Form1_EditMain)(Sub(d) d.Button13.PerformClick()),
                                 S(Of Form8_DienstPlan)(Sub(d) d.Button1.PerformClick()),
                                 S(Of Form1_EditMain)(Sub(d) d.BeendenToolStripMenuItem.PerformClick()))
            ' The click returns only after the editor, the plan window and the editor again have
            ' all been closed by the steps.
            Hauptform.GleisplanEditorToolStripMenuItem.PerformClick()
            Halt()
            Assert.Equal({"Form1_EditMain", "Form8_DienstPlan", "Form1_EditMain"}, Gesehen)
            Assert.Equal(0, KzWunschForm)

            Gesehen = Ablauf(S(Of Form8_DienstPlan)(Sub(d) d.BeendenToolStripMenuItem.PerformClick()))
            Hauptform.DienstplanEditorToolStripMenuItem.PerformClick()
            Halt()
            Assert.Equal({"Form8_DienstPlan"}, Gesehen)

            Gesehen = Ablauf(S(Of Form12_Automatic)(Sub(d) d.BeendenToolStripMenuItem.PerformClick()))
            ' The automatic window is closed by its step before the click returns. KzAutoForm
            ' stays True afterwards.
            Hauptform.AutomatikAktivierenToolStripMenuItem.PerformClick()
            Assert.Equal({"Form12_Automatic"}, Gesehen)
            Assert.True(KzAutoForm)
        Finally
            Halt()
        End Try
    End Sub

    <Fact>
    Public Sub Handbuecher_oeffnen_sich_im_registrierten_Leser()
        Dim Log As String = Path.GetTempFileName()
        ' The temp file is deleted, so Zeilen waits for the readers to create it anew.
        File.Delete(Log)
        Environment.SetEnvironmentVariable("PDFREADER_LOG", Log)
        Hauptform.ÜberbkToolStripMenuItem.PerformClick()
        Hauptform.HandbuchToolStripMenuItem.PerformClick()
        Hauptform.TechnicalManualToolStripMenuItem.PerformClick()
        Hauptform.DemoAnlagenToolStripMenuItem.PerformClick()
        ' Jede Zeile: Datum Zeit Pfad; die Reihenfolge der gestarteten Leser ist offen.
        Dim Pfade = Zeilen(Log, 4).Select(Function(z) z.Split({" "c}, 3)(2)).OrderBy(Function(p) p).ToArray()
        Assert.Equal({"PlanEx20.pdf", "PlanExDemoAnl20.pdf", "PlanExKuAnGes20.pdf", "PlanExTeMa20.pdf"}, Pfade.Select(Function(p) Path.GetFileName(p)).ToArray())
        Assert.All(Pfade, Sub(p) Assert.True(File.Exists(p), p))
    End Sub

    <Fact>
    Public Sub Ohne_registrierten_Leser_meldet_das_Handbuch_den_fehlenden_Leser()
        Dim Leser As String = Pfad_PDF
        ' Pfad_PDF is pointed at a reader that does not exist and is restored in Finally.
        Pfad_PDF = Pfad_PlanEx & "KeinLeser.sh"
        Try
            Dim Codes = Antworten(Of Form28)("OK")
            Hauptform.HandbuchToolStripMenuItem.PerformClick()
            Assert.Equal({"E-C01-P9200"}, Codes.ToArray())
        Finally
            Ende()
            Pfad_PDF = Leser
        End Try
    End Sub

    <Fact>
    Public Sub Weblinks_geben_die_eingestellten_Adressen_an_den_Oeffner()
        Dim Alt = {Pfad_DarkTr, Pfad_Shop, Pfad_FM}
        Dim Ordner = Path.Combine(Path.GetTempPath(), "plx261_links")
        Dim Log = Path.Combine(Ordner, "links.log")
        Dim Browser = Path.Combine(Ordner, "browser.sh")
        Directory.CreateDirectory(Ordner)
        File.Delete(Log)
        ' The script appends its first argument as one line to the log.
        File.WriteAllText(Browser, "#!/bin/sh" & vbLf & "echo ""$1"" >> " & Log & vbLf)
        Process.Start("chmod", "+x " & Browser).WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", Browser)
        ' The "&" in the first address checks that it reaches the opener as a single argument,
        ' unsplit.
        Pfad_DarkTr = "http://localhost/dt?a=1&b=2" : Pfad_Shop = "http://localhost/shop" : Pfad_FM = "http://localhost/fm"
        Try
            Hauptform.DarkTrainToolStripMenuItem.PerformClick()
            Hauptform.EEPShopToolStripMenuItem.PerformClick()
            Hauptform.LorvivansHomePageToolStripMenuItem.PerformClick()
            ' The results are sorted, because the three openers may finish in any order.
            Assert.Equal({"http://localhost/dt?a=1&b=2", "http://localhost/fm", "http://localhost/shop"}, Zeilen(Log, 3).OrderBy(Function(z) z).ToArray())
        Finally
            Environment.SetEnvironmentVariable("BROWSER", Nothing)
            Pfad_DarkTr = Alt(0) : Pfad_Shop = Alt(1) : Pfad_FM = Alt(2)
        End Try
    End Sub

    <Fact>
    Public Sub Info_zeigt_die_Programmversion()
        ' DiffBreite and DiffHöhe are saved here and written back in Finally, so whatever the info
        ' window does to them cannot leak into later tests.
        Dim Diff = {DiffBreite, DiffHöhe}
        Dim Version As String = "", Bild As Drawing.Image = Nothing
        Ablauf(S(Of Form22)(Sub(d)
                                ' The label and image are read before Button1 closes the form.
                                Version = d.Label13.Text : Bild = d.PictureBox1.Image
                                d.Button1.PerformClick()
                            End Sub))
        Try
            Hauptform.InfoToolStripMenuItem.PerformClick()
        Finally
            Halt()
            DiffBreite = Diff(0) : DiffHöhe = Diff(1)
        End Try
        Assert.Equal(Pgm_Version, Version)
        Assert.NotNull(Bild)
    End Sub

#End Region

End Class
