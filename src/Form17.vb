Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Ausrichtung der Gleis-Anlage (aus Form12_Automatic, Button7). Der Anwender wählt ein Start-/
''' Zielgleis der PlanEx-Anlage als Bezugsgleis (Plx_Endgleis = Index in StaZi_Gleis_X/Y) und gibt
''' dessen neue Position in der EEP-Anlage an. P20_ReferenzTabellenFuellen verschiebt damit die
''' Gleise um die Differenz zur gelesenen Position.
''' </summary>
Partial Public Class Form17
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The group holds the reference-track choice and the two coordinate fields that Button1_Click
    ''' reads and checks.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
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
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 130)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bezugsgleis und neue Position in der EEP-Anlage"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Bezugsgleis:"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(150, 25)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(200, 21)
        Me.ComboBox1.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Neue Position X (m):"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(150, 59)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Neue Position Y (m):"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(150, 93)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(196, 155)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Übernehmen"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(292, 155)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Abbrechen"
        '
        'Form17
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(394, 195)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form17"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ausrichtung der Gleis-Anlage"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Runs on every load and rebuilds the choice from the current StaZi_Gleis_X/Y tables.
    ''' </summary>
    Private Sub Form17_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Short
        Dim cBuchst As Char

        ' Die Start-/Zielgleise der Anlage anbieten; 255 beendet die Liste. Der Eintrag i von
        ' ComboBox1 ist damit der Index i in StaZi_Gleis_X/Y.
        ComboBox1.Items.Clear()
        ' If no 255 entry is present, the loop ends at the upper bound of the array instead.
        For i = 0 To UBound(StaZi_Gleis_X)
            If StaZi_Gleis_X(i) = 255 Then Exit For
            ' The letter comes back through cBuchst for the entry's index; the track number is the
            ' one stored at that entry's grid square.
            P94_BuchstabenKennungErmitteln(CByte(i), cBuchst)
            ComboBox1.Items.Add(cBuchst & "  (Gleis-Nr. " & GlAnl_GleisNummer(StaZi_Gleis_X(i), StaZi_Gleis_Y(i)).ToString & ")")
        Next

        ' Das bisherige Bezugsgleis vorwählen
        If ComboBox1.Items.Count > 0 Then
            ' A stored index beyond the current list, for example 5 when only three tracks exist,
            ' falls back to the first entry; an empty list leaves nothing selected, which
            ' Button1_Click then rejects.
            If Form12_Automatic.Plx_Endgleis < ComboBox1.Items.Count Then
                ComboBox1.SelectedIndex = Form12_Automatic.Plx_Endgleis
            Else
                ComboBox1.SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Nothing is written until all input has been checked, so a rejected attempt leaves
    ''' Form12_Automatic's values as they were.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim PosX As Single
        Dim PosY As Single

        ' Ohne Bezugsgleis oder ohne gültige Zahlen (aktuelle Kultur, z. B. "12,5") bleibt das
        ' Fenster offen.
        If ComboBox1.SelectedIndex < 0 _
        Or Not Single.TryParse(TextBox1.Text, PosX) _
        Or Not Single.TryParse(TextBox2.Text, PosY) Then
            ' Or evaluates all three conditions, so both TryParse calls run even when no track is
            ' selected.
            Beep()
            Exit Sub
        End If

        ' The list index is stored as the Byte index into StaZi_Gleis_X/Y, which matches the order
        ' in which the load handler built the list.
        Form12_Automatic.Plx_Endgleis = CByte(ComboBox1.SelectedIndex)
        Form12_Automatic.Plx_NeuePos_X = PosX
        Form12_Automatic.Plx_NeuePos_Y = PosY
        ' The flag is set only after all three values are stored, and marks that a reference track
        ' and a new position are available.
        Form12_Automatic.KzAusrichtErfolgt = True

        Me.Close()

    End Sub

    ''' <summary>
    ''' Button2 is also the CancelButton, so Escape closes the form too without storing anything.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

End Class
