Public Class Form22
    Dim P As New PlanEx_Main
    Private Sub Form22_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PlanEx_Main.DiffBreite = PlanEx_Main.BildBreite - 1024                      ' 1024 x 768 ist das Grundformat für die Anordnung des Designs
        PlanEx_Main.DiffHöhe = PlanEx_Main.BildHöhe - 768                           ' Dieses Fenster wird auf dem MONITOR genau in die Mitte gesetzt

        ' Because of Or, an axis smaller than the base format gets a negative offset.
        If PlanEx_Main.DiffBreite > 0 Or PlanEx_Main.DiffHöhe > 0 Then
            ' The designer position 265,180 suits 1024 x 768; half the surplus is added, so 1280 x
            ' 1024 gives 393,308.
            Location = New Point(265 + PlanEx_Main.DiffBreite / 2, 180 + PlanEx_Main.DiffHöhe / 2)
        End If
        '
        Label13.Text = PlanEx_Main.Pgm_Version                          ' Das Symbol anzeigen
        ' Image.FromFile throws if the icon file is missing.
        PictureBox1.Image = BildVonDatei(PlanEx_Main.Pfad_PlanEx & "Symbole\Sym_Port.jpg")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub Label8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label8.Click

    End Sub
End Class
