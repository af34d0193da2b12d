Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Meldungsfenster hinter P99_FehlerBehandlung. Zeigt Fehl_Art, Fehl_Code und den Text zum Code
''' aus Einstellungen\Fehlertexte.txt (Platzhalter %1 .. %6 = Fehl_Inserts(0) .. (5)), bei
''' Fehl_Detail die Details mit Kopier-Button, und entweder die Options-Buttons
''' Fehl_KzOpt1..3 / Fehl_TextOpt1..3 (Rückgabe in Fehl_RetOpt1..3) oder einen OK-Button.
''' </summary>
Partial Public Class Form28
    Inherits System.Windows.Forms.Form

#Region "Designer"
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1  (Meldungsart)
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 22)
        Me.Label1.TabIndex = 0
        '
        'Label2  (Code)
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(330, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(170, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3  (Meldungstext)
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 44)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(484, 96)
        Me.Label3.TabIndex = 2
        '
        'TextBox1  (Details)
        '
        Me.TextBox1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(16, 148)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(484, 76)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.TabStop = False
        '
        'Button4  (Details kopieren)
        '
        Me.Button4.Location = New System.Drawing.Point(16, 236)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(120, 26)
        Me.Button4.TabIndex = 8
        Me.Button4.Text = "Details kopieren"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button1  (Option 1)
        '
        Me.Button1.Location = New System.Drawing.Point(160, 236)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(106, 26)
        Me.Button1.TabIndex = 4
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2  (Option 2)
        '
        Me.Button2.Location = New System.Drawing.Point(277, 236)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(106, 26)
        Me.Button2.TabIndex = 5
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3  (Option 3)
        '
        Me.Button3.Location = New System.Drawing.Point(394, 236)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(106, 26)
        Me.Button3.TabIndex = 6
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button5  (OK)
        '
        Me.Button5.Location = New System.Drawing.Point(394, 236)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(106, 26)
        Me.Button5.TabIndex = 7
        Me.Button5.Text = "OK"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Form28
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(516, 274)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form28"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    ''' <summary>
    ''' The order of steps matters. The return flags are reset first, then the kind and text are
    ''' set, the details are shown or the buttons are moved up, and the option or OK buttons are
    ''' chosen last.
    ''' </summary>
    Private Sub Form28_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ArtText As String
        Dim MeldText As String = ""
        Dim i As Short

        ' Die Rückgabewerte gelten nur für diese Meldung.
        Fehl_RetOpt1 = False
        Fehl_RetOpt2 = False
        Fehl_RetOpt3 = False

        ' An unknown Fehl_Art is shown as "Hinweis", the same as "H".
        Select Case Fehl_Art
            Case "A"c : ArtText = "Abbruch"
            Case "E"c : ArtText = "Fehler"
            Case "F"c : ArtText = "Frage"
            Case "H"c : ArtText = "Hinweis"
            Case "M"c : ArtText = "Meldung"
            Case "W"c : ArtText = "Warnung"
            Case Else : ArtText = "Hinweis"
        End Select
        ' The title combines kind and code. For example, Fehl_Art "W" gives "Warnung", two spaces,
        ' then Fehl_Code.
        Me.Text = ArtText & "  " & Fehl_Code
        Label1.Text = ArtText
        Label2.Text = "Code: " & Fehl_Code

        '---- Meldungstext zum Code holen und Inserts einsetzen
        P01_FehlerTextHolen(Fehl_Code, MeldText)
        ' A code with no text still yields a readable message. That fallback contains no
        ' placeholders, so the replace loop leaves it unchanged.
        If MeldText = "" Then
            MeldText = "Zum Code " & Fehl_Code & " ist kein Meldungstext vorhanden."
        End If
        ' Von hinten nach vorne, damit %1 nicht den Anfang eines höheren Platzhalters ersetzt.
        For i = CShort(UBound(Fehl_Inserts)) To 0 Step -1
            ' Replace substitutes every occurrence of the placeholder, for example i = 0 replaces
            ' all "%1". Appending "" turns a Nothing insert into an empty string.
            MeldText = Replace(MeldText, "%" & (i + 1).ToString, Fehl_Inserts(i) & "")
        Next i
        Label3.Text = MeldText

        '---- Details
        TextBox1.Visible = Fehl_Detail
        Button4.Visible = Fehl_Detail
        ' The details text is built from the final message, after the placeholders have been
        ' replaced.
        If Fehl_Detail Then
            TextBox1.Text = "Code:     " & Fehl_Code & vbCrLf & _
                            "Art:      " & ArtText & vbCrLf & _
                            "Meldung:  " & MeldText & vbCrLf & _
                            "Anlage:   " & GlAnl_Name & vbCrLf & _
                            "Version:  " & Pgm_Version & vbCrLf & _
                            "Zeit:     " & Date.Now.ToString
        Else
            ' Ohne Details rücken die Buttons an die Stelle der Detailanzeige.
            Dim Hub As Integer = Button5.Top - TextBox1.Top
            ' Hub is the distance from the details box down to the button row. With the designer
            ' positions that is 236 - 148 = 88, so the buttons move up to 148. Button4 is not
            ' moved because it is hidden in this case.
            Button1.Top -= Hub : Button2.Top -= Hub : Button3.Top -= Hub : Button5.Top -= Hub
            ' The form shrinks by the same amount, so no empty band is left below the buttons.
            Me.Height -= Hub
        End If

        '---- Options-Buttons oder OK
        Button1.Visible = Fehl_KzOpt1 : Button1.Text = Fehl_TextOpt1
        Button2.Visible = Fehl_KzOpt2 : Button2.Text = Fehl_TextOpt2
        Button3.Visible = Fehl_KzOpt3 : Button3.Text = Fehl_TextOpt3
        ' The OK button appears only when no option is offered. Only in that case does Enter map
        ' to it through AcceptButton.
        If Fehl_KzOpt1 Or Fehl_KzOpt2 Or Fehl_KzOpt3 Then
            Button5.Visible = False
        Else
            Button5.Visible = True
            Me.AcceptButton = Button5
        End If
    End Sub

    ''' <summary>
    ''' Sucht in Einstellungen\Fehlertexte.txt die Zeile "Code TAB Text". Ohne Datei oder ohne
    ''' passende Zeile bleibt Text leer.
    ''' </summary>
    Private Sub P01_FehlerTextHolen(ByVal Code As String, ByRef Text As String)
        ' Returns the text of the first line whose part before the first tab equals Code. The
        ' caller checks for an empty result.
        Dim DatNa As String = Pfad_PlanEx & "Einstellungen\Fehlertexte.txt"
        Dim Zeile As String
        Dim Tab As Integer

        Text = ""
        ' If the file is missing, Text stays empty and the caller's fallback message is used.
        If File.Exists(DatNa) = False Then Exit Sub

        Dim objReader As StreamReader = File.OpenText(DatNa)
        Do While objReader.Peek() > -1
            Zeile = objReader.ReadLine()
            ' InStr is 1-based and returns 0 when there is no tab. Tab > 1 therefore skips lines
            ' without a tab and lines with an empty code. For example, "E12" TAB "Text" gives Tab
            ' = 4, code "E12", and text from position 5.
            Tab = InStr(Zeile, vbTab)
            If Tab > 1 Then
                If Mid(Zeile, 1, Tab - 1) = Code Then
                    Text = Mid(Zeile, Tab + 1)
                    ' The first match wins, so later lines with the same code are never read.
                    Exit Do
                End If
            End If
        Loop
        objReader.Close()
    End Sub

    ''' <summary>
    ''' Form.Close also reports CloseReason.UserClosing. This is why each option button sets its
    ''' flag before calling Close; otherwise this check would cancel the close.
    ''' </summary>
    Private Sub Form28_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Eine Frage mit Options-Buttons wird nur über einen dieser Buttons beantwortet.
        If e.CloseReason = CloseReason.UserClosing And (Fehl_KzOpt1 Or Fehl_KzOpt2 Or Fehl_KzOpt3) Then
            ' Closing with the window's close box or Alt+F4 is refused until an option flag is
            ' set.
            If Not (Fehl_RetOpt1 Or Fehl_RetOpt2 Or Fehl_RetOpt3) Then e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The flag is set before Close so that FormClosing lets the form close, and the caller can
    ''' read the choice afterwards.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Fehl_RetOpt1 = True
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Fehl_RetOpt2 = True
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Fehl_RetOpt3 = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the same text shown in the details box. The button is visible only when the details
    ''' are.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Clipboard.SetText(TextBox1.Text)
    End Sub

    ''' <summary>
    ''' This button is visible only when no option is offered, so FormClosing never blocks this
    ''' close.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

End Class
