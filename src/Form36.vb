Option Strict Off
Option Explicit On

'==================================================================================================
'   Form36 - GBS-Weichenstraßen anzeigen
'
'   Listet die beim Export (Form33, P68_GBS_MoeglicheVerbindungenErmitteln) gefundenen
'   Weichenstraßen zwischen Start-/Zielgleisen auf (GBS_WeiStra_Start/_Ziel/_Richt, Einträge
'   0 bis GBS_WeiStra_Ind - 1, Start = 255 = verworfen). Die Schritte einer Straße stehen in
'   GBS_WeiStep_* ab GBS_WeiStra_ErstStep bis zur Endmarke 128.
'   Die ausgewählte Straße wird im Gleisbild mit den Fahrstraßensymbolen GlSym_WeiStra
'   gekennzeichnet, wie es Form8_DienstPlan für die Fahrwege einer Dienstplanzeile tut.
'   Das Fenster wird nur geöffnet und geschlossen.
'==================================================================================================
Partial Public Class Form36
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    ''' <summary>
    ''' Dropped routes (Start = 255) get no list row, so a list position and the array index z can
    ''' differ; if z = 0 is dropped and z = 1 is kept, row 0 maps to 1.
    ''' </summary>
    Private WeiStraNr As New List(Of Short)             'Index in GBS_WeiStra_* je Listeneintrag
    ''' <summary>
    ''' This bitmap is kept unmarked, so each selection marks a fresh copy and the previous marking
    ''' disappears.
    ''' </summary>
    Private AnlagenBild As Bitmap                       'Gleisbild ohne Markierung

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "GBS-Weichenstraßen"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = ""
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox1.IntegralHeight = False
        Me.ListBox1.Location = New System.Drawing.Point(12, 66)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(250, 520)
        Me.ListBox1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Location = New System.Drawing.Point(272, 66)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(700, 520)
        Me.Panel1.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabStop = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(872, 596)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Schließen"
        '
        'Form36
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(984, 636)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button1)
        Me.MinimizeBox = False
        Me.Name = "Form36"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GBS-Weichenstraßen anzeigen"
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub Form36_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' P01 must run first, because P03_WeichenStrasseMarkieren copies AnlagenBild, which is
        ' only created there.
        P01_GleisbildZeichnen()
        P02_WeichenStrassenAuflisten()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' SelectedIndex is -1 when no row is selected, for example after Items.Clear, and
        ' WeiStraNr(-1) would throw.
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        P03_WeichenStrasseMarkieren(WeiStraNr(ListBox1.SelectedIndex))
    End Sub

    '----------------------------------------------------------------------------------------------
    '   Gleisbild der Anlage in der aktuellen Zoomstufe aufbauen (wie Form8 P04, ohne Start-/Ziel-
    '   Kennzeichnung)
    '----------------------------------------------------------------------------------------------
    Private Sub P01_GleisbildZeichnen()

        Dim GrafBild As Graphics
        Dim GrafTemp As Graphics
        Dim SymbolNr As Byte
        Dim i As Short
        Dim j As Short

        ' The bitmap runs from coordinate 0 up to Glx_High/Gly_High at GrPlanQua pixels per cell,
        ' and cells are placed at i * GrPlanQua, so the origin stays at cell 0 whatever Glx_Low
        ' and Gly_Low are.
        AnlagenBild = New Bitmap((Glx_High + 1) * GrPlanQua, (Gly_High + 1) * GrPlanQua)
        GrafBild = Graphics.FromImage(AnlagenBild)
        GrafBild.Clear(Color.White)
        ' GlSym_Temp(ZoomStufe) serves as a scratch image: for each cell the symbol is drawn into
        ' it, turned if needed, and then copied into the plan, so its earlier content is not kept.
        GrafTemp = Graphics.FromImage(GlSym_Temp(ZoomStufe))

        For i = Glx_Low To Glx_High
            For j = Gly_Low To Gly_High
                If GlAnl_GleisSymbol(i, j) <> 255 Then
                    SymbolNr = GlAnl_GleisSymbol(i, j)
                    ' Symbol 12 with orientation 1 or 3 is drawn as symbol 16.
                    If SymbolNr = 12 Then
                        If GlAnl_Ausrichtung(i, j) = 1 Or GlAnl_Ausrichtung(i, j) = 3 Then SymbolNr = 16
                    End If
                    GrafTemp.DrawImage(GlSym_Bild(ZoomStufe, SymbolNr, 0), 0, 0)
                    ' P03_SymbolDrehen is called only when the orientation of the stored symbol
                    ' (Symbol_Ausrichtung) differs from the cell's orientation, and it receives
                    ' both values.
                    If Symbol_Ausrichtung <> GlAnl_Ausrichtung(i, j) Then
                        P03_SymbolDrehen(SymbolNr, Symbol_Ausrichtung, GlAnl_Ausrichtung(i, j), ZoomStufe)
                    End If
                    GrafBild.DrawImage(GlSym_Temp(ZoomStufe), i * GrPlanQua, j * GrPlanQua)
                End If
            Next j
        Next i

        GrafTemp.Dispose()
        GrafBild.Dispose()
        ' The PictureBox gets a copy, so AnlagenBild itself is never marked.
        PictureBox1.Image = New Bitmap(AnlagenBild)

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Liste der Weichenstraßen: Nr., Start -> Ziel, Richtung, Anzahl Felder
    '----------------------------------------------------------------------------------------------
    Private Sub P02_WeichenStrassenAuflisten()

        Dim z As Short
        Dim xStep As Short
        Dim AnzFelder As Short
        Dim StartBuchst As Char
        Dim ZielBuchst As Char

        ListBox1.Items.Clear()
        WeiStraNr.Clear()

        ' If GBS_WeiStra_Ind is 0, the loop does not run and the list stays empty.
        For z = 0 To GBS_WeiStra_Ind - 1
            ' Start = 255 marks a route dropped by the route search.
            If GBS_WeiStra_Start(z) <> 255 Then
                AnzFelder = 0
                xStep = GBS_WeiStra_ErstStep(z)
                ' Steps are counted up to the end marker 128, or 255; with ErstStep = 20 and
                ' marker 128 at step 23, steps 20 to 22 give AnzFelder = 3.
                Do Until GBS_WeiStep_X(xStep) = 128 Or GBS_WeiStep_X(xStep) = 255
                    AnzFelder = AnzFelder + 1
                    xStep = xStep + 1
                Loop
                P94_BuchstabenKennungErmitteln(GBS_WeiStra_Start(z), StartBuchst)
                P94_BuchstabenKennungErmitteln(GBS_WeiStra_Ziel(z), ZielBuchst)
                ' The leading number counts listed routes, starting at 1 and padded to three
                ' digits, so it skips dropped entries and is not z; the third listed row reads
                ' "003".
                ListBox1.Items.Add((WeiStraNr.Count + 1).ToString("000") & "   " & StartBuchst & " -> " & ZielBuchst & _
                    "   " & GBS_WeiStra_Richt(z) & "   " & AnzFelder.ToString("##0") & " Felder")
                ' The index is added in the same step as the row, which keeps ListBox1 positions
                ' and WeiStraNr entries aligned.
                WeiStraNr.Add(z)
            End If
        Next z

        Label1.Text = "GBS-Weichenstraßen der Anlage: " & GlAnl_Name
        Label2.Text = "Anzahl Weichenstraßen: " & WeiStraNr.Count.ToString & "   (Start -> Ziel, Fahrtrichtung, Länge)"

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Eine Weichenstraße im Gleisbild kennzeichnen (wie Form8 P14 für die Fahrwege)
    '----------------------------------------------------------------------------------------------
    Private Sub P03_WeichenStrasseMarkieren(ByVal z As Short)

        Dim Bild As Bitmap
        Dim GrafBild As Graphics
        Dim GrafTemp As Graphics
        Dim xStep As Short
        Dim x As Byte
        Dim y As Byte
        Dim GlSymbol As Byte
        Dim AusrichGl As Byte
        Dim WegEingang As Char
        Dim WegAusgang As Char
        Dim FahrtWegSymDreh As Char
        Dim FahrStrassenSymbol As Byte
        Dim MarkStift As New Pen(Color.Red, 2)

        ' Marks are drawn on a copy of the unmarked plan.
        Bild = New Bitmap(AnlagenBild)
        GrafBild = Graphics.FromImage(Bild)

        xStep = GBS_WeiStra_ErstStep(z)
        ' The end test is the same as the one P02 uses for counting, so exactly the counted cells
        ' are marked.
        Do Until GBS_WeiStep_X(xStep) = 128 Or GBS_WeiStep_X(xStep) = 255

            x = GBS_WeiStep_X(xStep)
            y = GBS_WeiStep_Y(xStep)
            GlSymbol = GlAnl_GleisSymbol(x, y)
            AusrichGl = GlAnl_Ausrichtung(x, y)
            WegAusgang = GBS_WeiStep_W(xStep)
            ' The entry side follows the Y change from the previous step, or from the start track
            ' for the first step: larger Y gives "N", smaller "S", equal "M".
            WegEingang = "M"
            ' Steps are stored one after another, so step xStep - 1 is the previous cell; if the
            ' previous Y is 5 and this Y is 6, the entry side is "N".
            If xStep > GBS_WeiStra_ErstStep(z) Then
                If y > GBS_WeiStep_Y(xStep - 1) Then WegEingang = "N"
                If y < GBS_WeiStep_Y(xStep - 1) Then WegEingang = "S"
            Else
                If y > StaZi_Gleis_Y(GBS_WeiStra_Start(z)) Then WegEingang = "N"
                If y < StaZi_Gleis_Y(GBS_WeiStra_Start(z)) Then WegEingang = "S"
            End If

            ' The exit side comes from GBS_WeiStep_W and the direction from GBS_WeiStep_R; P04
            ' returns the route symbol and the mirror code through its ByRef arguments.
            P04_FahrStrassenSymbolAuswahl(GlSymbol, AusrichGl, WegEingang, WegAusgang, GBS_WeiStep_R(xStep), FahrtWegSymDreh, FahrStrassenSymbol)

            ' A new Graphics object is opened and released for each step; it overwrites the
            ' scratch image with the route symbol before that image is turned.
            GrafTemp = Graphics.FromImage(GlSym_Temp(ZoomStufe))
            GrafTemp.DrawImage(GlSym_WeiStra(ZoomStufe, FahrStrassenSymbol), 0, 0)
            GrafTemp.Dispose()

            ' As in Form8, symbols 14 and above are not drawn.
            If GlSymbol < 14 Then
                ' The scratch image is turned from orientation 0 to the cell's orientation before
                ' any mirroring. RotateFlip then changes the scratch image in place: "H" mirrors
                ' it left to right, "V" (180° plus X flip) mirrors it top to bottom, and "Z" turns
                ' it by 180°.
                P03_SymbolDrehen(GlSymbol, 0, AusrichGl, ZoomStufe)
                If FahrtWegSymDreh = "H" Then GlSym_Temp(ZoomStufe).RotateFlip(RotateFlipType.RotateNoneFlipX)
                If FahrtWegSymDreh = "V" Then GlSym_Temp(ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipX)
                If FahrtWegSymDreh = "Z" Then GlSym_Temp(ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
                GrafBild.DrawImage(GlSym_Temp(ZoomStufe), x * GrPlanQua, y * GrPlanQua)
            End If

            xStep = xStep + 1
        Loop

        ' Start- und Zielgleis der Straße umrahmen
        GrafBild.DrawRectangle(MarkStift, StaZi_Gleis_X(GBS_WeiStra_Start(z)) * GrPlanQua, StaZi_Gleis_Y(GBS_WeiStra_Start(z)) * GrPlanQua, GrPlanQua - 1, GrPlanQua - 1)
        ' The frame is GrPlanQua - 1 wide and high, so it stays within the cell square of the
        ' start and goal tracks.
        GrafBild.DrawRectangle(MarkStift, StaZi_Gleis_X(GBS_WeiStra_Ziel(z)) * GrPlanQua, StaZi_Gleis_Y(GBS_WeiStra_Ziel(z)) * GrPlanQua, GrPlanQua - 1, GrPlanQua - 1)

        GrafBild.Dispose()
        MarkStift.Dispose()
        PictureBox1.Image = Bild

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Fahrstraßensymbol und ggf. Spiegelung zu Gleissymbol, Ein- und Ausgangsseite bestimmen
    '   (gleiche Zuordnung wie Form8 P15; KzZielRicht_WO = Fahrtrichtung "O" / "W")
    '----------------------------------------------------------------------------------------------
    Private Sub P04_FahrStrassenSymbolAuswahl(ByVal GleisSymbol As Byte, ByVal Ausrichtung As Byte, _
                                              ByVal WegEingang As Char, ByVal WegAusgang As Char, _
                                              ByVal KzZielRicht_WO As Char, _
                                              ByRef FahrtWegSymDreh As Char, ByRef FahrStrassenSymbol As Byte)

        ' "X" matches none of H, V or Z, so it means no mirroring unless a case below sets one.
        FahrtWegSymDreh = "X"

        ' Each track symbol maps to a route symbol, often chosen by whether the entry and exit
        ' sides are equal or opposite ("N"/"S") or involve the middle ("M").
        Select Case GleisSymbol
            Case 0 To 3
                FahrStrassenSymbol = GleisSymbol
            Case 4
                ' Symbol 4 gives 4 when the route leaves on the side it entered, and 5 otherwise.
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 4
                Else
                    FahrStrassenSymbol = 5
                End If
            Case 5
                If WegAusgang = "M" Or WegEingang = "M" Then
                    FahrStrassenSymbol = 7
                Else
                    FahrStrassenSymbol = 6
                End If
            Case 6
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 8
                Else
                    FahrStrassenSymbol = 9
                    ' For orientations 0 and 2 the picture is mirrored when one side is "S"; for 1
                    ' and 3 it is mirrored when one side is "N".
                    If Ausrichtung = 0 Or Ausrichtung = 2 Then
                        If WegEingang = "S" Or WegAusgang = "S" Then FahrtWegSymDreh = "V"
                    Else
                        If WegEingang = "N" Or WegAusgang = "N" Then FahrtWegSymDreh = "V"
                    End If
                End If
            Case 7
                FahrStrassenSymbol = 10
                If Ausrichtung = 0 Or Ausrichtung = 2 Then
                    If WegEingang = "S" Or WegAusgang = "S" Then FahrtWegSymDreh = "V"
                Else
                    If WegEingang = "N" Or WegAusgang = "N" Then FahrtWegSymDreh = "V"
                End If
            Case 8
                If WegAusgang = "M" Then
                    FahrStrassenSymbol = 11
                Else
                    FahrStrassenSymbol = 12
                End If
            Case 9
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 13
                Else
                    ' Crossing straight from N to S or from S to N gives 14; any pair that
                    ' involves M gives 15.
                    If (WegEingang = "N" And WegAusgang = "S") Or (WegEingang = "S" And WegAusgang = "N") Then
                        FahrStrassenSymbol = 14
                    Else
                        FahrStrassenSymbol = 15
                    End If
                End If
            Case 10
                If WegEingang = WegAusgang Then
                    FahrStrassenSymbol = 16
                Else
                    If (WegEingang = "N" And WegAusgang = "S") Or (WegEingang = "S" And WegAusgang = "N") Then
                        FahrStrassenSymbol = 17
                    Else
                        FahrStrassenSymbol = 18
                        ' With route symbol 18, an M–N pair in orientation 0 or 2, or an M–S pair
                        ' in orientation 1 or 3, turns the picture by 180°.
                        If Ausrichtung = 0 Or Ausrichtung = 2 Then
                            If (WegEingang = "M" And WegAusgang = "N") Or (WegEingang = "N" And WegAusgang = "M") Then FahrtWegSymDreh = "Z"
                        End If
                        If Ausrichtung = 1 Or Ausrichtung = 3 Then
                            If (WegEingang = "M" And WegAusgang = "S") Or (WegEingang = "S" And WegAusgang = "M") Then FahrtWegSymDreh = "Z"
                        End If
                    End If
                End If
            Case 11
                FahrStrassenSymbol = 19
                ' For symbol 11, the entry side that causes mirroring depends on the direction:
                ' with "O" it is N for orientations 0 and 3 and S for 1 and 2, and the other
                ' direction swaps these.
                If KzZielRicht_WO = "O" Then
                    If Ausrichtung = 0 Or Ausrichtung = 3 Then
                        If WegEingang = "N" Then FahrtWegSymDreh = "H"
                    End If
                    If Ausrichtung = 1 Or Ausrichtung = 2 Then
                        If WegEingang = "S" Then FahrtWegSymDreh = "H"
                    End If
                Else
                    If Ausrichtung = 0 Or Ausrichtung = 3 Then
                        If WegEingang = "S" Then FahrtWegSymDreh = "H"
                    End If
                    If Ausrichtung = 1 Or Ausrichtung = 2 Then
                        If WegEingang = "N" Then FahrtWegSymDreh = "H"
                    End If
                End If
            Case 12
                FahrStrassenSymbol = 21
            Case 13
                FahrStrassenSymbol = 22
            Case Else
                ' Track symbols from 14 up fall here; P03 only places the result in the plan for
                ' symbols below 14.
                FahrStrassenSymbol = 23
        End Select

    End Sub

End Class
