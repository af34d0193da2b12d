Option Strict Off
Option Explicit On

'==================================================================================================
'   Form27 - Widersprüche im Dienstplan anzeigen
'
'   Die Tabellen DiWid_* werden von P71_DienstplanWiderspruechePruefen / P73_WiderspruecheVerwalten
'   gefüllt (Aufruf aus Form33 beim Export und aus dem Kontrollpanel von Form8_DienstPlan).
'   Das Fenster zeigt die Einträge 0 bis DiWid_Index - 1 nur an.
'==================================================================================================
Partial Public Class Form27
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Widersprüche im Dienstplan"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(700, 36)
        Me.Label2.Text = "Die folgenden Dienstplanzeilen können für dieselben Züge gelten. " & _
            "Bitte die Züge (Filter) der Zeilen so ändern, dass sie sich nicht überschneiden."
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(12, 82)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(700, 300)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(612, 394)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Schließen"
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Form27
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(724, 434)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form27"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dienstplan - Widersprüche"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' The list is rebuilt every time the form loads, so it reflects the DiWid tables as they stand
    ''' at that moment.
    ''' </summary>
    Private Sub Form27_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P01_WiderspruecheAnzeigen()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills five columns: a running number, then the row and filter texts of both conflicting
    ''' timetable lines. Only entries 0 to DiWid_Index - 1 are read.
    ''' </summary>
    Private Sub P01_WiderspruecheAnzeigen()

        Dim i As Short
        Dim lvt As ListViewItem

        With ListView1
            ' Clear also drops the columns, which keeps them from being added twice.
            .Clear()
            .Columns.Add("Lfd.Nr.", 60, HorizontalAlignment.Center)
            .Columns.Add("Zeile", 70, HorizontalAlignment.Center)
            .Columns.Add("Züge", 215, HorizontalAlignment.Left)
            .Columns.Add("widerspricht Zeile", 120, HorizontalAlignment.Center)
            .Columns.Add("Züge", 215, HorizontalAlignment.Left)
        End With

        ' P73 keeps the row numbers 1-based and the filter texts ready for display
        ' ("S / I = ..." or "R = ...", "Alle Züge" for an empty filter).
        For i = 0 To DiWid_Index - 1
            ' The running number is derived from the loop index, so i = 0 shows as "001".
            lvt = New ListViewItem((i + 1).ToString("000"))
            ' Row numbers are padded to three digits, for example 12 becomes "012".
            lvt.SubItems.Add(DiWid_DiPlaZeiQ(i).ToString("000"))
            lvt.SubItems.Add(DiWid_DiPlaFilQ(i))
            lvt.SubItems.Add(DiWid_DiPlaZeiZ(i).ToString("000"))
            lvt.SubItems.Add(DiWid_DiPlaFilZ(i))
            ListView1.Items.Add(lvt)
        Next i

        ' The heading is replaced by one that includes the count. With DiWid_Index = 0 the list
        ' stays empty and the heading ends in "0".
        Label1.Text = "Widersprüche im Dienstplan: " & DiWid_Index.ToString

    End Sub

End Class
