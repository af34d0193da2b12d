Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Abfrage vor dem Export, wenn das Gleisbildstellwerk (GBS) freigeschaltet ist (aus
''' Form8_DienstPlan.P50_Export bei GBS_Verfuegbar). Legt fest, ob der Export ein GBS erzeugt
''' (GBS_Gewuenscht, das Form33 auswertet und mit der Anlage speichert), oder bricht den Export ab
''' (KzExportAbbruch). Nur "Export starten" lässt den Export weiterlaufen.
''' </summary>
Partial Public Class Form29
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base disposal runs in Finally, so it still happens if disposing the designer components
        ' throws.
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(400, 40)
        Me.Label1.Text = "Export der Anlage"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 58)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 78)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Gleisbildstellwerk (GBS)"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 22)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "Export mit Gleisbildstellwerk"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(12, 46)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "Export ohne Gleisbildstellwerk"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(196, 148)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Export starten"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(322, 148)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Abbrechen"
        '
        'Form29
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(424, 188)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form29"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export - Gleisbildstellwerk"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' KzExportAbbruch is set to True before anything else. Any way of closing other than Button1
    ''' (Button2, the Escape key through CancelButton, or the title bar close box) therefore leaves
    ''' the export cancelled.
    ''' </summary>
    Private Sub Form29_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Ohne "Export starten" (Abbrechen, Fenster schließen) gilt der Export als abgebrochen.
        KzExportAbbruch = True

        Label1.Text = "Export der Anlage " & GlAnl_Name
        ' Vorbelegung mit der Wahl, die mit der Anlage gespeichert ist
        If GBS_Gewuenscht Then
            ' Both radio buttons sit in GroupBox1, so checking one clears the other and exactly
            ' one choice is selected when the dialog appears.
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Load always checks one of the two buttons, so an unchecked RadioButton1 here means the
        ' export without GBS.
        GBS_Gewuenscht = RadioButton1.Checked
        ' Only this handler clears the cancel flag, which is how the export is allowed to
        ' continue.
        KzExportAbbruch = False
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        KzExportAbbruch = True
        Me.Close()

    End Sub

End Class
