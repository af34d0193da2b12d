Option Strict Off
Option Explicit On

''' <summary>
''' Antrag auf Freischaltung per Post (CIDArt = "P"): den Antrag (FormAntrag) mit allen Angaben
''' ausdrucken.
''' </summary>
Public Class Form39
    Inherits FormAntrag

    ''' <summary>
    ''' The document and dialog are created in the constructor after MyBase.New. FormAntrag must
    ''' already have built Label1, Label2 and Button1, since their texts are overwritten here.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

    Public Sub New()
        MyBase.New()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.Label1.Text = "Freischaltung per Post beantragen"
        Me.Label2.Text = "Bitte die Angaben ausfüllen und ""Antrag drucken"" wählen. Der Ausdruck enthält alle Angaben und den Antragstext; " & _
                         "bitte an die in der Programmdokumentation genannte Anschrift für Freischaltungen senden."
        Me.Button1.Text = "Antrag drucken"
        '
        'PrintDocument1 / PrintDialog1
        '
        Me.PrintDocument1.DocumentName = "Antrag auf Freischaltung"
        ' The dialog is bound to this document, so the printer and settings chosen in it apply to
        ' PrintDocument1.Print.
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        Me.Name = "Form39"
        Me.Text = "Freischaltung per Post"
    End Sub

    ''' <summary>
    ''' Printing starts only when the print dialog returns OK; any other result prints nothing.
    ''' Print raises PrintPage, which draws the page.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MailTxt As String = ""

        P01_AntragErstellen(MailTxt)
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub

    ''' <summary>
    ''' Eine Seite: Überschrift, Angaben und der Antragstext in Zeilen zu 64 Zeichen.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim Schrift As New Font("Arial", 11)
        Dim Titel As New Font("Arial", 14, FontStyle.Bold)
        ' Courier New is fixed-width, so the 64-character pieces of the request text line up as
        ' even columns.
        Dim Fest As New Font("Courier New", 10)
        Dim x As Single = e.MarginBounds.Left
        Dim y As Single = e.MarginBounds.Top
        Dim Zeile As Short
        Dim Geraet As String

        ' RadioButton2 checked prints "Notebook"; any other state prints "Desktop-PC".
        If RadioButton2.Checked Then Geraet = "Notebook" Else Geraet = "Desktop-PC"
        ' Die Druckseite von libgdiplus (Mono außerhalb von Windows) misst in Punkt (1/72 Zoll) und
        ' übergeht PageUnit; MarginBounds und die Abstände hier sind wie unter Windows in 1/100 Zoll.
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then e.Graphics.ScaleTransform(0.72F, 0.72F)

        e.Graphics.DrawString("Antrag auf Freischaltung", Titel, Brushes.Black, x, y)
        ' Vertical steps are in 1/100 inch: 40 after the title, 22 per data line, 40 before the
        ' text heading, 24 after it and 18 per text line.
        y += 40
        e.Graphics.DrawString("Lizenz:          " & TextBox1.Text, Schrift, Brushes.Black, x, y) : y += 22
        e.Graphics.DrawString("Gerät:           " & Geraet, Schrift, Brushes.Black, x, y) : y += 22
        e.Graphics.DrawString("Vorname:         " & TextBox2.Text, Schrift, Brushes.Black, x, y) : y += 22
        e.Graphics.DrawString("Familienname:    " & TextBox3.Text, Schrift, Brushes.Black, x, y) : y += 22
        e.Graphics.DrawString("E-Mail-Adresse:  " & TextBox4.Text, Schrift, Brushes.Black, x, y) : y += 22
        e.Graphics.DrawString("Datum:           " & Date.Now.ToShortDateString, Schrift, Brushes.Black, x, y) : y += 40
        e.Graphics.DrawString("Antragstext:", Schrift, Brushes.Black, x, y) : y += 24
        ' The last index is (length − 1) \ 64, truncated toward zero. For 130 characters it is 129
        ' \ 64 = 2, giving three lines with characters 1–64, 65–128 and 129–130. For empty text,
        ' −1 \ 64 = 0, so one empty string is drawn.
        For Zeile = 0 To CShort((Len(TextBox5.Text) - 1) \ 64)
            ' Mid is 1-based, so line Zeile starts at character Zeile * 64 + 1.
            e.Graphics.DrawString(Mid(TextBox5.Text, Zeile * 64 + 1, 64), Fest, Brushes.Black, x, y)
            y += 18
        Next Zeile
        ' Everything is drawn on a single page with no continuation. Lines that fall below the
        ' page are not carried to a further page.
        e.HasMorePages = False
    End Sub

End Class
