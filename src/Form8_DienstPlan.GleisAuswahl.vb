' Handles mouse clicks on the track-plan picture box of the duty-plan form, turning each click
' into a grid cell and acting on it according to a set of global state flags. A left click (or any
' button other than right) builds a plan step by step: the first valid click sets the start
' address, and later clicks add up to eight targets, each checked and passed to route planning. A
' right click, allowed only when DiPla_Index is 0, moves a start/target address: the first click
' picks the address and the second click either drops it on a free track cell or cancels. The
' value 255 is used throughout as "not set" for coordinates, addresses and mark indices, and
' P98/P99 report every rejected click with a code.
Imports System.Drawing.Printing

Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form


    Private Sub PictureBox8_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseDown

        'Weichenstraße ausschliessen *********************************************************************
        Dim GgfZustand As Byte                '(hierin Zustand global, der überschrieben wird, weil lokal benötigt)
        Dim GgfZustand1 As Byte               '(hierin Zustand global, der überschrieben wird, weil lokal benötigt)
        Dim StaGl_X As Byte
        Dim StaGl_Y As Byte

        Dim i As Byte        'Laufindex

        'Carbage Collection: (Warnungen behoben)
        Dim CopyStaZiGleisIndex As Byte
        ' Holds the current plan index and target counter while they are swapped out, so P16 can
        ' act on another plan and both values can be put back.
        Dim CopyDiPlaIndexZielGl As Byte


        ' While KzStop is set, every click is ignored.
        If KzStop = True Then
            Exit Sub

        End If

      
        'Weichenstraße ausschliessen
        If KzWeiStrAus = True Then
            ' PosX/PosY are saved before P51 runs and written back afterwards. Whatever P51 does
            ' to the shared position, the last selected cell is unchanged for later clicks.
            GgfZustand = PosX
            GgfZustand1 = PosY
            P51_GBS_WeichenstrassenAusschliessen(e)
            PosX = GgfZustand
            PosY = GgfZustand1


            Exit Sub

        End If

        ' In take-over mode clicks are refused with only a beep, so no plan data changes.
        If KzDiePlUeb = True Then
            Beep
            Exit Sub

        End If

        ' With plan index 0 the points display is switched off and its button shows the inactive
        ' image.
        If DiPla_Index = 0 Then
            'Dispositions-Dienstplan (Index = 1:ups)(Index = 0:ersten+nächsten Dienstplan setzen)
            Button14.Image = WeichenAnzeigeInaktiv
            Button14.Refresh()
            KzWeichenAnzeige = False
        End If

        ' A layout still named "[Neu]" has not been saved yet, so the click is rejected with
        ' E-F08-PB800.
        If GlAnl_Name = "[Neu]" Then
            P98_FehlerBehandlungGrundstellen
            Fehl_Art = "E"
            Fehl_Code = "E-F08-PB800"
            Fehl_Detail = 0
            P99_FehlerBehandlung
            Exit Sub

        End If

        ' With index 0 and no layout name there is nothing to select, so the click is dropped
        ' silently.
        If DiPla_Index = 0 And (GlAnl_Name = Nothing Or GlAnl_Name = "") Then Exit Sub

        'Positionen ermitteln *******************
        Posx_Alt = PosX
        Posy_Alt = PosY

        ' Integer division turns pixels into grid cells. With GrPlanQua = 8 and e.X = 45, PosX =
        ' 45 \ 8 = 5. The old cell is kept in Posx_Alt/Posy_Alt so the points branch below can go
        ' back to it.
        PosX = e.X \ GrPlanQua
        PosY = e.Y \ GrPlanQua

        ' Detail mode only shows information for the clicked cell and skips all planning.
        If KzDetailAnzeige = True Then
            P30_DetailsAnzeigen()
            Exit Sub

        End If

        ' After P12, every button except the right one takes the route-planning branch. A right
        ' click falls through to the address relocation part after Anhalt9.
        P12_PixelEinstellung

        'nicht mit rechter Maustaste = Routenplanung *************************************************************************************
        If Not e.Button = MouseButtons.Right Then

            'Fehler *******************
            ''Anhalt-Schritte *****************************************************************************************************
            If StaZi_VerlVon_X <> 255 Then  'Anhalt-Vermerk ist in Definierung
                ' A relocation picked by a right click is still open, so left-click planning is
                ' refused until it is finished.
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "H"
                Fehl_Code = "H-F08-PB801"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                GoTo Anhalt9
            End If
            ' Ends a pending relocation: the stored source cell is cleared to 255 and its address
            ' gets the "G" marking back.
            If StaZi_VerlVon_X = PosX Then  'Anhalt-Vermerk wird verlegt
                GgfZustand = StaZi_VerlVon_X
                GgfZustand1 = StaZi_VerlVon_Y
                StaZi_VerlVon_X = 255
                StaZi_VerlVon_Y = 255
                P08_SymbolMarkieren("G", GlAnl_StartZiel(GgfZustand, GgfZustand1))   'StartZiel-Markierung rückbauen
                GoTo Anhalt9
            End If

            'Fehler ***************************
            If PosX > 100 Or PosY > 100 Then
                ' The grid is limited to cells 0–100 on each axis, so clicks beyond that are
                ' refused.
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "H"
                Fehl_Code = "H-F08-PB818"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If

            'Fehler ***************************
            If GlAnl_GleisSymbol(PosX, PosY) = 255 AndAlso DiPla_Index <> 0 Then
                ' Symbol 255 means an empty cell. It is only an error when a real plan (index ≠ 0)
                ' is being edited.
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "H"
                Fehl_Code = "H-F08-PB802"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If

            'Fehler ***************************
            If KzWeicheSchaltErl = True And GlAnl_StartZiel(PosX, PosY) = 255 Then
                ' When a points setting is expected and the click is not on an address, the click
                ' chooses a points position through P35. On success the route is planned again for
                ' the previous target.
                P35_WeichenStellungsWahl(KzFehler)  'Router
                If KzFehler = True Then
                    GoTo Anhalt9

                End If
                P16_WeichenStrMarkEntfernen

                ' This decrement cancels the increment at 413 or 467, so the same target slot is
                ' planned again. PosX/PosY go back to the last target cell before jumping into
                ' route planning.
                DiPla_IndexZielGl -= 1
                KzWegZwei = False
                KzWeicheSchaltErl = True
                PosX = Posx_Alt
                PosY = Posy_Alt

                GoTo Anhalt7

            Else    'ein anderes Symbol ist im Zustand: weder Routenplanung noch Weichenschaltung erlaubt

            End If

            ' From here on, a click in a real plan must hit a start/target address.
            If GlAnl_StartZiel(PosX, PosY) = 255 AndAlso DiPla_Index <> 0 Then
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB803"
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If

            ' Any new planning click drops the confirmed, delete, take-over and change states.
            ' Their buttons go grey or inactive until the route is planned again.
            KzDiePlOk = False
            KzDiePlLoesch = False
            KzDiePlUeb = False
            KzDiePlAend = False
            Button4.ForeColor = Grau
            Button5.Image = Sym_DieZeiAend_Deakt

            KzWegZwei = False
            Button7.ForeColor = Grau
            Button8.Image = Sym_StaZiLoesch_Deakt

            Button9.ForeColor = Grau
            KzFolgeZiel = False

            KzFahrStrWahl = True
            Button10.Image = FahrStrAkt_L
            Button11.Image = FahrStrAkt_M
            Button12.Image = FahrStrAkt_R

            'Taste FahrStrAus gedrückt (verläuft vorher) und Knopf noch markiert: das vorherige rückgängig machen
            If IndexStrMark <> 255 Then
                'DiPla_Index umpolen
                CopyStaZiGleisIndex = DiPla_Index
                ' IndexStrMark ≠ 255 means another plan's route marking is still shown. The
                ' current index and target counter are swapped to that plan, with the counter set
                ' to 1 so P16's own decrement lands on slot 0. After P16 removes the marking, both
                ' values are restored and the marker is cleared.
                CopyDiPlaIndexZielGl = DiPla_IndexZielGl

                DiPla_Index = IndexStrMark
                DiPla_IndexZielGl = 1
                P16_WeichenStrMarkEntfernen 'hierin DiPlaIndexZielGl - 1(loopt 2mal in Kette)

                'DiPla_Index umpolen
                DiPla_Index = CopyStaZiGleisIndex
                DiPla_IndexZielGl = CopyDiPlaIndexZielGl


                IndexStrMark = 255
            End If

            ' Start address 255 means this plan has no start yet, so this click defines the start
            ' instead of a target.
            If DiPla_StartGleis(DiPla_Index) = 255 Then
                'Routenplanung *********************************************************************************************************************

                'Fehler *******************
                If GlAnl_GleisSymbol(PosX, PosY) = 0 Or GlAnl_GleisSymbol(PosX, PosY) = 2 Then
                    ' On symbols 0 and 2 a cell already used as a target cannot become the start.
                    If GlAnl_Ziel(PosX, PosY) = True Then
                        P98_FehlerBehandlungGrundstellen
                        Fehl_Art = "E"
                        Fehl_Code = "E-F08-PB804"
                        Fehl_Detail = 1
                        P99_FehlerBehandlung
                        GoTo Anhalt9

                    End If
                End If

                P08_SymbolMarkieren("L", GlAnl_StartZiel(PosX, PosY))   'LR-Markierung rückbauen
                ' Flags the cell as a start so the later check (PB809) refuses it as a target.
                GlAnl_Start(PosX, PosY) = 1

                DiPla_StartGleis(DiPla_Index) = GlAnl_StartZiel(PosX, PosY)
                TempStartGleisSymbol = GlAnl_GleisSymbol(PosX, PosY)
                ' The original start is kept only for ordinary plans. For a "plus" plan the start
                ' is replaced temporarily while following targets and restored from this value.
                If Not DiPla_ZielGleisPlus(DiPla_Index) Then
                    StartBeiFolgeUrspr = DiPla_StartGleis(DiPla_Index)

                End If
                ' Shows the 1-based plan number with three digits, e.g. index 4 gives "005", next
                ' to the start's letter code.
                TextBox3.Text = (DiPla_Index + 1).ToString("000")
                If Not GlAnl_StartZiel(PosX, PosY) = 255 Then
                    P94_BuchstabenKennungErmitteln(GlAnl_StartZiel(PosX, PosY), TextBox4.Text)

                    TextBox3.Refresh()
                    TextBox4.Refresh()

                End If

                ' A new start resets the target counter to slot 0 and enables the start/target
                ' delete state. The direction flags are set to "X" as undecided.
                DiPla_IndexZielGl = 0
                Button6.ForeColor = Rot       'schwarz
                Button6.Refresh()

                KzStaZiLoesch = True
                KzZielRicht_WO = "X"
                KzZielRicht_NS = "X"

                GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Ziel-Gleis(e) bestimmen"
                GroupBox5.ForeColor = Color.Red
                GroupBox5.Refresh()

                GoTo Anhalt9


            End If

            'Weitere Folgeziele auswählen können
            If KzFolgeZielDefiniert = True Then
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB805"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If

            ' Target slots run from 0 to 7, so at most eight targets are stored per plan.
            If DiPla_IndexZielGl > 7 Then
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB806"
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If

            ' A target may not be the plan's own start address.
            If GlAnl_StartZiel(PosX, PosY) = DiPla_StartGleis(DiPla_Index) Then
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB807"
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If
            ' Scans the slots 0 through the current counter inclusive and refuses an address
            ' already listed as a target (PB808).
            For i = 0 To DiPla_IndexZielGl
                If DiPla_ZielGleise(DiPla_Index, i) = GlAnl_StartZiel(PosX, PosY) Then
                    'Fehler *******************
                    P98_FehlerBehandlungGrundstellen
                    Fehl_Art = "E"
                    Fehl_Code = "E-F08-PB808"
                    P99_FehlerBehandlung
                    GoTo Anhalt9

                End If
            Next i

            If GlAnl_GleisSymbol(PosX, PosY) = 0 Or GlAnl_GleisSymbol(PosX, PosY) = 2 Then
                ' On symbols 0 and 2 a cell already flagged as a start cannot become a target.
                If Not GlAnl_Start(PosX, PosY) = 0 Then

                    'Fehler *******************
                    P98_FehlerBehandlungGrundstellen
                    Fehl_Art = "E"
                    Fehl_Code = "E-F08-PB809"
                    Fehl_Detail = 1
                    P99_FehlerBehandlung
                    GoTo Anhalt9

                End If
            End If

            'Abfrage, ob eventuelles Start-Gleis richtig eingewiesen wurde
            StaGl_X = StaZi_Gleis_X(DiPla_StartGleis(DiPla_Index))
            ' Looks up the grid cell of the plan's start address, so both ends can be checked for
            ' sloped track (symbol 12).
            StaGl_Y = StaZi_Gleis_Y(DiPla_StartGleis(DiPla_Index))
            ' For a sloped target, orientation 0 or 1 needs the start to lie left of it, and any
            ' other orientation needs it to the right. Example: target at X = 10 with orientation
            ' 0 accepts a start at X = 4 but gives PB810 for X = 12. An equal X always fails.
            If GlAnl_GleisSymbol(PosX, PosY) = 12 Then  'ansteigendes Gleis
                If GlAnl_Ausrichtung(PosX, PosY) = 0 Or GlAnl_Ausrichtung(PosX, PosY) = 1 Then
                    If StaGl_X < PosX Then
                        GoTo Anhalt4

                    End If
                Else    'abfallendes Gleis
                    If StaGl_X > PosX Then
                        GoTo Anhalt4

                    End If
                End If
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB810"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If
Anhalt4:
            '-------------------------------------------
            If GlAnl_GleisSymbol(StaGl_X, StaGl_Y) = 12 Then  'ansteigendes Gleis
                ' The same direction rule applies when the start cell itself is sloped, still
                ' comparing start X with target X. A failure gives PB811.
                If GlAnl_Ausrichtung(StaGl_X, StaGl_Y) = 0 Or GlAnl_Ausrichtung(StaGl_X, StaGl_Y) = 1 Then
                    If StaGl_X < PosX Then
                        GoTo Anhalt5

                    End If
                Else    'abfallendes Gleis
                    If StaGl_X > PosX Then
                        GoTo Anhalt5

                    End If
                End If
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB811"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                GoTo Anhalt9

            End If
