Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Ergebnis der Automatik (aus Form12_Automatic.Button5 nach einem fehlerfreien Lauf). Nennt die
''' verarbeiteten Anlagen und die neu erstellte EEP-Anlage, die P60 als "_Neu" neben der
''' eingelesenen EEP-Anlage geschrieben hat, sowie die weiteren Schritte.
''' </summary>
Partial Public Class Form18
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Die Automatik wurde erfolgreich ausgeführt."
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.ListView1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(560, 170)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ergebnis"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(12, 22)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(536, 134)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 224)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(560, 44)
        Me.Label2.Text = "Die neue EEP-Anlage kann jetzt in EEP geladen werden. Die eingelesene EEP-Anlage " & _
                         "bleibt unverändert."
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(482, 276)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "OK"
        '
        'Form18
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(584, 316)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form18"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Automatik - Ergebnis"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private Sub Form18_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' AnlNeu is built one character at a time from GlAnl_EEPAnlage, so every dot in the whole
        ' path gets "_Neu" in front of it, including dots in folder names: "D:\EEP.17\Bahn.anl3"
        ' becomes "D:\EEP_Neu.17\Bahn_Neu.anl3".
        Dim AnlNeu As String = ""
        Dim i As Integer
        Dim Ausrichtung As String

        ' Derselbe Name wie in P19/P60: "_Neu" vor jedem Punkt, "Anlage.anl3" -> "Anlage_Neu.anl3"
        For i = 1 To Len(GlAnl_EEPAnlage)
            If Mid(GlAnl_EEPAnlage, i, 1) = "." Then AnlNeu = AnlNeu & "_Neu"
            AnlNeu = AnlNeu & Mid(GlAnl_EEPAnlage, i, 1)
        Next

        ' KzAusrichtErfolgt is read from the default instance of Form12_Automatic, and its value
        ' is shown as "ja" or "nein".
        If Form12_Automatic.KzAusrichtErfolgt Then
            Ausrichtung = "ja"
        Else
            Ausrichtung = "nein"
        End If

        With ListView1
            ' Clear removes both the columns and the items, so the list starts without a header
            ' before the two columns are added again.
            .Clear()
            .Columns.Add("Eigenschaft", 150, HorizontalAlignment.Left)
            ' The two widths add up to 532 pixels, which fits inside the 536-pixel list without a
            ' horizontal scroll bar.
            .Columns.Add("Wert", 382, HorizontalAlignment.Left)
        End With

        P01_ZeileAusgeben("PlanEx-Anlage", GlAnl_Name)
        P01_ZeileAusgeben("EEP-Anlage (gelesen)", GlAnl_EEPAnlage)
        P01_ZeileAusgeben("EEP-Anlage (neu)", AnlNeu)
        P01_ZeileAusgeben("Ausrichtung", Ausrichtung)
        ' ZugInd is shown unformatted, through its plain ToString.
        P01_ZeileAusgeben("Züge der EEP-Anlage", ZugInd.ToString)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Each call adds one row, with the property in the first column and its value as the single
    ''' subitem, so rows appear in the order of the calls in Form18_Load.
    ''' </summary>
    Private Sub P01_ZeileAusgeben(ByVal Eigenschaft As String, ByVal Wert As String)

        Dim ListViewItem1 As New ListViewItem(Eigenschaft)

        ListViewItem1.SubItems.Add(Wert)
        ListView1.Items.Add(ListViewItem1)

    End Sub

End Class
