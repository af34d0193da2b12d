' Sets up a settings dialog from shared program state and records the user's choices in private
' fields. On load it shows the main image size, hides the fifth tab's controls when GBS is not
' available, and offsets the window on screens larger than 1024 by 768. It fills five signal lists
' from the same shared array, then calls P04_SignaleUebernehmen and P01_FormFelderFuellen. Eight
' radio buttons set a base-colour number, and a check box sets a constant-grid flag.
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class Form5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes a value from 1 to 8, written only by the radio-button handlers below, and stays 0
    ''' until one of them runs.
    ''' </summary>
    Private GrundFarbeNr As Byte
    Private KonstRaster As Boolean
    Private BildBreite As Short
    Private BildHöhe As Short

    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox

    Private Sub Form5_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Position As Point
        Dim i As Short

        ' Excess of the main image over 1024 by 768. For example, 1280 by 1024 gives 256 and 256.
        DiffBreite = PlanEx_Main.BildBreite - 1024
        DiffHöhe = PlanEx_Main.BildHöhe - 768

        TextBox19.Text = PlanEx_Main.BildBreite.ToString
        TextBox20.Text = PlanEx_Main.BildHöhe.ToString

        ' Leaves TabPage5 in place but blanks its title and hides its contents.
        If GBS_Verfuegbar = False Then 'nur für den Fall, daß Benutzer die GBS inzwischen deaktiviert hat
            TabPage5.Text = ""
            PictureBox14.Visible = False
            GroupBox16.Visible = False
            GroupBox17.Visible = False
            GroupBox18.Visible = False
            GroupBox20.Visible = False
        End If

        ' Only the width is tested, so the vertical offset follows DiffHöhe even when that is zero
        ' or negative. With 256 and 256 the window moves to (478, 168).
        If DiffBreite > 0 Then
            Position = New Point(CInt(350 + (DiffBreite / 2)), CInt(40 + (DiffHöhe / 2)))
            Me.Location = Position
        End If

        ComboBox1.BeginUpdate()
        ' The loop bound is inclusive, so each list gets SignaleAnz + 1 entries. The stored index
        ' set afterwards must lie between 0 and SignaleAnz, or setting SelectedIndex throws.
        For i = 0 To SignaleAnz
            ComboBox1.Items.Add(Signale(i))
        Next
        ComboBox1.EndUpdate()
        ComboBox1.SelectedIndex = SigIndA_E

        ComboBox2.BeginUpdate()
        For i = 0 To SignaleAnz
            ComboBox2.Items.Add(Signale(i))
        Next
        ComboBox2.EndUpdate()
        ComboBox2.SelectedIndex = SigIndA_A

        ComboBox3.BeginUpdate()
        For i = 0 To SignaleAnz
            ComboBox3.Items.Add(Signale(i))
        Next
        ComboBox3.EndUpdate()
        ComboBox3.SelectedIndex = SigIndA_KoE

        ComboBox4.BeginUpdate()
        For i = 0 To SignaleAnz
            ComboBox4.Items.Add(Signale(i))
        Next
        ComboBox4.EndUpdate()
        ComboBox4.SelectedIndex = SigIndA_KoA

        ComboBox5.BeginUpdate()
        For i = 0 To SignaleAnz
            ComboBox5.Items.Add(Signale(i))
        Next
        ComboBox5.EndUpdate()
        ComboBox5.SelectedIndex = SigIndA_Unsi

        ' Runs only after all five lists hold their entries and selections.
        Call P04_SignaleUebernehmen()

        Call P01_FormFelderFuellen()

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' CheckedChanged also fires when this button is unchecked, so the number is set without
        ' testing Checked. The same holds for the other seven handlers.
        GrundFarbeNr = 1
        ' Every colour choice resets this preview to Silver.
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        GrundFarbeNr = 2
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged
        GrundFarbeNr = 3
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton4.CheckedChanged
        GrundFarbeNr = 4
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton5.CheckedChanged
        GrundFarbeNr = 5
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton6.CheckedChanged
        GrundFarbeNr = 6
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        GrundFarbeNr = 7
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub RadioButton8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        GrundFarbeNr = 8
        PictureBox13.BackColor = Color.Silver
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' KonstRaster always mirrors the check box state.
        If CheckBox1.Checked = True Then
            KonstRaster = True
        Else
            KonstRaster = False
        End If
    End Sub

End Class
