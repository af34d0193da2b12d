' Form5 is a settings dialog. P01_FormFelderFuellen copies the current program-wide settings into
' the controls, reading module variables and PlanEx_Main fields. The checkbox handlers write their
' shared flags back as soon as a box changes. The zoom and resolution radio buttons only record
' the choice in the form fields ZoomStufeNeu and BSAufl. P02_Validierung checks and normalises
' text input, and P04_SignaleUebernehmen copies the signal combo boxes into the shared signal
' index and name variables. P05_SignalIndexErmitteln finds a signal name's position in Signale;
' Button5_Click uses it to turn its default signal names back into combo box selections.
Partial Public Class Form5
    Inherits System.Windows.Forms.Form

#Region "Formularvariablen"
    ''' <summary>
    ''' Copies of PlanEx_Main.BildBreite and BildHöhe, taken in P01_FormFelderFuellen; the
    ''' RadioButton13 handler writes them back into PlanEx_Main after its resolution check.
    ''' </summary>
    Dim BildBreite_Rett As Int16 'Bildschirmauflösung: Bildbreite in Pixeln
    Dim BildHöhe_Rett As Int16  'Bildschirmauflösung: Bildhöhe in Pixeln
    ''' <summary>
    ''' Starts as PlanEx_Main.EigColor in P01_FormFelderFuellen and is replaced by the
    ''' ColorConverter text of the colour chosen in Button4_Click.
    ''' </summary>
    Dim EigColor As String 'vom user festgelegte Bildschirmfarbe / Hintergrundfarbe
    ''' <summary>
    ''' Set only by the RadioButton9 to RadioButton12 handlers; ZoomStufe itself is read in P01 but
    ''' not changed in this file.
    ''' </summary>
    Dim ZoomStufeNeu As Byte 'Ziel-Zoomstufe des Gleisbildes: 3/2/1/0
    ''' <summary>
    ''' Set only by the RadioButton13 to RadioButton16 handlers; P01 maps any value other than "0",
    ''' "1" or "2" to RadioButton16, i.e. "3".
    ''' </summary>
    Dim BSAufl As Char 'gewünschte Bildschirmauflösung / 0=1024...1=1280 / ´0´-´3´
