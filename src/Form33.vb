' Dialog window titled "Export (F-33)" that shows export progress: two progress bars labelled
' "Gleis-Plan" and "Steuer-Strecke", a details-view list and two read-only text boxes under
' "Erstellte Blöcke", a red completion message that starts hidden, and a close button. The
' constructor runs InitializeComponent, which creates every control, places them in two group
' boxes and suspends layout until all properties are set. Alongside the controls, the class holds
' many fields with starting values: counters, coordinate bytes, fixed-size lookup arrays paired
' with size and index fields, and Public Shared coordinates that belong to the class rather than
' to one instance.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The control fields stay Nothing until InitializeComponent assigns them. WithEvents lets
    ''' event handlers bind to them through Handles clauses, and Friend makes them reachable from
    ''' the rest of the assembly.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

#Region "Declarations"

    ''' <summary>
    ''' Each Form33 instance builds its own PlanEx_Main when the instance is constructed, before the
    ''' constructor body runs InitializeComponent.
    ''' </summary>
    Private P As New PlanEx_Main()

    'var's für die DatenAufbereitung
    Private AdrHoechsteX_InSteu As Int16
    Private AdrHoechsteY_InSteu As Int16
    ''' <summary>
    ''' Boolean fields start as False, so KzFehler reads as no error until something sets it.
    ''' </summary>
    Private KzFehler As Boolean

    ''' <summary>
    ''' The initial block number is the three-character string of an underscore followed by two
    ''' spaces.
    ''' </summary>
    Private LfdBlockNr As String = "_  "
    ''' <summary>
    ''' Signr starts at the fixed value 19748000 and is an Integer, so it can go as high as
    ''' Int32.MaxValue.
    ''' </summary>
    Private Signr As Integer = 19748000

    'Zähler für die Gesamtzahl der Bahnverstärker
    Private AnzBahnstGleise As Byte

    'Pfad des Bahnverstärker-Blocks
    Private BlockPfadName As String

    'ProgressBar
    Private ZProgBar As Int16

    'belegten Symbole (Schaltsymbole, ZugZielBahnstellung, etc.)
    'belegt die Position in der DA und verwendet die Werte aller Gleis-Anlagen --> Vorlauf-Prozedur
    Private AnzZieleInDerDA As Byte
    ''' <summary>
    ''' WeichenNr and SteuStreGlNr start counting at 1 rather than at the Int16 default of 0.
    ''' </summary>
    Private WeichenNr As Int16 = 1
    Private SteuStreGlNr As Int16 = 1
    Private cBuchst As Char
    Private GleisSymbol As Byte
    Private GleisAusr As Byte
    Private GleisKap As Single
    Private GleisRicht As Char
    ''' <summary>
    ''' SteuerGleisZielNr, GBSGleisZielNr and KopfgleisZielNr each start at their own number (9101,
    ''' 5001 and 9001), which keeps their starting points apart.
    ''' </summary>
    Private SteuerGleisZielNr As Int16 = 9101
    Private GBSGleisZielNr As Int16 = 5001
    Private GleisAusrPlus As Byte
    Private GleisAusrMinus As Byte
    Private StopSigKontakt_X As Byte
    Private StopSigKontakt_Y As Byte
    ''' <summary>
    ''' A VB array declaration gives the upper bound, not the length, so AnzKnoVerw(5) has six
    ''' elements, 0 through 5. AnzKnoVerw_Dim holds that same upper bound of 5.
    ''' </summary>
    Private AnzKnoVerw(5) As Byte
    Private AnzKnoVerw_Dim As Byte = 5
    Private Reset_X As Byte
    Private Reset_Y As Byte
    Private KopfgleisZielNr As Int16 = 9001
    ''' <summary>
    ''' AnzWeiVerw starts with a single element at index 0, matching AnzWeiVerwDim = 0.
    ''' </summary>
    Private AnzWeiVerw(0) As Byte
    Private AnzWeiVerwDim As Int16 = 0
    'Konfliktbezogene Attribute
    Private AnzKnotenKonflikte As Byte
    Private AnzKnotenKonfWeg1 As Byte
    Private AnzKnotenKonfWeg2 As Byte
    Private KzGemKnotenKonflikt As Boolean
    Private AnzGemKnotenKonflikt As Byte

    Private AnzWeichenKonflikte As Byte
    Private AnzWeichenKonfWeg1 As Byte
    Private AnzWeichenKonfWeg2 As Byte
    Private KzGemWeichenKonflikt As Boolean

    Private AnzPassZieKonflikte As Byte
    Private AnzPassZieKonfWeg1 As Byte
    Private AnzPassZieKonfWeg2 As Byte
    Private KzGemPassZieKonflikt As Boolean
    Private AnzGemPassZieKonflikt As Byte

    Private KzZweitwegRelevant As Boolean
    Private KzKnotenVorhanden As Boolean
    Private AnzHoriZwiSchritte As Byte
    Private AnzBedGem As Byte
    Private AnzBedWeg1 As Byte
    Private AnzBedWeg2 As Byte
    ''' <summary>
    ''' Upper bound 7 gives eight per-target conflict counters, indices 0 through 7.
    ''' </summary>
    Private AnzKonflikteProZiel(7) As Byte
    ''' <summary>
    ''' FilterTab holds 11 strings, 0 through 10, and FilterTabDim records the upper bound 10.
    ''' </summary>
    Private FilterTab(10) As String
    Private FilterTabDim As Int16 = 10

    'Konfliktbezogene Routen-Attribute (Konfliktlösung-Routen-Suche)
    Private jTab1(10) As String
    Private jTab2(10) As String
    Private jTabDim As Int16 = 10

    'Koordinaten der Schalt-Symbole
    Public Shared StartSig_X As Byte
    Public Shared StartSig_Y As Byte
    Public Shared Aus_Auto_Auto_X As Byte
    Public Shared Aus_Auto_Auto_Y As Byte
    Public Shared Ein_Auto_Auto_X As Byte
    Public Shared Ein_Auto_Auto_Y As Byte
    Public Shared Aus_Auto_GSMS_X As Byte
    Public Shared Aus_Auto_GSMS_Y As Byte
    Public Shared Ein_Auto_GSMS_X As Byte
    Public Shared Ein_Auto_GSMS_Y As Byte
    Public Shared Ein_GSMS_Auto_X As Byte
    Public Shared Ein_GSMS_Auto_Y As Byte
    Public Shared Aus_GSMS_Auto_X As Byte
    Public Shared Aus_GSMS_Auto_Y As Byte
    Public Shared Ein_GSMS_GSRE_X As Byte
    Public Shared Ein_GSMS_GSRE_Y As Byte
    Public Shared Aus_GSMS_GSRE_X As Byte
    Public Shared Aus_GSMS_GSRE_Y As Byte
    Public Shared Aus_GSMS_GZMS_X As Byte
    Public Shared Aus_GSMS_GZMS_Y As Byte
    Public Shared Ein_GZMS_GSMS_X As Byte
    Public Shared Ein_GZMS_GSMS_Y As Byte
    Public Shared Ein_GSMS_GSER_X As Byte
    Public Shared Ein_GSMS_GSER_Y As Byte
    Public Shared Aus_GSMS_GSER_X As Byte
    Public Shared Aus_GSMS_GSER_Y As Byte
    Public Shared Ein_GSRZ_GZRZ_X As Byte
    Public Shared Ein_GSRZ_GZRZ_Y As Byte
    Public Shared Aus_GZRZ_GSRZ_X As Byte
    Public Shared Aus_GZRZ_GSRZ_Y As Byte
    Public Shared Ein_GSRA_GARA_X As Byte
    Public Shared Ein_GSRA_GARA_Y As Byte
    Public Shared Aus_GARA_GSRA_X As Byte
    Public Shared Aus_GARA_GSRA_Y As Byte
    Public Shared Ein_GSRS_GAMS_X As Byte
    Public Shared Ein_GSRS_GAMS_Y As Byte
    Public Shared Aus_GAMS_GSRS_X As Byte
    Public Shared Aus_GAMS_GSRS_Y As Byte
    Public Shared Ein_GZMS_GZRE_X As Byte
    Public Shared Ein_GZMS_GZRE_Y As Byte
    Public Shared Aus_GZMS_GZRE_X As Byte
    Public Shared Aus_GZMS_GZRE_Y As Byte
    Public Shared Ein_GZFE_GZFE_X As Byte
    Public Shared Ein_GZFE_GZFE_Y As Byte
    Public Shared Aus_GZFE_GZFE_X As Byte
    Public Shared Aus_GZFE_GZFE_Y As Byte
    Public Shared Aus_GZMS_GAMS_X As Byte
    Public Shared Aus_GZMS_GAMS_Y As Byte
    Public Shared Ein_GAMS_GZMS_X As Byte
    Public Shared Ein_GAMS_GZMS_Y As Byte
    Public Shared Ein_GAMS_GARE_X As Byte
    Public Shared Ein_GAMS_GARE_Y As Byte
    Public Shared Aus_GAMS_GARE_X As Byte
    Public Shared Aus_GAMS_GARE_Y As Byte
    Public Shared PriSchaltGleis_X As Byte
    Public Shared PriSchaltGleis_Y As Byte
    Public Shared SigSchaltPrio_X As Byte
    Public Shared SigSchaltPrio_Y As Byte
    ''' <summary>
    ''' SigSchaltPrio_Nr is the only Int16 in this coordinate group, so it can take values outside
    ''' the Byte range of its neighbours.
    ''' </summary>
    Public Shared SigSchaltPrio_Nr As Int16
    Public Shared SigSchaltZiele_X As Byte
    Public Shared SigSchaltZiele_Y As Byte
    Public Shared GBSSchaEinGleis_X As Byte
    Public Shared GBSSchaEinGleis_Y As Byte
    Public Shared GBSWeicheEin_X As Byte
    Public Shared GBSWeicheEin_Y As Byte
    Public Shared GBSSchaAusGleis_X As Byte
    Public Shared GBSSchaAusGleis_Y As Byte
    Public Shared GBSWeicheAus_X As Byte
    Public Shared GBSWeicheAus_Y As Byte
    Public Shared GBSSchaSynEinGleis_X As Byte
    Public Shared GBSSchaSynEinGleis_Y As Byte
    Public Shared GBSWeicheSynEin_X As Byte
    Public Shared GBSWeicheSynEin_Y As Byte
    Public Shared GBSSchaSynAusGleis_X As Byte
    Public Shared GBSSchaSynAusGleis_Y As Byte
    Public Shared GBSWeicheSynAus_X As Byte
    Public Shared GBSWeicheSynAus_Y As Byte
    Public Shared GBSSchaResStaGleis_X As Byte
    Public Shared GBSSchaResStaGleis_Y As Byte
    Public Shared GBSWeicheResSta_X As Byte
    Public Shared GBSWeicheResSta_Y As Byte
    Public Shared GBSSchaResZieGleis_X As Byte
    Public Shared GBSSchaResZieGleis_Y As Byte
    Public Shared GBSWeicheResZie_X As Byte
    Public Shared GBSWeicheResZie_Y As Byte
    Public Shared GBSSchaResArbGleis_X As Byte
    Public Shared GBSSchaResArbGleis_Y As Byte
    Public Shared GBSWeicheResArb_X As Byte
    Public Shared GBSWeicheResArb_Y As Byte
    Public Shared GBSSchaStaAusGleis_X As Byte
    Public Shared GBSSchaStaAusGleis_Y As Byte
    Public Shared GBSSchaStaEinZiSch_X As Byte
    Public Shared GBSSchaStaEinZiSch_Y As Byte

#End Region

#Region "DeclarationsExport"
    'Anlagen-Versorgung mit Spannung (Strom)
    Private GBS_Gleis_EinAus As Byte
    Private GBS_Gleis_Reset As Byte
    Private GBS_Gleis_Logo As Byte
    Private GBS_Gleis_Status As Byte

    'Koordinaten des Rahmens (GleisBildStellwerk)
    Public Shared AdrSchaltAuto_X As Byte
    Public Shared AdrSchaltAuto_Y As Byte
    'Mögliche notwendige Steuer-/Fahrstraßen-Elemente
    Public Shared SteuStr_X_High As Byte
    Public Shared SteuStr_Y_High As Byte

    '(1)Konstanten für die Bahnverstärker Kontakt-Verteiler-Liste
    Private Kon_ZielTyp As Char
    Private Kon_Typ As Char
    Private Kon_ZielNr As Int16
    Private Kon_ZielAdresse As Short
    Private Kon_KontaktAdresseTyp As Char
    Private Kon_KontaktAdresse As Short
    Private Kon_AdrInGleis As Single
    Private Kon_Richtung As Byte
    Private Kon_Funktion As Char
    Private Kon_AnfangOderEnde As Char
    Private Kon_Verzoegerung As Int16
    Private Kon_Umkehr As Boolean
    Private Kon_Filter As String
    Private Kon_Route As String
    Private Kon_BedSchaltNr As Int16
    Private Kon_BedValue As Byte
    Private Kon_Signal As String
    Private Kon_SigHalt As Byte
    Private Kon_SigFahrt As Byte

    'GBlock
    Private GBlock_GUID1_4(3) As Int32
    Private GBlock_GUID5_8(3) As Int32
    Private GBlock_GUID9_12(3) As Int32
    Private GBlock_GUID13_16(3) As Int32

    'BBlock
    Private BBlock_KzWinkel(1) As Byte
    Private BBlock_Kruemmung(1) As Byte
    Private BBlock_Ext_Anf(1) As Byte
    Private BBlock_Ext_End(1) As Byte

    'GBS-Felder pro Gleisstil
    Private GBS_AnzGesSymb As Int16
    Private GBS_AnzZeilen As Int16
    Private GBS_LngZeilen As Int16
    Private GBS_AnzGleiseProGBSZeile As Byte

    '(5) GBS-Konstanten
    'je Feld der Steuer-Strecke
    Private GBS_AnzWeiStra As Int16
    ''' <summary>
    ''' The (255, 0) shape is 256 rows by one column. ReDim Preserve can resize only the last
    ''' dimension, so only the column count of these tables can grow while keeping their contents.
    ''' The _Dim and _Ind fields start at 0 to match that single column.
    ''' </summary>
    Private GBS_WeiStra_Knoten(255, 0) As Int16
    Private GBS_WeiStra_Knoten_Dim As Int16 = 0
    Private GBS_WeiStra_Knoten_Ind As Int16 = 0
    ''' <summary>
    ''' GBS_Knoten_AnzVerwend starts with one element, and its Byte size field is limited to 255.
    ''' </summary>
    Private GBS_Knoten_AnzVerwend(0) As Byte
    Private GBS_Knoten_AnzVerwend_Dim As Byte
    'Weichen einer Steuer-/Fahrstraße aufnehmen
    Private GBS_WeiStra_Weichen(255, 0) As Int16
    Private GBS_WeiStra_WeiStat(255, 0) As Char
    Private GBS_WeiStra_WeiRich(255, 0) As Char
    Private GBS_WeiStra_WeiVerz(255, 0) As Char
    Private GBS_WeiStra_WeiSymb(255, 0) As Byte
    Private GBS_WeiStra_WeiAusr(255, 0) As Byte
    Private GBS_WeiStra_Weichen_Dim As Int16 = 0
    Private GBS_WeiStra_Weichen_Ind As Int16 = 0
    Private GBS_Weichen_AnzVerwend(0) As Byte
    Private GBS_Weichen_AnzVerwend_Dim As Int16
    'PassierZiele einer Steuer-/Fahrstraße aufnehmen
    Private GBS_WeiStra_PassZie(255, 0) As Int16
    Private GBS_WeiStra_PassZie_Dim As Int16 = 0
    Private GBS_WeiStra_PassZie_Ind As Int16 = 0
    'Die Ort-der-Weiche, in der die PrioKo stattfindet
    Private PrioWeiche_X(0) As Byte
    Private PrioWeiche_Y(0) As Byte
    Private PrioWeicheInd As Byte = 0
    Private PrioWeicheDim As Byte = 0

    ''' <summary>
    ''' BlockTab_HoehenDiff_SK holds five Doubles, and BlockTab_AbzwWinkel_SK is a 4-by-4 grid.
    ''' </summary>
    Private BlockTab_HoehenDiff_SK(4) As Double
    Private BlockTab_AbzwWinkel_SK(3, 3) As Double

    'VarD für die Rangierschaltung
    Private TabFolgeKorrAnf(23) As String
    Private TabFolgeKorrEnd(23) As String

    'Weichen-Tabelle: Spalte 0 = Weichen-Nummer
    'Spalte 1 = 1.Kontakt, Spalte 2 = 2.Kontakt, Spalte 3 = 3.Kontakt, Spalte 4 = Kombi-Umstellverzögerung
    Private WeichenTab(100) As String
    Private WeichenTab_Ind As Int16 = 0
    Private WeichenTab_Dim As Int16 = 100

    '(7) LfdSignr-Tabelle
    Private LfdSigNr(100) As Int32
    Private Dim_LfdSigNr As Int16 = 100
    Private LfdSigNrSK(100) As Int32
    Private Dim_LfdSigNrSK As Int16 = 100
    Private LfdSigNrGBS(100) As Int32
    Private Dim_LfdSigNrGBS As Int16 = 100


    ''' <summary>
    ''' Datei_Kennung and Datei_Kennung_SK are two distinct fixed Int32 values.
    ''' </summary>
    Private Datei_Kennung As Int32 = 910904386
    Private Datei_Kennung_SK As Int32 = 961236034

    ''' <summary>
    ''' Rahmen_Breite starts at 400, while the height and both counts start at 0.
    ''' </summary>
    Private Rahmen_Breite As Int32 = 400
    Private Rahmen_Hoehe As Int32 = 0
    Private Anzahl_Immos As Int32 = 0
    Private Anzahl_Gleise As Int32 = 0

    'Gleis-Spezifischen Konstanten
    Private Gleisstil_ID As Int32
    Private Kz_Oberleit As Int32
    Private GUID1_4 As Int32
    Private GUID5_8 As Int32
    Private GUID9_12 As Int32
    Private GUID13_16 As Int32
    Private Kruemmung As Single
    Private Torsion As Single
    Private Fuehrungsv As Single
    Private Laenge As Single
    Private AnfClsId As Int32
    Private Pos_X As Single
    Private Pos_Y As Single
    Private Pos_Z As Single
    Private Dir_X As Single
    Private Dir_Y As Single
    Private Dir_Z As Single
    Private Nor_X As Single
    Private Nor_Y As Single
    Private Nor_Z As Single
    Private Bin_X As Single
    Private Bin_Y As Single
    Private Bin_Z As Single
    Private Signatur As Int32
    Private Gleis_ID As Int32
    Private VerbAnf_Sig As Int32
    Private VerbAnf_ID As Int32
    Private ErstFolge1 As Int32
    Private VerbEnd_Sig As Int32
    Private VerbEnd_ID As Int32
    Private ErstFolge2 As Int32
    Private VerbAbz_Sig As Int32
    Private VerbAbz_ID As Int32
    Private ErstFolge3 As Int32
    Private VerbKoa_Sig As Int32
    Private VerbKoa_ID As Int32
    Private ErstFolge4 As Int32

    ''' <summary>
    ''' The three reference counters start at different negative Int64 values (-1001, -20001 and
    ''' -60001), which keeps their starting points apart.
    ''' </summary>
    Private RefNr_Anl As Int64 = -1001
    Private RefNr_SKA As Int64 = -20001
    Private RefNr_GBS As Int64 = -60001

    ''' <summary>
    ''' Leucht_SigLfdNr and Leucht_ZielAdresse are 301-by-11 grids. Leucht_Ind holds one entry per
    ''' row, and Leucht_Dim is the column upper bound 10.
    ''' </summary>
    Private Leucht_SigLfdNr(300, 10) As Int16
    Private Leucht_ZielAdresse(300, 10) As Int16
    Private Leucht_Ind(300) As Int16
    Private Leucht_Dim As Int16 = 10

    ''' <summary>
    ''' Reset_ZielNr and Reset_ZielAdresse are declared As Object, so every cell starts as Nothing
    ''' and value types stored there are boxed. Reset_Ind and Reset_Dim mirror the Leucht layout:
    ''' one index per row and a column upper bound of 10.
    ''' </summary>
    Private Reset_ZielNr(300, 10) As Object
    Private Reset_ZielAdresse(300, 10) As Object
    Private Reset_Ind(300) As Int16
    Private Reset_Dim As Int16 = 10

#End Region

#Region "DeclarationsVorlauf"

    ' Ermittlung der notwendigen Filter für die Fahrstraßen-Verwendungen
    '1.0 Konstanten-Definitionen für den Filter
    Private BedArt As Char
    Private BedValue1 As Int16
    Private BedValue2 As Int16

    'Konstante für die Übergabe der Gleis-Attribute in die StellDeskripTab
    Private DA As Byte
    Private AdrInGleis As Single
    Private Funktion As Char
    Private Richtung As Byte

    'Weichen-Steuer-Strecke, Index für Steuer-/Fahrstrasse
    Private WSGleisNr As Int16
    Private WSWeicheNr As Int16
    Private WSBedGrust As Char
    Private StartZielGleis As Byte
    Private StartGleisNr As Int16
    Private SchaltSigNr As Int16
    Private SchaltSigGleis As Int16 'Gleis, auf dem das Schaltsignal steht

    'Konstanten für die Zählung der Fahrstrassen
    Private KOGleisNr As Int16
    Private KzWeg2 As Boolean
    Private ZielNr As Int16
    Private Partner_ZielNr As Int16
    Private GleisNr As Int16
    Private WeicheNr As Int16
    Private KnotenNr As Int16
    Private PassZieNr As Int16
    Private ZielIndex As Byte
    Private ZielGleis As Byte
    Private SigGleisNr As Int16
    Private SigLfdNr As Int16
    Private Symbol As Byte
    Private Ausrichtung As Byte

    ' Konstanten mit Üergabe-Attributen für die AnmeldAbmelde-Prozeduren
    Private AnmeldWeicheNr As Int16
    Private AnmeldGleisNr As Int16

    ''' <summary>
    ''' The three route direction flags all start as False.
    ''' </summary>
    Private Weg_Nord As Boolean
    Private Weg_Mitte As Boolean
    Private Weg_Süd As Boolean

    'DKW-Bezogene Attribute
    Private SchaScheDKW(0) As String

    'Hilfs-variable für den Test 
    Private Test_BedArt As Char
    Private Test_X As Short
    Private Test_Y As Short
    Private Test_V1 As Short
    Private Test_V2 As Short

#End Region

    ''' <summary>
    ''' InitializeComponent must run before any control field is touched, because each control field
    ''' is Nothing until InitializeComponent creates it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form33))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label8 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox1.Controls.Add(Me.ProgressBar2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ProgressBar1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(818, 79)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Fortschritt"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.BackColor = System.Drawing.Color.White
        Me.ProgressBar2.Cursor = System.Windows.Forms.Cursors.No
        Me.ProgressBar2.ForeColor = System.Drawing.Color.Blue
        Me.ProgressBar2.Location = New System.Drawing.Point(129, 50)
        Me.ProgressBar2.Maximum = 255
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(669, 12)
        Me.ProgressBar2.Step = 1
        Me.ProgressBar2.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 22)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Steuer-Strecke"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Gleis-Plan"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.BackColor = System.Drawing.Color.White
        Me.ProgressBar1.Cursor = System.Windows.Forms.Cursors.No
        Me.ProgressBar1.ForeColor = System.Drawing.Color.Blue
        Me.ProgressBar1.Location = New System.Drawing.Point(129, 27)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(669, 12)
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(9, 305)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(449, 24)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Export ist abgeschlossen - PlanEx-Anlage ist gespeichert!"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox2.Controls.Add(Me.ListView1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.TextBox2)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(12, 107)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(818, 179)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Erstellte Blöcke"
        '
        'ListView1
        '
        Me.ListView1.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Red
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.Location = New System.Drawing.Point(129, 21)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(669, 80)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 146)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(93, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "GBS-Rahmen"
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.Red
        Me.TextBox2.Location = New System.Drawing.Point(129, 146)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(669, 20)
        Me.TextBox2.TabIndex = 10
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Red
        Me.TextBox1.Location = New System.Drawing.Point(129, 114)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(669, 20)
        Me.TextBox1.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 39)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Gleis-Anlage(n)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 114)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Steuer-Strecke"
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(723, 301)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(107, 33)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Schließen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Form33
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(842, 348)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Cursor = System.Windows.Forms.Cursors.No
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form33"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export (F-33)"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
