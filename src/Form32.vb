Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Weichenlaternen des Planquadrats Posx/Posy (aus Form13, Button3, nur für die Weichensymbole
''' 4-7, 9 und 10). Die gewählte Laternenart (A, L, R, V) wird mit P74_LaternenDarstellungen in
''' GlAnl_Laterne eingetragen (Zeichen 1-4 Art, 5-8 Reihenfolge); "keine" stellt den
''' Grundwert "AAAA----" her. Bei DKWs (Symbol 10) mit BS1_DKW_Laterne wird zusätzlich
''' GlAnl_DKWLat gewählt.
''' </summary>
Partial Public Class Form32
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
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
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton9 = New System.Windows.Forms.RadioButton
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(330, 76)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Weiche / Kreuzung"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Weiche-Nr.:"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.ForeColor = System.Drawing.Color.Red
        Me.TextBox1.Location = New System.Drawing.Point(130, 20)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(90, 20)
        Me.TextBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Laternen-Code:"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.ForeColor = System.Drawing.Color.Red
        Me.TextBox2.Location = New System.Drawing.Point(130, 46)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(90, 20)
        Me.TextBox2.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Controls.Add(Me.RadioButton4)
        Me.GroupBox2.Controls.Add(Me.RadioButton5)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 96)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 140)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Weichenlaternen"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "A - Standard"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(12, 43)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "L - links"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(12, 66)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "R - rechts"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(12, 89)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "V - versteckt"
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(12, 112)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Text = "keine Laternen"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton6)
        Me.GroupBox3.Controls.Add(Me.RadioButton7)
        Me.GroupBox3.Controls.Add(Me.RadioButton8)
        Me.GroupBox3.Controls.Add(Me.RadioButton9)
        Me.GroupBox3.Location = New System.Drawing.Point(182, 96)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(160, 140)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "BS1-DKW-Laterne"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(12, 20)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.TabIndex = 0
        Me.RadioButton6.Text = "A - Standard"
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(12, 43)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.TabIndex = 1
        Me.RadioButton7.Text = "L - links"
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(12, 66)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.TabIndex = 2
        Me.RadioButton8.Text = "R - rechts"
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(12, 89)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.TabIndex = 3
        Me.RadioButton9.Text = "V - versteckt"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(156, 246)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Übernehmen"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(252, 246)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "Abbrechen"
        '
        'Form32
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(354, 286)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form32"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Weichenlaternen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The cell comes from the shared Posx and Posy; the stored code is shown unchanged in TextBox2
    ''' and mapped onto the radio buttons.
    ''' </summary>
    Private Sub Form32_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Code As String = GlAnl_Laterne(Posx, Posy)

        TextBox1.Text = GlAnl_LfdWeicheId(Posx, Posy).ToString
        TextBox2.Text = Code

        ' Ohne Reihenfolge-Ziffern (5-8 = "----") hat die Weiche keine Laternen.
        If Code Is Nothing OrElse Len(Code) < 8 OrElse Mid(Code, 5, 4) = "----" Then
            ' Missing codes and codes shorter than eight characters also count as no lanterns, as
            ' does the default "AAAA----".
            RadioButton5.Checked = True
        Else
            ' Only the first character picks the button; a code starting with R and carrying order
            ' digits checks R - rechts, and any other letter besides L, R or V, including A,
            ' selects Standard.
            Select Case Mid(Code, 1, 1)
                Case "L"
                    RadioButton2.Checked = True
                Case "R"
                    RadioButton3.Checked = True
                Case "V"
                    RadioButton4.Checked = True
                Case Else
                    RadioButton1.Checked = True
            End Select
        End If

        ' Die BS1-DKW-Laterne gibt es nur bei DKWs, wenn sie in den Einstellungen gewählt ist.
        GroupBox3.Visible = (GlAnl_GleisSymbol(Posx, Posy) = 10 And BS1_DKW_Laterne)
        ' The DKW choice is preset even when GroupBox3 is hidden; any character other than L, R or
        ' V selects Standard.
        Select Case GlAnl_DKWLat(Posx, Posy)
            Case "L"c
                RadioButton7.Checked = True
            Case "R"c
                RadioButton8.Checked = True
            Case "V"c
                RadioButton9.Checked = True
            Case Else
                RadioButton6.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Starts from the stored code so P74_LaternenDarstellungen can work on it; the result is
    ''' written back to the cell at Posx/Posy.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Code As String = GlAnl_Laterne(Posx, Posy)
        Dim LatKz As Char

        ' A missing or shorter code is replaced by the eight-character default before
        ' P74_LaternenDarstellungen gets it.
        If Code Is Nothing OrElse Len(Code) < 8 Then Code = "AAAA----"

        ' keine overwrites the whole code with the default whatever the symbol, and Form32_Load
        ' reads that back as keine because positions 5 to 8 are "----".
        If RadioButton5.Checked Then
            Code = "AAAA----"
        Else
            If RadioButton2.Checked Then
                LatKz = "L"c
            ElseIf RadioButton3.Checked Then
                LatKz = "R"c
            ElseIf RadioButton4.Checked Then
                LatKz = "V"c
            Else
                ' Standard is also used if none of the first four buttons is checked.
                LatKz = "A"c
            End If
            ' Art und Reihenfolge je nach Symbol (1, 2 oder 4 Laternen) und Ausrichtung
            P74_LaternenDarstellungen(GlAnl_GleisSymbol(Posx, Posy), GlAnl_Ausrichtung(Posx, Posy), LatKz, Code)
        End If
        GlAnl_Laterne(Posx, Posy) = Code

        ' GlAnl_DKWLat is only touched when the group is shown, that is for symbol 10 with
        ' BS1_DKW_Laterne set; otherwise its old value stays.
        If GroupBox3.Visible Then
            If RadioButton7.Checked Then
                GlAnl_DKWLat(Posx, Posy) = "L"c
            ElseIf RadioButton8.Checked Then
                GlAnl_DKWLat(Posx, Posy) = "R"c
            ElseIf RadioButton9.Checked Then
                GlAnl_DKWLat(Posx, Posy) = "V"c
            Else
                GlAnl_DKWLat(Posx, Posy) = "A"c
            End If
        End If

        ' The change flag is set on every Übernehmen, whether or not the code differs from before.
        KzVeraendert = True

        ' OK lets the caller tell this apart from Abbrechen, whose button carries DialogResult
        ' Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing, so GlAnl_Laterne and GlAnl_DKWLat keep their values; Escape reaches
    ''' this handler too through CancelButton.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
