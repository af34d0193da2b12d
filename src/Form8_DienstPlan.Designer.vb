Option Strict Off
Option Explicit On

Partial Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Pfad_PlanEx is known only at run time, so the folder of the open dialog is set here, before
    ''' MyBase.OnLoad raises the Load event.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        OpenFileDialog1.InitialDirectory = PlanEx_Main.Pfad_PlanEx & "Anlagen_20\"
        MyBase.OnLoad(e)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanExAnlageEinlesenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanExAnlageSpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlanExAnlageSpeichernUnterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.GanzenDienstplanLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.DienstplanProtokollDateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailAnzeigeEinschaltenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetailAnzeigeAusschaltenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProgrammEinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.IndividuelleSignaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.GrunddatenDerAnlageÄndernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.GleisParameterBerechnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SteuerStreckenAnzeigenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.DienstplanZeileVerschiebenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.DienstplanAnalyseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.GBSWeichenstraßenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GBSWeichenstraßenAusschließenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GBSDienstplanAnalogieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DarkTrainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EEPShopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LorvivansHomePageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KurzanleitungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HandbuchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TechnicalManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DemoAnlagenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.GBSHandbuchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "plx"
        Me.OpenFileDialog1.Filter = "Anlagen-Dateien (*.plx)|*.plx"
        Me.OpenFileDialog1.CheckFileExists = True
        Me.OpenFileDialog1.Title = "Anlage mit Dienstplan einlesen"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "plx"
        Me.SaveFileDialog1.AddExtension = True
        Me.SaveFileDialog1.OverwritePrompt = True
        Me.SaveFileDialog1.ValidateNames = True
        Me.SaveFileDialog1.Filter = "Anlagen-Dateien (*.plx)|*.plx"
        Me.SaveFileDialog1.Title = "Anlage mit Dienstplan speichern unter"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.White
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ExtrasToolStripMenuItem, Me.DarkTrainToolStripMenuItem, Me.EEPShopToolStripMenuItem, Me.LorvivansHomePageToolStripMenuItem, Me.HilfeToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1016, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripMenuItem1  (Datei)
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlanExAnlageEinlesenToolStripMenuItem, Me.PlanExAnlageSpeichernToolStripMenuItem, Me.PlanExAnlageSpeichernUnterToolStripMenuItem, Me.ToolStripMenuItem2, Me.GanzenDienstplanLöschenToolStripMenuItem, Me.ToolStripMenuItem8, Me.DienstplanProtokollDateiToolStripMenuItem, Me.ToolStripMenuItem9, Me.BeendenToolStripMenuItem})
        Me.ToolStripMenuItem1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Datei"
        '
        'PlanExAnlageEinlesenToolStripMenuItem
        '
        Me.PlanExAnlageEinlesenToolStripMenuItem.Name = "PlanExAnlageEinlesenToolStripMenuItem"
        Me.PlanExAnlageEinlesenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.PlanExAnlageEinlesenToolStripMenuItem.Text = "Anlage einlesen"
        Me.PlanExAnlageEinlesenToolStripMenuItem.ToolTipText = "Liest eine Anlage mit ihrem Dienstplan ein"
        '
        'PlanExAnlageSpeichernToolStripMenuItem
        '
        Me.PlanExAnlageSpeichernToolStripMenuItem.Name = "PlanExAnlageSpeichernToolStripMenuItem"
        Me.PlanExAnlageSpeichernToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.PlanExAnlageSpeichernToolStripMenuItem.Text = "Anlage speichern"
        Me.PlanExAnlageSpeichernToolStripMenuItem.ToolTipText = "Speichert die aktuelle Anlage mit ihrem Dienstplan"
        '
        'PlanExAnlageSpeichernUnterToolStripMenuItem
        '
        Me.PlanExAnlageSpeichernUnterToolStripMenuItem.Name = "PlanExAnlageSpeichernUnterToolStripMenuItem"
        Me.PlanExAnlageSpeichernUnterToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.PlanExAnlageSpeichernUnterToolStripMenuItem.Text = "Anlage speichern unter ..."
        Me.PlanExAnlageSpeichernUnterToolStripMenuItem.ToolTipText = "Speichert die aktuelle Anlage unter einem anderen Namen"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'GanzenDienstplanLöschenToolStripMenuItem
        '
        Me.GanzenDienstplanLöschenToolStripMenuItem.Name = "GanzenDienstplanLöschenToolStripMenuItem"
        Me.GanzenDienstplanLöschenToolStripMenuItem.Text = "Ganzen Dienstplan löschen"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        '
        'DienstplanProtokollDateiToolStripMenuItem
        '
        Me.DienstplanProtokollDateiToolStripMenuItem.Name = "DienstplanProtokollDateiToolStripMenuItem"
        Me.DienstplanProtokollDateiToolStripMenuItem.Text = "Dienstplan-Protokoll-Datei"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.[End]), System.Windows.Forms.Keys)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        Me.BeendenToolStripMenuItem.ToolTipText = "Beendet das Programm"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DetailAnzeigeEinschaltenToolStripMenuItem, Me.DetailAnzeigeAusschaltenToolStripMenuItem, Me.ToolStripMenuItem3, Me.ProgrammEinstellungenToolStripMenuItem, Me.ToolStripMenuItem4, Me.IndividuelleSignaleToolStripMenuItem, Me.ToolStripMenuItem5, Me.GrunddatenDerAnlageÄndernToolStripMenuItem, Me.ToolStripMenuItem6, Me.GleisParameterBerechnenToolStripMenuItem, Me.ToolStripMenuItem7, Me.SteuerStreckenAnzeigenToolStripMenuItem, Me.ToolStripMenuItem10, Me.DienstplanZeileVerschiebenToolStripMenuItem, Me.ToolStripMenuItem11, Me.DienstplanAnalyseToolStripMenuItem, Me.ToolStripMenuItem12, Me.GBSWeichenstraßenToolStripMenuItem, Me.GBSWeichenstraßenAusschließenToolStripMenuItem, Me.GBSDienstplanAnalogieToolStripMenuItem})
        Me.ExtrasToolStripMenuItem.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'DetailAnzeigeEinschaltenToolStripMenuItem
        '
        Me.DetailAnzeigeEinschaltenToolStripMenuItem.Name = "DetailAnzeigeEinschaltenToolStripMenuItem"
        Me.DetailAnzeigeEinschaltenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.DetailAnzeigeEinschaltenToolStripMenuItem.Text = "Detail-Anzeige einschalten"
        Me.DetailAnzeigeEinschaltenToolStripMenuItem.ToolTipText = "Bei eingeschalteter Detail-Anzeige liefert ein Klick auf ein Plan-Quadrat Details zu dessen Inhalt."
        '
        'DetailAnzeigeAusschaltenToolStripMenuItem
        '
        Me.DetailAnzeigeAusschaltenToolStripMenuItem.Name = "DetailAnzeigeAusschaltenToolStripMenuItem"
        Me.DetailAnzeigeAusschaltenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.DetailAnzeigeAusschaltenToolStripMenuItem.Text = "Detail-Anzeige ausschalten"
        Me.DetailAnzeigeAusschaltenToolStripMenuItem.ToolTipText = "Bei ausgeschalteter Detail-Anzeige sind wieder die üblichen Funktionen wirksam."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'ProgrammEinstellungenToolStripMenuItem
        '
        Me.ProgrammEinstellungenToolStripMenuItem.Name = "ProgrammEinstellungenToolStripMenuItem"
        Me.ProgrammEinstellungenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.ProgrammEinstellungenToolStripMenuItem.Text = "Programm-Einstellungen"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        '
        'IndividuelleSignaleToolStripMenuItem
        '
        Me.IndividuelleSignaleToolStripMenuItem.Name = "IndividuelleSignaleToolStripMenuItem"
        Me.IndividuelleSignaleToolStripMenuItem.Text = "Individuelle Signale"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        '
        'GrunddatenDerAnlageÄndernToolStripMenuItem
        '
        Me.GrunddatenDerAnlageÄndernToolStripMenuItem.Name = "GrunddatenDerAnlageÄndernToolStripMenuItem"
        Me.GrunddatenDerAnlageÄndernToolStripMenuItem.Text = "Grunddaten der Anlage ändern"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        '
        'GleisParameterBerechnenToolStripMenuItem
        '
        Me.GleisParameterBerechnenToolStripMenuItem.Name = "GleisParameterBerechnenToolStripMenuItem"
        Me.GleisParameterBerechnenToolStripMenuItem.Text = "Gleis-Parameter berechnen"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        '
        'SteuerStreckenAnzeigenToolStripMenuItem
        '
        Me.SteuerStreckenAnzeigenToolStripMenuItem.Name = "SteuerStreckenAnzeigenToolStripMenuItem"
        Me.SteuerStreckenAnzeigenToolStripMenuItem.Text = "Steuer-Strecken anzeigen"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        '
        'DienstplanZeileVerschiebenToolStripMenuItem
        '
        Me.DienstplanZeileVerschiebenToolStripMenuItem.Name = "DienstplanZeileVerschiebenToolStripMenuItem"
        Me.DienstplanZeileVerschiebenToolStripMenuItem.Text = "Dienstplan-Zeile verschieben"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        '
        'DienstplanAnalyseToolStripMenuItem
        '
        Me.DienstplanAnalyseToolStripMenuItem.Name = "DienstplanAnalyseToolStripMenuItem"
        Me.DienstplanAnalyseToolStripMenuItem.Text = "Dienstplan-Analyse"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        '
        'GBSWeichenstraßenToolStripMenuItem
        '
        Me.GBSWeichenstraßenToolStripMenuItem.Name = "GBSWeichenstraßenToolStripMenuItem"
        Me.GBSWeichenstraßenToolStripMenuItem.Text = "GBS-Weichenstraßen"
        '
        'GBSWeichenstraßenAusschließenToolStripMenuItem
        '
        Me.GBSWeichenstraßenAusschließenToolStripMenuItem.Name = "GBSWeichenstraßenAusschließenToolStripMenuItem"
        Me.GBSWeichenstraßenAusschließenToolStripMenuItem.Text = "GBS-Weichenstraßen ausschließen"
        '
        'GBSDienstplanAnalogieToolStripMenuItem
        '
        Me.GBSDienstplanAnalogieToolStripMenuItem.Name = "GBSDienstplanAnalogieToolStripMenuItem"
        Me.GBSDienstplanAnalogieToolStripMenuItem.Text = "GBS-DiPlan-Analogie"
        Me.GBSDienstplanAnalogieToolStripMenuItem.Visible = False
        '
        'DarkTrainToolStripMenuItem
        '
        Me.DarkTrainToolStripMenuItem.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DarkTrainToolStripMenuItem.Name = "DarkTrainToolStripMenuItem"
        Me.DarkTrainToolStripMenuItem.Text = "Dark Train"
        '
        'EEPShopToolStripMenuItem
        '
        Me.EEPShopToolStripMenuItem.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EEPShopToolStripMenuItem.Name = "EEPShopToolStripMenuItem"
        Me.EEPShopToolStripMenuItem.Text = "EEP-Shop"
        '
        'LorvivansHomePageToolStripMenuItem
        '
        Me.LorvivansHomePageToolStripMenuItem.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LorvivansHomePageToolStripMenuItem.Name = "LorvivansHomePageToolStripMenuItem"
        Me.LorvivansHomePageToolStripMenuItem.Text = "HomePage"
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KurzanleitungToolStripMenuItem, Me.HandbuchToolStripMenuItem, Me.TechnicalManualToolStripMenuItem, Me.DemoAnlagenToolStripMenuItem, Me.InfoToolStripMenuItem, Me.ToolStripMenuItem13, Me.GBSHandbuchToolStripMenuItem})
        Me.HilfeToolStripMenuItem.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Text = "Hilfe"
        '
        'KurzanleitungToolStripMenuItem
        '
        Me.KurzanleitungToolStripMenuItem.Name = "KurzanleitungToolStripMenuItem"
        Me.KurzanleitungToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.K), System.Windows.Forms.Keys)
        Me.KurzanleitungToolStripMenuItem.Text = "Kurzanleitung"
        '
        'HandbuchToolStripMenuItem
        '
        Me.HandbuchToolStripMenuItem.Name = "HandbuchToolStripMenuItem"
        Me.HandbuchToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.HandbuchToolStripMenuItem.Text = "Handbuch"
        '
        'TechnicalManualToolStripMenuItem
        '
        Me.TechnicalManualToolStripMenuItem.Name = "TechnicalManualToolStripMenuItem"
        Me.TechnicalManualToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.TechnicalManualToolStripMenuItem.Text = "Technical Manual"
        '
        'DemoAnlagenToolStripMenuItem
        '
        Me.DemoAnlagenToolStripMenuItem.Name = "DemoAnlagenToolStripMenuItem"
        Me.DemoAnlagenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DemoAnlagenToolStripMenuItem.Text = "Demo-Anlagen"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.InfoToolStripMenuItem.Text = "Info"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        '
        'GBSHandbuchToolStripMenuItem
        '
        Me.GBSHandbuchToolStripMenuItem.Enabled = False
        Me.GBSHandbuchToolStripMenuItem.Name = "GBSHandbuchToolStripMenuItem"
        Me.GBSHandbuchToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GBSHandbuchToolStripMenuItem.Text = "GBS-Handbuch"
        '
        'PictureBox1  (Dienstplan löschen)
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox1.Location = New System.Drawing.Point(16, 29)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Ganzen Dienstplan löschen")
        '
        'PictureBox2  (Einlesen)
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox2.Location = New System.Drawing.Point(56, 29)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox2, "Anlage einlesen")
        '
        'PictureBox3  (Speichern)
        '
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.Location = New System.Drawing.Point(96, 29)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox3, "Anlage speichern")
        '
        'PictureBox4  (Speichern unter)
        '
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox4.Location = New System.Drawing.Point(136, 29)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox4, "Anlage speichern unter ...")
        '
        'PictureBox9  (Protokoll-Datei)
        '
        Me.PictureBox9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox9.Location = New System.Drawing.Point(176, 29)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox9.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox9, "Dienstplan-Protokoll-Datei")
        '
        'PictureBox10  (Zeile verschieben)
        '
        Me.PictureBox10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox10.Location = New System.Drawing.Point(216, 29)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox10.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox10, "Dienstplan-Zeile verschieben")
        '
        'PictureBox11  (Analyse)
        '
        Me.PictureBox11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox11.Location = New System.Drawing.Point(256, 29)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox11.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox11, "Dienstplan-Analyse")
        '
        'PictureBox5  (Einstellungen)
        '
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox5.Location = New System.Drawing.Point(16, 69)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox5, "Einstellungen")
        '
        'PictureBox6  (Zoom minus)
        '
        Me.PictureBox6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox6.Location = New System.Drawing.Point(56, 69)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox6, "Zoom minus")
        '
        'PictureBox7  (Zoom plus)
        '
        Me.PictureBox7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox7.Location = New System.Drawing.Point(96, 69)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox7.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox7, "Zoom plus")
        '
        'Button3  (Ziel-Knoten)
        '
        Me.Button3.BackColor = System.Drawing.Color.White
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.Location = New System.Drawing.Point(136, 67)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(36, 36)
        Me.Button3.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.Button3, "Ziel-Knoten anzeigen / Anzeige löschen")
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button14  (Weichen)
        '
        Me.Button14.BackColor = System.Drawing.Color.White
        Me.Button14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button14.Location = New System.Drawing.Point(176, 67)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(36, 36)
        Me.Button14.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.Button14, "Weichen anzeigen / Anzeige löschen")
        Me.Button14.UseVisualStyleBackColor = False
        '
        'Button15  (Ziel-Konflikte)
        '
        Me.Button15.BackColor = System.Drawing.Color.White
        Me.Button15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button15.Location = New System.Drawing.Point(216, 67)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(36, 36)
        Me.Button15.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.Button15, "Ziel-Konflikte anzeigen / Anzeige löschen")
        Me.Button15.UseVisualStyleBackColor = False
        '
        'TextBox2  (Position x)
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.Red
        Me.TextBox2.Location = New System.Drawing.Point(264, 65)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(48, 20)
        Me.TextBox2.TabStop = False
        Me.TextBox2.Text = "000"
        Me.TextBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TextBox2, "Position x")
        '
        'TextBox1  (Position y)
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Red
        Me.TextBox1.Location = New System.Drawing.Point(264, 85)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(48, 20)
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "000"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TextBox1, "Position y")
        '
        'GroupBox1  (Wechsel zum Gleis-Editor)
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Lime
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 108)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(152, 72)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Wechsel zum"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.White
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(8, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 40)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Gleis-Editor"
        Me.ToolTip1.SetToolTip(Me.Button1, "Dienstplan verlassen und zum Gleis-Editor wechseln")
        Me.Button1.UseVisualStyleBackColor = False
        '
        'GroupBox2  (Export)
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.LightGray
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Cursor = System.Windows.Forms.Cursors.No
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Location = New System.Drawing.Point(168, 108)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(152, 72)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox2, "Anlage mit Dienstplan exportieren")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Gray
        Me.Label3.Location = New System.Drawing.Point(6, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Export"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Gray
        Me.Label4.Location = New System.Drawing.Point(6, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "starten"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.White
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.Location = New System.Drawing.Point(92, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(52, 44)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "Start"
        Me.ToolTip1.SetToolTip(Me.Button2, "Anlage mit Dienstplan exportieren")
        Me.Button2.UseVisualStyleBackColor = False
        '
        'ListView1  (Dienstanweisungs-Fenster; Spalten legt P18_DetailAnzeigeVorbereiten an)
        '
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(328, 33)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(624, 97)
        Me.ListView1.TabIndex = 6
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Button17  (Blättern: Anfang)
        '
        Me.Button17.Location = New System.Drawing.Point(960, 58)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(52, 23)
        Me.Button17.TabIndex = 8
        Me.Button17.Text = "Anfang"
        Me.ToolTip1.SetToolTip(Me.Button17, "Dienstplan-Fenster: zum Anfang")
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button13  (Blättern: zurück)
        '
        Me.Button13.Location = New System.Drawing.Point(960, 33)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(52, 23)
        Me.Button13.TabIndex = 7
        Me.Button13.Text = "zurück"
        Me.ToolTip1.SetToolTip(Me.Button13, "Dienstplan-Fenster: eine Stufe kleiner")
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button16  (Blättern: weiter)
        '
        Me.Button16.Location = New System.Drawing.Point(960, 83)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(52, 23)
        Me.Button16.TabIndex = 9
        Me.Button16.Text = "weiter"
        Me.ToolTip1.SetToolTip(Me.Button16, "Dienstplan-Fenster: eine Stufe größer")
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button18  (Blättern: Rücksprung)
        '
        Me.Button18.Location = New System.Drawing.Point(960, 108)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(52, 23)
        Me.Button18.TabIndex = 10
        Me.Button18.Text = "zuletzt"
        Me.ToolTip1.SetToolTip(Me.Button18, "Dienstplan-Fenster: zurück zur zuletzt gewählten Größe")
        Me.Button18.UseVisualStyleBackColor = True
        '
        'GroupBox6  (Bearbeitungs-Zeile; wandert unter dem Dienstplan-Fenster mit)
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox6.Controls.Add(Me.TextBox3)
        Me.GroupBox6.Controls.Add(Me.Label1)
        Me.GroupBox6.Controls.Add(Me.TextBox4)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Controls.Add(Me.TextBox5)
        Me.GroupBox6.Controls.Add(Me.Button4)
        Me.GroupBox6.Controls.Add(Me.Button6)
        Me.GroupBox6.Controls.Add(Me.Button7)
        Me.GroupBox6.Controls.Add(Me.Button9)
        Me.GroupBox6.Controls.Add(Me.Button10)
        Me.GroupBox6.Controls.Add(Me.Button11)
        Me.GroupBox6.Controls.Add(Me.Button12)
        Me.GroupBox6.Controls.Add(Me.Button5)
        Me.GroupBox6.Controls.Add(Me.Button8)
        Me.GroupBox6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(328, 135)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(672, 48)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        '
        'TextBox3  (Lfd.Nr.)
        '
        Me.TextBox3.BackColor = System.Drawing.Color.White
        Me.TextBox3.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox3.Location = New System.Drawing.Point(8, 16)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(36, 20)
        Me.TextBox3.TabStop = False
        Me.TextBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TextBox3, "Lfd.Nr. der Dienstplan-Zeile")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 16)
        Me.Label1.Text = "Von"
        '
        'TextBox4  (Start-Gleis)
        '
        Me.TextBox4.BackColor = System.Drawing.Color.White
        Me.TextBox4.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox4.Location = New System.Drawing.Point(76, 16)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(32, 20)
        Me.TextBox4.TabStop = False
        Me.TextBox4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ToolTip1.SetToolTip(Me.TextBox4, "Start-Gleis")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(112, 19)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.Text = "Ziel(e)"
        '
        'TextBox5  (Ziel-Gleise)
        '
        Me.TextBox5.BackColor = System.Drawing.Color.White
        Me.TextBox5.Cursor = System.Windows.Forms.Cursors.No
        Me.TextBox5.Location = New System.Drawing.Point(152, 16)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(96, 20)
        Me.TextBox5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.TextBox5, "Ziel-Gleis(e)")
        '
        'Button4  (Zeile bestätigen)
        '
        Me.Button4.BackColor = System.Drawing.Color.White
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.Location = New System.Drawing.Point(252, 13)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(44, 26)
        Me.Button4.TabIndex = 0
        Me.Button4.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.Button4, "Dienstplan-Zeile bestätigen")
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button6  (Neues Start-Gleis)
        '
        Me.Button6.BackColor = System.Drawing.Color.White
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button6.Location = New System.Drawing.Point(300, 13)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(60, 26)
        Me.Button6.TabIndex = 1
        Me.Button6.Text = "Neu"
        Me.ToolTip1.SetToolTip(Me.Button6, "Neues Start-Gleis wählen")
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button7  (Zweiter Weg)
        '
        Me.Button7.BackColor = System.Drawing.Color.White
        Me.Button7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button7.Location = New System.Drawing.Point(362, 13)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(56, 26)
        Me.Button7.TabIndex = 2
        Me.Button7.Text = "2. Weg"
        Me.ToolTip1.SetToolTip(Me.Button7, "Zweiten Weg zum Ziel planen")
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button9  (Folge-Ziel)
        '
        Me.Button9.BackColor = System.Drawing.Color.White
        Me.Button9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button9.Location = New System.Drawing.Point(420, 13)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(62, 26)
        Me.Button9.TabIndex = 3
        Me.Button9.Text = "Folgeziel"
        Me.ToolTip1.SetToolTip(Me.Button9, "Folge-Ziel festlegen")
        Me.Button9.UseVisualStyleBackColor = False
        '
        'Button10  (Fahrstraße links)
        '
        Me.Button10.BackColor = System.Drawing.Color.White
        Me.Button10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button10.Location = New System.Drawing.Point(486, 14)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(32, 28)
        Me.Button10.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.Button10, "Fahrstraße links")
        Me.Button10.UseVisualStyleBackColor = False
        '
        'Button11  (Fahrstraße gerade)
        '
        Me.Button11.BackColor = System.Drawing.Color.White
        Me.Button11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button11.Location = New System.Drawing.Point(520, 14)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(32, 28)
        Me.Button11.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.Button11, "Fahrstraße gerade")
        Me.Button11.UseVisualStyleBackColor = False
        '
        'Button12  (Fahrstraße rechts)
        '
        Me.Button12.BackColor = System.Drawing.Color.White
        Me.Button12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button12.Location = New System.Drawing.Point(554, 14)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(32, 28)
        Me.Button12.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.Button12, "Fahrstraße rechts")
        Me.Button12.UseVisualStyleBackColor = False
        '
        'Button5  (Zeile ändern)
        '
        Me.Button5.BackColor = System.Drawing.Color.White
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button5.Location = New System.Drawing.Point(588, 8)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(38, 36)
        Me.Button5.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.Button5, "Markierte Dienstplan-Zeile ändern")
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button8  (Zeile löschen)
        '
        Me.Button8.BackColor = System.Drawing.Color.White
        Me.Button8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button8.Location = New System.Drawing.Point(630, 8)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(38, 36)
        Me.Button8.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.Button8, "Markierte Dienstplan-Zeile löschen")
        Me.Button8.UseVisualStyleBackColor = False
        '
        'GroupBox5  (Rahmen der Plan-Anzeige; Text = Anlagen-Name und Hinweise)
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.LightSteelBlue
        Me.GroupBox5.Controls.Add(Me.VScrollBar1)
        Me.GroupBox5.Controls.Add(Me.GroupBox4)
        Me.GroupBox5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Black
        Me.GroupBox5.Location = New System.Drawing.Point(8, 186)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(984, 552)
        Me.GroupBox5.TabIndex = 12
        Me.GroupBox5.TabStop = False
        '
        'GroupBox4  (sichtbarer Ausschnitt der Plan-Fläche)
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Black
        Me.GroupBox4.Controls.Add(Me.HScrollBar1)
        Me.GroupBox4.Controls.Add(Me.PictureBox8)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 16)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(952, 528)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 512)
        Me.HScrollBar1.Maximum = 4208
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(952, 16)
        Me.HScrollBar1.SmallChange = 10
        Me.HScrollBar1.TabIndex = 0
        '
        'PictureBox8  (Plan-Fläche: 101 x 101 Felder zu höchstens 51 Pixel = 5151 x 5151)
        '
        Me.PictureBox8.BackColor = System.Drawing.Color.Black
        Me.PictureBox8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox8.Image = New System.Drawing.Bitmap(5151, 5151)
        Me.PictureBox8.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(5151, 5151)
        Me.PictureBox8.TabStop = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Location = New System.Drawing.Point(960, 16)
        Me.VScrollBar1.Maximum = 4648
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(16, 512)
        Me.VScrollBar1.SmallChange = 10
        Me.VScrollBar1.TabIndex = 1
        '
        'Form8_DienstPlan
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1016, 741)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.PictureBox9)
        Me.Controls.Add(Me.PictureBox10)
        Me.Controls.Add(Me.PictureBox11)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.PictureBox6)
        Me.Controls.Add(Me.PictureBox7)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.MenuStrip1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form8_DienstPlan"
        Me.Text = "Dienstplan"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IndividuelleSignaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GrunddatenDerAnlageÄndernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GleisParameterBerechnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SteuerStreckenAnzeigenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlanExAnlageEinlesenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlanExAnlageSpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PlanExAnlageSpeichernUnterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GanzenDienstplanLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DienstplanProtokollDateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DienstplanZeileVerschiebenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DienstplanAnalyseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KurzanleitungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HandbuchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TechnicalManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DemoAnlagenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GBSWeichenstraßenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GBSHandbuchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GBSWeichenstraßenAusschließenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GBSDienstplanAnalogieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button9 As System.Windows.Forms.Button
End Class
