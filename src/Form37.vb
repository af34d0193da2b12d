Option Strict Off
Option Explicit On

''' <summary>
''' Auswahl, wie die Freischaltung beantragt wird (P90_RegistryEintraege, ohne Plx261.fsc):
''' CIDArt = "M" (per E-Mail, weiter mit Form38), "P" (per Post, weiter mit Form39) oder
''' "A" (abbrechen).
''' </summary>
Partial Public Class Form37
    Inherits System.Windows.Forms.Form

#Region "Designer"
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(440, 22)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Freischaltung beantragen"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(440, 56)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Für diesen Computer liegt noch keine Freischaltung vor. " & _
                         "Bitte wählen Sie, wie Sie die Freischaltung beantragen möchten. " & _
                         "Das Programm wird danach beendet."
        '
        'Button1  (E-Mail)
        '
        Me.Button1.Location = New System.Drawing.Point(16, 110)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Per E-Mail"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2  (Post)
        '
        Me.Button2.Location = New System.Drawing.Point(166, 110)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(140, 28)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Per Post"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3  (Abbrechen)
        '
        Me.Button3.Location = New System.Drawing.Point(316, 110)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(140, 28)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "Abbrechen"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Form37
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button3
        Me.ClientSize = New System.Drawing.Size(472, 152)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form37"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Freischaltung"
        Me.ResumeLayout(False)

    End Sub
#End Region

    ''' <summary>
    ''' CIDArt is reset to "A" each time the dialog loads, so any way of closing without a button
    ''' (title-bar close, Alt+F4) leaves cancel as the recorded choice.
    ''' </summary>
    Private Sub Form37_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Schließen ohne Auswahl gilt als Abbruch.
        CIDArt = "A"c
    End Sub

    ''' <summary>
    ''' The choice is stored in CIDArt before Close, so the value is already set once the dialog is
    ''' gone.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CIDArt = "M"c
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CIDArt = "P"c
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape also ends up here, because the form's CancelButton is Button3. "A" is set again
    ''' explicitly, matching the Load default.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        CIDArt = "A"c
        Me.Close()
    End Sub

End Class
