Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Grunddaten der Anlage ändern (aus Form8_DienstPlan, Menü "Grunddaten der Anlage ändern", und
''' aus Form12_Automatic, Button4). Bearbeitet dieselben Grunddaten, die P22/P23 beim Anlegen einer
''' neuen Anlage (Form2_EditNeu) setzen: Gleisstil, Gleishöhe, Oberleitung, Gleisabstand, Winkel,
''' Radius sowie die maximalen Längen/Breiten mit ihren Warnwerten. Der Name bleibt, weil er den
''' Dateinamen der Anlage bestimmt. KzGruDaAend zeigt dem Aufrufer an, ob etwas geändert wurde.
''' </summary>
Partial Public Class Form4
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    ''' <summary>
    ''' The size block pairs each maximum with a warning flag and a warning value: TextBox5,
    ''' CheckBox2 and TextBox6 for length; TextBox7, CheckBox3 and TextBox8 for width.
    ''' </summary>
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ''' <summary>
    ''' The constructor only builds the controls; the values are filled from the GlAnl_ fields in
    ''' Load each time the form is shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(420, 22)
        Me.Label1.Text = "Anlage:"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(420, 108)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Gleise"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 20)
        Me.Label2.Text = "Gleisstil"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(168, 21)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(240, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 20)
        Me.Label3.Text = "Gleishöhe (m)"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(168, 49)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(80, 20)
        Me.TextBox1.TabIndex = 1
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(168, 78)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.Text = "Oberleitung"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TextBox3)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.TextBox4)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 150)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(420, 108)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Planungsausrichtung"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 20)
        Me.Label4.Text = "Gleisabstand (m)"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(168, 21)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(80, 20)
        Me.TextBox2.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 20)
        Me.Label5.Text = "Abzweigwinkel (Grad)"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(168, 49)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(80, 20)
        Me.TextBox3.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 20)
        Me.Label6.Text = "Radius (m)"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(168, 77)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(80, 20)
        Me.TextBox4.TabIndex = 2
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.TextBox6)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.TextBox7)
        Me.GroupBox3.Controls.Add(Me.CheckBox3)
        Me.GroupBox3.Controls.Add(Me.TextBox8)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 264)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(420, 84)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Anlagengröße (m): Maximum / Warnung ab"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(150, 20)
        Me.Label7.Text = "Länge"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(168, 21)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(80, 20)
        Me.TextBox5.TabIndex = 0
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(262, 23)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = ""
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(284, 21)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(80, 20)
        Me.TextBox6.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(150, 20)
        Me.Label8.Text = "Breite"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(168, 49)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(80, 20)
        Me.TextBox7.TabIndex = 3
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(262, 51)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 4
        Me.CheckBox3.Text = ""
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(284, 49)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(80, 20)
        Me.TextBox8.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(246, 360)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(342, 360)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Abbrechen"
        '
        'Form4
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(444, 400)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form4"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Grunddaten der Anlage ändern"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private Sub Form4_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim x As Short

        ' Gilt für diesen Aufruf: erst eine Übernahme mit Änderung setzt das Kennzeichen.
        KzGruDaAend = False

        Label1.Text = "Anlage: " & GlAnl_Name

        ComboBox1.Items.Clear()
        ' The loop runs from 0 to GleisStileAnz inclusive, so GleisStileAnz is the last index, not
        ' a count.
        If GleisStile IsNot Nothing Then
            For x = 0 To GleisStileAnz
                ComboBox1.Items.Add(GleisStile(x))
            Next
        End If
        ' Ein Stil der Anlage, der in EEP nicht (mehr) vorhanden ist, bleibt angezeigt.
        If GlAnl_Stil <> Nothing And ComboBox1.FindStringExact(GlAnl_Stil) < 0 Then ComboBox1.Items.Add(GlAnl_Stil)
        ' If the stored style is empty it is not added, and normally no item matches.
        ' SelectedIndex is then −1, and OK refuses the input until a style is picked.
        ComboBox1.SelectedIndex = ComboBox1.FindStringExact(GlAnl_Stil)

        ' Formate wie P22_Form2Grundstellen (Höhe in Hundertstel gespeichert), mit so vielen
        ' Nachkommastellen, dass ein unveränderter Wert nicht als Änderung gilt.
        TextBox1.Text = (GlAnl_GlHoehe / 100).ToString("#0.00")
        CheckBox1.Checked = GlAnl_Oberleitung
        ' A spacing of 4.5 shows as "4.50". The pattern shows up to four decimals, so a stored 4.5
        ' reads back as exactly 4.5.
        TextBox2.Text = GlAnl_Abstand.ToString("##0.00##")
        TextBox3.Text = GlAnl_Winkel.ToString("#0.0###")
        TextBox4.Text = GlAnl_Radius.ToString("###0.##")
        TextBox5.Text = GlAnl_LaengeMax.ToString("###0.000###")
        CheckBox2.Checked = GlAnl_LaengeWarnKz
        TextBox6.Text = GlAnl_LaengeWarnung.ToString("###0.000###")
        TextBox7.Text = GlAnl_BreiteMax.ToString("##0.000###")
        CheckBox3.Checked = GlAnl_BreiteWarnKz
        TextBox8.Text = GlAnl_BreiteWarnung.ToString("##0.000###")

    End Sub

    '================================================================================================
    '   OK: Eingaben prüfen und übernehmen
    '================================================================================================
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim FehlerInEingabe As Boolean = False
        Dim Hoehe As Short
        Dim Abstand, Winkel, Radius As Single
        Dim LgMax, LgWarn, BrMax, BrWarn As Decimal
        ' StilId starts as the current ID. It stays that way if the selected text matches no entry
        ' in GleisStile, for example a style kept only because it belongs to the plant.
        Dim StilId As String = GlAnl_StilId
        Dim FehlerGrund As Byte
        Dim FehlerWert As Single
        Dim x As Short

        ' Grenzen wie in den Programmeinstellungen (Form5)
        Call P93_GrenzwertPruefung(TextBox1.Text, -100.0, +100.0, FehlerInEingabe)     'Gleishöhe
        Call P93_GrenzwertPruefung(TextBox2.Text, 3.0, 15.0, FehlerInEingabe)          'Gleisabstand
        Call P93_GrenzwertPruefung(TextBox3.Text, 3.0, 19.201, FehlerInEingabe)        'Winkel
        Call P93_GrenzwertPruefung(TextBox4.Text, 50.0, 1000, FehlerInEingabe)         'Radius
        Call P93_GrenzwertPruefung(TextBox5.Text, 0.0, 9999, FehlerInEingabe)          'max. Länge
        Call P93_GrenzwertPruefung(TextBox6.Text, 0.0, 9999, FehlerInEingabe)          'Warnung Länge
        Call P93_GrenzwertPruefung(TextBox7.Text, 0.0, 9999, FehlerInEingabe)          'max. Breite
        Call P93_GrenzwertPruefung(TextBox8.Text, 0.0, 9999, FehlerInEingabe)          'Warnung Breite
        ' A missing style selection is rejected together with out-of-range values.
        If FehlerInEingabe = True Or ComboBox1.SelectedIndex < 0 Then
            ' Fehl_Art, Fehl_Code and Fehl_Detail are set between P98_FehlerBehandlungGrundstellen
            ' and P99_FehlerBehandlung, in that order.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F04-BT100"
            Fehl_Detail = True
            P99_FehlerBehandlung()
            ' Der Dialog bleibt mit den Eingaben offen.
            Exit Sub
        End If

        ' Multiplying as Decimal keeps 1.25 * 100 at exactly 125 before conversion to Short. The
        ' ±100 m limit gives at most ±10000 hundredths, which fits in a Short.
        Hoehe = Convert.ToInt16(Convert.ToDecimal(TextBox1.Text) * 100)
        Abstand = Convert.ToSingle(TextBox2.Text)
        Winkel = Convert.ToSingle(TextBox3.Text)
        Radius = Convert.ToSingle(TextBox4.Text)
        LgMax = Convert.ToDecimal(TextBox5.Text)
        LgWarn = Convert.ToDecimal(TextBox6.Text)
        BrMax = Convert.ToDecimal(TextBox7.Text)
        BrWarn = Convert.ToDecimal(TextBox8.Text)

        ' The ID is looked up by the displayed text, and the first matching entry wins.
        For x = 0 To GleisStileAnz
            If ComboBox1.Text = GleisStile(x) Then
                StilId = GleisStileId(x)
                Exit For
            End If
        Next

        ' Neue Planungsausrichtung: muss berechenbare Gleisstücke ergeben (Meldung E-C01-P9500 aus P95).
        ' Bei Erfolg setzt P95 die Objektlänge GlAnl_LaengeObj für die neue Ausrichtung.
        If Abstand <> GlAnl_Abstand Or Winkel <> GlAnl_Winkel Or Radius <> GlAnl_Radius Then
            ' If P95 reports KzSymbolFehler, the handler returns before anything is written. The
            ' dialog stays open, and KzGruDaAend stays False unless it was already set.
            P95_GleisParameterBerechnen(Winkel, Abstand, Radius, 1, FehlerGrund, FehlerWert)
            If KzSymbolFehler = True Then Exit Sub
            KzGruDaAend = True
        End If

        ' Each value is compared in its stored type: height as hundredths (Short), sizes as
        ' Decimal, flags as Boolean. Any single difference marks a change.
        If ComboBox1.Text <> GlAnl_Stil Or Hoehe <> GlAnl_GlHoehe Or CheckBox1.Checked <> GlAnl_Oberleitung Or _
           LgMax <> GlAnl_LaengeMax Or CheckBox2.Checked <> GlAnl_LaengeWarnKz Or LgWarn <> GlAnl_LaengeWarnung Or _
           BrMax <> GlAnl_BreiteMax Or CheckBox3.Checked <> GlAnl_BreiteWarnKz Or BrWarn <> GlAnl_BreiteWarnung Then
            KzGruDaAend = True
        End If

        ' All fields are written together, and only when something differs. An unchanged OK
        ' therefore leaves the GlAnl_ values, KzGruDaAend and KzVeraendert as they were.
        If KzGruDaAend = True Then
            GlAnl_Stil = ComboBox1.Text
            GlAnl_StilId = StilId
            GlAnl_GlHoehe = Hoehe
            GlAnl_Oberleitung = CheckBox1.Checked
            GlAnl_Abstand = Abstand
            GlAnl_Winkel = Winkel
            GlAnl_Radius = Radius
            GlAnl_LaengeMax = LgMax
            GlAnl_LaengeWarnKz = CheckBox2.Checked
            GlAnl_LaengeWarnung = LgWarn
            GlAnl_BreiteMax = BrMax
            GlAnl_BreiteWarnKz = CheckBox3.Checked
            GlAnl_BreiteWarnung = BrWarn
            KzVeraendert = True
        End If

        ' The dialog closes whether or not anything changed; the caller tells the two cases apart
        ' through KzGruDaAend.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel writes nothing, so KzGruDaAend keeps the False set in Load.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

End Class
