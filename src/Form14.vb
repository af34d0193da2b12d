Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Bauplan des Planquadrats Posx/Posy (aus Form13, Button2, nur für bebaute Quadrate). Zeigt die
''' Gleisstücke, aus denen der Block für das Symbol gebaut wird: bei den Gleissymbolen 0-13 die
''' Einträge der Blockparameter GBlock_* (Symbol, Ausrichtung, Gleis 0-7), bei Bahnsteigen die
''' Teilstücke aus GlSym_BahnstGlTeile.
''' </summary>
Partial Public Class Form14
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button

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
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        Me.GroupBox1.Controls.Add(Me.ListView1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(660, 300)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Bauplan des Planquadrats"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "X:"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.ForeColor = System.Drawing.Color.Red
        Me.TextBox1.Location = New System.Drawing.Point(30, 22)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(40, 20)
        Me.TextBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(90, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Y:"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.ForeColor = System.Drawing.Color.Red
        Me.TextBox2.Location = New System.Drawing.Point(110, 22)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(40, 20)
        Me.TextBox2.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(170, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Symbol:"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.White
        Me.TextBox3.ForeColor = System.Drawing.Color.Red
        Me.TextBox3.Location = New System.Drawing.Point(220, 22)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(40, 20)
        Me.TextBox3.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(280, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Ausrichtung:"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.White
        Me.TextBox4.ForeColor = System.Drawing.Color.Red
        Me.TextBox4.Location = New System.Drawing.Point(355, 22)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(40, 20)
        Me.TextBox4.TabStop = False
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(10, 52)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(640, 238)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Location = New System.Drawing.Point(582, 322)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Schließen"
        '
        'Form14
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(684, 362)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form14"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bauplan"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Reads the square's symbol, orientation and track number from the GlAnl_* tables at Posx/Posy
    ''' once, when the form loads, so Posx/Posy must already point at the square before the form is
    ''' shown; nothing is refreshed afterwards.
    ''' </summary>
    Private Sub Form14_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Symbol As Byte = GlAnl_GleisSymbol(Posx, Posy)
        Dim Ausr As Byte = GlAnl_Ausrichtung(Posx, Posy)
        Dim i As Byte
        Dim GleisNr As Short = GlAnl_GleisNummer(Posx, Posy)
        ' Position advances only in the platform branch; track symbols take their position from
        ' GBlock_Adresse instead.
        Dim Position As Decimal = 0
        Dim Winkel As Double
        Dim Kruemmung As String
        Dim q As ListViewItem

        TextBox1.Text = Posx.ToString
        TextBox2.Text = Posy.ToString
        TextBox3.Text = Symbol.ToString
        TextBox4.Text = Ausr.ToString

        With ListView1
            ' Clear also removes the columns, so the eight columns are rebuilt on every load, and
            ' each row below must add exactly seven sub-items to fill them.
            .Clear()
            .Columns.Add("Gleis", 45, HorizontalAlignment.Left)
            .Columns.Add("Gleis-Nr.", 65, HorizontalAlignment.Left)
            .Columns.Add("Gleistyp", 60, HorizontalAlignment.Left)
            .Columns.Add("Länge (m)", 75, HorizontalAlignment.Right)
            .Columns.Add("Position (m)", 85, HorizontalAlignment.Right)
            .Columns.Add("Höhenlage (m)", 90, HorizontalAlignment.Right)
            .Columns.Add("Richtung (Grad)", 100, HorizontalAlignment.Right)
            .Columns.Add("Krümmung", 115, HorizontalAlignment.Left)
        End With

        ' Symbols 0 to 13 are read from the GBlock_* tables, indexed by symbol, orientation and
        ' slot; every other symbol value is treated as a platform.
        If Symbol < 14 Then
            ' Richtungsvektoren zum Winkel der Anlage bereitstellen (wie vor dem Export)
            P77_AbzweigWinkelEinstellungen()
            ' Gleisstücke des Blocks wie beim Export (Form33 P06): bis zum ersten leeren Eintrag
            For i = 0 To 7
                ' A running number of 0 ends the block, so at most eight rows appear, and a block
                ' whose first entry is 0 leaves the list empty.
                If GBlock_LfdGlNr(Symbol, Ausr, i) = 0 Then Exit For
                ' Richtung aus dem Richtungsvektor der Abzweigwinkel-Tabelle
                Winkel = Math.Atan2(BlockTab_AbzwWinkel(GBlock_KzWinkel(Symbol, Ausr, i), 1), _
                                    BlockTab_AbzwWinkel(GBlock_KzWinkel(Symbol, Ausr, i), 0)) * 180 / Math.PI
                ' Winkel is Atan2(y, x) of the vector row, converted to degrees in the range -180
                ' to 180, so vector (0, 1) gives 90.00. Curvature 0 is straight, 1 a minus curve
                ' and any other value a plus curve, and both curves show the single layout radius
                ' GlAnl_Radius.
                Select Case GBlock_Kruemmung(Symbol, Ausr, i)
                    Case 0
                        Kruemmung = "gerade"
                    Case 1
                        Kruemmung = "Bogen (-), R=" & GlAnl_Radius.ToString("###0")
                    Case Else
                        Kruemmung = "Bogen (+), R=" & GlAnl_Radius.ToString("###0")
                End Select
                q = New ListViewItem(GBlock_LfdGlNr(Symbol, Ausr, i).ToString)
                ' Track numbers count up from the square's number by slot, so square number 120 in
                ' slot 2 shows 122.
                q.SubItems.Add((GleisNr + i).ToString)
                q.SubItems.Add(GBlock_GleisTyp(Symbol, Ausr, i).ToString)
                ' Length and position are stored in hundredths and shown divided by 100, so a
                ' stored length of 1250 appears as 12.500.
                q.SubItems.Add((GBlock_Laenge(Symbol, Ausr, i) / 100).ToString("##0.000"))
                q.SubItems.Add((GBlock_Adresse(Symbol, Ausr, i) / 100).ToString("##0.000"))
                ' Height is not stored per piece but looked up through the piece's height code in
                ' BlockTab_HoehenDiff.
                q.SubItems.Add((BlockTab_HoehenDiff(GBlock_KzHoehe(Symbol, Ausr, i)) / 100).ToString("##0.000"))
                q.SubItems.Add(Winkel.ToString("##0.00"))
                q.SubItems.Add(Kruemmung)
                ListView1.Items.Add(q)
            Next
        Else
            ' Bahnsteig: gerade Teilstücke hintereinander (Form33 P07), Länge in m
            For i = 0 To 9
                ' Platform pieces come from GlSym_BahnstGlTeile, which is indexed only by piece
                ' number and not by Posx/Posy; a value of 0 ends the list, so at most ten rows
                ' appear.
                If GlSym_BahnstGlTeile(i) = 0 Then Exit For
                ' Platform rows are simply numbered 1, 2, 3 and so on, their track type is left
                ' blank, and their height and direction are always zero.
                q = New ListViewItem((i + 1).ToString)
                q.SubItems.Add((GleisNr + i).ToString)
                q.SubItems.Add("")
                ' Platform lengths are already in metres, unlike the hundredths in the block
                ' tables.
                q.SubItems.Add(GlSym_BahnstGlTeile(i).ToString("##0.000"))
                q.SubItems.Add(Position.ToString("##0.000"))
                q.SubItems.Add((0).ToString("##0.000"))
                q.SubItems.Add((0).ToString("##0.00"))
                q.SubItems.Add("gerade")
                ListView1.Items.Add(q)
                ' Position is added to after the row is written, so pieces of 10 and 15 show
                ' positions 0.000 and 10.000.
                Position = Position + GlSym_BahnstGlTeile(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Button1 is both AcceptButton and CancelButton, so Enter and Escape close the dialog as well.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
