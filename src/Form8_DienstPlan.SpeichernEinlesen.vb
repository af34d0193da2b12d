' Shows, deletes, loads and saves the rows of a Dienstplan (service plan), which are kept in
' parallel DiPla_* arrays indexed by row, with DiPla_Index as the highest row in use and 255
' marking an unset track. P19 rebuilds ListView1 from those arrays, and P20 deletes a row by
' shifting every later row down one slot before redisplaying through P19. P23 resets the form's
' flags and buttons, loads a plant file chosen in OpenFileDialog1, redisplays it and stamps
' Anlage_Version. P24 and P25 run the same four consistency checks in a fixed order and stop at
' the first failure. Only when every check passes do they call P21 to write the plan; P25 first
' takes the plant name from the chosen path through P22.
Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends one ListView1 line per defined plan row, with columns for row number, start,
    ''' targets, filter, reversal, delay, priority and signal. Afterwards it enables row moving and
    ''' analysis once the plan holds more than row 0.
    ''' </summary>
    Private Sub P19_DetailsAnzeigen()                     'Details im Listview anzeigen 

        Dim ZielText As String
        Dim ZielFix As String
        Dim RichtungsText As String
        Dim VerzText As String
        Dim PrioText As String
        Dim Ziindex As Byte
        Dim Stind As Byte
        Dim Zz As Byte
        Dim FilterMax As Byte
        Dim lvt As ListViewItem
        Dim SigText As String

        P18_DetailAnzeigeVorbereiten()

        ' The row at DiPla_Index is shown only when its start and target are confirmed and no
        ' takeover is running, or when it is row 0. Otherwise the display stops one row earlier,
        ' so a row that is still being edited is left out.
        If (DiPla_StartZiel_OK And Not KzDiePlUeb) Or (DiPla_Index < 1) Then
            Ziindex = DiPla_Index
        Else
            Ziindex = CByte(DiPla_Index - 1)
        End If

        With ListView1
            For Stind = 0 To Ziindex
                ' The loop stops at the first row whose start track or first target is still 255,
                ' so no row after a gap is listed.
                If DiPla_StartGleis(Stind) = 255 Or DiPla_ZielGleise(Stind, 0) = 255 Then Exit For         'ziel darf noch nicht definiert sein

                P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(Stind, 0), ZielText)             'Ziele anzeigen, soweit eingegeben
                ' Besides the first target, up to seven more (slots 1 to 7) are appended with
                ' commas, and the first slot holding 255 ends the list.
                For Zz = 1 To 7
                    If DiPla_ZielGleise(Stind, Zz) = 255 Then Exit For

                    P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(Stind, Zz), cBuchst)
                    ZielText = ZielText & "," & cBuchst

                Next Zz
                ' When ZielGleisPlus is set, the character at position 2 becomes "+", for example
                ' "A,B" turns into "A+B". The length test avoids writing past the end of a
                ' one-character text.
                If DiPla_ZielGleisPlus(Stind) Then
                    If Len(ZielText) >= 2 Then Mid(ZielText, 2, 1) = "+"
                End If

                ' The number of filter entries shown depends on DiffBreite: below 1 gives 10, 1 to
                ' 149 gives 15, and 150 or more gives 20.
                If DiffBreite < 1 Then
                    FilterMax = 10
                ElseIf DiffBreite < 150 Then
                    FilterMax = 15
                Else
                    FilterMax = 20
                End If

                ' The prefix shows the filter kind: S when the stand filter is set, otherwise R
                ' for a route filter, otherwise I.
                If DiPla_StandFilter(Stind) Then
                    ZielFix = "S =  "
                ElseIf DiPla_RoutenFilter(Stind) Then
                    ZielFix = "R =  "
                Else
                    ZielFix = "I =  "
                End If
                ZielFix = ZielFix & DiPla_Filter(Stind, 0)
                ' In Visual Basic, comparing a String with Nothing also matches "", so an empty
                ' first filter or one of eight blanks both show "Alle Züge" and drop the prefix.
                If DiPla_Filter(Stind, 0) = Nothing Or DiPla_Filter(Stind, 0) = "        " Then
                    ZielFix = "Alle Züge"
                Else

                    ' Filters 1 to FilterMax are appended, and the first blank or empty slot ends
                    ' the list.
                    For Zz = 1 To FilterMax
                        If DiPla_Filter(Stind, Zz) = "        " Or DiPla_Filter(Stind, Zz) = "" Then Exit For

                        ZielFix = ZielFix & "," & DiPla_Filter(Stind, Zz)           'Filter ermitteln und anzeigen, soweit eingegeben

                    Next Zz
                    ' Zz exceeds FilterMax only when the loop ran to the end without Exit For.
                    ' With FilterMax 10 and all ten slots filled, Zz ends at 11 and " ..." is
                    ' appended to show that more may follow.
                    If Zz > FilterMax Then ZielFix = ZielFix & " ..."
                End If

                If DiPla_RichtUmkehr(Stind) Then
                    RichtungsText = "ja"
                Else
                    RichtungsText = "nein"
                End If
                ' The "###0" format always prints at least one digit, so a delay of 0 shows as "0"
                ' and 25 as "25".
                VerzText = DiPla_Verzoegerung(Stind).ToString("###0")
                If DiPla_Prioritaet(Stind) Then
                    PrioText = "ja"
                Else
                    PrioText = "nein"
                End If

                ' When the start track's signal has function codes, the name of the function
                ' chosen for the row's SigStFahrt state is added in parentheses; otherwise the
                ' parentheses stay empty.
                If StaZi_SigKzFunc(DiPla_StartGleis(Stind)) Then
                    SigText = StaZi_Signal(DiPla_StartGleis(Stind)) & " (" & StaZi_SigFunName(DiPla_StartGleis(Stind), DiPla_SigStFahrt(Stind)) & ")"
                Else
                    SigText = StaZi_Signal(DiPla_StartGleis(Stind)) & " ()"
                End If

                ' The row number is one-based and padded to three digits, so row 0 shows as "001".
                Dim lv As Integer = Stind + 1
                lvt = New ListViewItem(lv.ToString("000"))
                P94_BuchstabenKennungErmitteln(DiPla_StartGleis(Stind), cBuchst)
                ' Subitems are added in the column order of ListView1, so a new column must be
                ' inserted here at the matching position.
                lvt.SubItems.Add(cBuchst)
                lvt.SubItems.Add(ZielText)
                lvt.SubItems.Add(ZielFix)
                lvt.SubItems.Add(RichtungsText)
                lvt.SubItems.Add(VerzText)
                lvt.SubItems.Add(PrioText)
                lvt.SubItems.Add(SigText)
                ListView1.Items.Add(lvt)
                ' Each new line is scrolled into view, so the last listed row stays visible after
                ' the loop.
                ListView1.Items(ListView1.Items.Count - 1).EnsureVisible()
            Next Stind
        End With

        ' Moving and analysing rows are enabled only when the plan goes beyond row 0. This block
        ' never disables them again; P23 does that when a plant is loaded.
        If DiPla_Index <> 0 Then        'eigentlich selbstverständlich   32.1.17
            PictureBox10.Enabled = True
            PictureBox10.Image = Sym_DiZeile_Move_Aktiv             'Zeile verschieben kann aktiviert werden
            PictureBox11.Enabled = True
            PictureBox11.Image = Sym_DiPlan_Analyse_Aktiv           'Analyse kann aktiviert werden
            KzDiZeileMove = True
            KzDiPlaAnalyse = True
            DienstplanZeileVerschiebenToolStripMenuItem.ForeColor = Color.Black
            DienstplanAnalyseToolStripMenuItem.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Removes row DiePlLoeIndex by copying each later row one slot down, then rebuilds the target
    ''' correspondences and the list.
    ''' </summary>
    Private Sub P20_DienstPlanZeileLoeschen()               '1. Fehlermeldung :Dienstplan-einträge gehen verloren (oder nicht...) 2. Falls gewählt:  Dienstplanzeile löschen 



        ' Deleting is possible only after a row has been chosen for deletion, which sets
        ' KzDiePlLoesch; otherwise it just beeps.
        If Not KzDiePlLoesch Then
            Beep()
            Exit Sub
        End If

        Dim Ind As Byte
        Dim Ziind As Byte
        Dim Wind As Byte

        ' P16 works on the row at DiPla_Index, so the index is pointed at IndexStrMark with target
        ' slot 1 for that call and then restored from ss.
        Dim ss As Byte = DiPla_Index
        DiPla_Index = IndexStrMark                  '3.7.2014, um den Start der möglicherweise ausgewählten Signalgruppe wieder zu finden 
        DiPla_IndexZielGl = 1
        P16_WeichenStrMarkEntfernen()                   'Standort-Markierung muss weg, aber nicht rücksetzen.
        DiPla_Index = ss

        Dim LoeInd = DiePlLoeIndex
        ' Each row from LoeInd up to DiPla_Index takes the values of the next row. For example,
        ' with DiPla_Index 5 and row 2 deleted, rows 2 to 5 receive rows 3 to 6. Every array must
        ' therefore hold at least DiPla_Index + 2 rows.
        For Ind = LoeInd To DiPla_Index

            DiPla_StartGleis(Ind) = DiPla_StartGleis(Ind + 1)
            DiPla_ZielGleisPlus(Ind) = DiPla_ZielGleisPlus(Ind + 1)
            DiPla_ZweitWeg(Ind) = DiPla_ZweitWeg(Ind + 1)           '15.6.11
            DiPla_Verzoegerung(Ind) = DiPla_Verzoegerung(Ind + 1)
            DiPla_WendeVerz(Ind) = DiPla_WendeVerz(Ind + 1)
            DiPla_Prioritaet(Ind) = DiPla_Prioritaet(Ind + 1)
            DiPla_RichtUmkehr(Ind) = DiPla_RichtUmkehr(Ind + 1)

            DiPla_StandFilter(Ind) = DiPla_StandFilter(Ind + 1)

            DiPla_AnzAltZielGleise(Ind) = DiPla_AnzAltZielGleise(Ind + 1)

            DiPla_RoutenFilter(Ind) = DiPla_RoutenFilter(Ind + 1)

            DiPla_SigStHalt(Ind) = DiPla_SigStHalt(Ind + 1)
            DiPla_SigStFahrt(Ind) = DiPla_SigStFahrt(Ind + 1)
            DiPla_Sigkmh(Ind) = DiPla_Sigkmh(Ind + 1)                    '8.12.11

            DiPla_SigStFoZiHalt(Ind) = DiPla_SigStFoZiHalt(Ind + 1)      '18.01.2022
            DiPla_SigStFoZiFahrt(Ind) = DiPla_SigStFoZiFahrt(Ind + 1)
            DiPla_SigFokmh(Ind) = DiPla_SigFokmh(Ind + 1)

            DiPla_KzSoundH(Ind) = DiPla_KzSoundH(Ind + 1)         '12.4.2022
            DiPla_SoundNameH(Ind) = DiPla_SoundNameH(Ind + 1)

            DiPla_KzSoundF(Ind) = DiPla_KzSoundF(Ind + 1)         '12.4.2022
            DiPla_SoundNameF(Ind) = DiPla_SoundNameF(Ind + 1)

            DiPla_StreGesch(Ind) = DiPla_StreGesch(Ind + 1)       '1.10.2022


            ' All eight target slots are copied, including every path step (0 to DiPla_DimWeg - 1)
            ' in each of the eight DiPla_Weg arrays.
            For Ziind = 0 To 7
                DiPla_ZielGleise(Ind, Ziind) = DiPla_ZielGleise(Ind + 1, Ziind)
                For Wind = 0 To DiPla_DimWeg - 1
                    DiPla_Weg_X(Ind, Ziind, Wind) = DiPla_Weg_X(Ind + 1, Ziind, Wind)
                    DiPla_Weg_Y(Ind, Ziind, Wind) = DiPla_Weg_Y(Ind + 1, Ziind, Wind)
                    DiPla_Weg_N(Ind, Ziind, Wind) = DiPla_Weg_N(Ind + 1, Ziind, Wind)
                    DiPla_Weg_M(Ind, Ziind, Wind) = DiPla_Weg_M(Ind + 1, Ziind, Wind)
                    DiPla_Weg_S(Ind, Ziind, Wind) = DiPla_Weg_S(Ind + 1, Ziind, Wind)   '22.2.14
                    DiPla_Weg_V(Ind, Ziind, Wind) = DiPla_Weg_V(Ind + 1, Ziind, Wind)
                    DiPla_Weg_W(Ind, Ziind, Wind) = DiPla_Weg_W(Ind + 1, Ziind, Wind) '10.4.2013
                    DiPla_Weg_R(Ind, Ziind, Wind) = DiPla_Weg_R(Ind + 1, Ziind, Wind)
                Next Wind
                ' Filter slots run from 0 up to and including DiPla_DimFilter, unlike the path
                ' arrays, which stop one short of DiPla_DimWeg.
                For Wind = 0 To DiPla_DimFilter
                    DiPla_Filter(Ind, Wind) = DiPla_Filter(Ind + 1, Wind)
                Next Wind
            Next Ziind

        Next
        ' After a completed loop, Ind stands one past the old DiPla_Index, so the listed fields of
        ' that former last-source row are reset before the row count drops by one.
        If DiPla_Index > 0 Then
            DiPla_StartGleis(Ind) = 255
            DiPla_ZielGleisPlus(Ind) = False
            DiPla_ZweitWeg(Ind) = False
            DiPla_Verzoegerung(Ind) = 0
            DiPla_Prioritaet(Ind) = False
            DiPla_RichtUmkehr(Ind) = False
            DiPla_StandFilter(Ind) = False
            'DiPla_Weg_X, DiPla_Weg_Y   brauchen nicht gelöscht zu werden, da sie ohnehin wieder / neu aufgebaut werden.
            DiPla_Index = DiPla_Index - 1
        Else
            ' With only row 0 present, the count is not lowered and only the KzPrio flag is
            ' cleared.
            KzPrio = False
        End If
        ' The correspondences are rebuilt before P19 so that the redisplay reflects the shifted
        ' rows. The delete and change flags are cleared afterwards so that a new row must be
        ' chosen before the next action.
        P34_NeueinstZiele()
        P19_DetailsAnzeigen()
        KzDiePlLoesch = False
        KzDiePlAend = False
        Button8.Image = Sym_StaZiLoesch_Deakt
        Button5.Image = Sym_DieZeiAend_Deakt

    End Sub
    ''' <summary>
    ''' Outputs the edit parts and then lets P66 update, complete and store the plan. Both P24 and
    ''' P25 call it only after all of their checks have passed.
    ''' </summary>
    Private Sub P21_DienstPlanSpeichern()

        P56_EditTeileAusgeben()

        P66_DienstPlanErgaenzen(True)       'Dienstplan aktualisieren und ergänzen und speichern.
        KzVeraendert = False

    End Sub

    ''' <summary>
    ''' Takes the plant name from the path chosen in SaveFileDialog1: the characters after the
    ''' folder "Anlagen_20\" up to the first dot. For example, "...\Anlagen_20\Bahnhof.plx" gives
    ''' "Bahnhof". If that folder is not in the path, it reports error A-F08-P2200 and leaves
    ''' GlAnl_Name unchanged.
    ''' </summary>
    Private Sub P22_SaveFileDialog1()                       'Was immer Pfad und Anlagenname & Edittiertext sein könnte, der Anlagename wird selektiert... 

        Dim AnlagenText As String
        Dim Zz As Short
        Dim Zz2 As Short
        Dim Zz3 As Short

        Zz3 = 1                     'Zeiger für Anlagentext
        GlAnl_PfadName = SaveFileDialog1.FileName       'FileName enthält den kompletten Pfad mit ..plx
        For Zz = 1 To Len(GlAnl_PfadName) - 1
            ' The test compares exactly 11 characters, so it matches only a folder written exactly
            ' as "Anlagen_20" followed by a backslash.
            If Mid(GlAnl_PfadName, Zz, 11) = "Anlagen_20\" Then           '22.2.2015   "Anlagen_2014\" in "Anlagen_20" geändert, so dass auch die anderen länger überleben können
                ' Fifty blanks, lengthened for a longer name; RTrim below removes the unused tail.
                AnlagenText = "                                                  "

                ' Copying ends at the first dot, so "Bf.Nord.plx" yields "Bf". The last character
                ' of the path is never copied.
                For Zz2 = Zz + 11 To Len(GlAnl_PfadName) - 1             'ggf. mit der Hochzählung unzulässig
                    If Mid(GlAnl_PfadName, Zz2, 1) = "." Then Exit For
                    ' The Mid statement never lengthens a string, so a blank is appended first
                    ' whenever the name grows past the current buffer length.
                    If Zz3 > Len(AnlagenText) Then AnlagenText = AnlagenText & " "
                    Mid(AnlagenText, Zz3, 1) = Mid(GlAnl_PfadName, Zz2, 1)
                    Zz3 = Zz3 + 1
                Next Zz2

                Exit For
            End If
        Next Zz
        ' Zz exceeds Len - 1 only when the search loop finished without Exit For, meaning the
        ' folder was not found. GlAnl_PfadName then still holds the chosen path, which lets P25's
        ' InStr test stop the save.
        If Zz > Len(GlAnl_PfadName) - 1 Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "A"
            Fehl_Code = "A-F08-P2200"
            P99_FehlerBehandlung()
            Exit Sub
        End If


        ' RTrim removes the blanks of the buffer that were not filled.
        GlAnl_Name = RTrim(AnlagenText)
        GroupBox5.Text = GlAnl_Name                      'Titel der Anlage anzeigen
        GroupBox5.Refresh()


    End Sub

    ''' <summary>
    ''' Resets the edit state, clears the current plan, lets the user pick a plant file and, if one
    ''' is chosen, loads and checks it before enabling the displays. Whether or not a file is
    ''' chosen, it finally stamps Anlage_Version with "DI", the date and the time.
    ''' </summary>
    Private Sub P23_AnlageEinlesen()


        Dim filename As String


        ' Every mode flag, button and menu item is set back to inactive before loading, so nothing
        ' from the previous plant stays enabled.
        KzDiePlOk = False               'Dienstplanzeile muss erst angewählt werden, um zu OK zu kommen.
        KzDiePlLoesch = False
        KzDiePlUeb = False
        KzDiePlAend = False
        Button4.ForeColor = Grau                'OK
        Button5.Image = Sym_DieZeiAend_Deakt
        KzWegZwei = False
        Button7.ForeColor = Grau                'Folgeziel aktivieren
        Button8.Image = Sym_StaZiLoesch_Deakt
        Button9.ForeColor = Grau
        KzFolgeZiel = False
        KzFolgeZielDefiniert = False
        KzFahrStrWahl = False
        Button10.Image = FahrStrIna_L
        Button11.Image = FahrStrIna_M
        Button12.Image = FahrStrIna_R
        Button14.Image = WeichenAnzeigeInaktiv
        KzWeichenAnzeige = False
        KzWeicheSchaltErl = False   '4.5.16  Schaltsperre für Weicheneinschalten
        KzSteuerstrAnzeige = False
        SteuerStreckenAnzeigenToolStripMenuItem.ForeColor = Color.LightGray
        KzGBSWeiStrAnz = False          '21.8.2015 Anzeige verhindern bis Einlesen erfolgt ist
        GBSWeichenstraßenToolStripMenuItem.ForeColor = Color.LightGray
        KzGBSWeiStrAus = False
        GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.LightGray


        GroupBox5.Text = ""
        GroupBox5.ForeColor = Color.Red
        GroupBox5.Refresh()
        PictureBox10.Enabled = False                            'Inaktiv für Zeile Verschieben
        PictureBox10.Image = Sym_DiZeile_Move_Inakt
        PictureBox11.Enabled = False                            'Inaktiv für Dienstplan-Analyse
        PictureBox11.Image = Sym_DiPlan_Analyse_Inakt
        KzDiZeileMove = False
        KzDiPlaAnalyse = False
        DienstplanZeileVerschiebenToolStripMenuItem.ForeColor = Color.LightGray        'Kontextmenü Dienstplan   19.3.17
        DienstplanAnalyseToolStripMenuItem.ForeColor = Color.LightGray
        P01_ZoomStufenEinst()                                       '8.12.11
        P02_EditBereichGrundst()
        P18_DetailAnzeigeVorbereiten()

        P57_GleisTabellenGrundstellen()
        KzGeneralStop = False
        ' The old plan is cleared and the validation table read before the dialog opens, so a
        ' cancelled dialog also leaves an empty plan.
        P55_DienstPlanLoeschen(True)
        P58_ValidierungsTabEinlesen()
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            filename = OpenFileDialog1.FileName
            P53_AnlagenLaden(filename, "F08")
            P65_BlockParameterLesen(GlAnl_Winkel, GlAnl_Abstand, GlAnl_Radius, 1)
            ' KzGeneralStop is cleared earlier and checked after loading and again after P03, and
            ' either stage can close the whole form.
            If KzGeneralStop Then Me.Close() : Exit Sub
            GroupBox5.Text = GlAnl_Name
            P80_SignalDetailsErmitteln()
            P80A_SignalDetailBockSignal()       '5.7.2016

            P18_DetailAnzeigeVorbereiten()        'Sicherstellen, dass die richtigen Radio-Buttons und Korrespondenzen angezeigt werden..
            P19_DetailsAnzeigen()
            P37_AktuelleSteuerStreckenGroesse()
            TextBox3.Text = ""
            TextBox4.Text = ""
            TextBox5.Text = ""
            StaZi_VerlVon_X = 255 'Startwerte zurücksetzen
            StaZi_VerlVon_Y = 255


            ' The plant file is checked only after the detail display and the control-route size
            ' are set up.
            P03_AnlagenDateiPruefen()
            If KzGeneralStop Then Me.Close() : Exit Sub
            Button15.Image = ZielKonfliktAnzeigeInaktiv                 'ZielkonfliktBereich deaktivieren
            Button3.Image = ZielKnotenAnzeigeInaktiv
            KzZielKonfliktAnzeige = False

            Button14.Image = WeichenAnzeigeAktiv                    'Weichenanzeige einschalten....
            KzWeichenAnzeige = True
            GroupBox5.Text = GlAnl_Name & "   ...Erwartet wird: Start-Adresse bestimmen (oder Adress-Verlegung betreiben)"
            GroupBox5.ForeColor = Color.Red
            KzDetailAnzeige = False                             'neue Anlage, Wahl für den Detailmodus von vorn...
            DetailAnzeigeEinschaltenToolStripMenuItem.ForeColor = Color.Black           'neue Anlage, Wahl für den Detailmodus von vorn...
            KzSignalWahl = True                                         'neue Anlage, Wahl für den Sondersignalmodus von vorn...
            IndividuelleSignaleToolStripMenuItem.ForeColor = Color.Black
            GrunddatenDerAnlageÄndernToolStripMenuItem.ForeColor = Color.Black
            ' The GBS analogy menu appears only for plants with GBS. The exclusion entry is
            ' enabled only when the analogy is switched off.
            If GBS_Verfuegbar Then                  '9.6.15      Wenn Anlage GBS unterstützt, dann  straßenanzeige mit Ausschlusslogik freigeben
                GBSDienstplanAnalogieToolStripMenuItem.Visible = True
                If Not GlAnl_GBS_DiPlaAnalogie Then                '16.6.15
                    KzGBSWeiStrAus = True
                    GBSWeichenstraßenAusschließenToolStripMenuItem.ForeColor = Color.Black
                End If
            End If

            ' The menu text shows the current state and names the action that clicking it will
            ' take.
            If GlAnl_GBS_DiPlaAnalogie Then                                         '2.10.2018
                GBSDienstplanAnalogieToolStripMenuItem.Text = "GBS-DiPlan-Analogie ist ein - AUSSCHALTEN"
            Else
                GBSDienstplanAnalogieToolStripMenuItem.Text = "GBS-DiPlan-Analogie ist aus - EINSCHALTEN"
            End If
        Else
            ' With no file chosen, the switch and target displays stay off and the title returns
            ' to black.
            Button14.Image = WeichenAnzeigeInaktiv   'kein Anlagenname -> Button Weichenanzeige deaktivieren
            KzWeichenAnzeige = False
            Button15.Image = ZielKonfliktAnzeigeInaktiv                 'ZielkonfliktBereich deaktivieren
            Button3.Image = ZielKnotenAnzeigeInaktiv
            KzZielKonfliktAnzeige = False
            GroupBox5.Text = GlAnl_Name
            GroupBox5.ForeColor = Color.Black
            GBSDienstplanAnalogieToolStripMenuItem.Visible = False
        End If
        KzB13 = False              'Kennung für ausgegraute Ziele
        KzB17 = True               'Kennung für Durchlaufen und ggf. Löschen
        ' Button16 needs more than five rows (index above 4), and Button18 needs a previous index
        ' Dpl_Indalt above 0.
        If DiPla_Index > 4 Then                 '1.6.16
            Button16.Enabled = True
        End If
        If Dpl_Indalt > 0 Then    '4.6.16
            Button18.Enabled = True
        End If
        P90_DienstanweisungsFensterModifizieren()
        ' The Mid statement replaces no more characters than the new text holds and never changes
        ' the length, so only "DI" is written at position 28. Date and time are cut to 10 and 8
        ' characters, and the text must be at least 60 characters long for the last write.
        Mid(Anlage_Version, 28, 12) = "DI"
        Mid(Anlage_Version, 31, 10) = Now.ToShortDateString                              '6 + 4 Char
        Mid(Anlage_Version, 42, 8) = Now.ToLongTimeString                           '6 + 2 Char
        Mid(Anlage_Version, 51, 2) = "00"                                           '2 Char
        Mid(Anlage_Version, 54, 2) = "00"                                           '2 Char
        Mid(Anlage_Version, 57, 2) = "00"                                           '2 Char
        Mid(Anlage_Version, 60, 2) = "00"   '2.5.2016
        Me.Refresh()                                                '   23.1.2012

    End Sub
    ''' <summary>
    ''' Saves under the current plant name into the "Anlagen_20" folder after the consistency
    ''' checks. A missing name reports H-F08-P2400 and nothing is saved.
    ''' </summary>
    Private Sub P24_AnlageSpeichern()                           '5.6.11

        Dim RtEZiA As Byte
        Dim AlleKonfl As Boolean
        Dim AllWendePunkte As Boolean
        Dim FehlZiele As Boolean
        Dim KonflZiA As Byte
        Dim KonflZiI As Byte
        Dim FehlZiel As Byte

        If GlAnl_Name = Nothing Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F08-P2400"
            P99_FehlerBehandlung()
        Else
            ' The checks run in a fixed order (target conflicts, turn-around conflicts, missing
            ' targets, contradictory direction changes), and each runs only if the ones before it
            ' passed. Each failure resets the error state through P98 and reports through P99 with
            ' the offending target numbers as inserts.
            P26_ZielKonfliktPruefen(AlleKonfl, KonflZiA, KonflZiI)                  '6.3.2016
            If AlleKonfl Then                                                       'falls auch nur 1 Konflikt vorliegt - Ausgabe der Zielkonflikt-Bereiche!
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"
                Fehl_Code = "A-F08-P2401"
                Fehl_Detail = True
                Fehl_Inserts(0) = KonflZiA.ToString                 '1. Zieladresse
                Fehl_Inserts(1) = KonflZiI.ToString
                P99_FehlerBehandlung()
            Else
                P29_WendeKonflikteFeststellen(AllWendePunkte, RtEZiA)
                If AllWendePunkte Then
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "E"
                    Fehl_Code = "E-F08-P2402"
                    Fehl_Inserts(0) = RtEZiA.ToString
                    Fehl_Detail = True
                    P99_FehlerBehandlung()
                Else
                    P31_FehlendeZieleFeststellen(FehlZiele, FehlZiel)
                    If FehlZiele Then               'Es sind fehlende Ziele aufgetreten
                        P98_FehlerBehandlungGrundstellen()
                        Fehl_Art = "E"
                        Fehl_Code = "E-F08-P2403"
                        Fehl_Inserts(0) = FehlZiel.ToString
                        Fehl_Detail = True
                        P99_FehlerBehandlung()
                    Else
                        ' P32 reuses AllWendePunkte, KonflZiA and KonflZiI as its outputs, which
                        ' overwrites the values from the earlier checks.
                        P32_WiderspruechlichenRichtungswechselPruefen(AllWendePunkte, KonflZiA, KonflZiI)
                        If AllWendePunkte Then                                               'Von KonflZi aus steht in einer Zeile eine Ziffer 1, in anderer Zeile 2 bzw. 3
                            P98_FehlerBehandlungGrundstellen()
                            Fehl_Art = "E"
                            Fehl_Code = "E-F08-P2404"
                            Fehl_Inserts(0) = KonflZiA.ToString
                            Fehl_Inserts(1) = KonflZiI.ToString
                            Fehl_Detail = True
                            P99_FehlerBehandlung()
                        Else
                            P34_NeueinstZiele()             'Signalzielkorrespondenzen neu erstellen
                            ' GlAnl_PfadName is rebuilt from Pfad_PlanEx and GlAnl_Name right
                            ' before P21, so the save goes to that file and not to the path the
                            ' plant was loaded from.
                            GlAnl_PfadName = Pfad_PlanEx & "Anlagen_20\" & GlAnl_Name & ".plx"      'mit neuem Anlagennamen erfolgt das Speichern >> 30.6.11
                            P21_DienstPlanSpeichern()
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs the same checks as P24 under its own error codes, leaving at the first failure, then
    ''' asks for a file name and saves under the name chosen.
    ''' </summary>
    Private Sub P25_AnlageSpeichernUnter()
        Dim RtEZiA As Byte
        Dim AlleKonfl As Boolean
        Dim AllWendePunkte As Boolean
        Dim FehlZiele As Boolean
        Dim KonflZiA As Byte
        Dim KonflZiI As Byte
        Dim FehlZiel As Byte

        If GlAnl_Name = Nothing Then
            P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-F08-P2500"
            P99_FehlerBehandlung()
            Exit Sub
        Else
            P26_ZielKonfliktPruefen(AlleKonfl, KonflZiA, KonflZiI)
            If AlleKonfl Then                                                       'falls auch nur 1 Konflikt vorliegt - Ausgabe der Zielkonflikt-Bereiche!
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "A"
                Fehl_Code = "A-F08-P2501"
                Fehl_Detail = True
                Fehl_Inserts(0) = KonflZiA.ToString                 '1. Zieladresse
                Fehl_Inserts(1) = KonflZiI.ToString                 '2. ... sind internen gleich...
                P99_FehlerBehandlung()
                Exit Sub
            End If

            P29_WendeKonflikteFeststellen(AllWendePunkte, RtEZiA)
            If AllWendePunkte Then
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F08-P2502"
                Fehl_Inserts(0) = RtEZiA.ToString
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Exit Sub
            End If
            P31_FehlendeZieleFeststellen(FehlZiele, FehlZiel)
            If FehlZiele Then               'Es sind fehlende Ziele aufgetreten
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F08-P2503"
                Fehl_Inserts(0) = FehlZiel.ToString
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Exit Sub
            End If
            P32_WiderspruechlichenRichtungswechselPruefen(AllWendePunkte, KonflZiA, KonflZiI)
            If AllWendePunkte Then                                               'Von KonflZi aus steht in einer Zeile eine Ziffer 1, in anderer Zeile 2 bzw. 3
                P98_FehlerBehandlungGrundstellen()
                Fehl_Art = "E"
                Fehl_Code = "E-F08-P2504"
                Fehl_Inserts(0) = KonflZiA.ToString
                Fehl_Inserts(1) = KonflZiI.ToString
                Fehl_Detail = True
                P99_FehlerBehandlung()
                Exit Sub

            End If
            P34_NeueinstZiele()
            ' The dialog opens in the plant folder with the current name filled in.
            SaveFileDialog1.InitialDirectory = Pfad_PlanEx & "Anlagen_20\"
            SaveFileDialog1.FileName = GlAnl_Name
            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                ' Anlagenname herausschaffen
                P22_SaveFileDialog1()
                ' P22 reports a path outside "Anlagen_20\" but cannot stop this method, so the
                ' same test here skips the save.
                If InStr(GlAnl_PfadName, "Anlagen_20\") = 0 Then Exit Sub
                P21_DienstPlanSpeichern()
            End If


        End If

    End Sub
End Class