Anhalt5:
            '-------------------------------------------


            If DiPla_IndexZielGl > 0 Then
                ' When a target already exists in an ordinary plan, its route marking is removed
                ' before the new target is planned.
                If Not DiPla_ZielGleisPlus(DiPla_Index) Then
                    P16_WeichenStrMarkEntfernen

                End If
            End If

            'Abfrage, ob letztes Ziel bestätigt werden kann (findet auch statt, wenn Startgleis gleichzeitig Zielgleis ist, fehlt nur "KzWegZwei = True")
            If Not DiPla_IndexZielGl = 0 Then
                ' Clicking the most recently accepted target again does nothing.
                If DiPla_ZielGleise(DiPla_Index, (DiPla_IndexZielGl - 1)) = GlAnl_StartZiel(PosX, PosY) Then  'letztes bestätigtes Ziel
                    GoTo Anhalt9

                End If
            End If

            KzWegZwei = False

            Button7.ForeColor = Grau
            Button9.ForeColor = Grau

            KzFahrStrWahl = True
            ' Each route button shows the "Aus" image when its flag is set and the active image
            ' otherwise.
            If KzFahrStr_L = True Then
                Button10.Image = FahrStrAus_L
            Else
                Button10.Image = FahrStrAkt_L

            End If
            If KzFahrStr_M = True Then
                Button11.Image = FahrStrAus_M
            Else
                Button11.Image = FahrStrAkt_M

            End If
            If KzFahrStr_R = True Then
                Button12.Image = FahrStrAus_R
            Else
                Button12.Image = FahrStrAkt_R

            End If

            P08_SymbolMarkieren("R", GlAnl_StartZiel(PosX, PosY))   'Zielmarkierung rückbauen
            ' The target goes into the current slot. The counter is only advanced after route
            ' planning succeeds.
            DiPla_ZielGleise(DiPla_Index, DiPla_IndexZielGl) = GlAnl_StartZiel(PosX, PosY)

            GlAnl_Ziel(PosX, PosY) = True

            'Folgeziel vorbereitend speichern, falls nachfolgend ein weiteres Ziel noch benötigt wird
            If Not DiPla_ZielGleisPlus(DiPla_Index) Then
                ' In an ordinary plan each target is remembered as the possible start of a
                ' following target.
                StartBeiFolgeziel = GlAnl_StartZiel(PosX, PosY)

            End If

            'Nachfolgend weiteres Ziel werden. Folgeziel hier in Startstatus speichern
            If DiPla_ZielGleisPlus(DiPla_Index) Then
                ' In a "plus" plan the previous target becomes the start, so P11 plans the leg
                ' from it to this new target.
                DiPla_StartGleis(DiPla_Index) = StartBeiFolgeziel

            End If

