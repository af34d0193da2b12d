' Declares a partial Windows Forms class that holds the designer's control fields, a set of Shared
' values visible across all instances, and many private working fields: counters, parsed strings
' and fixed-size parallel arrays that the form's methods fill and read. The constructor only calls
' InitializeComponent. Dispose releases the designer's component container before handing off to
' the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events through Handles clauses, and Friend
    ''' makes the fields reachable from anywhere in the assembly.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnlageEinlesenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EEPAnlageAuswählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents KontakteErmittelnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents DarkTrainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EEPShopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LorvivansHomePageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoZuDenAnmeldeKontaktenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents HilfeToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KurzanleitungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HandbuchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TechnicalManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DemoAnlagenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GBSHandbuchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Each form instance creates its own copy during field initialization, which runs before the
    ''' body of New, so it already exists when InitializeComponent is called.
    ''' </summary>
    Dim P As New PlanEx_Main
    ''' <summary>
    ''' Shared fields belong to the class rather than to one window, so every instance and any code
    ''' in the assembly reads and writes the same values. The Byte fields here can hold only 0 to
    ''' 255.
    ''' </summary>
    Public Shared Plx_Endgleis As Byte
    Public Shared Plx_NeuePos_X As Single
    Public Shared Plx_NeuePos_Y As Single
    Public Shared Plx_NeuePos_W As Single
    Public Shared KzAusrichtErfolgt As Boolean
    Public Shared Ftext As Byte
    Public Shared FDetails As Boolean

    Public Shared Koinf_Dim As Byte

    ''' <summary>
    ''' Dispose below releases only components, so disposing the form does not close this writer.
    ''' </summary>
    Dim EEPSatzNeu As IO.StreamWriter
    Dim FZaehl As Short
    Dim BZaehl As Long
    Dim PZaehl As Short

    Dim EEP_XMLObjektName As String = ""
    Dim EEP_GleisSystemId As String = ""
    Dim EEP_GleisId As String = ""
    Dim EEP_KeyId As String = ""
    Dim EEP_Stil As String = ""
    Dim EEP_Vektor As String = ""
    Dim EEP_KontaktZiel As String = ""
    Dim EEP_X As String = ""
    Dim EEP_Y As String = ""
    Dim EEP_Z As String = ""
    ''' <summary>
    ''' Both start at 0 explicitly, and as Short they are limited to -32768 through 32767.
    ''' </summary>
    Dim EEP_KoZiel_High As Short = 0
    Dim EEP_KeyId_High As Short = 0
    ''' <summary>
    ''' Unlike the strings above, this one starts as Nothing. VB comparison with "" and string
    ''' concatenation treat Nothing as empty, but calling an instance method on it throws.
    ''' </summary>
    Dim EEP_AdrSchAuto As String


    Dim Plx_GleisId As String = ""
    Dim Plx_Pos_X As Single
    Dim Plx_Pos_Y As Single
    Dim Plx_GleisNr As Short
    Dim Plx_GleisSystem As Char
    Dim Plx_SchaltKreis As Char
    Dim Plx_AnschlussGleisNr As Short
    Dim Plx_Diff_X As Single = 0
    Dim Plx_Diff_Y As Single = 0
    Dim Plx_VersNr As String

    Dim KzAusricht As Boolean
    Dim KzZuege As Boolean
    Dim HoechsteZugID As Short = 0
    Dim HoechsteSchAutoNr As Byte = 0

    Dim AnzReads As Long = 0

    Dim KzFensterAnmKont As Boolean = False
    ''' <summary>
    ''' The parameterless UTF8Encoding constructor gives an encoding that emits no byte order mark
    ''' and replaces invalid bytes instead of throwing.
    ''' </summary>
    Dim XMLCodeAuswahl As New System.Text.UTF8Encoding

    Dim cBuchst1 As Char
    Dim cBuchst2 As Char

    Dim EEP_RoutenAnz As Byte

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim or an assignment gives it storage.
    ''' EEP_SoundName and EEP_SoundNeu below behave the same way.
    ''' </summary>
    Dim EEP_RoutenName() As String
    Dim EEP_RoutenNummer As String

    Dim EEP_SoundAnz As Byte = 0
    Dim EEP_SoundName() As String
    Dim EEP_SoundNeu() As Boolean

    ''' <summary>
    ''' An upper bound of 10 gives eleven slots, indices 0 to 10. These three arrays and Xml_KzLeer
    ''' are parallel, so one entry uses the same index in each.
    ''' </summary>
    Dim Xml_NodeType(10) As Byte
    Dim Xml_Name(10) As String
    Dim Xml_Value(10) As String

    Dim Xml_KzLeer(10) As Boolean

    Dim Xml_Index As Long = 0
    ''' <summary>
    ''' Starts equal to the upper bound of the Xml arrays, so it records their current capacity,
    ''' while Xml_Index starts at 0.
    ''' </summary>
    Dim Xml_Dim As Long = 10

    ''' <summary>
    ''' Four parallel arrays of eleven slots each, with SchaSig_Dim matching their upper bound of
    ''' 10. The StreSig arrays below follow the same pattern with StreSig_Dim.
    ''' </summary>
    Dim SchaSigNr(10) As String
    Dim SchaSigId(10) As Short
    Dim SchaSigGlNr(10) As Short
    Dim SchaSigKonZi(10) As Short
    Dim SchaSig_Index As Short = 0
    Dim SchaSig_Dim As Short = 10

    Dim StreSigNr(10) As String
    Dim StreSigId(10) As Short
    Dim StreSig_Index As Short = 0
    Dim StreSig_Dim As Short = 10


    ''' <summary>
    ''' Name/value pairs: each Name array has the same bound as its Value array, so index i in one
    ''' matches index i in the other. For example, KonParm has 29 slots, 0 to 28.
    ''' </summary>
    Dim KonParmName(28) As String
    Dim KonParmValue(28) As String
    Dim MelParmName(6) As String
    Dim MelParmValue(6) As String
    Dim SigParmName(1) As String
    Dim SigParmValue(1) As String
    Dim UmkParmName(26) As String
    Dim UmkParmValue(26) As String
    Dim FuhParmName(1) As String
    Dim FuhParmValue(1) As String
    Dim ZvbParmName(11) As String
    Dim ZvbParmValue(11) As String
    Dim OrtParmName(3) As String
    Dim OrtParmValue(3) As String
    Dim RolParmName(15) As String
    Dim RolParmValue(15) As String
    Dim ZgmParmName(1) As String
    Dim ZgmParmValue(1) As String
    Dim MotParmName(3) As String
    Dim MotParmValue(3) As String
    Dim GtrParmName As String
    Dim GtrParmValue As String
    Dim GngParmName As String
    Dim GngParmValue As String
    Dim AchParmName(1) As String
    Dim AchParmValue(1) As String
    ''' <summary>
    ''' Thirty-one slots. Plx_KontDim starts at 30, the same upper bound, and Plx_KontInd starts at
    ''' 0 by default.
    ''' </summary>
    Dim Plx_Kontakte(30) As String

    Dim Plx_KontInd As Long
    Dim Plx_KontDim As Long = 30
    Dim GBS_HoeheOben As Single
    Dim GBS_NeueZeile As Boolean

    Dim TestStop As Byte

    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' components is Nothing when no container was created. disposing is False on the
            ' finalizer path, where managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
