' Declares the private state and the control references of a Windows Forms form, with no methods
' of its own. The state is mostly Boolean flags, small Byte and Short counters and coordinates,
' two colours, and an array of 84 strings, all shared by whatever members of the partial class
' read or set them. The WithEvents control fields let event handlers bind to the controls with
' Handles clauses. The Imports line lets the shared members of System.IO.File be called without
' qualifying them.
Imports System.IO.File


Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    Private P As PlanEx_Main                    'ist Ersatz für die bisherige globale Deklaration
    ''' <summary>
    ''' The initializer runs when each instance of this form is constructed, so every instance gets
    ''' its own detail form.
    ''' </summary>
    Private DiDetailForm As New Form9

    ''' <summary>
    ''' As Byte this field and the next hold only 0 to 255, and going past 255 raises an overflow
    ''' exception unless overflow checks are disabled.
    ''' </summary>
    Private Breite As Byte
    Private Höhe As Byte
    ''' <summary>
    ''' Short limits these to the range -32768 to 32767.
    ''' </summary>
    Private Pixx As Short, Pixy As Short
    Private FarbeAlt As Color
    Private FarbeNeu As Color
    ''' <summary>
    ''' Declared without As, so this field and the next are typed Object and hold boxed Color
    ''' values. Each use is then late bound when Option Strict is Off.
    ''' </summary>
    Private Grau = Color.Gray
    Private Rot = Color.Red
    Private cBuchst As Char

    Private KzStop As Boolean
    Private KzFehler As Boolean
    Private KzStaZiLoesch As Boolean
    Private KzWegZwei As Boolean

    Private KzFolgeZiel As Boolean

    ''' <summary>
    ''' Without As this is an Object that starts as Nothing, while the Boolean flags around it start
    ''' as False.
    ''' </summary>
    Private KzFolgeZielDefiniert
    Private KzDiePlOk As Boolean
    Private KzDiePlUeb As Boolean

    Private KzDiePlAend As Boolean
    Private KzDiePlLoesch As Boolean
    ''' <summary>
    ''' Char fields start as Chr(0) until something assigns them.
    ''' </summary>
    Private KzZielRicht_WO As Char
    Private KzZielRicht_NS As Char

    ''' <summary>
    ''' These are Shorts, so the coordinates and step sizes may be negative, unlike the Byte values
    ''' elsewhere.
    ''' </summary>
    Private StrX As Short, StrY As Short, StrY_Alt As Short, StrStepX As Short, StrStepY As Short
    Private xWeg As Byte
    Private Weg_Nord As Boolean, Weg_Mitte As Boolean, Weg_Süd As Boolean
    ''' <summary>
    ''' Byte indices reach at most 255, which caps how far they can point into whatever they index.
    ''' </summary>
    Private DiePlLoeIndex As Byte, IndexStrMark As Byte, StartBeiFolgeziel As Byte, StartBeiFolgeUrspr As Byte    'KnotenArray

    Private KzFahrStr_L As Boolean, KzFahrStr_M As Boolean, KzFahrStr_R As Boolean
    Private KzFahrStrWahl As Boolean, KzWeicheSchaltErl As Boolean
    Private KzZielKonfliktAnzeige As Boolean, KzZielKonfliktAnzLoeschen As Boolean
    Private KzWeichenAnzeige As Boolean, KzWeichenAnzLoeschen As Boolean, KzDetailAnzeige As Boolean
    Private KzSignalWahl As Boolean, KzSteuerstrAnzeige As Boolean
    Private KzDiPlaAnalyse As Boolean
    Private KzGBSWeiStrAnz As Boolean
    Private KzGBSWeiStrAus As Boolean
    Private KzWeiStrAus As Boolean
    Private KzSperreDetailAnz As Boolean
    Private KzDiZeileMove As Boolean

    Private WegVorschrift As Boolean
    Private WegVorsch_X As Byte
    Private WegVorsch_Y As Byte
    Private xWeg_Aufsatz As Byte
    Private KzWiderspruch As Boolean

    Private KzProgrammEnde As Boolean
    ''' <summary>
    ''' The bound 83 gives 84 elements, indexed 0 to 83, and each one is Nothing until it is
    ''' assigned.
    ''' </summary>
    Private WechselWahl(83) As String
    Private KzB13 As Boolean


    Private KzB17 As Boolean, KzB16 As Boolean, KzB18 As Boolean

    ''' <summary>
    ''' Byte values, so both indices are limited to 0 to 255.
    ''' </summary>
    Private Dpl_Index As Byte, Dpl_Indalt As Byte


    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new control to one of these fields moves any Handles-bound
    ''' handlers to the new object.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailAnzeigeEinschaltenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DetailAnzeigeAusschaltenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DarkTrainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EEPShopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LorvivansHomePageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProgrammEinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button

    ''' <summary>
    ''' These file dialogs are declared alongside the Imports of System.IO.File, which gives
    ''' unqualified access to file reads and writes.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
End Class
