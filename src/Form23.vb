Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Gleisparameter berechnen (aus Form8_DienstPlan, Menü "Gleisparameter berechnen"). Rechnet zu
''' Abzweigwinkel, Gleisabstand und Radius mit P95_GleisParameterBerechnen die Gleis- und
''' Weichenstücklängen aus und zeigt sie an. Die Anlage selbst bleibt unverändert: die
''' Objektlänge, die P95 nebenbei setzt, wird wiederhergestellt (wie in Form5).
''' </summary>
Partial Public Class Form23
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Its two columns, piece name and length, are created in Form23_Load; P01_Berechnen refills
    ''' only the rows.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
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
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Button2 = New System.Windows.Forms.Button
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
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 108)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Planungsausrichtung"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(150, 20)
        Me.Label1.Text = "Abzweigwinkel (Grad)"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(168, 21)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(80, 20)
        Me.TextBox1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 20)
        Me.Label2.Text = "Gleisabstand (m)"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(168, 49)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(80, 20)
        Me.TextBox2.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 20)
        Me.Label3.Text = "Radius (m)"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(168, 77)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(80, 20)
        Me.TextBox3.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(330, 72)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(98, 28)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Berechnen"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(12, 128)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(440, 250)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(362, 388)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Schließen"
        '
        'Form23
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(464, 428)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form23"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gleisparameter berechnen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private Sub Form23_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With ListView1
            ' Clear removes the columns as well as the items, so the two columns are added to an
            ' empty header.
            .Clear()
            .Columns.Add("Gleisstück", 330, HorizontalAlignment.Left)
            .Columns.Add("Länge (m)", 100, HorizontalAlignment.Right)
        End With

        ' Vorbelegung mit der Ausrichtung der aktuellen Anlage
        TextBox1.Text = GlAnl_Winkel.ToString("#0.0###")
        ' These formats show a fixed number of decimals plus any further non-zero ones, so a
        ' distance of 4.5 shows as 4.50 and a radius of 300 as 300. Both formatting here and
        ' Convert.ToSingle in P01_Berechnen use the current culture, so the text reads back in the
        ' same notation.
        TextBox2.Text = GlAnl_Abstand.ToString("##0.00##")
        TextBox3.Text = GlAnl_Radius.ToString("###0.##")

        ' Calculating at once fills the table for the current layout before the user changes
        ' anything.
        P01_Berechnen()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        P01_Berechnen()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

    '================================================================================================
    '   Eingaben prüfen, P95 rechnen lassen und die Längen anzeigen
    '================================================================================================
    Private Sub P01_Berechnen()

        ' The same flag is handed to all three range checks and tested only after the last one, so
        ' a flag set by any of them stops the calculation.
        Dim FehlerInEingabe As Boolean = False
        Dim Winkel, Abstand, Radius As Single
        Dim BauLaenge As Decimal
        Dim FehlerGrund As Byte
        Dim FehlerWert As Single

        ' Rows are cleared first, so after rejected input or a P95 error the table stays empty
        ' instead of showing old values.
        ListView1.Items.Clear()

        ' Grenzen wie in den Programmeinstellungen (Form5)
        Call P93_GrenzwertPruefung(TextBox1.Text, 3.0, 19.201, FehlerInEingabe)        'Winkel
        Call P93_GrenzwertPruefung(TextBox2.Text, 3.0, 15.0, FehlerInEingabe)          'Gleisabstand
        Call P93_GrenzwertPruefung(TextBox3.Text, 50.0, 1000, FehlerInEingabe)         'Radius
        If FehlerInEingabe = True Then
            ' P98 resets the error fields before the type, code and detail flag are set, and P99
            ' then reports them.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "E"
            Fehl_Code = "E-F23-BT100"
            Fehl_Detail = True
            P99_FehlerBehandlung()
            Exit Sub
        End If

        ' These conversions run only when none of the checks set the flag.
        Winkel = Convert.ToSingle(TextBox1.Text)
        Abstand = Convert.ToSingle(TextBox2.Text)
        Radius = Convert.ToSingle(TextBox3.Text)

        ' Probe-Rechnung: die Objektlänge der Anlage bleibt erhalten. Nicht berechenbare
        ' Ausrichtungen meldet P95 selbst (E-C01-P9500).
        BauLaenge = GlAnl_LaengeObj
        ' GlAnl_LaengeObj is saved before this call and written back right after it, ahead of the
        ' error test, so the layout's object length is restored on success and on failure alike.
        Call P95_GleisParameterBerechnen(Winkel, Abstand, Radius, 1, FehlerGrund, FehlerWert)
        GlAnl_LaengeObj = BauLaenge
        If KzSymbolFehler = True Then Exit Sub

        ' Each row's value comes from P96 by its code; combined codes such as GGG-WGL are passed
        ' as text in the same way.
        P02_ZeileAusgeben("Gerades Gleis - Gesamtlänge", "GGG")
        P02_ZeileAusgeben("Diagonales Gleis - Gesamtlänge", "GGD")
        P02_ZeileAusgeben("Weiche - Gerade kurz", "WGK")
        P02_ZeileAusgeben("Weiche - Gerade lang", "WGL")
        P02_ZeileAusgeben("Weiche - Diagonale", "WD")
        P02_ZeileAusgeben("Diagonale Mitte", "MD")
        P02_ZeileAusgeben("Bogen", "B")
        P02_ZeileAusgeben("Gerade oberer Schenkel (GGG - WGL)", "GGG-WGL")
        P02_ZeileAusgeben("Gerade unterer Schenkel (GGG - WGK)", "GGG-WGK")
        P02_ZeileAusgeben("Diagonale ohne Weiche (GGD - WD)", "GGD-WD")
        P02_ZeileAusgeben("Gerade ohne beide kurzen Weichenstücke", "GGG-WKZ")
        ' The last three rows read Sehnen_Laenge, Hoehe_Diff and Mittel_Laenge_Gerade directly
        ' from the shared variables instead of going through P96.
        P03_WertAusgeben("Sehne des Bogens", Sehnen_Laenge)
        P03_WertAusgeben("Höhendifferenz des Bogens", Hoehe_Diff)
        P03_WertAusgeben("Mittlere Länge gerade", Mittel_Laenge_Gerade)

    End Sub

    Private Sub P02_ZeileAusgeben(ByVal Text As String, ByVal Parm As String)

        Dim Wert As Single

        ' Wert starts at 0 and is read after the call, so the row shows whatever value P96 leaves
        ' in it.
        P96_ParamterVariablenEinsetzen(Parm, Wert)
        P03_WertAusgeben(Text, Wert)

    End Sub

    Private Sub P03_WertAusgeben(ByVal Text As String, ByVal Wert As Double)

        Dim ListViewItem1 As New ListViewItem(Text)

        ' The value is shown with exactly four decimals, so 12.5 becomes 12.5000 and 0.25 becomes
        ' 0.2500; a Single from P02 is widened to Double first.
        ListViewItem1.SubItems.Add(Wert.ToString("##0.0000"))
        ListView1.Items.Add(ListViewItem1)

    End Sub

End Class
