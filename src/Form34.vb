Option Strict Off
Option Explicit On

'==================================================================================================
'   Form34 - Steuerstrecken anzeigen
'
'   Zeigt das beim Export (Form33, P25_SteuerStreckeDefinieren) aufgebaute symbolische
'   Steuerstrecken-Feld: Zelle (x, y) mit 0 <= x <= SteuStr_X_High und 0 <= y <= SteuStr_Y_High,
'   Symbol aus SteuStreck_Symbol (255 = leer) und Ausrichtung aus SteuStreck_Ausrichtung. Die
'   Bilder liefert GlSym_Steu(Symbol 0-12, Ausrichtung 0-1), jedes 35 x 35 Pixel groß.
'   Das Fenster wird nur geöffnet und geschlossen.
'==================================================================================================
Partial Public Class Form34
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' SymGroesse sets both the cell pitch in the bitmap and the size each symbol is drawn at, so
    ''' every symbol is scaled into its own 35-pixel square; for example, SteuStr_X_High = 9 gives a
    ''' bitmap 10 * 35 = 350 pixels wide.
    ''' </summary>
    Private Const SymGroesse As Short = 35              'Kantenlänge der Steuerstrecken-Symbole

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Steuerstrecken"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(12, 66)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(860, 520)
        Me.Panel1.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(772, 596)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Schließen"
        '
        'Form34
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(884, 636)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button1)
        Me.MinimizeBox = False
        Me.Name = "Form34"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Steuerstrecken anzeigen"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub Form34_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The field is drawn once, on Load, so the view shows the Form33 arrays as they are when
        ' the window opens; nothing redraws it later.
        P01_SteuerStreckenZeichnen()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub P01_SteuerStreckenZeichnen()

        Dim i As Short
        Dim j As Short
        Dim Symbol As Byte
        Dim Bild As Bitmap
        Dim GrafObj As Graphics

        ' One cell per column 0..SteuStr_X_High and row 0..SteuStr_Y_High, rows running downward
        ' as in the exported _STA block.
        Bild = New Bitmap((Form33.SteuStr_X_High + 1) * SymGroesse, (Form33.SteuStr_Y_High + 1) * SymGroesse)
        GrafObj = Graphics.FromImage(Bild)
        ' The white fill is all that empty cells (symbol 255) show, because the loop skips them.
        GrafObj.Clear(Color.White)

        For j = 0 To Form33.SteuStr_Y_High
            For i = 0 To Form33.SteuStr_X_High
                ' Both Form33 arrays are indexed (column, row), matching i for x and j for y.
                Symbol = Form33.SteuStreck_Symbol(i, j)
                ' 255 marks an empty cell.
                If Symbol <> 255 Then
                    ' The orientation value is used directly as the second index of GlSym_Steu,
                    ' and the symbol as the first.
                    GrafObj.DrawImage(GlSym_Steu(Symbol, Form33.SteuStreck_Ausrichtung(i, j)), i * SymGroesse, j * SymGroesse, SymGroesse, SymGroesse)
                End If
            Next i
        Next j

        ' The Graphics object is released before the bitmap is handed over; the bitmap itself
        ' stays alive as the PictureBox image.
        GrafObj.Dispose()
        ' PictureBox1 uses AutoSize, so it takes the bitmap's size, and Panel1's AutoScroll
        ' supplies scroll bars when the field is larger than the panel.
        PictureBox1.Image = Bild

        Label1.Text = "Steuerstrecken der Anlage: " & GlAnl_Name
        ' The indices are zero-based, so the counts are High + 1; for example, highs of 9 and 4
        ' show "10 x 5".
        Label2.Text = "Steuerfeld " & (Form33.SteuStr_X_High + 1).ToString & " x " & (Form33.SteuStr_Y_High + 1).ToString & _
            " Felder,  Steuergleise: " & AnzSteuerGleise.ToString

    End Sub

End Class
