Option Strict Off
Option Explicit On

'==================================================================================================
'   FormAendDiePlaZeile - eine bestehende Dienstplanzeile ändern
'
'   Aufruf aus Form8_DienstPlan P94_DienstplanZeileAendern über PlanEx_Main.FormAendDiePlaZeile.
'   Der Aufrufer setzt DiPla_Index vorher auf die ausgewählte Zeile und stellt ihn danach wieder her.
'
'   Start- und Zielgleise werden angezeigt. Da ihre Fahrwege (DiPla_Weg_*) im Gleisbild geplant
'   sind, kann hier nur ein Zielgleis samt seinem Fahrweg aus der Zeile genommen werden
'   (nicht bei einer Zeile mit Folgeziel). Alle übrigen Werte der Zeile - Züge (Filter) und
'   Filterart, Richtungsumkehr, Verzögerungen, Priorität, Signalstellungen und km/h, Sounds und
'   Streckengeschwindigkeit - werden mit "Übernehmen" in die DiPla_*-Tabellen geschrieben.
'==================================================================================================
Partial Public Class FormAendDiePlaZeile
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    Private Zeile As Byte                               'bearbeitete Dienstplanzeile (= DiPla_Index beim Aufruf)
    Private SigFktStart As New List(Of Byte)            'Signalfunktionen Startgleis je ComboBox-Eintrag
    Private SigFktFolge As New List(Of Byte)            'Signalfunktionen Folgeziel je ComboBox-Eintrag

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Dienstplanzeile ändern"
        '
        'GroupBox1  -  Fahrstraße (Start / Ziele)
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 230)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Fahrstraße"
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Startgleis:"
        '
        Me.TextBox1.Location = New System.Drawing.Point(100, 23)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(40, 20)
        Me.TextBox1.TabStop = False
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Zielgleise:"
        '
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(100, 52)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(155, 124)
        Me.CheckedListBox1.TabIndex = 0
        '
        Me.Label4.Location = New System.Drawing.Point(10, 182)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(250, 42)
        Me.Label4.Text = "Nicht angehakte Zielgleise werden mit ihrem Fahrweg aus der Zeile genommen."
        '
        'GroupBox2  -  Züge
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Location = New System.Drawing.Point(292, 44)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(400, 130)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Züge"
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(10, 22)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Text = "S = Standard-Filter"
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(140, 22)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Text = "R = Routen-Filter"
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(270, 22)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Text = "I = Zug-Filter"
        '
        Me.Label5.Location = New System.Drawing.Point(10, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(380, 18)
        Me.Label5.Text = "Züge bzw. Routen durch Komma getrennt (leer = Alle Züge):"
        '
        Me.TextBox2.Location = New System.Drawing.Point(10, 68)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox2.Size = New System.Drawing.Size(380, 52)
        Me.TextBox2.TabIndex = 1
        '
        'GroupBox3  -  Fahrt
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox3.Controls.Add(Me.CheckBox1)
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown2)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown3)
        Me.GroupBox3.Location = New System.Drawing.Point(292, 180)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 94)
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Fahrt"
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(10, 22)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "Richtungsumkehr"
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(10, 46)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Text = "Priorität"
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(160, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Verzögerung:"
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(310, 14)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(80, 20)
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(160, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Wende-Verzögerung:"
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(310, 38)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(80, 20)
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(160, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Strecke km/h (0 = keine):"
        '
        Me.NumericUpDown3.Location = New System.Drawing.Point(310, 62)
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(80, 20)
        '
        'GroupBox4  -  Signal am Startgleis
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.ComboBox1)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.ComboBox2)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.NumericUpDown4)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 280)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(335, 130)
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Signal am Startgleis"
        '
        Me.Label9.Location = New System.Drawing.Point(10, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(315, 18)
        Me.Label9.Text = ""
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 46)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "Stellung Fahrt:"
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(130, 43)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(195, 21)
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 74)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Stellung Halt:"
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(130, 71)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(195, 21)
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 102)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "km/h:"
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(130, 99)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(80, 20)
        '
        'GroupBox5  -  Signal am Folgeziel
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label14)
        Me.GroupBox5.Controls.Add(Me.ComboBox3)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.ComboBox4)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.NumericUpDown5)
        Me.GroupBox5.Location = New System.Drawing.Point(357, 280)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(335, 130)
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Signal am Zwischenziel (Zeile mit Folgeziel)"
        '
        Me.Label13.Location = New System.Drawing.Point(10, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(315, 18)
        Me.Label13.Text = ""
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 46)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Stellung Fahrt:"
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Location = New System.Drawing.Point(130, 43)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(195, 21)
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(10, 74)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Stellung Halt:"
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.Location = New System.Drawing.Point(130, 71)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(195, 21)
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(10, 102)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "km/h:"
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(130, 99)
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(80, 20)
        '
        'GroupBox6  -  Sound
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox6.Controls.Add(Me.CheckBox3)
        Me.GroupBox6.Controls.Add(Me.TextBox3)
        Me.GroupBox6.Controls.Add(Me.CheckBox4)
        Me.GroupBox6.Controls.Add(Me.TextBox4)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 416)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(680, 80)
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Sound"
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(10, 22)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Text = "Sound bei Halt:"
        '
        Me.TextBox3.Location = New System.Drawing.Point(150, 20)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(520, 20)
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(10, 50)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Text = "Sound bei Fahrt:"
        '
        Me.TextBox4.Location = New System.Drawing.Point(150, 48)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(520, 20)
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(482, 506)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Übernehmen"
        '
        'Button2
        '
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.Location = New System.Drawing.Point(592, 506)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 28)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Abbrechen"
        '
        'FormAendDiePlaZeile
        '
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(704, 546)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAendDiePlaZeile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dienstplanzeile ändern"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Copies the row number once. Every other method indexes the tables with Zeile rather than
    ''' DiPla_Index, so the same row is read and written even if the global changes while the dialog
    ''' is open.
    ''' </summary>
    Private Sub FormAendDiePlaZeile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Zeile = DiPla_Index
        P01_ZeileAnzeigen()
    End Sub

    ''' <summary>
    ''' Only this path writes to the tables and returns DialogResult.OK. Abbrechen and the Escape
    ''' key, which uses CancelButton, close the dialog without writing anything.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' At least one target track must stay in the row.
        If CheckedListBox1.CheckedItems.Count = 0 Then
            ' The list is empty when the row's first target slot already holds 255. In that case
            ' Übernehmen can only beep and the dialog can only be cancelled.
            Beep()
            Exit Sub
        End If
        ' The tables are written before the dialog closes, so the caller sees the new values as
        ' soon as ShowDialog returns OK.
        P02_ZeileUebernehmen()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing a modal form without setting DialogResult makes ShowDialog return Cancel. The tables
    ''' stay untouched.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    '----------------------------------------------------------------------------------------------
    '   Werte der Zeile in die Steuerelemente übernehmen
    '----------------------------------------------------------------------------------------------
    Private Sub P01_ZeileAnzeigen()

        Dim k As Byte
        Dim Start As Byte
        Dim ZielText As String
        Dim FilterText As String = ""
        Dim cBuchst As Char

        ' The row's start track is used three times: for the letter in TextBox1, for the signal
        ' label and for the signal function lists.
        Start = DiPla_StartGleis(Zeile)
        ' The display is one-based with three digits. For example, Zeile = 4 gives
        ' "Dienstplanzeile 005 ändern".
        Label1.Text = "Dienstplanzeile " & (Zeile + 1).ToString("000") & " ändern"

        P94_BuchstabenKennungErmitteln(Start, cBuchst)
        TextBox1.Text = cBuchst

        ' Target list; 255 ends it. With a follow-up target, slot 0 is the intermediate target and
        ' slot 1 the follow-up target, and both are needed, so the list is locked.
        CheckedListBox1.Items.Clear()
        ' A row holds at most eight target slots, 0 to 7. Every entry is added already checked, so
        ' a target leaves the row only if the user clears its check.
        For k = 0 To 7
            If DiPla_ZielGleise(Zeile, k) = 255 Then Exit For
            P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(Zeile, k), cBuchst)
            ZielText = cBuchst
            If DiPla_ZielGleisPlus(Zeile) Then
                ' Only rows with a follow-up target get these suffixes. An ordinary row shows just
                ' the track letters.
                If k = 0 Then ZielText = ZielText & "  (Zwischenziel)" Else ZielText = ZielText & "  (Folgeziel)"
            End If
            CheckedListBox1.Items.Add(ZielText, True)
        Next k
        ' A single target cannot be unchecked, because at least one must remain. Disabling the
        ' list also guarantees that P02 removes nothing from a row with a follow-up target.
        If DiPla_ZielGleisPlus(Zeile) Or CheckedListBox1.Items.Count < 2 Then
            CheckedListBox1.Enabled = False
        End If

        ' Filter kind: S (standard), R (route) or I (train).
        If DiPla_StandFilter(Zeile) Then
            RadioButton1.Checked = True
        ElseIf DiPla_RoutenFilter(Zeile) Then
            RadioButton2.Checked = True
        Else
            RadioButton3.Checked = True
        End If

        ' A filter entry of eight blanks or Nothing ends the list; an empty list means all trains.
        For k = 0 To DiPla_DimFilter
            ' In Visual Basic, comparing a string with Nothing is also true for an empty string.
            ' An empty entry therefore ends the list as well.
            If DiPla_Filter(Zeile, k) = "        " Or DiPla_Filter(Zeile, k) = Nothing Then Exit For
            If FilterText <> "" Then FilterText = FilterText & ", "
            ' Stored entries may be padded with blanks, so RTrim drops the padding. For example,
            ' "ICE1    " and "RE5     " followed by eight blanks display as "ICE1, RE5".
            FilterText = FilterText & RTrim(DiPla_Filter(Zeile, k))
        Next k
        TextBox2.Text = FilterText

        CheckBox1.Checked = DiPla_RichtUmkehr(Zeile)
        CheckBox2.Checked = DiPla_Prioritaet(Zeile)
        ' Each NumericUpDown accepts only 0 up to its Maximum (9999 here, 999 for the speeds). A
        ' stored value must lie in that range when the form loads.
        NumericUpDown1.Value = DiPla_Verzoegerung(Zeile)
        NumericUpDown2.Value = DiPla_WendeVerz(Zeile)
        NumericUpDown3.Value = DiPla_StreGesch(Zeile)

        ' Signal at the start track: the states can be chosen only for a signal with functions.
        If StaZi_Signal(Start) = Nothing Then
            Label9.Text = "kein Signal"
        Else
            Label9.Text = "Signal: " & StaZi_Signal(Start)
        End If
        ' The stored states are passed in so that P03 can preselect them. SigFktStart afterwards
        ' maps each combo index back to a function number.
        P03_SignalFunktionenFuellen(Start, ComboBox1, ComboBox2, SigFktStart, DiPla_SigStFahrt(Zeile), DiPla_SigStHalt(Zeile))
        NumericUpDown4.Value = DiPla_Sigkmh(Zeile)

        ' Signal at the intermediate target (slot 0), used only by rows with a follow-up target.
        If DiPla_ZielGleisPlus(Zeile) Then
            ' k is reused here as a track number: the intermediate target in slot 0.
            k = DiPla_ZielGleise(Zeile, 0)
            If StaZi_Signal(k) = Nothing Then
                Label13.Text = "kein Signal"
            Else
                Label13.Text = "Signal: " & StaZi_Signal(k)
            End If
            P03_SignalFunktionenFuellen(k, ComboBox3, ComboBox4, SigFktFolge, DiPla_SigStFoZiFahrt(Zeile), DiPla_SigStFoZiHalt(Zeile))
            NumericUpDown5.Value = DiPla_SigFokmh(Zeile)
        Else
            ' The group stays disabled for ordinary rows, and P02 then writes no follow-up signal
            ' values either.
            GroupBox5.Enabled = False
        End If

        CheckBox3.Checked = DiPla_KzSoundH(Zeile)
        TextBox3.Text = DiPla_SoundNameH(Zeile)
        CheckBox4.Checked = DiPla_KzSoundF(Zeile)
        TextBox4.Text = DiPla_SoundNameF(Zeile)

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Geänderte Werte in die DiPla_*-Tabellen schreiben
    '----------------------------------------------------------------------------------------------
    Private Sub P02_ZeileUebernehmen()

        ' k is a Short so that the countdown below can start at Items.Count - 1 and then index the
        ' filter table.
        Dim k As Short
        Dim n As Short
        Dim FilterTeile() As String
        Dim Eintrag As String

        ' Unchecked target tracks are taken out from the highest slot down, so the slots still to
        ' be handled keep their numbers.
        For k = CheckedListBox1.Items.Count - 1 To 0 Step -1
            ' Each call shifts all later slots down by one. Going from the top down means the
            ' slots still to be checked have not moved yet.
            If Not CheckedListBox1.GetItemChecked(k) Then P04_ZielEntfernen(CByte(k))
        Next k

        DiPla_StandFilter(Zeile) = RadioButton1.Checked
        DiPla_RoutenFilter(Zeile) = RadioButton2.Checked

        ' The filter table grows like on loading, so that at least one blank entry follows the
        ' last filter.
        FilterTeile = TextBox2.Text.Split(","c)
        n = 0
        For Each Eintrag In FilterTeile
            If Trim(Eintrag) <> "" Then n = n + 1
        Next
        ' The loop repeats until DiPla_DimFilter - 2 is at least the number of filters.
        Do While n > DiPla_DimFilter - 2
            P79_DimDiAnpassenFilter()
        Loop
        n = 0
        For Each Eintrag In FilterTeile
            If Trim(Eintrag) <> "" Then
                ' Entries are stored trimmed and not padded to eight characters. P01 reads both
                ' forms the same way through RTrim.
                DiPla_Filter(Zeile, n) = Trim(Eintrag)
                n = n + 1
            End If
        Next
        ' Every slot from n up to DiPla_DimFilter gets eight blanks, which P01 reads as the end of
        ' the list. An empty text box therefore blanks the whole row, which means all trains.
        For k = n To DiPla_DimFilter
            DiPla_Filter(Zeile, k) = "        "
        Next k

        DiPla_RichtUmkehr(Zeile) = CheckBox1.Checked
        DiPla_Prioritaet(Zeile) = CheckBox2.Checked
        ' The values come from the controls' ranges (0 to 9999 or 0 to 999), so CShort cannot
        ' overflow.
        DiPla_Verzoegerung(Zeile) = CShort(NumericUpDown1.Value)
        DiPla_WendeVerz(Zeile) = CShort(NumericUpDown2.Value)
        DiPla_StreGesch(Zeile) = CShort(NumericUpDown3.Value)

        ' A disabled box (signal without functions) or a box with no selection leaves the stored
        ' state unchanged. This keeps the fixed values, or a stored number that has no name.
        If ComboBox1.Enabled And ComboBox1.SelectedIndex >= 0 Then DiPla_SigStFahrt(Zeile) = SigFktStart(ComboBox1.SelectedIndex)
        If ComboBox2.Enabled And ComboBox2.SelectedIndex >= 0 Then DiPla_SigStHalt(Zeile) = SigFktStart(ComboBox2.SelectedIndex)
        DiPla_Sigkmh(Zeile) = CShort(NumericUpDown4.Value)

        ' The follow-up signal values are written only for rows with a follow-up target, just as
        ' GroupBox5 is only enabled for them.
        If DiPla_ZielGleisPlus(Zeile) Then
            If ComboBox3.Enabled And ComboBox3.SelectedIndex >= 0 Then DiPla_SigStFoZiFahrt(Zeile) = SigFktFolge(ComboBox3.SelectedIndex)
            If ComboBox4.Enabled And ComboBox4.SelectedIndex >= 0 Then DiPla_SigStFoZiHalt(Zeile) = SigFktFolge(ComboBox4.SelectedIndex)
            DiPla_SigFokmh(Zeile) = CShort(NumericUpDown5.Value)
        End If

        DiPla_KzSoundH(Zeile) = CheckBox3.Checked
        ' Clearing the check also discards the file name. Reopening the row then shows an empty
        ' text box.
        If CheckBox3.Checked Then DiPla_SoundNameH(Zeile) = TextBox3.Text Else DiPla_SoundNameH(Zeile) = Nothing
        DiPla_KzSoundF(Zeile) = CheckBox4.Checked
        If CheckBox4.Checked Then DiPla_SoundNameF(Zeile) = TextBox4.Text Else DiPla_SoundNameF(Zeile) = Nothing

        ' The flag is set only after every table has been written, and only by Übernehmen.
        KzVeraendert = True

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Signalfunktionen (StaZi_SigFunName, Slots 0-10) eines Gleises in die Auswahllisten füllen
    '----------------------------------------------------------------------------------------------
    Private Sub P03_SignalFunktionenFuellen(ByVal Gleis As Byte, ByVal BoxFahrt As ComboBox, ByVal BoxHalt As ComboBox, _
                                            ByVal Liste As List(Of Byte), ByVal StFahrt As Byte, ByVal StHalt As Byte)

        Dim f As Byte

        ' Liste is one of the form's own lists, passed as a reference. Clearing it and adding to
        ' it here changes SigFktStart or SigFktFolge directly.
        BoxFahrt.Items.Clear()
        BoxHalt.Items.Clear()
        Liste.Clear()

        ' Signals without functions keep the fixed states (Fahrt = 1, Halt = 2) that
        ' Form8 P53 sets before the export.
        If Not StaZi_SigKzFunc(Gleis) Then
            ' The boxes stay empty and disabled. The Enabled checks in P02 then skip them, so the
            ' stored states are kept.
            BoxFahrt.Enabled = False
            BoxHalt.Enabled = False
            Exit Sub
        End If

        ' Function slots 0 to 10 are scanned, and unnamed slots are skipped. Combo index and
        ' function number can therefore differ. For example, names in slots 0, 3 and 7 give Liste
        ' = [0, 3, 7].
        For f = 0 To 10
            If StaZi_SigFunName(Gleis, f) <> Nothing Then
                BoxFahrt.Items.Add(f.ToString & " - " & StaZi_SigFunName(Gleis, f))
                BoxHalt.Items.Add(f.ToString & " - " & StaZi_SigFunName(Gleis, f))
                Liste.Add(f)
            End If
        Next f

        ' IndexOf maps the stored function number to its combo position. With Liste = [0, 3, 7]
        ' and StFahrt = 3 the index is 1. A number that is not in the list gives -1, which leaves
        ' the box without a selection.
        BoxFahrt.SelectedIndex = Liste.IndexOf(StFahrt)
        BoxHalt.SelectedIndex = Liste.IndexOf(StHalt)

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Zielgleis k samt Fahrweg und Konfliktpositionen aus der Zeile nehmen; die folgenden Ziele
    '   rücken nach, der letzte Platz (7) wird geleert.
    '----------------------------------------------------------------------------------------------
    Private Sub P04_ZielEntfernen(ByVal k As Byte)

        Dim t As Byte

        ' With targets [A, B, C, D, 255, …] and k = 2, slots 2 to 6 take over slots 3 to 7, and
        ' slot 7 becomes 255. The result is [A, B, D, 255, …].
        For t = k To 6
            DiPla_ZielGleise(Zeile, t) = DiPla_ZielGleise(Zeile, t + 1)
        Next t
        DiPla_ZielGleise(Zeile, 7) = 255

        ' Every route table is shifted with the same k, so the route data stays aligned with the
        ' shifted target list. The value written into the freed slot 7 differs by table: 255,
        ' False or the character X.
        P05_ZielInFeldEntfernen(DiPla_Weg_X, k, CByte(255))
        P05_ZielInFeldEntfernen(DiPla_Weg_Y, k, CByte(255))
        P05_ZielInFeldEntfernen(DiPla_Weg_N, k, False)
        P05_ZielInFeldEntfernen(DiPla_Weg_M, k, False)
        P05_ZielInFeldEntfernen(DiPla_Weg_S, k, False)
        P05_ZielInFeldEntfernen(DiPla_Weg_V, k, "X"c)
        P05_ZielInFeldEntfernen(DiPla_Weg_W, k, "X"c)
        P05_ZielInFeldEntfernen(DiPla_Weg_R, k, "X"c)

        ' Conflict positions per target (empty = default value).
        P05_ZielInFeldEntfernen(DiPla_KonfliktKnoten, k, Nothing)
        ' The conflict tables get Nothing, and SetValue turns it into the element type's default
        ' for value types.
        P05_ZielInFeldEntfernen(DiPla_KonfliktKnoWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktKnoWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeichen, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiStat, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiRich, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiVerz, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiSymb, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiAusr, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeichWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiStatWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiRichWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiVerzWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiSymbWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiAusrWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeichWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiStatWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiRichWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiVerzWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiSymbWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktWeiAusrWeg2, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktPassZie, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktPassZieWeg1, k, Nothing)
        P05_ZielInFeldEntfernen(DiPla_KonfliktPassZieWeg2, k, Nothing)

    End Sub

    ''' <summary>
    ''' Shifts the entries (Zeile, k + 1 .. 7, *) of a table (row, target 0-7, position) down by
    ''' one target and fills target 7 with Leer. Nothing as Leer gives the element type's default.
    ''' </summary>
    Private Sub P05_ZielInFeldEntfernen(ByVal Feld As Array, ByVal k As Byte, ByVal Leer As Object)

        Dim t As Integer
        Dim s As Integer

        ' A table that was never dimensioned is skipped and does not fail.
        If Feld Is Nothing Then Exit Sub

        ' Feld is typed as Array so that tables of different element types can share this code.
        ' Each must have rank 3 with a target dimension that reaches index 7.
        For t = k To 6
            ' The number of positions per target comes from the table itself through
            ' GetUpperBound(2), so tables of different widths are handled alike.
            For s = 0 To Feld.GetUpperBound(2)
                Feld.SetValue(Feld.GetValue(Zeile, t + 1, s), Zeile, t, s)
            Next s
        Next t
        ' Target 7 is then filled across all positions, so a shift leaves no stale copy of the
        ' last target's data.
        For s = 0 To Feld.GetUpperBound(2)
            Feld.SetValue(Leer, Zeile, 7, s)
        Next s

    End Sub

End Class
