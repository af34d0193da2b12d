Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Individuelle Signale (aus Form8_DienstPlan, Menü "Individuelle Signale"). Listet die Start- und
''' Zielgleise (StaZi_*, 0..51 bis zum ersten freien Eintrag) mit ihrem Signal und lässt jedem
''' Gleis ein Signal aus dem EEP-Signalkatalog (Signale, von Form3_Main gelesen) zuordnen.
''' OK schreibt die Namen nach StaZi_Signal und liest mit P80 die Signalfunktionen neu ein; die
''' Detailanzeige baut Form8 danach selbst neu auf.
''' </summary>
Partial Public Class Form30
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button

    ' Arbeitskopie der Signalnamen, erst OK überträgt sie nach StaZi_Signal
    Private SigNeu(51) As String
    ''' <summary>
    ''' Count of leading entries before the first X value of 255, from 0 to 52; every loop over
    ''' SigNeu and the list rows stops below it.
    ''' </summary>
    Private AnzGleise As Short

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
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(520, 32)
        Me.Label1.Text = "Gleise auswählen (Mehrfachauswahl möglich), Signal wählen und zuordnen."
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(12, 44)
        Me.ListView1.MultiSelect = True
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(520, 300)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 350)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(520, 56)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Signal"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(12, 22)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(370, 21)
        Me.ComboBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(392, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(116, 28)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Zuordnen"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(346, 416)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 28)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "OK"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(442, 416)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(90, 28)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Abbrechen"
        '
        'Form30
        '
        Me.CancelButton = Me.Button3
        Me.ClientSize = New System.Drawing.Size(544, 456)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form30"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Individuelle Signale"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' SigNeu must be filled before P01_ListeAufbauen runs, because the rows show this working copy
    ''' and not StaZi_Signal.
    ''' </summary>
    Private Sub Form30_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim i As Short

        With ListView1
            .Clear()
            .Columns.Add("Gleis", 50, HorizontalAlignment.Center)
            .Columns.Add("X / Y", 80, HorizontalAlignment.Center)
            .Columns.Add("Richtung", 70, HorizontalAlignment.Center)
            .Columns.Add("Signal", 300, HorizontalAlignment.Left)
        End With

        ComboBox1.Items.Clear()
        If Signale IsNot Nothing Then
            ' The bound is inclusive, so a SignaleAnz of 3 gives four entries, Signale(0) to
            ' Signale(3).
            For i = 0 To SignaleAnz
                ComboBox1.Items.Add(Signale(i))
            Next
        End If

        ' Einträge laufen ab 0 lückenlos; 255 beendet die Liste (wie P80)
        AnzGleise = 0
        For i = 0 To 51
            ' With entries 0 to 2 set and X(3) = 255, AnzGleise ends at 3; X(0) = 255 leaves the
            ' list empty, and with no 255 all 52 entries count.
            If StaZi_Gleis_X(i) = 255 Then Exit For
            SigNeu(i) = StaZi_Signal(i)
            AnzGleise = i + 1
        Next

        P01_ListeAufbauen()

    End Sub

    ''' <summary>
    ''' Row n always stands for entry n, which the selection and assign handlers rely on when they
    ''' use row indices as array indices.
    ''' </summary>
    Private Sub P01_ListeAufbauen()

        Dim i As Short
        Dim Gleis As Byte
        Dim Buchst As Char
        Dim Zeile As ListViewItem

        ListView1.Items.Clear()
        For i = 0 To AnzGleise - 1
            Gleis = i
            P94_BuchstabenKennungErmitteln(Gleis, Buchst)
            Zeile = New ListViewItem(CStr(Buchst))
            ' Three-digit padding, so X = 7 and Y = 12 show as 007 / 012.
            Zeile.SubItems.Add(StaZi_Gleis_X(i).ToString("000") & " / " & StaZi_Gleis_Y(i).ToString("000"))
            Zeile.SubItems.Add(CStr(StaZi_GleisRicht(i)))
            Zeile.SubItems.Add(SigNeu(i))
            ListView1.Items.Add(Zeile)
        Next

    End Sub

    ' Beim Anklicken eines Gleises dessen Signal in der Auswahl zeigen
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

        ' The event also fires when the selection is cleared; with several rows marked, only the
        ' first one sets the combo box.
        If ListView1.SelectedIndices.Count = 0 Then Exit Sub
        Dim i As Integer = ListView1.SelectedIndices(0)
        ' In Visual Basic an empty string equals Nothing, so tracks without a signal leave the
        ' combo box as it is; a name not in the catalog gives -1 and clears the selection.
        If SigNeu(i) <> Nothing Then ComboBox1.SelectedIndex = ComboBox1.FindStringExact(SigNeu(i))

    End Sub

    ' Zuordnen: gewähltes Signal an alle markierten Gleise
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Beeps instead of assigning when no row is marked or no signal is chosen.
        If ListView1.SelectedIndices.Count = 0 Or ComboBox1.SelectedIndex < 0 Then
            Beep()
            Exit Sub
        End If

        For Each i As Integer In ListView1.SelectedIndices
            SigNeu(i) = ComboBox1.Text
            ' Subitem 3 is the Signal column; only the working copy and the display change here,
            ' while StaZi_Signal waits for OK.
            ListView1.Items(i).SubItems(3).Text = ComboBox1.Text
        Next

    End Sub

    ' OK: Signale übernehmen und ihre Funktionen (Stellungsnamen) neu einlesen
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim i As Short
        Dim KzGeaendert As Boolean = False

        For i = 0 To AnzGleise - 1
            If SigNeu(i) <> StaZi_Signal(i) Then
                StaZi_Signal(i) = SigNeu(i)
                KzGeaendert = True
            End If
        Next

        If KzGeaendert Then
            ' The signal functions are reread and the change flag set only when at least one name
            ' differs; an unchanged OK just closes.
            P80_SignalDetailsErmitteln()
            KzVeraendert = True
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closing drops SigNeu, so StaZi_Signal keeps its old names; Escape does the same through
    ''' CancelButton.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Me.Close()

    End Sub

End Class
