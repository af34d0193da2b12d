' Drives the automatic conversion window: on load it scales the controls to the screen size, fills
' the default name/value parameter tables for each element kind and enables or greys the buttons
' from shared state such as DiPla_Index, AnzBl and KzZuege. Button5 runs a fixed chain of
' P-procedures against the .anl3 layout named in GlAnl_EEPAnlage, advancing ProgressBar1 from 1 to
' 5 and reporting failures through the P98/P99 error pair. Every path through that chain that does
' not leave early ends at Marke_9997, which sets KzWunschForm to 0 and closes the form. The other
' buttons and menu items open modal dialogs or PDF files.
Option Explicit
Imports System.IO

Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Form12_Load writes entries 0 to 25 on every load, so this array must already hold at least
    ''' 26 elements by then.
    ''' </summary>
    Public Shared Koinf_Ind() As Byte       'Verfügbare Signal-Koinffs-Nummern; 0: verfügbar; 1: belegt
    '                                                    Bereich 0-25; 0: verfügbar; 1: belegt

    Private Sub Form12_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim I01 As Byte
        Dim Pix_Punkt As Drawing.Point

        ' Only the auto form flag is left True; KzWunschForm = 0 is set again on every exit path
        ' in this file before Me.Close.
        KzEditForm = False
        KzDienstForm = False
        KzExportForm = False
        KzAutoForm = True
        KzWunschForm = 0       'Hauptprogramm

        ' The layout is designed for 1024 x 768, and all sizes and positions below add these
        ' differences; for example, with BildBreite = 1280 and BildHöhe = 900, DiffBreite = 256
        ' and DiffHöhe = 132. On a screen smaller than that base, both values are negative and the
        ' controls shrink.
        DiffBreite = BildBreite - 1024
        DiffHöhe = BildHöhe - 768

        ' With DiffBreite = 256 the group box becomes 1141 pixels wide; the list view inside it
        ' grows by the same amount, so their margin stays constant.
        GroupBox4.Width = 885 + DiffBreite
        GroupBox4.Height = 698 + DiffHöhe

        ListView1.Width = 852 + DiffBreite
        ListView1.Height = 660 + DiffHöhe

        ' Only the Y coordinate takes DiffHöhe, so these controls keep their distance from the
        ' bottom edge; with DiffHöhe = 132, Button4 lands at Y = 738.
        Pix_Punkt = New System.Drawing.Point(12, 606 + DiffHöhe)
        Button4.Location = Pix_Punkt

        Pix_Punkt = New System.Drawing.Point(12, 681 + DiffHöhe)
        Button5.Location = Pix_Punkt

        Pix_Punkt = New System.Drawing.Point(12, 491 + DiffHöhe)
        GroupBox6.Location = Pix_Punkt

        Pix_Punkt = New System.Drawing.Point(12, 547 + DiffHöhe)
        GroupBox7.Location = Pix_Punkt

        ' Kon tables, indices 0 to 28: each name shares its index with its default value, so both
        ' arrays need at least 29 elements and the order must not change independently.
        KonParmName(0) = "Position"
        KonParmValue(0) = "n"
        KonParmName(1) = "ParaOderAnti"
        KonParmValue(1) = "1"
        KonParmName(2) = "fireOnPara"
        KonParmValue(2) = "n"
        KonParmName(3) = "fireOnAnti"
        KonParmValue(3) = "n"
        KonParmName(4) = "Teiler"
        KonParmValue(4) = "1"
        KonParmName(5) = "ActTeiler"
        KonParmValue(5) = "0"
        KonParmName(6) = "TrainSide"
        KonParmValue(6) = "n"
        KonParmName(7) = "Route"
        KonParmValue(7) = ""
        KonParmName(8) = "SetType"
        KonParmValue(8) = "0"
        KonParmName(9) = "SetValue"
        KonParmValue(9) = "0"
        KonParmName(10) = "Delay"
        KonParmValue(10) = "n"
        KonParmName(11) = "ActDelay"
        KonParmValue(11) = "0"
        KonParmName(12) = "TrainID"
        KonParmValue(12) = "0"
        KonParmName(13) = "Light"
        KonParmValue(13) = "2"
        KonParmName(14) = "LastTrainID"
        KonParmValue(14) = "0"
        KonParmName(15) = "LastOfs"
        KonParmValue(15) = "0"
        KonParmName(16) = "ConnectF"
        KonParmValue(16) = "2"
        KonParmName(17) = "ConnectR"
        KonParmValue(17) = "2"
        KonParmName(18) = "VolDist"
        KonParmValue(18) = "20"
        KonParmName(19) = "zuStellung"
        KonParmValue(19) = "n"
        KonParmName(20) = "Wartender"
        KonParmValue(20) = "0"
        KonParmName(21) = "AxisPos"
        KonParmValue(21) = "0"
        KonParmName(22) = "AxisFilter"
        KonParmValue(22) = ""
        KonParmName(23) = "NameFilter"
        KonParmValue(23) = ""
        KonParmName(24) = "TrainNewName"
        KonParmValue(24) = ""
        KonParmName(25) = "SignalData"
        KonParmValue(25) = "0"
        KonParmName(26) = "KontaktZiel"
        KonParmValue(26) = "n"
        KonParmName(27) = "Wechseln"
        KonParmValue(27) = "0"
        KonParmName(28) = "clsid"
        KonParmValue(28) = "5E9A3049-D465-4602-A285-6A9774DCF1BF"

        ' Mel tables use indices 0 to 6, with the name placed at index 5.
        MelParmName(0) = "Position"                         'Parameter-Name
        MelParmValue(0) = "n"                        'Parameter-Wert
        MelParmName(1) = "ParaOderAnti"
        MelParmValue(1) = "n"
        MelParmName(2) = "fireOnPara"
        MelParmValue(2) = "n"
        MelParmName(3) = "fireOnAnti"
        MelParmValue(3) = "n"
        MelParmName(4) = "clsid"
        MelParmValue(4) = "D180F669-DCCC-42E9-960C-B5305B29F69D"
        MelParmName(5) = "name"
        MelParmValue(5) = "xxxxxxx"
        MelParmName(6) = "Key_Id"
        MelParmValue(6) = "n"

        SigParmName(0) = "stellung"                         'Parameter-Name
        SigParmValue(0) = "n"                        'Parameter-Wert
        SigParmName(1) = "wirkungsdistanz"
        SigParmValue(1) = "n"

        ' The Umk tables repeat the Kon names for indices 0 to 25 but stop at clsid on index 26,
        ' without KontaktZiel and Wechseln. Several defaults also differ from Kon, for example
        ' SetType "n" instead of "0" and VolDist "10" instead of "20".
        UmkParmName(0) = "Position"
        UmkParmValue(0) = "n"
        UmkParmName(1) = "ParaOderAnti"
        UmkParmValue(1) = "1"
        UmkParmName(2) = "fireOnPara"
        UmkParmValue(2) = "n"
        UmkParmName(3) = "fireOnAnti"
        UmkParmValue(3) = "n"
        UmkParmName(4) = "Teiler"
        UmkParmValue(4) = "1"
        UmkParmName(5) = "ActTeiler"
        UmkParmValue(5) = "0"
        UmkParmName(6) = "TrainSide"
        UmkParmValue(6) = "0"
        UmkParmName(7) = "Route"
        UmkParmValue(7) = "0"
        UmkParmName(8) = "SetType"
        UmkParmValue(8) = "n"
        UmkParmName(9) = "SetValue"
        UmkParmValue(9) = "n"
        UmkParmName(10) = "Delay"
        UmkParmValue(10) = "0"
        UmkParmName(11) = "ActDelay"
        UmkParmValue(11) = "0"
        UmkParmName(12) = "TrainID"
        UmkParmValue(12) = "0"
        UmkParmName(13) = "Light"
        UmkParmValue(13) = "2"
        UmkParmName(14) = "LastTrainID"
        UmkParmValue(14) = "0"
        UmkParmName(15) = "LastOfs"
        UmkParmValue(15) = "0"
        UmkParmName(16) = "ConnectF"
        UmkParmValue(16) = "2"
        UmkParmName(17) = "ConnectR"
        UmkParmValue(17) = "2"
        UmkParmName(18) = "VolDist"
        UmkParmValue(18) = "10"
        UmkParmName(19) = "zuStellung"
        UmkParmValue(19) = "0"
        UmkParmName(20) = "Wartender"
        UmkParmValue(20) = "0"
        UmkParmName(21) = "AxisPos"
        UmkParmValue(21) = "0"
        UmkParmName(22) = "AxisFilter"
        UmkParmValue(22) = ""
        UmkParmName(23) = "NameFilter"
        UmkParmValue(23) = ""
        UmkParmName(24) = "TrainNewName"
        UmkParmValue(24) = ""
        UmkParmName(25) = "SignalData"
        UmkParmValue(25) = "0"
        UmkParmName(26) = "clsid"
        UmkParmValue(26) = "5E9A3049-D465-4602-A285-6A9774DCF1BF"

        ' Fuh tables hold two entries.
        FuhParmName(0) = "FuhrparkID"
        FuhParmValue(0) = "1"
        FuhParmName(1) = "Clsid"
        FuhParmValue(1) = "C5A87AD3-EE1E-495D-AFED-CFA786C845AC"

        ' Zvb tables hold indices 0 to 11; the name "#SchaltAuto" at index 10 matches the vehicle
        ' name set in RolParmValue(9) without the '#'.
        ZvbParmName(0) = "ZugID"                            'Parameter-Name
        ZvbParmValue(0) = "n"                        'Parameter-Wert
        ZvbParmName(1) = "Geschwindigkeit"
        ZvbParmValue(1) = "111.1111"
        ZvbParmName(2) = "autopilot"
        ZvbParmValue(2) = "1"
        ZvbParmName(3) = "sollgeschwindigkeit"
        ZvbParmValue(3) = "111.1111"
        ZvbParmName(4) = "wirkungsdistanz"
        ZvbParmValue(4) = "100"
        ZvbParmName(5) = "kupplungvorn"
        ZvbParmValue(5) = "1"
        ZvbParmName(6) = "kupplunghinten"
        ZvbParmValue(6) = "1"
        ZvbParmName(7) = "Route"
        ZvbParmValue(7) = "0"
        ZvbParmName(8) = "LastDir"
        ZvbParmValue(8) = "1"
        ZvbParmName(9) = "clsid"
        ZvbParmValue(9) = "6FE10FB0-A974-4620-B7A5-D7D047A7903B"
        ZvbParmName(10) = "name"
        ZvbParmValue(10) = "#SchaltAuto"
        ZvbParmName(11) = "LightStat"
        ZvbParmValue(11) = "0"

        ' Ort tables hold indices 0 to 3.
        OrtParmName(0) = "gleissystemID"                'Parameter-Name
        OrtParmValue(0) = "4"                  'Parameter-Wert
        OrtParmName(1) = "gleisID"
        OrtParmValue(1) = "n"
        OrtParmName(2) = "parameter"
        OrtParmValue(2) = "100"
        OrtParmName(3) = "ausrichtung"
        OrtParmValue(3) = "1"

        ' Rol tables hold indices 0 to 15.
        RolParmName(0) = "clsid"                            'Parameter-Name
        RolParmValue(0) = "16095510-0EAB-46AF-B294-CBB6D3516007"               'Parameter-Wert
        RolParmName(1) = "ausrichtung"
        RolParmValue(1) = "1"
        RolParmName(2) = "bremsung"
        RolParmValue(2) = "0"
        RolParmName(3) = "Flags"
        RolParmValue(3) = "12"
        RolParmName(4) = "Masse"
        RolParmValue(4) = "300"
        RolParmName(5) = "Reibung"
        RolParmValue(5) = "2"
        RolParmName(6) = "maxbremsung"
        RolParmValue(6) = "50"
        RolParmName(7) = "vUeberhang"
        RolParmValue(7) = "0"
        RolParmName(8) = "hUeberhang"
        RolParmValue(8) = "180"
        RolParmName(9) = "name"
        RolParmValue(9) = "SchaltAuto"
        RolParmName(10) = "typ"
        RolParmValue(10) = "STRASSE\SCHALTAUTO.GSB"
        RolParmName(11) = "LightStat"
        RolParmValue(11) = "0"
        RolParmName(12) = "Hook"
        RolParmValue(12) = "0"
        RolParmName(13) = "ImmoIdx"
        RolParmValue(13) = "0"
        RolParmName(14) = "zuStellung"
        RolParmValue(14) = "0"
        RolParmName(15) = "Wartender"
        RolParmValue(15) = "0"

        ' Zgm and Mot tables hold two and four entries respectively.
        ZgmParmName(0) = "leistung"
        ZgmParmValue(0) = "0.5"
        ZgmParmName(1) = "gang"
        ZgmParmValue(1) = "4"

        MotParmName(0) = "leistung"
        MotParmValue(0) = "500"
        MotParmName(1) = "u1"
        MotParmValue(1) = "400"
        MotParmName(2) = "u2"
        MotParmValue(2) = "4000"
        MotParmName(3) = "u3"
        MotParmValue(3) = "8000"

        ' Gtr and Gng are single name/value scalars, not arrays.
        GtrParmName = "treibradradius"
        GtrParmValue = "40"

        GngParmName = "uebersetzung"
        GngParmValue = "n"

        AchParmName(0) = "Parameter"
        AchParmValue(0) = "0"
        AchParmName(1) = "Velocity"
        AchParmValue(1) = "0"

        ' With no display plan, the plan button, the start button and the alignment button are
        ' shown as inactive. Their click handlers test the same DiPla_Index or KzAusricht values
        ' and beep, so the colours and the behaviour stay consistent.
        If DiPla_Index = 0 Then            'kein Anzeigeplan vorhanden
            Button4.ForeColor = Color.Gray
            Button5.ForeColor = Color.Gray
            Button5.BackColor = Color.LightGray
            Button7.Image = Sym_Ausricht_Deakt
            KzAusricht = False
        Else
            GroupBox4.Text = "Schaltplan der Anlage " & GlAnl_Name
            Button4.ForeColor = Color.Black
            Button5.ForeColor = Color.Black
            Button5.BackColor = Color.LawnGreen
            Button7.Image = Sym_Ausricht_Aktiv
            KzAusricht = True
        End If
        ' More than one AnzBl turns alignment off even when a plan is loaded, overriding the Else
        ' branch above.
        If AnzBl > 1 Then
            Button7.Image = Sym_Ausricht_Deakt
            KzAusricht = False
        End If

        ' The trains button starts disabled; Button8_Click only beeps while KzZuege is False.
        KzZuege = False
        Button8.Image = Sym_Zug_Deakt

        StaZi_VerlVon_X = 255
        StaZi_VerlVon_Y = 255

        ' Set unconditionally, so the title shows GlAnl_Name also when no display plan is loaded.
        GroupBox4.Text = "Schaltplan der Anlage " & GlAnl_Name

        ' The columns must exist before P02_DetailsAnzeigen fills the rows.
        P01_DetailAnzeigeVorbereiten()
        P02_DetailsAnzeigen()

        ' HoechsteZugID starting at 0 means Button5 skips P60_SchaltAutosEinfuegen unless a later
        ' step raises it. KzFensterAnmKont = False makes the registration-contact info menu beep
        ' until Button5 reaches Marke_9997.
        HoechsteZugID = 0
        KzAusrichtErfolgt = False
        KzFensterAnmKont = False

        ' These menu items only look greyed; their handlers decide by GlAnl_EEPAnlage and
        ' KzFensterAnmKont, not by the colour.
        KontakteErmittelnToolStripMenuItem.ForeColor = Color.Gray
        InfoZuDenAnmeldeKontaktenToolStripMenuItem.ForeColor = Color.Gray

        ' Marks all 26 numbers, 0 to 25, as available, following the 0/1 convention in the field
        ' comment.
        For I01 = 0 To 25
            Koinf_Ind(I01) = 0
        Next I01

        Koinf_Dim = 1

        ' When GBS_Verfuegbar is False, the menu item keeps its designer setting.
        If GBS_Verfuegbar Then GBSHandbuchToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' The dialogs are configured before MyBase.OnLoad, which raises the Load event, so they are
    ''' ready before Form12_Load runs.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)

        With OpenFileDialog1

            .DefaultExt = "plx"
            .Filter = "PlanEx-Anlagen-Dateien (*.plx)|*.plx"
            .CheckFileExists = True
            ' The folder is appended by plain concatenation, so Pfad_PlanEx (and Pfad_EEP below)
            ' must end with a path separator.
            .InitialDirectory = Pfad_PlanEx & "Anlagen_20\"
            .Title = "PlanEx-Anlagen-Datei laden"

        End With

        With OpenFileDialog2

            .DefaultExt = "Anl3"
            .Filter = "EEP-Anlage (*.anl3)|*.anl3"
            .CheckFileExists = True
            .InitialDirectory = Pfad_EEP & "Anlagen\"
            .Title = "EEP-Anlage auswählen"

        End With

        MyBase.OnLoad(e)                            ' Call the inherited class OnLoad method.

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        P90_AnlageEinlesen()

        If GBS_Gewuenscht Then

            ' Worked example: GBS_AnzZeilen = 3 and GBS_Hoehe = 0 give (3 + 2) * 173.20508 =
            ' 866.0254.
            GBS_HoeheOben = (GBS_AnzZeilen + 2) * 173.20508 + GBS_Hoehe
            GBS_NeueZeile = True

        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim KzNichtVorhanden As Boolean

        ' P91 reports its failure through the ByRef flag; on failure the form reports code
        ' A-F12-BU200 and returns to the main program.
        P91_EEPAnlageAuswaehlen(KzNichtVorhanden)

        If KzNichtVorhanden Then

            ' Error pattern used throughout: P98 resets the error fields, the type, code and
            ' optional inserts are set, and P99 reports them.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F12-BU200"
            Fehl_Detail = True
            P99_FehlerBehandlung()
            KzWunschForm = 0       'Hauptprogramm

            Me.Close()

        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        KzWunschForm = 0       'Hauptprogramm

        Me.Close()

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click

        If DiPla_Index = 0 Then                   'kein Anzeigeplan geladen
            Beep()
        Else

            Dim Form04_Schaltplan As Form4

            ' Opened modally, so this form waits until Form4 closes.
            Form04_Schaltplan = New Form4
            Form04_Schaltplan.ShowDialog()

        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim EepAnl As String
        Dim Weg As String
        Dim AnzFehler As Short
        Dim KzNichtVorhanden As Boolean

        ' Both guards leave before any processing, so the form stays open and nothing is changed.
        If DiPla_Index = 0 Then            'kein Anzeigeplan vorhanden

            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F12-BU500"
            Fehl_Detail = True
            P99_FehlerBehandlung()

            Exit Sub

        End If

        ' In VB a String compared with = Nothing is also True for "", so an empty layout name is
        ' rejected here too.
        If GlAnl_EEPAnlage = Nothing Then

            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F12-BU501"
            Fehl_Detail = True
            P99_FehlerBehandlung()

            Exit Sub

        End If

        EepAnl = GlAnl_EEPAnlage

        ' The reference tables are built first; the later steps receive the same EepAnl name.
        P10_ReferenzTabellenAufbauen(EepAnl)

        ProgressBar1.Value = 1

        ' Several steps share KzNichtVorhanden. Whenever it comes back True, the chain jumps to
        ' Marke_9999, and from there Form18 is skipped.
        P12_KontaktZieleVergeben(EepAnl, KzNichtVorhanden)

        If KzNichtVorhanden Then

            GoTo Marke_9999

        End If

        ProgressBar1.Value = 2

        P28_TabelleGBSSignale()

        ' No message is issued here; on failure the chain simply jumps to Marke_9999.
        P96_BlockVersionsKontrolle(KzNichtVorhanden)

        If KzNichtVorhanden Then

            GoTo Marke_9999

        End If

        P18_KontaktZielVollstaendigkeitPruefen(KzNichtVorhanden, AnzFehler)

        If KzNichtVorhanden Then

            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F12-P1801"
            ' The number of incomplete contact targets reported by P18 goes into the error text.
            Fehl_Inserts(0) = AnzFehler.ToString            'Fehler-Text-Inserts
            Fehl_Detail = True
            P99_FehlerBehandlung()

            GoTo Marke_9999

        End If

        P23_RoutenPruefung(KzNichtVorhanden, Weg)

        If KzNichtVorhanden Then

            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"c
            Fehl_Code = "A-F12-P1802"
            ' RTrim removes trailing blanks from the route text before it is inserted.
            Fehl_Inserts(0) = RTrim(Weg)            'Fehler-Text-Inserts
            Fehl_Detail = True
            P99_FehlerBehandlung()

            GoTo Marke_9999

        End If

        ' Sounds are inserted before P30 builds the new layout.
        P62_SoundsEinfuegen()

        P30_NeueEEPAnlageAufbauen(EepAnl)

        ' This exit leaves immediately, skipping Marke_9997: the buttons keep their state,
        ' KzWunschForm is not set and the form stays open.
        If KzFehler Then

            Exit Sub

        End If

        ProgressBar1.Value = 3

        ' Vehicles are only inserted when a positive HoechsteZugID was recorded during the earlier
        ' steps.
        If HoechsteZugID > 0 Then

            P60_SchaltAutosEinfuegen(EepAnl)

            ProgressBar1.Value = 4

        End If

        ' The flag set by P19 is checked at Marke_9999 right after.
        P19_ReferenzenAbgleich(EepAnl, KzNichtVorhanden)

        ProgressBar1.Value = 5

Marke_9999:

        ' Form18 is only shown when the whole chain succeeded.
        If KzNichtVorhanden = True Or KzFehler Then

            GoTo Marke_9997

        End If

        Dim Form18_Bearbeitungsoptionen As Form18

        Beep()

        Form18_Bearbeitungsoptionen = New Form18
        Form18_Bearbeitungsoptionen.ShowDialog()

' Reached on success and after every failure routed through Marke_9999. It disables plan, start
' and alignment and enables the registration-contact info, then returns to the main program.
Marke_9997:

        Button4.ForeColor = Color.Gray
        Button5.ForeColor = Color.Gray
        Button5.BackColor = Color.LightGray
        Button7.Image = Sym_Ausricht_Deakt
        KzAusricht = False
        KzFensterAnmKont = True
        InfoZuDenAnmeldeKontaktenToolStripMenuItem.ForeColor = Color.Black

        KzWunschForm = 0        'Hauptprogramm

        Me.Close()

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        If KzAusricht = False Then            'Ausrichtung nicht aktiviert
            Beep()
        Else

            Dim Form17_Ausrichtung As Form17

            ' Cleared before the dialog so values from an earlier alignment run do not carry into
            ' this one.
            Plx_NeuePos_X = 0
            Plx_NeuePos_Y = 0
            KzAusrichtErfolgt = False

            Form17_Ausrichtung = New Form17
            Form17_Ausrichtung.ShowDialog()

        End If

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        If KzZuege = False Then
            Beep()
        Else

            Dim Form20_Zuege As Form20

            Form20_Zuege = New Form20
            Form20_Zuege.ShowDialog()

        End If

    End Sub

    Private Sub AnlageEinlesenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AnlageEinlesenToolStripMenuItem.Click

        P90_AnlageEinlesen()

    End Sub

    Private Sub EEPAnlageAuswählenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EEPAnlageAuswählenToolStripMenuItem.Click

        Dim KzNichtVorhanden As Boolean

        ' Unlike Button2, a failure here shows a fixed message about an invalid vehicle name
        ' instead of the coded P99 error, and then closes the form.
        P91_EEPAnlageAuswaehlen(KzNichtVorhanden)

        If KzNichtVorhanden Then

            MessageBox.Show("In der EEP-Anlage befindet sich ein Schaltauto mit einem ungültigen Namen! Dem Namen '#Schaltauto' darf nur ein Semikolon und eine 3-stellige Nummer folgen. (P94) ", "Fehler",
               MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) 'Fehlertext anzeigen 

            KzWunschForm = 0       'Hauptprogramm

            Me.Close()

        End If

    End Sub

    Private Sub BeendenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BeendenToolStripMenuItem.Click

        KzWunschForm = 0       'Hauptprogramm

        Me.Close()

    End Sub

    Private Sub KontakteErmittelnToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KontakteErmittelnToolStripMenuItem.Click

        ' The menu is usable only once a layout name is set; the same = Nothing test also treats
        ' "" as unset.
        If GlAnl_EEPAnlage = Nothing Then             'Anlage nicht aufbereitet
            Beep()
        Else

            Dim Form19_Kontakte As Form19

            Form19_Kontakte = New Form19
            Form19_Kontakte.ShowDialog()

            ' The text turns black only after the dialog has been shown once.
            KontakteErmittelnToolStripMenuItem.ForeColor = Color.Black

        End If

    End Sub

    Private Sub InfoZuDenAnmeldeKontaktenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoZuDenAnmeldeKontaktenToolStripMenuItem.Click

        If KzFensterAnmKont = False Then
            Beep()
        Else

            Dim Form26_AnmeldeKontakte As Form26

            Form26_AnmeldeKontakte = New Form26
            Form26_AnmeldeKontakte.ShowDialog()

        End If

    End Sub

    Private Sub KurzanleitungToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KurzanleitungToolStripMenuItem.Click

        ' Pfad_PDF is the reader program; File.Exists checks that it exists, and the manual's
        ' path, passed through SystemPfad, is given to it as an argument. If the reader is
        ' missing, P92 reports this. The handlers below follow the same pattern.
        If File.Exists(Pfad_PDF) Then
            Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExKuAnGes20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub

    Private Sub HandbuchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HandbuchToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) Then
            Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanEx20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub

    Private Sub TechnicalManualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TechnicalManualToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) Then
            Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExTeMa20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub

    Private Sub DemoAnlagenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DemoAnlagenToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) Then
            Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanExDemoAnl20.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub

    Private Sub InfoToolStripMenuItem_Click_1(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem.Click

        Dim Form22_Info As Form22

        Form22_Info = New Form22
        Form22_Info.ShowDialog()

    End Sub

    Private Sub GBSHandbuchToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GBSHandbuchToolStripMenuItem.Click

        If File.Exists(Pfad_PDF) Then
            Process.Start(Pfad_PDF, SystemPfad(Pfad_PlanEx & "PlanEx_GBS.pdf"))
        Else
            P92_TextHandbuchReaderFehlt()
        End If

    End Sub

    Private Sub DarkTrainToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DarkTrainToolStripMenuItem.Click

        ' The three link items pass their configured target to AdresseOeffnen.
        AdresseOeffnen(Pfad_DarkTr)

    End Sub

    Private Sub EEPShopToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EEPShopToolStripMenuItem.Click

        AdresseOeffnen(Pfad_Shop)

    End Sub

    Private Sub LorvivansHomePageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LorvivansHomePageToolStripMenuItem.Click

        AdresseOeffnen(Pfad_FM)

    End Sub

    ''' <summary>
    ''' Rebuilds the list view columns from scratch; Clear removes existing columns and items, so
    ''' calling it twice does not duplicate columns.
    ''' </summary>
    Private Sub P01_DetailAnzeigeVorbereiten()

        Dim Pix_L_ZugAnz As Short               'Pixelbreite Spalte 'Züge'
        Dim Pix_L_Weichen As Short               'Pixelbreite Spalte 'Weichen'

        ' The extra width is split between the two wide columns. The fixed widths add up to 315,
        ' and at DiffBreite 0 the two wide columns add 533, giving 848 against a list width of
        ' 852. With DiffBreite = 256 they become 228 and 561. Because "/" yields a Double that is
        ' rounded into Short, DiffBreite = 255 gives 227.5 → 228 and 560.5 → 560, since VB rounds
        ' halves to even.
        Pix_L_ZugAnz = 100 + (DiffBreite / 2)               'Pixelbreite Spalte 'Züge'
        Pix_L_Weichen = 433 + (DiffBreite / 2)               'Pixelbreite Spalte 'Weichen'

        With ListView1

            .Clear()
            .Columns.Add("Lfd.Nr.", 50, HorizontalAlignment.Center)
            .Columns.Add("S-Gl.", 40, HorizontalAlignment.Center)                     'Signal-Gleis
            .Columns.Add("Z-Gl.", 40, HorizontalAlignment.Center)                     'Ziel-Gleis
            .Columns.Add("Weg", 40, HorizontalAlignment.Center)
            .Columns.Add("Züge", Pix_L_ZugAnz, HorizontalAlignment.Center)           'Züge
            .Columns.Add("R-Umk.", 55, HorizontalAlignment.Center)                    'R-Umkehrer
            .Columns.Add("Verz.", 45, HorizontalAlignment.Center)                     'Verzögerung
            .Columns.Add("Prio.", 45, HorizontalAlignment.Center)                     'Priorität
            .Columns.Add("Weichen", Pix_L_Weichen, HorizontalAlignment.Center)      'Weichen

        End With

    End Sub

End Class