Anhalt7:
            ' P11 does the route planning and returns KzWegZwei and KzFehler. The code path
            ' through Anhalt7 also comes here from the points branch.
            P11_RoutenPlanung(KzWegZwei, KzFehler)
            If WegVorschrift = True Then
                ' When WegVorschrift is set, the counter is advanced here and the sub leaves at
                ' 425. This skips the increment at 467.
                DiPla_IndexZielGl += 1

            End If
            ' A failed plan removes the target's marking ("G") and lets P36 start over. It also
            ' clears the pending points and route flags.
            If KzFehler = True Then
                P08_SymbolMarkieren("G", GlAnl_StartZiel(PosX, PosY))
                P36_NeuesStartGleis
                KzWeicheSchaltErl = False
                WegVorschrift = False
                GoTo Anhalt9

            End If

            If WegVorschrift = True Then
                WegVorschrift = False
                GoTo Anhalt9

            End If

            'Ein oder zwei Ziele sind bestimmt
            If DiPla_ZielGleisPlus(DiPla_Index) = True Then
                'Start-Gleis am Folgeziel(Planung neu starten)  
                DiPla_StartGleis(DiPla_Index) = StartBeiFolgeUrspr

            End If
            ' After the first target (counter still 0), the alternative route is offered.
            If DiPla_IndexZielGl = 0 Then
                KzWegZwei = True
                Button7.ForeColor = Rot       'schwarz

            End If

            If Not GlAnl_StartZiel(PosX, PosY) = 255 Then
                'LR-Namen finden
                P94_BuchstabenKennungErmitteln(GlAnl_StartZiel(PosX, PosY), cBuchst)
                ' The first target replaces the text. Later targets are joined with "+" for a
                ' "plus" plan, which also withdraws the alternative route, or with "," otherwise.
                ' Example: "B" then "B,C".
                If DiPla_IndexZielGl = 0 Then
                    TextBox5.Text = cBuchst

                Else    'Es liegt ein Folgeziel vor
                    If DiPla_ZielGleisPlus(DiPla_Index) = True Then
                        TextBox5.Text = TextBox5.Text & "+" & cBuchst
                        KzWegZwei = False
                        Button7.ForeColor = Grau   '(schwarz)

                    Else
                        TextBox5.Text = TextBox5.Text & "," & cBuchst

                    End If
                End If
            End If

            'Routenplanung beendet   *********************************************************************************************************************************************************

            TextBox3.Refresh()
            TextBox5.Refresh()

            ' Counts the accepted target, so the counter always points at the next free slot.
            DiPla_IndexZielGl += 1

            ' A follow target can only be started right after the first target (counter = 1).
            ' After that the button goes grey again.
            If DiPla_IndexZielGl = 1 Then   'höchstens aktiv-blinkeln
                Button9.ForeColor = Rot   '(schwarz)
                KzFolgeZiel = True

            Else
                Button9.ForeColor = Grau
                KzFolgeZiel = False

            End If

            'Pläne ok *********************
            KzDiePlOk = True
            ' The plan can now be confirmed. Deleting, take-over and time changes stay disabled.
            KzDiePlLoesch = False
            KzDiePlUeb = False
            KzDiePlAend = False
            Button4.ForeColor = Rot       'schwarz
            Button5.Image = Sym_DieZeiAend_Deakt
            Button8.Image = Sym_StaZiLoesch_Deakt

            ' In a "plus" plan one follow target ends the target list: KzFolgeZielDefiniert makes
            ' further target clicks fail with PB805.
            If DiPla_ZielGleisPlus(DiPla_Index) = True Then
                KzFolgeZielDefiniert = True
                GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Ziele bestätigen"

            Else
                KzFolgeZielDefiniert = False
                GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Weitere Ziel-Adresse bestimmen, oder Ziele bestätigen, oder Weg ändern"

            End If


            GroupBox5.ForeColor = Color.Red
            GroupBox5.Refresh()

