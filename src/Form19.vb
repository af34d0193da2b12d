Option Strict Off
Option Explicit On

Imports System.Xml
Imports PLX261.PlanEx_Main

''' <summary>
''' Kontakte ermitteln (aus Form12_Automatic, Menü Extras). Liest die eingelesene EEP-Anlage
''' (GlAnl_EEPAnlage) und zeigt ihre Kontakte mit dem Kontakt-Ziel, das sie schalten: eine Weiche
''' (Gleis mit Element KontaktZiel) oder ein Signal (Meldung mit Key_Id und KontaktZiel). Mit einer
''' Weichen-Gleis-ID bzw. Signal-Key_Id werden nur die Kontakte zu diesem Ziel angezeigt.
''' </summary>
Partial Public Class Form19
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ' Die gelesene EEP-Anlage
    Dim EEPDok As New XmlDocument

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
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(760, 60)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Kontakte suchen zu"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 24)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = "Weiche (Gleis-ID)"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(150, 24)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 2
        Me.RadioButton2.Text = "Signal (Key-ID)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(290, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "ID (leer = alle):"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(390, 23)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(510, 19)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Ermitteln"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.ListView1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(760, 420)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Kontakte der EEP-Anlage"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(12, 22)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(736, 384)
        Me.ListView1.TabIndex = 6
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 514)
        Me.Label2.Name = "Label2"
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(682, 508)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Schließen"
        '
        'Form19
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(784, 548)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form19"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Kontakte ermitteln"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private Sub Form19_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' No exception handling surrounds the reading, so a missing or malformed file raises its
        ' exception out of the Load event.
        Dim xrd As New XmlTextReader(GlAnl_EEPAnlage)

        ' Wie P10/P92: keine externen Ressourcen (DTD) auflösen
        xrd.XmlResolver = Nothing
        EEPDok.Load(xrd)
        ' After this the file is held only in EEPDok, and every later search through Button1 works
        ' on this copy without reading the file again.
        xrd.Close()

        GroupBox2.Text = "Kontakte der EEP-Anlage " & GlAnl_EEPAnlage

        ' The eight columns match the order in which P01_KontakteAnzeigen adds the subitems, and
        ' their widths total 690 pixels within the 736-pixel list.
        With ListView1
            .Clear()
            .Columns.Add("Lfd.Nr.", 50, HorizontalAlignment.Center)
            .Columns.Add("Gleissystem", 75, HorizontalAlignment.Center)
            .Columns.Add("Gleis-ID", 65, HorizontalAlignment.Center)
            .Columns.Add("Position", 75, HorizontalAlignment.Center)
            .Columns.Add("Kontakt-Ziel", 75, HorizontalAlignment.Center)
            .Columns.Add("Schaltet", 130, HorizontalAlignment.Left)
            .Columns.Add("Filter", 170, HorizontalAlignment.Left)
            .Columns.Add("Route", 50, HorizontalAlignment.Center)
        End With

        ' On opening, TextBox1 is empty, so this first call lists every contact without a filter.
        P01_KontakteAnzeigen()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        P01_KontakteAnzeigen()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' The method makes two passes over EEPDok: first it maps every KontaktZiel number to the
    ''' switch or signal that owns it, and then it lists the Kontakt elements, optionally keeping
    ''' only those whose target was matched by the search ID.
    ''' </summary>
    Private Sub P01_KontakteAnzeigen()

        ' If two KontaktZiel elements carry the same number, the later one in document order
        ' overwrites the earlier text.
        Dim ZielText As New Dictionary(Of Long, String)       'Kontakt-Ziel -> geschaltetes Objekt
        Dim ZielGesucht As New List(Of Long)                  'Kontakt-Ziele der gesuchten ID
        Dim Such_Id As String = Trim(TextBox1.Text)
        Dim Knoten As XmlNode
        Dim ZielKnoten As XmlNode
        Dim Gleis As XmlNode
        Dim Ziel As Long
        Dim Objekt As String
        Dim KzSignal As Boolean
        Dim Anz As Integer = 0
        Dim ListViewItem1 As ListViewItem

        ' 1. Die Kontakt-Ziele der Anlage: Element "KontaktZiel" direkt im Gleis (Weiche) oder
        '    in einer Meldung (Signal)
        For Each ZielKnoten In EEPDok.SelectNodes("//KontaktZiel")
            ' Val reads the leading number and gives 0 for text that is not a number, so "12"
            ' becomes 12 and an empty element becomes target 0.
            Ziel = CLng(Val(ZielKnoten.InnerText))
            Knoten = ZielKnoten.ParentNode
            ' Only a parent named Meldung counts as a signal, and every other parent is treated as
            ' a switch.
            KzSignal = (Knoten.Name = "Meldung")
            If KzSignal Then
                Objekt = "Signal " & P02_Attribut(Knoten, "Key_Id")
            Else
                Objekt = "Weiche " & P02_Attribut(Knoten, "GleisID")
            End If
            ZielText(Ziel) = Objekt

            If Such_Id <> "" Then
                ' The ID is compared as exact text, so "7" does not match an attribute written as
                ' "07".
                If RadioButton1.Checked And Not KzSignal And P02_Attribut(Knoten, "GleisID") = Such_Id Then ZielGesucht.Add(Ziel)
                If RadioButton2.Checked And KzSignal And P02_Attribut(Knoten, "Key_Id") = Such_Id Then ZielGesucht.Add(Ziel)
            End If
        Next

        ' 2. Die Kontakte mit ihrem Kontakt-Ziel
        ListView1.Items.Clear()
        For Each Knoten In EEPDok.SelectNodes("//Kontakt")
            ' Here the target comes from the Kontakt's attribute, whereas the first pass read it
            ' from element text; a missing attribute gives target 0.
            Ziel = CLng(Val(P02_Attribut(Knoten, "KontaktZiel")))
            ' If the search ID matched nothing, ZielGesucht is empty and every contact is skipped,
            ' so the count stays 0.
            If Such_Id <> "" And Not ZielGesucht.Contains(Ziel) Then Continue For

            Gleis = Knoten.ParentNode
            Anz = Anz + 1
            ' The running number is padded to four digits, so 7 is shown as "0007".
            ListViewItem1 = New ListViewItem(Anz.ToString("0000"))
            ' When no Gleissystem ancestor exists, SelectSingleNode returns Nothing, and
            ' P02_Attribut turns that into an empty cell.
            ListViewItem1.SubItems.Add(P02_Attribut(Knoten.SelectSingleNode("ancestor::Gleissystem[1]"), "GleissystemID"))
            ListViewItem1.SubItems.Add(P02_Attribut(Gleis, "GleisID"))
            ListViewItem1.SubItems.Add(P02_Attribut(Knoten, "Position"))
            ListViewItem1.SubItems.Add(Ziel.ToString)
            ' A contact whose target number has no KontaktZiel element gets an empty "Schaltet"
            ' column.
            If ZielText.ContainsKey(Ziel) Then
                ListViewItem1.SubItems.Add(ZielText(Ziel))
            Else
                ListViewItem1.SubItems.Add("")
            End If
            ListViewItem1.SubItems.Add(P02_Attribut(Knoten, "NameFilter"))
            ListViewItem1.SubItems.Add(P02_Attribut(Knoten, "Route"))
            ListView1.Items.Add(ListViewItem1)
        Next

        Label2.Text = Anz.ToString & " Kontakt(e) gefunden"
        If Anz = 0 Then Beep()

    End Sub

    ''' <summary>
    ''' Wert des Attributs, "" wenn der Knoten oder das Attribut fehlt.
    ''' </summary>
    Private Function P02_Attribut(ByVal Knoten As XmlNode, ByVal Name As String) As String

        ' These checks let callers pass the result of a node lookup directly, including Nothing,
        ' and nodes such as text nodes whose Attributes collection is Nothing.
        If Knoten Is Nothing Then Return ""
        If Knoten.Attributes Is Nothing Then Return ""
        If Knoten.Attributes(Name) Is Nothing Then Return ""
        Return Knoten.Attributes(Name).Value

    End Function

End Class