#End Region

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can attach to these controls, as the CheckBox2
    ''' to CheckBox6 handlers below do.
    ''' </summary>
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton19 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton18 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox21 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox22 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox17 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton20 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton24 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton23 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton22 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton21 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Closing does not roll anything back: the checkbox handlers and Button4_Click have already
    ''' written their shared values by this point.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close() 'Form5 closing
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim ColorConverter As ColorConverter
        Dim NeuColor As String

        'Farbdialog
        ColorDialog1.AllowFullOpen = True 'Anzeigemöglichkeit für Benutzerdef. Farben
        ' Assigned on every click, so the dialog's custom palette is reset to these three entries
        ' each time it opens.
        ColorDialog1.CustomColors = New Integer() {&H6A71DC, &H38722, &H13C08C} 'Standard-Farben

        ' Only OK applies the colour; Cancel leaves GrundFarbe, EigColor and GrundFarbeNr
        ' unchanged.
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then 'ein Farbe wurde angeklickt
            ' GrundFarbe changes at once, before the form closes; PictureBox13 is repainted so it
            ' shows the new colour as a preview.
            GrundFarbe = ColorDialog1.Color
            PictureBox13.BackColor = ColorDialog1.Color
            PictureBox13.Refresh()

            ColorConverter = New ColorConverter
            ' ColorConverter turns the colour into its text form, which is kept in EigColor.
            NeuColor = ColorConverter.ConvertToString(ColorDialog1.Color)
            EigColor = NeuColor
            ' 0 marks a user-defined colour; in P01_FormFelderFuellen a GrundFarbeNr of 0 makes
            ' PictureBox13 show GrundFarbe instead of Silver.
            GrundFarbeNr = 0
        End If
    End Sub

    ''' <summary>
    ''' Clicking any of the picture boxes PictureBox1 to PictureBox8 only sounds the system beep.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Beep()
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        Beep()
    End Sub

    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        Beep()
    End Sub

    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        Beep()
    End Sub

    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        Beep()
    End Sub

    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
        Beep()
    End Sub

    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
        Beep()
    End Sub

    Private Sub PictureBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
        Beep()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this button becomes checked and when it becomes unchecked, so
    ''' the check and the assignments below run in both cases.
    ''' </summary>
    Private Sub RadioButton13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton13.CheckedChanged
        P41_BildschirmAufloesung()
        'Bildschirmauflösung korrekt eingestellt?
        If PlanEx_Main.BildBreite < 1024 Or PlanEx_Main.BildHöhe < 740 Then
            ' P98 runs before the error kind, code and detail flag are filled in, and
            ' P99_FehlerBehandlung is called last with those values.
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F05-RB130"
            Fehl_Detail = True
            P99_FehlerBehandlung() 'Fehlerbehandlung
        End If
        BSAufl = "0"
        ' Whatever PlanEx_Main.BildBreite and BildHöhe hold after the check is copied into
        ' BildBreite and BildHöhe. The two PlanEx_Main fields then get back the values saved in
        ' P01_FormFelderFuellen.
        BildBreite = PlanEx_Main.BildBreite
        BildHöhe = PlanEx_Main.BildHöhe
        PlanEx_Main.BildBreite = BildBreite_Rett
        PlanEx_Main.BildHöhe = BildHöhe_Rett
    End Sub

    ''' <summary>
    ''' RadioButton14 to RadioButton16 give "1" to "3", the same mapping P01 uses when it selects a
    ''' button from PlanEx_Main.BSAufl.
    ''' </summary>
    Private Sub RadioButton14_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton14.CheckedChanged
        BSAufl = "1"
    End Sub

    Private Sub RadioButton15_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton15.CheckedChanged
        BSAufl = "2"
    End Sub

    Private Sub RadioButton16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton16.CheckedChanged
        BSAufl = "3"
    End Sub

    ''' <summary>
    ''' Resets every control to a default value and restores the default signal set.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RadioButton1.Checked = True
        PictureBox13.BackColor = System.Drawing.Color.White
        RadioButton10.Checked = True
        ' If RadioButton13 was not already checked, this assignment fires its handler, so the
        ' minimum-resolution check runs here as well.
        RadioButton13.Checked = True
        ' Each checkbox assignment fires that box's CheckedChanged handler whenever the state
        ' actually changes, so flags such as Vor_Oberleitg and KzPassWeichenSchalten are reset at
        ' once. CheckBox1 has no handler in this file.
        CheckBox1.Checked = True
        CheckBox2.Checked = False
        CheckBox3.Checked = True
        CheckBox4.Checked = False
        CheckBox5.Checked = False
        CheckBox6.Checked = False
        CheckBox7.Checked = False
        CheckBox8.Checked = False
        CheckBox9.Checked = False
        ' Defaults use a comma as the decimal mark; P02_Validierung turns commas into points when
        ' the text is checked.
        TextBox1.Text = "6,4"
        TextBox2.Text = "190"
        TextBox3.Text = "101"
        TextBox4.Text = "036"
        TextBox5.Text = "127"
        TextBox6.Text = "005"
        TextBox7.Text = "0,60"
        TextBox8.Text = "4,50"
        TextBox9.Text = "200"
        TextBox10.Text = "0000"
        TextBox11.Text = "101"
        TextBox12.Text = "101"
        TextBox13.Text = "034"
        TextBox14.Text = "0002"
        TextBox16.Text = "01"
        TextBox17.Text = "1,00"
        TextBox18.Text = "15"
        ' RadioButton17 is the button P01 selects for Vor_Bauausprae = 0.
        RadioButton17.Checked = True
        RadioButton18.Checked = False
        RadioButton19.Checked = False
        ' RadioButton20 is the button P01 selects when GBS_GleisID equals GBS_GleisID_Ausw(0).
        RadioButton20.Checked = True
        RadioButton21.Checked = False
        RadioButton22.Checked = False
        RadioButton23.Checked = False
        RadioButton24.Checked = False
        ' The two program paths are taken from the current Pfad_PlanEx and Pfad_EEP values instead
        ' of fixed text.
        TextBox21.Text = Pfad_PlanEx
        TextBox22.Text = Pfad_EEP
        TextBox23.Text = "C:\Programme\Adobe\Reader 9.0\Reader\AcroRd32.exe"
        TextBox24.Text = "http://www.eep4u.com/forum/index.php"
        TextBox25.Text = "http://www.eep4u.com/"
        'Standard-Signale wieder aktivieren
        SigNameV_E = "HP01_Form"
        SigNameV_A = "HP01_Form_oVSig"
        SigNameV_KoE = "H_Tafel"
        SigNameV_KoA = "PI5_ShSig_Form"
        SigNameV_Unsi = "Signal_unsichtbar"

        ' Each default name is resolved to its position in Signale. A name that is not found gives
        ' index 0, so the first list entry is used instead.
        P05_SignalIndexErmitteln(SigNameV_E, SignaleAnz, SigIndA_E)
        P05_SignalIndexErmitteln(SigNameV_A, SignaleAnz, SigIndA_A)
        P05_SignalIndexErmitteln(SigNameV_KoE, SignaleAnz, SigIndA_KoE)
        P05_SignalIndexErmitteln(SigNameV_KoA, SignaleAnz, SigIndA_KoA)
        P05_SignalIndexErmitteln(SigNameV_Unsi, SignaleAnz, SigIndA_Unsi)

        ' Names are read back from Signale at the found index, so with the index-0 fallback the
        ' name becomes Signale(0) rather than the default text.
        SigName_E = Signale(SigIndA_E)
        SigName_A = Signale(SigIndA_A)
        SigName_KoE = Signale(SigIndA_KoE)
        SigName_KoA = Signale(SigIndA_KoA)
        SigName_Unsi = Signale(SigIndA_Unsi)

        ' The V variables mirror the A indices, the same pairing P04_SignaleUebernehmen keeps.
        SigIndV_E = SigIndA_E
        SigIndV_A = SigIndA_A
        SigIndV_KoE = SigIndA_KoE
        SigIndV_KoA = SigIndA_KoA
        SigIndV_Unsi = SigIndA_Unsi
        ' Here and in P04, combo box positions and Signale indices are treated as the same
        ' numbering.
        ComboBox1.SelectedIndex = SigIndV_E
        ComboBox2.SelectedIndex = SigIndV_A
        ComboBox3.SelectedIndex = SigIndV_KoE
        ComboBox4.SelectedIndex = SigIndV_KoA
        ComboBox5.SelectedIndex = SigIndV_Unsi
    End Sub

    ''' <summary>
    ''' RadioButton9 to RadioButton12 give zoom levels 3, 2, 1 and 0. P01 selects RadioButton12 for
    ''' any ZoomStufe other than 1 to 3.
    ''' </summary>
    Private Sub RadioButton9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton9.CheckedChanged
        ZoomStufeNeu = 3
    End Sub

    Private Sub RadioButton10_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton10.CheckedChanged
        ZoomStufeNeu = 2
    End Sub

    Private Sub RadioButton11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton11.CheckedChanged
        ZoomStufeNeu = 1
    End Sub

    Private Sub RadioButton12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton12.CheckedChanged
        ZoomStufeNeu = 0
    End Sub

    ''' <summary>
    ''' This handler and the ones after it write their shared flag as soon as the box changes, not
    ''' when the form closes.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked = True Then
            Vor_Oberleitg = True
        Else
            Vor_Oberleitg = False
        End If
    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If CheckBox3.Checked Then
            KzPassWeichenSchalten = True
        Else
            KzPassWeichenSchalten = False
        End If
    End Sub

    Private Sub CheckBox4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox4.CheckedChanged
        If CheckBox4.Checked = True Then
            KzStandardMerkmale = True
        Else
            KzStandardMerkmale = False
        End If
    End Sub

    Private Sub CheckBox5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        If CheckBox5.Checked = True Then
            KzPlanExOrdner = True
        Else
            KzPlanExOrdner = False
        End If
    End Sub

    Private Sub CheckBox6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckedChanged
        If CheckBox6.Checked = True Then
            KzSignalStopp = True
        Else
            KzSignalStopp = False
        End If
    End Sub

    Private Sub CheckBox7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckedChanged
        If CheckBox7.Checked = True Then
            KzLaternenVerstecken = True
        Else
            KzLaternenVerstecken = False
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked = True Then
            GBS_DiePlaAnalogie = True
        Else
            GBS_DiePlaAnalogie = False
        End If
    End Sub

    Private Sub CheckBox9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox9.CheckedChanged
        If CheckBox9.Checked = True Then
            BS1_DKW_Laterne = True
        Else
            BS1_DKW_Laterne = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the controls from the current settings. Because setting Checked fires the handlers
    ''' above, the form fields and flags end up matching the values they were read from.
    ''' </summary>
    Private Sub P01_FormFelderFuellen()

        'Grundeinstellungen, die normalerweise im Formload passieren, aber hier schon gebraucht werden
        BildBreite_Rett = PlanEx_Main.BildBreite
        BildHöhe_Rett = PlanEx_Main.BildHöhe

        '1 / 00 --------------------------------------------------
        Select Case PlanEx_Main.GrundFarbeNr
            ' Values 1 to 8 select RadioButton1 to RadioButton8; any other value, including 0 for
            ' a user colour, leaves these buttons as they are.
            Case 1
                RadioButton1.Checked = True
            Case 2
                RadioButton2.Checked = True
            Case 3
                RadioButton3.Checked = True
            Case 4
                RadioButton4.Checked = True
            Case 5
                RadioButton5.Checked = True
            Case 6
                RadioButton6.Checked = True
            Case 7
                RadioButton7.Checked = True
            Case 8
                RadioButton8.Checked = True
        End Select

        ' Example: after Button4_Click has set GrundFarbeNr to 0, the preview shows GrundFarbe; a
        ' numbered colour such as 3 gives a Silver preview.
        If PlanEx_Main.GrundFarbeNr = 0 Then
            PictureBox13.BackColor = GrundFarbe
        Else
            PictureBox13.BackColor = System.Drawing.Color.Silver
        End If

        If PlanEx_Main.KonstRaster = True Then
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If

        ' When the check state changes, the matching handler runs, so ZoomStufeNeu starts as 3, 2,
        ' 1 or 0 according to ZoomStufe.
        Select Case ZoomStufe
            Case 3
                RadioButton9.Checked = True
            Case 2
                RadioButton10.Checked = True
            Case 1
                RadioButton11.Checked = True
            Case Else
                RadioButton12.Checked = True
        End Select

        ' Checking RadioButton13 here can trigger the resolution check and error handling while
        ' the form is still being filled.
        Select Case PlanEx_Main.BSAufl
            Case "0"
                RadioButton13.Checked = True
            Case "1"
                RadioButton14.Checked = True
            Case "2"
                RadioButton15.Checked = True
            Case Else
                RadioButton16.Checked = True
        End Select


        TextBox21.Text = Pfad_PlanEx

        TextBox22.Text = Pfad_EEP

        'Textbox3: Vorgabe Templategleis-Nr.
        TextBox3.Text = TempGleisId
        'Textbox4: Vorgabe Steuerstreckenkennung
        TextBox4.Text = SteuStrId
        'Textbox5: Vorgabe Stammgleis-Kennungsnummer
        TextBox5.Text = TempStrGlId
        'Textbox13: Wendestreckenkennung
        TextBox13.Text = WendeStrId
        'textbox15: Vorgabe: Templategleis-Nr. Wende-Steuerstrecke
        TextBox15.Text = TempWendeStrId

        RadioButton17.Checked = False
        RadioButton18.Checked = False
        RadioButton19.Checked = False

        'Textbox6: gemeinsame Gleis-ID aller Vorgabegleise (3-stellig)
        TextBox6.Text = Vor_GleisId.ToString("000")
        'Textbox7: gemeinsame Gleishöhe aller Vorgabegleise (in Metern, 2 Nachkommastellen)
        TextBox7.Text = (Vor_GlHoehe / 100).ToString("###0.00")
        'Textbox1: Vorgabe: Winkelstück/Abzweig/Trapez-Gleis-Abzweigwinkel
        TextBox1.Text = Vor_Winkel.ToString("#0.0")
        'Textbox8: Vorgabe: Gleis-Abstand im Gleisbild in Metern
        TextBox8.Text = Vor_Abstand.ToString("##0.00")
        'Textbox2: Vorgabe: Radius für Bögen
        TextBox2.Text = Vor_Radius.ToString("###0")
        'Textbox9: Vorgabe: Bahnhofsweiche-Gleislänge der Bahnhofsweichen im Gleisbild in Metern
        TextBox9.Text = Vor_LgBahnst.ToString("000")
        'Textbox10: Vorgabe: Anmelde-Verzögerung Bahnhofskontakte in Sekunden
        TextBox10.Text = Vor_AnmeldeVerz.ToString("0000")
        'TextBox11: Vorgabe: max. Gleislänge von Gleisen
        TextBox11.Text = Vor_MaxLaenge.ToString("000")
        'Textbox12: Vorgabe: max. Gleisbreite von Gleisen im Gleisbild (axial) in Metern
        TextBox12.Text = Vor_MaxBreite.ToString("000")
        'TextBox14: Vorgabe: Wende-Signal-Stopp-Verzögerung in Sekunden
        TextBox14.Text = Vor_WendeVerz.ToString("0000")
        'TextBox16: Voreinstellung: Signalfreigabeverzögerung (in 0,1s)
        TextBox16.Text = Vor_SignalFreigVerz.ToString("00")
        'CheckBox2: Vorgabe: Oberleitung/Stromschiene(Ja/Nein)
        CheckBox2.Checked = Vor_Oberleitg
        'EigColor: bisherige eigene Farbe, bis im Farbdialog eine andere gewählt wird
        EigColor = PlanEx_Main.EigColor
        'CheckBox3: Passiv-Weichen automatisch schalten (Ja/Nein)
        CheckBox3.Checked = KzPassWeichenSchalten
        'CheckBox4: Standard Streckenmerkmale beim Start einfügen (Ja/Nein)
        CheckBox4.Checked = KzStandardMerkmale
        'CheckBox5: Vorgabe-Ordner anzeigen (Ja/Nein)
        CheckBox5.Checked = KzPlanExOrdner
        'CheckBox6:PlanEx stoppt nicht bei Signaländerung/Reset (Ja/Nein)
        CheckBox6.Checked = KzSignalStopp
        'CheckBox7:Laternen verstecken / Portale unten zeigen
        CheckBox7.Checked = KzLaternenVerstecken
        'CheckBox8: GBS-Analogie-Version (Ja/Nein)
        CheckBox8.Checked = GBS_DiePlaAnalogie
        'CheckBox9: DKW-Laterne bei PlaZug beleuchten
        CheckBox9.Checked = BS1_DKW_Laterne
        'radiobutton17 bis 19: Vorgabe: Bauart-Ausprägung (1 bis 3)
        Select Case Vor_Bauausprae
            Case 0
                RadioButton17.Checked = True
            Case 1
                RadioButton18.Checked = True
            Case Else
                RadioButton19.Checked = True
        End Select

        'Textbox23: PDF-Pfad
        TextBox23.Text = Pfad_PDF
        'Textbox24: Forums-Pfad
        TextBox24.Text = Pfad_DarkTr
        'Textbox25: Shop-Pfad
        TextBox25.Text = Pfad_Shop
        'Textbox17: neue standard-GBS-Höhe
        TextBox17.Text = (GBS_Hoehe / 100).ToString("##0.00")
        'Textbox18: FS_Synchronisierungszeit des GBS-Stellwerks in Sekunden
        TextBox18.Text = GBS_SynchronZeit.ToString("##0")
        'RadioButton20 - RadioButton24: standard-GleisID von GBS-Gleisen
        Select Case GBS_GleisID
            Case GBS_GleisID_Ausw(0)
                RadioButton20.Checked = True
            Case GBS_GleisID_Ausw(1)
                RadioButton21.Checked = True
            Case GBS_GleisID_Ausw(2)
                RadioButton22.Checked = True
            Case GBS_GleisID_Ausw(3)
                RadioButton23.Checked = True
            Case Else
                RadioButton24.Checked = True
        End Select

    End Sub

    ''' <summary>
    ''' a and KzFehl are passed ByRef. The caller receives the text with commas replaced by points,
    ''' and an error flag that collects results across several calls.
    ''' </summary>
    Private Sub P02_Validierung(ByRef a As String, ByRef l As Byte, ByRef KzFehl As Boolean)
        'Eingabe prüfen (in Textbox:Länge:Fehlerkennung)
        Dim s As Byte
        Dim AnzZ As Byte 'Anzahl Zeichen

        ' Once KzFehl is True, later calls return at once, so the first failed field decides the
        ' result of a chain of checks.
        If KzFehl = True Then
            Exit Sub
        End If

        KzFehl = False

        'Überprüfen: ist die Eingabe länger als erlaubt?
        If Len(a) > l Then
            KzFehl = True
        Else
            'Überprüfen: nur erlaubte Zeichen enthalten?
            AnzZ = Len(a)
            ' AnzZ is at most l, so it fits in a Byte. An empty string skips the loop and passes.
            For s = 1 To AnzZ
                If Mid(a, s, 1) = "," Then
                    'Kommas durch Punkte ersetzen
                    Mid(a, s, 1) = "."
                End If
                ' Characters are tested one at a time, so "6,4" passes as "6.4" and "-12" passes,
                ' while "6a" fails at the "a".
                If (Mid(a, s, 1) < "0" Or Mid(a, s, 1) > "9") And Mid(a, s, 1) <> "." And Mid(a, s, 1) <> "-" Then
                    'unerlaubte Zeichen gefunden
                    KzFehl = True
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the current combo box selections into the A and V index pairs and the name pairs.
    ''' With no selection, SelectedIndex is -1 and is stored unchanged.
    ''' </summary>
    Private Sub P04_SignaleUebernehmen()
        'Signal-Indices abspeichern
        SigIndA_E = CShort(ComboBox1.SelectedIndex)
        SigIndA_A = CShort(ComboBox2.SelectedIndex)
        SigIndA_KoE = CShort(ComboBox3.SelectedIndex)
        SigIndA_KoA = CShort(ComboBox4.SelectedIndex)
        SigIndA_Unsi = CShort(ComboBox5.SelectedIndex)

        SigIndV_E = SigIndA_E
        SigIndV_A = SigIndA_A
        SigIndV_KoE = SigIndA_KoE
        SigIndV_KoA = SigIndA_KoA
        SigIndV_Unsi = SigIndA_Unsi
        'Signal-Namen abspeichern
        SigName_E = ComboBox1.Text
        SigName_A = ComboBox2.Text
        SigName_KoE = ComboBox3.Text
        SigName_KoA = ComboBox4.Text
        SigName_Unsi = ComboBox5.Text

        SigNameV_E = ComboBox1.Text
        SigNameV_A = ComboBox2.Text
        SigNameV_KoE = ComboBox3.Text
        SigNameV_KoA = ComboBox4.Text
        SigNameV_Unsi = ComboBox5.Text

    End Sub

    ''' <summary>
    ''' Searches Signale linearly from 0 up to and including SigAnz and returns the first matching
    ''' position in SigInd. Example: if Signale(2) equals SigName, SigInd becomes 2.
    ''' </summary>
    Private Sub P05_SignalIndexErmitteln(ByRef SigName As String, ByRef SigAnz As Short, ByRef SigInd As Short)
        Dim IndexS As Int16

        For IndexS = 0 To SigAnz
            If Signale(IndexS) = SigName Then 'passendes Signal gefunden
                SigInd = IndexS
                Exit Sub
            End If
        Next

        ' A name that is not found falls back to index 0, so callers cannot tell a miss from a
        ' match at the first entry.
        SigInd = 0 'Fehler: Signalname nicht gefunden

    End Sub

End Class
