Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Neue Anlage anlegen (aus P26_MenueNeu). Load füllt ComboBox1 mit den Gleisstilen und
''' stellt mit P22_Form2Grundstellen die Vorgaben ein. "Übernehmen" prüft die Eingaben, rechnet
''' die Planungsausrichtung (Winkel, Abstand, Radius) mit P95_GleisParameterBerechnen nach, legt
''' sie in Gleis_Winkel / Gleis_Abstand / Gleis_Radius ab und übernimmt alles mit
''' P23_GrundstellungÜbernehmen.
''' RadioButton1-3 wählen, welcher Wert der Planungsausrichtung aus den beiden anderen berechnet
''' wird; TextBox13-15 zeigen Objektlänge, Abstand und Winkel mit vier Nachkommastellen.
''' </summary>
Partial Public Class Form2_EditNeu
    Inherits System.Windows.Forms.Form

    'Werte der Planungsausrichtung, von P23_GrundstellungÜbernehmen gelesen
    Public Shared Gleis_Winkel As Single
    ''' <summary>
    ''' These shared fields outlive the dialog instance. They are written only at the very end of a
    ''' successful P02_PlanungsausrichtungBerechnen, so after a failed attempt they keep their
    ''' earlier values.
    ''' </summary>
    Public Shared Gleis_Abstand As Single
    Public Shared Gleis_Radius As Single
    'GBS-Dienstplan-Analogie der neuen Anlage (GlAnl_GBS_DiPlaAnalogie)
    Public Shared KzDiAnalogie As Boolean

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(460, 128)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Anlage"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Name der Anlage:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(160, 23)
        Me.TextBox1.MaxLength = 60
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(285, 20)
        Me.TextBox1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Gleisstil:"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(160, 49)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(285, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Gleishöhe (m):"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(160, 76)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(80, 20)
        Me.TextBox3.TabIndex = 2
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(160, 102)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Oberleitung / Stromschiene"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.TextBox5)
        Me.GroupBox2.Controls.Add(Me.TextBox10)
        Me.GroupBox2.Controls.Add(Me.TextBox11)
        Me.GroupBox2.Controls.Add(Me.TextBox12)
        Me.GroupBox2.Controls.Add(Me.TextBox13)
        Me.GroupBox2.Controls.Add(Me.TextBox14)
        Me.GroupBox2.Controls.Add(Me.TextBox15)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 146)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(460, 216)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Planungsausrichtung"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "Objektlänge und Abstand vorgeben, Winkel berechnen"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(12, 42)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Objektlänge und Winkel vorgeben, Abstand berechnen"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(12, 64)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Abstand und Winkel vorgeben, Objektlänge berechnen"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(160, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Eingabe"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(260, 92)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "berechnet"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 113)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Objektlänge (m):"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 139)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Gleisabstand (m):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 165)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Abzweigwinkel (Grad):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 191)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Bogenradius (m):"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(160, 110)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(80, 20)
        Me.TextBox5.TabIndex = 3
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(160, 136)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(80, 20)
        Me.TextBox10.TabIndex = 4
        Me.TextBox10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(160, 162)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(80, 20)
        Me.TextBox11.TabIndex = 5
        Me.TextBox11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(160, 188)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(80, 20)
        Me.TextBox12.TabIndex = 6
        Me.TextBox12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox13
        '
        Me.TextBox13.BackColor = System.Drawing.Color.White
        Me.TextBox13.ForeColor = System.Drawing.Color.Red
        Me.TextBox13.Location = New System.Drawing.Point(260, 110)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.ReadOnly = True
        Me.TextBox13.Size = New System.Drawing.Size(90, 20)
        Me.TextBox13.TabStop = False
        Me.TextBox13.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox14
        '
        Me.TextBox14.BackColor = System.Drawing.Color.White
        Me.TextBox14.ForeColor = System.Drawing.Color.Red
        Me.TextBox14.Location = New System.Drawing.Point(260, 136)
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.ReadOnly = True
        Me.TextBox14.Size = New System.Drawing.Size(90, 20)
        Me.TextBox14.TabStop = False
        Me.TextBox14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox15
        '
        Me.TextBox15.BackColor = System.Drawing.Color.White
        Me.TextBox15.ForeColor = System.Drawing.Color.Red
        Me.TextBox15.Location = New System.Drawing.Point(260, 162)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.ReadOnly = True
        Me.TextBox15.Size = New System.Drawing.Size(90, 20)
        Me.TextBox15.TabStop = False
        Me.TextBox15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.TextBox4)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.TextBox2)
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.TextBox6)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.TextBox7)
        Me.GroupBox3.Controls.Add(Me.CheckBox3)
        Me.GroupBox3.Controls.Add(Me.TextBox8)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 368)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(460, 104)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Bahnsteig und Grenzwerte"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Bahnsteiglänge:"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(160, 20)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(80, 20)
        Me.TextBox4.TabIndex = 0
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Maximale Länge:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(160, 46)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(80, 20)
        Me.TextBox2.TabIndex = 1
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(260, 48)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Warnung ab:"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(365, 46)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(80, 20)
        Me.TextBox6.TabIndex = 3
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 75)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Maximale Breite:"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(160, 72)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(80, 20)
        Me.TextBox7.TabIndex = 4
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(260, 74)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 5
        Me.CheckBox3.Text = "Warnung ab:"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(365, 72)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(80, 20)
        Me.TextBox8.TabIndex = 6
        Me.TextBox8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox4.Controls.Add(Me.RadioButton4)
        Me.GroupBox4.Controls.Add(Me.RadioButton5)
        Me.GroupBox4.Controls.Add(Me.RadioButton6)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 478)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(460, 92)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Bauausprägung"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(12, 20)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabIndex = 0
        Me.RadioButton4.Text = "Planung mit Steuerstrecken und Kontakten"
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(12, 43)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 1
        Me.RadioButton5.Text = "Fertigstellung mit Steuerstrecken, ohne Kontakte"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(12, 66)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabIndex = 2
        Me.RadioButton6.Text = "Nur Gleisbau"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(286, 580)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Übernehmen"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(382, 580)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Abbrechen"
        '
        'Form2_EditNeu
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(484, 620)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2_EditNeu"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Neue Anlage"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private Sub Form2_EditNeu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Short

        'Gleisstile zur Auswahl
        ComboBox1.BeginUpdate()
        ComboBox1.Items.Clear()
        ' GleisStile is read from index 0 through GleisStileAnz inclusive, so GleisStileAnz is the
        ' highest index, not a count. BeginUpdate and EndUpdate suppress repainting while the
        ' items are added.
        For i = 0 To GleisStileAnz
            ComboBox1.Items.Add(GleisStile(i))
        Next
        ComboBox1.EndUpdate()

        'Vorgaben in die Felder
        P22_Form2Grundstellen(Me)

        ' This runs after P22_Form2Grundstellen, so the read-only state of TextBox5, TextBox10 and
        ' TextBox11 follows whichever radio button is checked once the defaults are in place.
        P01_EingabeFelderEinstellen()
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        P01_EingabeFelderEinstellen()
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        P01_EingabeFelderEinstellen()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button being checked and the one being cleared, so P01
    ''' runs twice per switch; this is harmless because it only reads the current states. It also
    ''' fires while InitializeComponent checks RadioButton3, and that works because all text boxes
    ''' are created at the top of that method.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        P01_EingabeFelderEinstellen()
    End Sub

    ''' <summary>Übernehmen: prüfen, Planungsausrichtung berechnen, Grundstellung übernehmen.</summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' P02 sets KzFehler to True on a failed input check or on a geometry error reported by
        ' P95.
        Dim KzFehler As Boolean = False

        P02_PlanungsausrichtungBerechnen(KzFehler)
        If KzFehler Then
            ' Das Fenster bleibt mit den Eingaben offen.
            Exit Sub
        End If

        KzDiAnalogie = GBS_DiePlaAnalogie

        ' This call must follow P02, which has just written Gleis_Winkel, Gleis_Abstand and
        ' Gleis_Radius and rewritten the text boxes of this form that P23 receives as Me.
        P23_GrundstellungÜbernehmen(Me)

        ' Button1 has no DialogResult of its own, and closing a modal form whose DialogResult is
        ' None reports Cancel, so OK is set explicitly.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The designer also gives Button2 DialogResult Cancel, so the result is Cancel either way.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Der Wert, der berechnet wird, ist nicht eingebbar: RadioButton1 der Winkel, RadioButton2
    ''' der Abstand, RadioButton3 die Objektlänge.
    ''' </summary>
    Private Sub P01_EingabeFelderEinstellen()
        ' Exactly one of the three radio buttons is checked, so exactly one field is read-only.
        ' For example, with RadioButton2 TextBox10 is locked while TextBox5 and TextBox11 stay
        ' editable. The radius field TextBox12 is never locked.
        TextBox11.ReadOnly = RadioButton1.Checked
        TextBox10.ReadOnly = RadioButton2.Checked
        TextBox5.ReadOnly = RadioButton3.Checked
    End Sub

    ''' <summary>
    ''' Prüft die Zahlenfelder (P93), berechnet den gewählten Wert der Planungsausrichtung und
    ''' prüft mit P95, ob Winkel, Abstand und Radius eine Gleisfläche ergeben. P95 meldet einen
    ''' Fehler selbst (KzMeldung 1) und setzt bei Erfolg GlAnl_LaengeObj.
    ''' </summary>
    Private Sub P02_PlanungsausrichtungBerechnen(ByRef KzFehler As Boolean)
        Dim Laenge As Single
        Dim Winkel As Single
        Dim Abstand As Single
        Dim Radius As Single
        Dim FehlerGrund As Byte
        Dim FehlerWert As Single

        KzFehler = False
        ' All ten checks run before the flag is tested, so a single error report covers the whole
        ' form. The height may be negative, and the object length has a minimum of 0.001, which
        ' keeps Laenge positive for the division below.
        P93_GrenzwertPruefung(TextBox3.Text, -100.0, 100.0, KzFehler)         'Gleishöhe
        P93_GrenzwertPruefung(TextBox5.Text, 0.001, 100.0, KzFehler)          'Objektlänge
        P93_GrenzwertPruefung(TextBox10.Text, 3.0, 15.0, KzFehler)            'Abstand
        P93_GrenzwertPruefung(TextBox11.Text, 3.0, 19.201, KzFehler)          'Winkel
        P93_GrenzwertPruefung(TextBox12.Text, 50.0, 1000, KzFehler)           'Radius
        P93_GrenzwertPruefung(TextBox4.Text, 0.0, 9999.999, KzFehler)         'Bahnsteiglänge
        P93_GrenzwertPruefung(TextBox2.Text, 0.0, 9999.999, KzFehler)         'max. Länge
        P93_GrenzwertPruefung(TextBox6.Text, 0.0, 9999.999, KzFehler)         'Warnung Länge
        P93_GrenzwertPruefung(TextBox7.Text, 0.0, 999.999, KzFehler)          'max. Breite
        P93_GrenzwertPruefung(TextBox8.Text, 0.0, 999.999, KzFehler)          'Warnung Breite
        ' On a failed check, error E-F02-BT101 is reported through P98 and P99, and the method
        ' returns with KzFehler True so Button1_Click keeps the dialog open.
        If KzFehler Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F02-BT101"
            Fehl_Detail = True
            P99_FehlerBehandlung()
            Exit Sub
        End If

        ' The texts are parsed with the current culture. Laenge is used only by the two formulas
        ' below: P95 receives angle, distance and radius, and the length shown afterwards comes
        ' from GlAnl_LaengeObj.
        Laenge = Convert.ToSingle(TextBox5.Text)
        Abstand = Convert.ToSingle(TextBox10.Text)
        Winkel = Convert.ToSingle(TextBox11.Text)
        Radius = Convert.ToSingle(TextBox12.Text)

        ' Die Objektlänge ist die gerade Gesamtlänge: Abstand / tan(Winkel)
        If RadioButton1.Checked Then
            ' Example: a distance of 4.5 and a length of 30 give atan(0.15), about 8.5308 degrees.
            ' A computed angle or distance goes on to P95 without passing the P93 ranges above.
            Winkel = CSng(Math.Atan(Abstand / Laenge) * 180 / Math.PI)
        ElseIf RadioButton2.Checked Then
            ' Example: a length of 30 and an angle of 10 degrees give 30 times tan(10°), about
            ' 5.2898. With RadioButton3 neither formula runs, and the entered angle and distance
            ' go to P95 unchanged.
            Abstand = CSng(Laenge * Math.Tan(Winkel * Math.PI / 180))
        End If

        ' KzMeldung 1 makes P95 report a failure itself. The outcome is read from the shared
        ' KzSymbolFehler, not from FehlerGrund or FehlerWert.
        P95_GleisParameterBerechnen(Winkel, Abstand, Radius, 1, FehlerGrund, FehlerWert)
        If KzSymbolFehler Then
            KzFehler = True
            Exit Sub
        End If

        ' GlAnl_LaengeObj is divided by 100 to show metres, using the current culture's separator;
        ' 525 gives 05.250 here and 05.2500 in TextBox13. The editable fields are rounded to
        ' three, two and one decimals, so an angle of 8.5308 shows as 8.5 in TextBox11, and a
        ' second click re-reads that rounded text.
        TextBox5.Text = (GlAnl_LaengeObj / 100).ToString("00.000")
        TextBox10.Text = Abstand.ToString("##0.00")
        TextBox11.Text = Winkel.ToString("#0.0")
        TextBox13.Text = (GlAnl_LaengeObj / 100).ToString("#00.0000")
        TextBox14.Text = Abstand.ToString("##0.0000")
        TextBox15.Text = Winkel.ToString("#0.0000")

        ' The stored values are the unrounded Singles, not the rounded texts written above.
        Gleis_Winkel = Winkel
        Gleis_Abstand = Abstand
        Gleis_Radius = Radius
    End Sub

End Class
