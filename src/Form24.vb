Option Strict Off
Option Explicit On

Imports PLX261.PlanEx_Main

''' <summary>
''' Versionsfehler (aus Form12_Automatic.P96_BlockVersionsKontrolle). Ftext wählt den Text, bei
''' FDetails werden die Versions-Kennungen der PlanEx-Anlage (Anlage_Version, Plx_Kennung) und die
''' in der EEP-Anlage gefundenen Blöcke (VersKon_Gleise/SKA/SKG) aufgelistet.
''' </summary>
Partial Public Class Form24
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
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
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(16, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Versionsfehler"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(460, 64)
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.TextBox1.Location = New System.Drawing.Point(16, 130)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(460, 200)
        Me.TextBox1.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(386, 342)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "OK"
        '
        'Form24
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(492, 382)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form24"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Versionskontrolle"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Form12_Automatic.Ftext and FDetails are read once here, at Load, so the caller must set both
    ''' before the form is shown. Codes 1, 2, 3, 4, 6 and 7 each get a fixed text, and every other
    ''' value falls through to Case Else.
    ''' </summary>
    Private Sub Form24_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Select Case Form12_Automatic.Ftext
            Case 1
                Label2.Text = "Die eingelesene PlanEx-Anlage ist keine nach EEP exportierte Anlage. " & _
                              "Bitte die Anlage zuerst exportieren und die exportierte Anlage einlesen."
            Case 2
                Label2.Text = "Die Anzahl der Gleis-Blöcke in der EEP-Anlage stimmt nicht mit der Anzahl " & _
                              "der exportierten Gleis-Blöcke der PlanEx-Anlage überein."
            Case 3
                Label2.Text = "Die Anzahl der Schaltkasten-Blöcke (SK-Ablauf) in der EEP-Anlage stimmt " & _
                              "nicht mit dem Export der PlanEx-Anlage überein."
            Case 4
                Label2.Text = "Die Anzahl der Schaltkasten-Blöcke (SK-Gleisbildstellwerk) in der EEP-Anlage " & _
                              "stimmt nicht mit dem Export der PlanEx-Anlage überein."
            Case 6
                Label2.Text = "Mindestens ein Gleis-Block der EEP-Anlage stammt aus einem anderen Export " & _
                              "als die eingelesene PlanEx-Anlage."
            Case 7
                Label2.Text = "Mindestens ein Schaltkasten-Block der EEP-Anlage stammt aus einem anderen " & _
                              "Export als die eingelesene PlanEx-Anlage."
            ' Any other code still produces a message that quotes the number, for example Ftext =
            ' 5 gives "... (Fehler 5)".
            Case Else
                Label2.Text = "Die Versionen der PlanEx-Anlage und der EEP-Anlage passen nicht zusammen " & _
                              "(Fehler " & Form12_Automatic.Ftext.ToString & ")."
        End Select

        ' The details table is built only on request. Without it, the text box is hidden, but the
        ' dialog keeps its designed size.
        If Form12_Automatic.FDetails Then
            P01_DetailsAnzeigen()
        Else
            TextBox1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Button1 is also the form's CancelButton, so Esc ends up here as well.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Builds the whole details text in one StringBuilder: the PlanEx identifier, a blank line,
    ''' then one table per block kind. Each table gets the expected count from Anlage_Version and
    ''' the array of identifiers found, with its fill count.
    ''' </summary>
    Private Sub P01_DetailsAnzeigen()

        Dim Zeilen As New System.Text.StringBuilder

        ' Die Soll-Werte stehen an denselben Stellen von Anlage_Version, die P96 prüft.
        Zeilen.AppendLine("Kennung der PlanEx-Anlage: " & Form12_Automatic.Plx_Kennung)
        Zeilen.AppendLine()
        ' Mid is 1-based and takes two characters, so the expected counts are the text at
        ' positions 51-52, 54-55 and 57-58. They are shown as they stand, without being parsed
        ' into numbers.
        P02_TabelleAusgeben(Zeilen, "Gleis-Blöcke", Mid(Anlage_Version, 51, 2), _
                            Form12_Automatic.VersKon_Gleise, Form12_Automatic.VersKon_Gleise_Ind)
        P02_TabelleAusgeben(Zeilen, "SK-Ablauf-Blöcke", Mid(Anlage_Version, 54, 2), _
                            Form12_Automatic.VersKon_SKA, Form12_Automatic.VersKon_SKA_Ind)
        P02_TabelleAusgeben(Zeilen, "SK-Gleisbildstellwerk-Blöcke", Mid(Anlage_Version, 57, 2), _
                            Form12_Automatic.VersKon_SKG, Form12_Automatic.VersKon_SKG_Ind)

        ' The text box is filled once with the finished text rather than line by line.
        TextBox1.Text = Zeilen.ToString

    End Sub

    ''' <summary>
    ''' Writes one header line and then one numbered line for each of the first Anzahl entries of
    ''' Tabelle. Entries past Anzahl are never read. With Anzahl = 0 the loop makes no pass, so only
    ''' the header and the blank line appear.
    ''' </summary>
    Private Sub P02_TabelleAusgeben(ByVal Zeilen As System.Text.StringBuilder, ByVal Titel As String, _
                                    ByVal Soll As String, ByVal Tabelle() As String, ByVal Anzahl As Byte)

        Dim j As Short
        Dim Vermerk As String

        ' The found count is padded to two digits, for example 7 becomes "07", which lines it up
        ' with the two-character expected value.
        Zeilen.AppendLine(Titel & ": PlanEx-Anlage " & Soll & ", EEP-Anlage " & Anzahl.ToString("00"))
        For j = 0 To Anzahl - 1
            ' An entry counts as matching only if it equals Plx_Kennung exactly as a string. Every
            ' other entry gets the marker.
            If Tabelle(j) = Form12_Automatic.Plx_Kennung Then
                Vermerk = ""
            Else
                Vermerk = "  <-- abweichend"
            End If
            ' Numbering starts at 1, so j = 0 prints as "   01: " followed by the identifier.
            Zeilen.AppendLine("   " & (j + 1).ToString("00") & ": " & Tabelle(j) & Vermerk)
        Next
        ' The blank line separates this table from the next one.
        Zeilen.AppendLine()

    End Sub

End Class
