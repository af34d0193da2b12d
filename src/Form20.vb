Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Verzeichnis der Züge (aus Form12_Automatic, Button8). Zeigt die Zugnamen der EEP-Anlage aus
''' ZugTab(0 .. ZugInd - 1), die P92_ZuegeErmitteln gelesen hat, und ergänzt weitere Namen. Die
''' Sperr-Kontakte (P40/P48) prüfen ihre Filter gegen diese Tabelle.
''' </summary>
Partial Public Class Form20
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Holds one row per entry of ZugTab(0 .. ZugInd - 1); P01_ZuegeAnzeigen rebuilds it from
    ''' scratch, so the list never keeps rows of its own.
    ''' </summary>
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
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
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.ListBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(300, 330)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Züge der EEP-Anlage"
        '
        'ListBox1
        '
        Me.ListBox1.BackColor = System.Drawing.Color.White
        Me.ListBox1.Location = New System.Drawing.Point(12, 22)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(276, 290)
        Me.ListBox1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 356)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Zug ergänzen:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(100, 353)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(212, 20)
        Me.TextBox1.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(126, 386)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Ergänzen"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(222, 386)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Schließen"
        '
        'Form20
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(324, 426)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form20"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Verzeichnis der Züge"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private Sub Form20_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Filling the list on load shows every name already held in ZugTab when the dialog opens.
        P01_ZuegeAnzeigen()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Ein leerer Name wird nicht übernommen.
        If Trim(TextBox1.Text) = "" Then
            Beep()
            Exit Sub
        End If

        ' Wie P92/P93 in Form12_Automatic: eintragen, dann ZugInd weiterzählen und ZugTab
        ' rechtzeitig um 10 vergrößern.
        ZugTab(ZugInd) = Trim(TextBox1.Text)
        ' The name goes into slot ZugInd first; when that was the last free slot the table grows
        ' by 10. For example, with ZugDim 10 and ZugInd 9, the name lands in slot 9, the upper
        ' bound rises to 20 and ZugInd becomes 10.
        If ZugInd = ZugDim - 1 Then
            ZugDim = ZugDim + 10
            ReDim Preserve ZugTab(ZugDim)
        End If
        ' ZugInd is the count of names, so the listing stops at ZugInd - 1.
        ZugInd = ZugInd + 1

        TextBox1.Text = ""
        ' Clearing the box and redrawing the whole list shows the new name at its end.
        P01_ZuegeAnzeigen()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Button2 is also the form's CancelButton with DialogResult Cancel, so Escape closes the
        ' dialog as well.
        Me.Close()

    End Sub

    Private Sub P01_ZuegeAnzeigen()

        Dim i As Short

        ListBox1.Items.Clear()
        ' With ZugInd 0 the loop does not run and the list stays empty.
        For i = 0 To ZugInd - 1
            ListBox1.Items.Add(ZugTab(i))
        Next

    End Sub

End Class
