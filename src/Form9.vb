Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Details einer Dienstplanzeile (aus Form8_DienstPlan: DiDetailForm, Button4 "Zeile bestätigen").
''' Bearbeitet die Zeile DiPla_Index: Zug-Filter (Standard / Route / individuell), Richtungswechsel,
''' Verzögerungen, Priorität, Signalstellungen am Start- und Folgeziel-Gleis, Sounds und
''' Geschwindigkeiten. OK übernimmt die Werte und setzt DiPla_StartZiel_OK, Abbrechen lässt die
''' Zeile unverändert und setzt DiPla_StartZiel_OK zurück.
''' Form8 hält eine einzige Instanz und zeigt sie immer wieder an, daher werden die Werte bei jedem
''' Sichtbarwerden neu geladen.
''' </summary>
Partial Public Class Form9
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Designer controls, grouped as laid out in InitializeComponent: GroupBox1 holds the filter
    ''' kind and the filter text, GroupBox2 the travel options, GroupBox3 and GroupBox4 the start
    ''' and follow-up signal choices, and GroupBox5 the sounds. Button1 saves the row and Button2
    ''' cancels.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ' Funktionsnummern (Index in StaZi_SigFunName) zu den Einträgen von ComboBox1-4
    Private SigNrHalt As New List(Of Byte)
    ''' <summary>
    ''' Each list runs parallel to its combo box. P02_SignalLaden clears and refills both together,
    ''' so list position k holds the function number shown as combo item k. Button1_Click turns a
    ''' SelectedIndex back into the stored number through this list.
    ''' </summary>
    Private SigNrFahrt As New List(Of Byte)
    Private SigNrFoZiHalt As New List(Of Byte)
    Private SigNrFoZiFahrt As New List(Of Byte)

    ''' <summary>
    ''' Only builds the controls. The row values are loaded in Form9_VisibleChanged on every
    ''' showing, not here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the component
        ' container throws.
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
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.ComboBox5 = New System.Windows.Forms.ComboBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.ComboBox6 = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(640, 22)
        Me.Label1.Text = "Dienstplanzeile"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(310, 250)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Züge (Filter)"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 22)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "S = Standard-Filter (mit Platzhalter *)"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(12, 44)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "R = Routen"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(12, 66)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "I = Individuelle Filter (Zugnamen)"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(286, 30)
        Me.Label2.Text = "Ein Eintrag je Zeile. Ohne Eintrag gilt die Zeile für alle Züge."
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.Location = New System.Drawing.Point(12, 122)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(286, 116)
        Me.TextBox1.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown2)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown5)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 292)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(310, 170)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Fahrt"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(12, 22)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "Richtungswechsel (Umkehr) im Ziel"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(12, 46)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = "Priorität (vorrangig bedienen)"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 20)
        Me.Label3.Text = "Verzögerung (s)"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(218, 74)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown1.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 20)
        Me.Label4.Text = "Wendeverzögerung (s)"
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(218, 102)
        Me.NumericUpDown2.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown2.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 132)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(200, 30)
        Me.Label5.Text = "Streckengeschwindigkeit km/h (0 = keine Vorgabe)"
        '
        'NumericUpDown5
        '
        Me.NumericUpDown5.Location = New System.Drawing.Point(218, 134)
        Me.NumericUpDown5.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown5.TabIndex = 4
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.ComboBox1)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.ComboBox2)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown3)
        Me.GroupBox3.Location = New System.Drawing.Point(334, 36)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(318, 140)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Signal am Startgleis"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(294, 20)
        Me.Label6.Text = "Signal:"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(110, 20)
        Me.Label7.Text = "Stellung bei Halt"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(126, 45)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 76)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 20)
        Me.Label8.Text = "Stellung bei Fahrt"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(126, 73)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox2.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(12, 104)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(200, 30)
        Me.Label9.Text = "Geschwindigkeit ab Signal km/h (0 = keine Vorgabe)"
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.Location = New System.Drawing.Point(226, 106)
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown3.TabIndex = 2
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.ComboBox3)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.ComboBox4)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.NumericUpDown4)
        Me.GroupBox4.Location = New System.Drawing.Point(334, 182)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(318, 140)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Signal am Folgeziel (Ziel +)"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(294, 20)
        Me.Label10.Text = "Signal:"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(12, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(110, 20)
        Me.Label11.Text = "Stellung bei Halt"
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Location = New System.Drawing.Point(126, 45)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox3.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 76)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(110, 20)
        Me.Label12.Text = "Stellung bei Fahrt"
        '
        'ComboBox4
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.Location = New System.Drawing.Point(126, 73)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(180, 21)
        Me.ComboBox4.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(12, 104)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(200, 30)
        Me.Label13.Text = "Geschwindigkeit ab Signal km/h (0 = keine Vorgabe)"
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(226, 106)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(80, 20)
        Me.NumericUpDown4.TabIndex = 2
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox5.Controls.Add(Me.CheckBox3)
        Me.GroupBox5.Controls.Add(Me.ComboBox5)
        Me.GroupBox5.Controls.Add(Me.CheckBox4)
        Me.GroupBox5.Controls.Add(Me.ComboBox6)
        Me.GroupBox5.Location = New System.Drawing.Point(334, 328)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(318, 134)
        Me.GroupBox5.TabIndex = 4
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Sounds am Startgleis"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(12, 22)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.TabIndex = 0
        Me.CheckBox3.Text = "Sound bei Halt"
        '
        'ComboBox5
        '
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.Location = New System.Drawing.Point(30, 44)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(276, 21)
        Me.ComboBox5.TabIndex = 1
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(12, 74)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.TabIndex = 2
        Me.CheckBox4.Text = "Sound bei Fahrt"
        '
        'ComboBox6
        '
        Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox6.Location = New System.Drawing.Point(30, 96)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(276, 21)
        Me.ComboBox6.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(466, 474)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(562, 474)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Abbrechen"
        '
        'Form9
        '
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(664, 514)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form9"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dienstplanzeile - Details"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ' Form8 zeigt immer dieselbe Instanz (DiDetailForm): Load kommt nur beim ersten Mal, daher hier.
    Private Sub Form9_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' VisibleChanged also fires when the form is hidden or closed, so the row is reloaded only
        ' when the form becomes visible.
        If Me.Visible Then
            ' Nur OK bestätigt die Zeile; jedes andere Schließen lässt sie unbestätigt.
            DiPla_StartZiel_OK = False
            ' Reloading on every showing throws away edits from an earlier showing that ended with
            ' Abbrechen, so the fields always reflect the stored row.
            P01_ZeileLaden()
        End If

    End Sub

    '================================================================================================
    '   Werte der Zeile DiPla_Index in die Felder laden
    '================================================================================================
    Private Sub P01_ZeileLaden()

        ' The row index is held as a Byte, so DiPla_Index must lie between 0 and 255 and must
        ' point at the row Form8 wants edited.
        Dim r As Byte = DiPla_Index
        Dim i As Short
        Dim Buchst As Char
        Dim Buchst2 As Char
        Dim ZielText As String = ""
        Dim Gleis As Byte

        ' Kopfzeile: Zeilennummer, Start und Ziele wie in der Detailanzeige von Form8
        P94_BuchstabenKennungErmitteln(DiPla_StartGleis(r), Buchst)
        ' At most eight target tracks are read, and the value 255 ends the list early.
        For i = 0 To 7
            If DiPla_ZielGleise(r, i) = 255 Then Exit For
            Gleis = DiPla_ZielGleise(r, i)
            P94_BuchstabenKennungErmitteln(Gleis, Buchst2)
            If i = 0 Then
                ZielText = Buchst2
            ElseIf DiPla_ZielGleisPlus(r) And i = 1 Then
                ZielText = ZielText & "+" & Buchst2
            Else
                ZielText = ZielText & "," & Buchst2
            End If
        Next
        ' The row number is shown 1-based with three digits, so r = 4 displays "Zeile 005".
        Label1.Text = "Zeile " & (CInt(r) + 1).ToString("000") & ":   Start " & Buchst & "   Ziel(e) " & ZielText

        ' Filter
        If DiPla_StandFilter(r) Then
            RadioButton1.Checked = True
        ElseIf DiPla_RoutenFilter(r) Then
            RadioButton2.Checked = True
        Else
            RadioButton3.Checked = True
        End If
        Dim Zeilen As String = ""
        ' Reading stops at the first empty slot or at the eight-space marker that Button1_Click
        ' writes into unused slots. Entries are trimmed because stored slots may carry padding.
        For i = 0 To DiPla_DimFilter
            If DiPla_Filter(r, i) = Nothing Or DiPla_Filter(r, i) = "        " Then Exit For
            If Zeilen <> "" Then Zeilen = Zeilen & vbCrLf
            Zeilen = Zeilen & Trim(DiPla_Filter(r, i))
        Next
        TextBox1.Text = Zeilen

        ' Fahrt
        CheckBox1.Checked = DiPla_RichtUmkehr(r)
        CheckBox2.Checked = DiPla_Prioritaet(r)
        ' P10_Begrenzen clamps the stored value into the control's range, because assigning an
        ' out-of-range Value to a NumericUpDown throws. For example, a stored delay of 12000 shows
        ' as 9999, and a negative value shows as 0.
        NumericUpDown1.Value = P10_Begrenzen(DiPla_Verzoegerung(r), NumericUpDown1)
        NumericUpDown2.Value = P10_Begrenzen(DiPla_WendeVerz(r), NumericUpDown2)
        NumericUpDown5.Value = P10_Begrenzen(DiPla_StreGesch(r), NumericUpDown5)

        ' Signal am Startgleis
        P02_SignalLaden(DiPla_StartGleis(r), DiPla_SigStHalt(r), DiPla_SigStFahrt(r), _
                        Label6, ComboBox1, ComboBox2, SigNrHalt, SigNrFahrt)
        NumericUpDown3.Value = P10_Begrenzen(DiPla_Sigkmh(r), NumericUpDown3)

        ' Signal am Folgeziel: nur bei Ziel + (das Folgeziel-Signal steht am ersten Zielgleis)
        If DiPla_ZielGleisPlus(r) And DiPla_ZielGleise(r, 0) <> 255 Then
            GroupBox4.Enabled = True
            P02_SignalLaden(DiPla_ZielGleise(r, 0), DiPla_SigStFoZiHalt(r), DiPla_SigStFoZiFahrt(r), _
                            Label10, ComboBox3, ComboBox4, SigNrFoZiHalt, SigNrFoZiFahrt)
            NumericUpDown4.Value = P10_Begrenzen(DiPla_SigFokmh(r), NumericUpDown4)
        Else
            GroupBox4.Enabled = False
            Label10.Text = "Signal: (kein Folgeziel)"
            ' The lists are cleared together with the combo boxes so that their positions stay
            ' parallel.
            ComboBox3.Items.Clear() : SigNrFoZiHalt.Clear()
            ComboBox4.Items.Clear() : SigNrFoZiFahrt.Clear()
            NumericUpDown4.Value = 0
        End If

        ' Sounds aus "Sounds\Kontakt" (Form3_Main)
        P03_SoundLaden(ComboBox5, CheckBox3, DiPla_KzSoundH(r), DiPla_SoundNameH(r))
        ' The halt sound and the drive sound use the same loader with their own combo box, check
        ' box and stored values.
        P03_SoundLaden(ComboBox6, CheckBox4, DiPla_KzSoundF(r), DiPla_SoundNameF(r))

    End Sub

    '------------------------------------------------------------------------------------------------
    '   Signalstellungen eines Start-/Zielgleises zur Auswahl stellen
    '   Signale mit [Func]: Auswahl aus den Funktionsnamen (StaZi_SigFunName, Nummer = Index)
    '   Signale ohne Funktion: feste Stellungen Fahrt = 1, Halt = 2 (wie P53 in Form8)
    '------------------------------------------------------------------------------------------------
    Private Sub P02_SignalLaden(ByVal Gleis As Byte, ByVal StHalt As Byte, ByVal StFahrt As Byte, _
                                ByVal LabelSig As Label, ByVal CbHalt As ComboBox, ByVal CbFahrt As ComboBox, _
                                ByVal NrHalt As List(Of Byte), ByVal NrFahrt As List(Of Byte))

        ' The variable s runs over function slots 0 to 10 of the track's signal.
        Dim s As Byte

        ' The combo boxes and their number lists are cleared together, so any later Add keeps
        ' combo index and list index aligned.
        CbHalt.Items.Clear() : NrHalt.Clear()
        CbFahrt.Items.Clear() : NrFahrt.Clear()

        ' Track 255 means no track. The combo boxes stay empty, so their SelectedIndex is -1 and
        ' Button1_Click keeps the stored positions unchanged.
        If Gleis = 255 Then
            LabelSig.Text = "Signal: -"
            CbHalt.Enabled = False
            CbFahrt.Enabled = False
            Exit Sub
        End If

        LabelSig.Text = "Signal: " & StaZi_Signal(Gleis)

        If StaZi_SigKzFunc(Gleis) Then
            For s = 0 To 10
                ' Only named functions are offered, and both combo boxes receive the same entries
                ' in the same order.
                If StaZi_SigFunName(Gleis, s) <> Nothing Then
                    CbHalt.Items.Add(s.ToString & " - " & StaZi_SigFunName(Gleis, s))
                    NrHalt.Add(s)
                    CbFahrt.Items.Add(s.ToString & " - " & StaZi_SigFunName(Gleis, s))
                    NrFahrt.Add(s)
                End If
            Next
            CbHalt.Enabled = True
            CbFahrt.Enabled = True
            ' Noch nicht gesetzte Stellung (0): Halt = 2, Fahrt = 1, wo das Signal diese Funktionen hat
            If StHalt = 0 Then StHalt = 2
            If StFahrt = 0 Then StFahrt = 1
            ' If the stored number is not among the named functions, the first entry is selected
            ' instead. Pressing OK then saves that entry's number. For example, with a stored Halt
            ' of 5 and functions 1 to 3 named, function 1 is selected and saved.
            If NrHalt.IndexOf(StHalt) >= 0 Then
                CbHalt.SelectedIndex = NrHalt.IndexOf(StHalt)
            ElseIf CbHalt.Items.Count > 0 Then
                CbHalt.SelectedIndex = 0
            End If
            If NrFahrt.IndexOf(StFahrt) >= 0 Then
                CbFahrt.SelectedIndex = NrFahrt.IndexOf(StFahrt)
            ElseIf CbFahrt.Items.Count > 0 Then
                CbFahrt.SelectedIndex = 0
            End If
        Else
            ' A signal without functions gets one fixed entry per combo box and both boxes are
            ' locked, so OK always writes Halt = 2 and Fahrt = 1.
            CbHalt.Items.Add("2 - Halt") : NrHalt.Add(2)
            CbFahrt.Items.Add("1 - Fahrt") : NrFahrt.Add(1)
            CbHalt.SelectedIndex = 0
            CbFahrt.SelectedIndex = 0
            CbHalt.Enabled = False
            CbFahrt.Enabled = False
        End If

    End Sub

    '------------------------------------------------------------------------------------------------
    '   Soundliste füllen und gespeicherten Sound auswählen
    '------------------------------------------------------------------------------------------------
    Private Sub P03_SoundLaden(ByVal Cb As ComboBox, ByVal Kz As CheckBox, ByVal KzSound As Boolean, ByVal SoundName As String)

        ' SoundsAnz is used as the last index, inclusive.
        Dim i As Short

        Cb.Items.Clear()
        ' When Sounds is Nothing the list stays empty, apart from a stored name that may be added
        ' below.
        If Sounds IsNot Nothing Then
            For i = 0 To SoundsAnz
                Cb.Items.Add(Sounds(i))
            Next
        End If

        Kz.Checked = KzSound
        ' The stored name is selected only when the sound flag is set and a name exists. Otherwise
        ' the first entry is preselected, and it has no effect unless the box is later checked.
        If KzSound And SoundName <> Nothing Then
            ' Ein Sound der Anlage, der in EEP nicht (mehr) vorhanden ist, bleibt wählbar.
            If Cb.FindStringExact(Trim(SoundName)) < 0 Then Cb.Items.Add(Trim(SoundName))
            Cb.SelectedIndex = Cb.FindStringExact(Trim(SoundName))
        ElseIf Cb.Items.Count > 0 Then
            Cb.SelectedIndex = 0
        End If
        ' After this, the CheckedChanged handlers keep the enabled state of the combo box in step
        ' with its check box.
        Cb.Enabled = Kz.Checked

    End Sub

    ''' <summary>
    ''' Compares the Short value against the control's Decimal limits and returns the clamped value.
    ''' For example, 1500 against a Maximum of 999 returns 999.
    ''' </summary>
    Private Function P10_Begrenzen(ByVal Wert As Short, ByVal Nud As NumericUpDown) As Decimal

        If Wert < Nud.Minimum Then Return Nud.Minimum
        If Wert > Nud.Maximum Then Return Nud.Maximum
        Return Wert

    End Function

    ''' <summary>
    ''' A sound list can be chosen from only while its check box is ticked.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ComboBox5.Enabled = CheckBox3.Checked
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        ComboBox6.Enabled = CheckBox4.Checked
    End Sub

    '================================================================================================
    '   OK: Werte in die Zeile DiPla_Index übernehmen und Zeile bestätigen
    '================================================================================================
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' The row index is taken again from DiPla_Index, so it must still name the row that
        ' P01_ZeileLaden loaded.
        Dim r As Byte = DiPla_Index
        Dim i As Short
        Dim Anz As Short
        Dim Eintrag As String
        Dim Filter As New List(Of String)

        ' Filter: ein Eintrag je Zeile, Leerzeilen entfallen
        For Each Eintrag In TextBox1.Lines
            ' Blank lines are dropped and each entry is trimmed, so "  IC* " becomes "IC*".
            If Trim(Eintrag) <> "" Then Filter.Add(Trim(Eintrag))
        Next
        Anz = Filter.Count

        ' Tabelle wachsen lassen, so dass hinter dem letzten Filter ein Leerplatz bleibt
        Do While Anz > DiPla_DimFilter - 1
            ' The loop ends only once P79_DimDiAnpassenFilter has raised DiPla_DimFilter to at
            ' least Anz + 1. For example, with Anz = 5 and DiPla_DimFilter = 4 it grows the table
            ' until DiPla_DimFilter is at least 6, leaving slot 5 free as the end marker.
            P79_DimDiAnpassenFilter()
        Loop
        ' Slots 0 to DiPla_DimFilter are filled inclusively, with the filters first and then the
        ' eight-space marker at which P01_ZeileLaden stops reading.
        For i = 0 To DiPla_DimFilter
            If i < Anz Then
                DiPla_Filter(r, i) = Filter(i)
            Else
                DiPla_Filter(r, i) = "        "
            End If
        Next
        ' Only two flags are stored. The individual filter is represented by both being False.
        DiPla_StandFilter(r) = RadioButton1.Checked
        DiPla_RoutenFilter(r) = RadioButton2.Checked

        ' Fahrt
        DiPla_RichtUmkehr(r) = CheckBox1.Checked
        DiPla_Prioritaet(r) = CheckBox2.Checked
        DiPla_Verzoegerung(r) = CShort(NumericUpDown1.Value)
        DiPla_WendeVerz(r) = CShort(NumericUpDown2.Value)
        DiPla_StreGesch(r) = CShort(NumericUpDown5.Value)

        ' Signal am Startgleis
        If ComboBox1.SelectedIndex >= 0 Then DiPla_SigStHalt(r) = SigNrHalt(ComboBox1.SelectedIndex)
        ' A SelectedIndex of -1 happens when the combo box was left empty (no track), and in that
        ' case the stored value is kept. Any other index is mapped back to a function number
        ' through the parallel list.
        If ComboBox2.SelectedIndex >= 0 Then DiPla_SigStFahrt(r) = SigNrFahrt(ComboBox2.SelectedIndex)
        DiPla_Sigkmh(r) = CShort(NumericUpDown3.Value)

        ' Signal am Folgeziel
        If GroupBox4.Enabled Then
            ' GroupBox4.Enabled reflects the decision made in P01_ZeileLaden about whether the row
            ' has a follow-up target.
            If ComboBox3.SelectedIndex >= 0 Then DiPla_SigStFoZiHalt(r) = SigNrFoZiHalt(ComboBox3.SelectedIndex)
            If ComboBox4.SelectedIndex >= 0 Then DiPla_SigStFoZiFahrt(r) = SigNrFoZiFahrt(ComboBox4.SelectedIndex)
            DiPla_SigFokmh(r) = CShort(NumericUpDown4.Value)
        Else
            DiPla_SigStFoZiHalt(r) = 0
            DiPla_SigStFoZiFahrt(r) = 0
            DiPla_SigFokmh(r) = 0
        End If

        ' Sounds: nur mit ausgewähltem Sound wirksam
        If CheckBox3.Checked And ComboBox5.Text <> "" Then
            ' A ticked box with no sound selected counts as no sound, and the stored name is then
            ' set to Nothing.
            DiPla_KzSoundH(r) = True
            DiPla_SoundNameH(r) = ComboBox5.Text
        Else
            DiPla_KzSoundH(r) = False
            DiPla_SoundNameH(r) = Nothing
        End If
        If CheckBox4.Checked And ComboBox6.Text <> "" Then
            ' The drive sound follows the same rule as the halt sound.
            DiPla_KzSoundF(r) = True
            DiPla_SoundNameF(r) = ComboBox6.Text
        Else
            DiPla_KzSoundF(r) = False
            DiPla_SoundNameF(r) = Nothing
        End If

        ' Only this path marks the row as confirmed and sets KzVeraendert. Closing fires
        ' VisibleChanged with Visible False, which does not reload the fields.
        DiPla_StartZiel_OK = True
        KzVeraendert = True
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Button2 is also the form's CancelButton, so pressing Escape runs this handler too.
        DiPla_StartZiel_OK = False
        Me.Close()

    End Sub

End Class
