Option Strict Off
Option Explicit On

''' <summary>
''' Antrag auf Freischaltung per E-Mail (CIDArt = "M"): den Antragstext (FormAntrag) in einer
''' neuen E-Mail im Mailprogramm öffnen; der Text kann auch kopiert werden.
''' </summary>
Public Class Form38
    Inherits FormAntrag

    Friend WithEvents Button2 As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label1.Text = "Freischaltung per E-Mail beantragen"
        Me.Label2.Text = "Bitte die Angaben ausfüllen und ""E-Mail erstellen"" wählen. Der Antragstext wird in eine neue E-Mail übernommen; " & _
                         "bitte an die in der Programmdokumentation genannte Adresse für Freischaltungen senden."
        Me.Button1.Text = "E-Mail erstellen"
        '
        'Button2  (Kopieren): wie Button1 und Button3, die FormAntrag schon an die Schrift angepasst hat,
        'mittig zwischen beiden
        '
        Me.Button2.Location = New System.Drawing.Point((Me.Button1.Left + Me.Button3.Left) \ 2, Me.Button1.Top)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = Me.Button1.Size
        Me.Button2.TabIndex = 14
        Me.Button2.Text = "Antragstext kopieren"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Controls.Add(Me.Button2)
        Me.Name = "Form38"
        Me.Text = "Freischaltung per E-Mail"
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MailTxt As String = ""

        P01_AntragErstellen(MailTxt)
        ' "#" trennt die Teile des Antragstexts und muss in der mailto-Adresse maskiert werden.
        AdresseOeffnen("mailto:?subject=" & Uri.EscapeDataString("Antrag auf Freischaltung") & _
                       "&body=" & Uri.EscapeDataString(MailTxt))
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim MailTxt As String = ""

        P01_AntragErstellen(MailTxt)
        Clipboard.SetText(MailTxt)
    End Sub

End Class
