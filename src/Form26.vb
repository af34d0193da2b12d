Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Info zu den Anmelde-Kontakten (aus Form12_Automatic, Menü Extras). Zeigt je Startgleis die
''' selektiven Anmelde-Kontakte, die P80_GesetzteKontakteMerken beim Lauf der Automatik gemerkt
''' hat: Zeile tx von Koinf_Zug/Koinf_SIR ist der Gleis-Buchstabe (0-25 A-Z, 26-51 a-z),
''' Koinf_Ind(tx) die Anzahl der Einträge.
''' </summary>
Partial Public Class Form26
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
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
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.ListView1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(460, 380)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selektive Anmelde-Kontakte je Startgleis"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(12, 22)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(436, 344)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(382, 402)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Schließen"
        '
        'Form26
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(484, 442)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form26"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info zu den Anmelde-Kontakten"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Lists every remembered contact as its own row: start track, filter kind, and train or route.
    ''' Rows are taken from the shared Form12_Automatic tables at each Load.
    ''' </summary>
    Private Sub Form26_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim tx As Short
        Dim i As Short
        Dim cBuchst As Char
        Dim Art As String
        Dim ListViewItem1 As ListViewItem

        With ListView1
            ' ListView.Clear removes columns as well as items, so the three columns are never
            ' added twice.
            .Clear()
            .Columns.Add("Startgleis", 70, HorizontalAlignment.Center)
            .Columns.Add("Filter-Art", 110, HorizontalAlignment.Center)
            .Columns.Add("Zug / Route", 230, HorizontalAlignment.Left)
        End With

        ' Every row of Koinf_Ind is visited. Rows with a count of 0 add nothing to the list.
        For tx = 0 To UBound(Form12_Automatic.Koinf_Ind)
            ' The row index tx is turned into the start-track letter that is repeated in the first
            ' column of each entry of that row.
            P94_BuchstabenKennungErmitteln(CByte(tx), cBuchst)
            ' Only the first Koinf_Ind(tx) entries of row tx are read. Any further slots are
            ' ignored.
            For i = 0 To Form12_Automatic.Koinf_Ind(tx) - 1
                ' Das 2. Zeichen des Filters (Form33 P81/P93): S = Standard-, I = Zug-, R = Routen-Filter
                Select Case Form12_Automatic.Koinf_SIR(tx, i)
                    Case "S"c
                        Art = "Standard-Filter"
                    Case "I"c
                        Art = "Zug-Filter"
                    Case "R"c
                        Art = "Routen-Filter"
                    ' An unknown filter code is still listed, showing its raw character instead of
                    ' a name.
                    Case Else
                        Art = CStr(Form12_Automatic.Koinf_SIR(tx, i))
                End Select

                ' One ListView row is made for each contact, so a track with three entries shows
                ' its letter three times.
                ListViewItem1 = New ListViewItem(CStr(cBuchst))
                ListViewItem1.SubItems.Add(Art)
                ListViewItem1.SubItems.Add(Form12_Automatic.Koinf_Zug(tx, i))
                ListView1.Items.Add(ListViewItem1)
            Next
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

End Class
