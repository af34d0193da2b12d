' A partial Windows Forms class for editing a layout; this part declares its menu items, group
' boxes, buttons, scroll bars, labels and text boxes with WithEvents, so handlers can attach to
' them through Handles clauses. It also holds a per-form PlanEx_Main object, two status flags and
' German message fragments for switching to another function. OnLoad sets up the open and save
' dialogs for .plx layout files before the Load event fires. The constructor builds the controls,
' and Dispose releases the components container.
Partial Public Class Form1_EditMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents KurzanleitungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HandbuchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TechnicalManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DemoAnlagenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GBSHandbuchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button38 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button36 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents HScrollBar3 As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button

    ''' <summary>
    ''' Created once for each form instance, when the form is constructed.
    ''' </summary>
    Dim P As New PlanEx_Main

    ''' <summary>
    ''' Both flags start False for each new form instance.
    ''' </summary>
    Dim KzProgrammEnde As Boolean = False
    Dim KzProgrammUebergabe As Boolean = False

    ''' <summary>
    ''' This piece ends without a trailing space and WechselText2 begins with one, so they join
    ''' cleanly when a function name is placed between them.
    ''' </summary>
    Dim WechselText1 As String =
        "Es ist grundsätzlich mögich, von hier aus in eine der Folge-Funktionen zu wechseln. Sie wollen das allerdings außerhalb der 'Regel-Arbeits-Folge tun. Deshalb ist dieser Wechsel nur  dann sinnvoll, wenn Sie dort mit einer anderen PlanEx-Anlage fortfahren wollen und wenn für diese andere PlanEx-Anlage zuvor schon die Funktion"

    Dim WechselText2 As String = " ausgeführt - und diese andere PlanEx-Anlage, sowie die Steuer-Kreise in die EEP-Anlage eingefügt sind!"

    ''' <summary>
    ''' Sets up a two-way choice: OK switches to the chosen function, Cancel stays on this form.
    ''' </summary>
    Dim WechselText3 As String =
        " Mit 'OK' wechseln Sie in die gewünschte Funktion - mit 'Abbrechen' bleiben Sie hier."

    ''' <summary>
    ''' Sets up a three-way choice: Yes saves and then switches, No switches without saving, Cancel
    ''' stays. The string is built once per instance from pieces joined across continued lines.
    ''' </summary>
    Dim WechselText4 As String = " Wenn Sie beabsichtigen, in die gewünschte Funktion zu wechseln, sollten" & _
        " Sie diese Anlage hier vorher noch sichern! Mit 'Ja' sichern Sie diese Anlage und wechseln in die" & _
        " gewünschte Funktion - " & _
        " mit 'Nein' wechseln Sie ohne Sicherung in die gewünschte Funktion - " & _
        " mit 'Abbrechen' bleiben Sie hier."

    ''' <summary>
    ''' The dialogs are configured before MyBase.OnLoad runs. Any Load handler therefore already
    ''' sees filters, folders and titles in place.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        With OpenFileDialog1 'Form1_EditMain so nicht löschen!
            .DefaultExt = "plx"
            .Filter = "PlanEx-Anlagen-Dateien (*.plx)|*.plx"
            ' The open dialog only accepts names of files that already exist.
            .CheckFileExists = True
            ' Pfad_PlanEx must end with a backslash. For example, "D:\X\" gives
            ' "D:\X\Anlagen_20\", while "D:\X" would give "D:\XAnlagen_20\".
            .InitialDirectory = PlanEx_Main.Pfad_PlanEx & "Anlagen_20\"
            .Title = "PlanEx-Gleis-Plan einlesen"
        End With

        With SaveFileDialog1
            .DefaultExt = "plx"
            ' The default save name is read from GlAnl_Name once, at load time. A later change to
            ' that name does not reach the dialog unless it is set again.
            .FileName = PlanEx_Main.GlAnl_Name
            ' Together with DefaultExt, this appends ".plx" when the user types a name without an
            ' extension.
            .AddExtension = True
            .OverwritePrompt = True
            .ValidateNames = True
            .Filter = "PlanEx-Anlagen-Dateien (*.plx)|*.plx"
            .InitialDirectory = PlanEx_Main.Pfad_PlanEx & "Anlagen_20\"
            .Title = "PlanEx-Anlagen-Datei speichern"
        End With

        ' Raises the Load event after the dialog setup above.
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the controls declared above, so it must run before any of them
    ''' is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When disposing is True, the components container and the objects it holds are released. On a
    ''' finalizer call (False), only the base class cleans up.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