Anhalt9:
            Exit Sub
            'Ende ohne rechte Maustaste


        End If

        ' Relocating addresses (right click) is only allowed at plan index 0. Any other index
        ' gives PB812.
        If Not DiPla_Index = 0 Then 'definierberechtigt, da nicht aus Zentraleinheit aufgerufen
            'Fehler *******************
            P98_FehlerBehandlungGrundstellen
            Fehl_Art = "E"
            Fehl_Code = "E-F08-PB812"
            P99_FehlerBehandlung
            Exit Sub

        End If

        KzDiePlOk = False
        KzDiePlLoesch = False
        KzDiePlUeb = False
        KzDiePlAend = False

        Button4.ForeColor = Grau
        Button5.Image = Sym_DieZeiAend_Deakt

        KzWegZwei = False
        Button7.ForeColor = Grau
        Button8.Image = Sym_StaZiLoesch_Deakt

        Button9.ForeColor = Grau

        ' Relocation is refused while a start has been placed and the start/target delete state is
        ' still active.
        If KzStaZiLoesch = True Then
            'Fehler *******************
            P98_FehlerBehandlungGrundstellen
            Fehl_Art = "E"
            Fehl_Code = "E-F08-PB813"
            P99_FehlerBehandlung
            Exit Sub

        End If

        'Start-Ziel-Adresse verlegen
        If Not StaZi_VerlVon_X = 255 Then
            ' A source cell is already stored, so this click is the drop position.
            GoTo Anhalt1

        End If

        ' The first right click must hit a start/target address whose cell symbol is not 0, 2 or
        ' 12.
        If GlAnl_StartZiel(PosX, PosY) = 255 Then
            'Fehler *******************
            P98_FehlerBehandlungGrundstellen
            Fehl_Art = "E"
            Fehl_Code = "E-F08-PB814"
            P99_FehlerBehandlung
            Exit Sub

        End If

        If GlAnl_GleisSymbol(PosX, PosY) = 0 Or GlAnl_GleisSymbol(PosX, PosY) = 2 Or GlAnl_GleisSymbol(PosX, PosY) = 12 Then
            'Fehler *******************
            P98_FehlerBehandlungGrundstellen
            Fehl_Art = "E"
            Fehl_Code = "E-F08-PB815"
            Fehl_Detail = 1
            P99_FehlerBehandlung
            Exit Sub

        End If

        ' Marks the picked address with "B" and stores its cell as the relocation source. The next
        ' right click then goes to Anhalt1.
        P08_SymbolMarkieren("B", GlAnl_StartZiel(PosX, PosY))   'ZielStart-Markierung rückbauen
        StaZi_VerlVon_X = PosX
        StaZi_VerlVon_Y = PosY

        'Adresse finden, falls es eine ist, sonst Fehlermeldung

        GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Wohin die Start-Ziel-Adresse verlegt werden soll"
        GroupBox5.ForeColor = Color.Red
        GroupBox5.Refresh()
        'Verlege-Adresse bestimmen
        Exit Sub

Anhalt1:
        'Start-Ziel-Adresse wird verlegt 
        If Not GlAnl_StartZiel(PosX, PosY) = 255 Then
            ' Clicking the source address again cancels the relocation. Clicking a different
            ' address is refused (PB816). Either way the prompt goes back to choosing a start.
            If StaZi_VerlVon_X = PosX And StaZi_VerlVon_Y = PosY Then
                P08_SymbolMarkieren("G", GlAnl_StartZiel(PosX, PosY))
                StaZi_VerlVon_X = 255
                StaZi_VerlVon_Y = 255

            Else
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB816"
                P99_FehlerBehandlung

            End If
            GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Start-Adresse bestimmen (oder Adress-Verlegung betreiben)"
            GroupBox5.ForeColor = Color.Red
            GroupBox5.Refresh()

        Else


            ' An address can only be dropped on a cell with symbol 2, 3 or 12.
            If Not (GlAnl_GleisSymbol(PosX, PosY) = 2 Or GlAnl_GleisSymbol(PosX, PosY) = 3 Or GlAnl_GleisSymbol(PosX, PosY) = 12) Then
                'Fehler *******************
                P98_FehlerBehandlungGrundstellen
                Fehl_Art = "E"
                Fehl_Code = "E-F08-PB817"
                Fehl_Detail = 1
                P99_FehlerBehandlung
                Exit Sub

            End If
            ' The start/target coordinate table is updated from GlAnl_StartZiel at the clicked
            ' cell only after P09 and P10 have run. The source is then cleared to 255, which ends
            ' the relocation.
            P09_SymbolNormalisieren
            P10_StartZielGleisVerlegen

            StaZi_Gleis_X(GlAnl_StartZiel(PosX, PosY)) = PosX
            StaZi_Gleis_Y(GlAnl_StartZiel(PosX, PosY)) = PosY
            StaZi_VerlVon_X = 255
            StaZi_VerlVon_Y = 255

        End If
    End Sub

End Class
