' Handles clicks and display updates for the duty-plan form: toggling and redrawing route
' exclusions on start/target tracks of the track plan, setting signal states for plan rows, paging
' the instruction list, confirming, changing, moving and analysing plan rows, writing a
' fixed-width text log of the plan, and closing the form. Most routines work on shared tables and
' flags in PlanEx_Main, indexed either by a start/target slot (0 to 51) or by a plan row (0 to
' DiPla_Index - 1). A row whose start track or first target is 255 ends the plan: the log writer
' stops there, and the closing routine writes that marker after the plan is cleared. Every
' symbol-marking routine here first sets PlanEx_Main.Posx/Posy and then calls P12_PixelEinstellung
' before P08_SymbolMarkieren.
Imports System.IO

Partial Public Class Form8_DienstPlan
    Inherits System.Windows.Forms.Form

    '================================================================================================================================================
    '================================================================================================================================================
    '
    '   Sub-Modul für Form8_DienstPlan.vb
    '
    '================================================================================================================================================
    '================================================================================================================================================


    '================================================================================================================================================
    '
    '   Ausschluss einer gesicherten Wegstrecke für ein Start/Ziel-Gleis umschalten
    '
    '================================================================================================================================================

    Private Sub P51_GBS_WeichenstrassenAusschliessen(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Integer division turns the mouse pixel into a grid cell, e.g. e.X = 250 with a cell size
        ' of 10 gives column 25; Posx/Posy are shared fields, so the marking calls below see this
        ' cell.
        PlanEx_Main.Posx = e.X \ PlanEx_Main.GrPlanQua          ' Index für das Verteilerfeld erstellen
        PlanEx_Main.Posy = e.Y \ PlanEx_Main.GrPlanQua

        ' A cell beyond 100 in either direction is rejected with a beep before any table lookup.
        If PlanEx_Main.Posx > 100 Or PlanEx_Main.Posy > 100 Then
            Beep()
            Exit Sub
        End If

        ' Byte is enough because this search index never goes past 52.
        Dim i As Byte

        ' Linear search of the 52 start/target slots for the one whose stored cell equals the
        ' clicked cell; the first match wins.
        For i = 0 To 51                             ' zugehörigen Eintrag in der Gleis/Sensortabelle suchen
            If PlanEx_Main.Posx = PlanEx_Main.StaZi_Gleis_X(i) And PlanEx_Main.Posy = PlanEx_Main.StaZi_Gleis_Y(i) Then
                Exit For
            End If
        Next i

        ' When the loop runs to the end without Exit For, VB leaves i at 52, one past the upper
        ' bound, so i > 51 means the clicked cell holds no start/target track.
        If i > 51 Then          ' durchlaufen -> kein Treffer gefunden -> raus !
            Beep()
            Exit Sub
        End If

        ' Set before toggling, so closing the form later asks whether to save.
        PlanEx_Main.KzVeraendert = True        ' Kennzeichen setzen, dass sich in der Anlage etwas geändert hat

        P12_PixelEinstellung()

        ' Clearing an exclusion redraws the symbol with "G", and setting one redraws it with "W",
        ' the same code that P52 uses to show every active exclusion.
        If PlanEx_Main.StaZi_GBS_Ausschluss(i) Then         ' das Kennzeichen, ob die Fahrstraße gesperrt ist, umschalten !
            PlanEx_Main.StaZi_GBS_Ausschluss(i) = False
            P08_SymbolMarkieren("G", PlanEx_Main.GlAnl_StartZiel(PlanEx_Main.Posx, PlanEx_Main.Posy))
        Else
            PlanEx_Main.StaZi_GBS_Ausschluss(i) = True
            P08_SymbolMarkieren("W", PlanEx_Main.GlAnl_StartZiel(PlanEx_Main.Posx, PlanEx_Main.Posy))
        End If
    End Sub

    '================================================================================================================================================
    '
    '   Ausschlüsse für gesicherte Wegstrecken anzeigen
    '
    '================================================================================================================================================

    Private Sub P52_GBS_WeiStAusschluesseMarkieren()

        Dim i As Byte

        ' Walks all 52 slots and marks each excluded one with "W"; Posx/Posy are overwritten with
        ' that slot's cell, so afterwards they hold the last excluded cell.
        For i = 0 To 51
            If PlanEx_Main.StaZi_GBS_Ausschluss(i) Then

                PlanEx_Main.Posx = PlanEx_Main.StaZi_Gleis_X(i)
                PlanEx_Main.Posy = PlanEx_Main.StaZi_Gleis_Y(i)

                ' P12_PixelEinstellung comes after the Posx/Posy update, in the same order as in
                ' P51.
                P12_PixelEinstellung()
                P08_SymbolMarkieren("W", PlanEx_Main.GlAnl_StartZiel(PlanEx_Main.Posx, PlanEx_Main.Posy))
            End If
        Next
    End Sub

    '================================================================================================================================================
    '
    '   Wenn für mindestens ein Gleis des Dienstplans ein Signal eingetragen ist: Aktuelle Steuerung darstellen !
    '
    '   In der Protokolldatei führt dies zu einem unleserlichen Zeilenformat: nur im Programm anzeigen
    '
    '================================================================================================================================================

    Private Sub P53_SignalSteuerungenAktualisieren()

        '    Wenn nicht die Anwort des Stell-Moduls abgewartet werden soll
        '    (Signal an Startgleis: Zustand aktualisieren)

        Dim i As Byte
        ' j holds a start/target slot taken from the plan row and is used to read that track's
        ' signal-function flag.
        Dim j As Byte

        ' For each plan row whose start track has the signal-function flag off, the travel and
        ' stop state slots get the fixed values 1 and 2; rows with the flag on keep their stored
        ' values.
        For i = 0 To PlanEx_Main.DiPla_Index - 1
            j = PlanEx_Main.DiPla_StartGleis(i)
            If Not PlanEx_Main.StaZi_SigKzFunc(j) Then
                PlanEx_Main.DiPla_SigStFahrt(i) = 1
                PlanEx_Main.DiPla_SigStHalt(i) = 2
            End If

            '    wenn nicht die Anwort des Stell-Moduls abgewartet werden soll
            '    (Signal am Zielgleis mit Folgeweg: Zustand aktualisieren)

            If PlanEx_Main.DiPla_ZielGleisPlus(i) Then
                ' Only the first target entry (column 0) is checked for the follow-on signal, and
                ' only in rows flagged with ZielGleisPlus.
                j = PlanEx_Main.DiPla_ZielGleise(i, 0)
                If Not PlanEx_Main.StaZi_SigKzFunc(j) Then
                    PlanEx_Main.DiPla_SigStFoZiFahrt(i) = 1
                    PlanEx_Main.DiPla_SigStFoZiHalt(i) = 2
                End If
            End If
        Next i
    End Sub

    '================================================================================================================================================
    '
    '   Anzeigefenster aktualisieren
    '
    '================================================================================================================================================

    Private Sub P90_DienstanweisungsFensterModifizieren()

        ' The paging flags are tested in the order KzB17, KzB16, KzB18, so the first one set wins;
        ' when none is set, the list steps back one row.
        If KzB17 Then       ' Durchblättern ...Anfang

            ' Reset to the top: list height 97 and group box at y 135 are the base values that the
            ' other branches grow by 75 per row.
            Dpl_Index = 0
            ListView1.Height = 97
            Dim p As New System.Drawing.Point(328, 135)
            GroupBox6.Location = p
            ListView1.Refresh()
            GroupBox6.Refresh()

        ElseIf KzB16 Then   ' Durchblättern ...nächste Zeile

            Dpl_Index = Dpl_Index + 1
            ' Each step adds 75 pixels to the list height and moves the group box down by the same
            ' amount, e.g. index 2 gives height 247 and the box at (328, 285).
            ListView1.Height = 97 + (Dpl_Index * 75)
            Dim p As New System.Drawing.Point(328, 135 + (Dpl_Index * 75))
            GroupBox6.Location = p
            ListView1.Refresh()
            GroupBox6.Refresh()
            ' Dpl_Indalt keeps the last paged position so that the KzB18 branch can jump back to
            ' it.
            Dpl_Indalt = Dpl_Index

        ElseIf KzB18 Then   ' Rücksprung zur letzten Dienstplanzeile

            ' Restores the stored position without changing Dpl_Indalt.
            Dpl_Index = Dpl_Indalt
            ListView1.Height = 97 + (Dpl_Index * 75)
            Dim p As New System.Drawing.Point(328, 135 + (Dpl_Index * 75))
            GroupBox6.Location = p
            ListView1.Refresh()
            GroupBox6.Refresh()

        Else ' Einzelschritt zurück

            Dpl_Index = Dpl_Index - 1
            ListView1.Height = 97 + (Dpl_Index * 75)
            Dim p As New System.Drawing.Point(328, 135 + (Dpl_Index * 75))
            GroupBox6.Location = p
            ListView1.Refresh()
            GroupBox6.Refresh()
            Dpl_Indalt = Dpl_Index

        End If

        ' At index 0 Button13 and Button17 are disabled; at any other index they are enabled.
        If Dpl_Index = 0 Then
            Me.Button13.Enabled = False
            Me.Button17.Enabled = False
        Else
            Me.Button13.Enabled = True
            Me.Button17.Enabled = True
        End If

        ' Button16 is disabled at index 10 and whenever the plan has at most 4 rows, e.g. with
        ' DiPla_Index = 4 it stays off at every index.
        If Dpl_Index = 10 Then
            Me.Button16.Enabled = False
        Else
            If PlanEx_Main.DiPla_Index > 4 Then
                Me.Button16.Enabled = True
            Else
                Me.Button16.Enabled = False
            End If
        End If

        ' Button18 is only ever enabled here, never disabled, once a paged position has been
        ' stored.
        If Dpl_Indalt > 0 Then Me.Button18.Enabled = True

    End Sub

    '================================================================================================================================================
    '
    '   Eine neu erstellte Dienstplanzeile bestätigen
    '
    '================================================================================================================================================

    Private Sub P93_DienstplanZeileBestaetigen()

        ' The copy, delete and change modes are cleared and their button images reset before the
        ' new row is counted.
        KzDiePlUeb = False                              ' Kennzeichen entfernen
        KzDiePlLoesch = False
        KzDiePlAend = False
        Button5.Image = PlanEx_Main.Sym_DieZeiAend_Deakt
        Button8.Image = PlanEx_Main.Sym_StaZiLoesch_Deakt

        TextBox3.Text = ""                              ' Bearbeitungzeile leeren
        TextBox4.Text = ""
        TextBox5.Text = ""

        ' Details are prepared and shown before DiPla_Index moves on.
        P18_DetailAnzeigeVorbereiten()                                      ' Details Start/Ziel ausgewählter Dienstzug
        P19_DetailsAnzeigen()

        ' DiPla_Index serves as both the row count and the slot for the next row, so the increment
        ' adds the confirmed row to the plan.
        PlanEx_Main.DiPla_Index = PlanEx_Main.DiPla_Index + 1               ' neuen Dienstplaneintrag aufnehmen
        PlanEx_Main.KzVeraendert = True
        ' Above 100 rows the error handler is called with type "E" and KzStop is set, and the form
        ' is not prepared for another start address.
        If PlanEx_Main.DiPla_Index > 100 Then                               ' Tabellen voll: Anweisungen ausgeführt !
            PlanEx_Main.P98_FehlerBehandlungGrundstellen()
            PlanEx_Main.Fehl_Art = "E"
            PlanEx_Main.Fehl_Code = "E-F08-B0500"
            PlanEx_Main.P99_FehlerBehandlung()
            KzStop = True
            Exit Sub
        Else
            Button14.Image = PlanEx_Main.WeichenAnzeigeAktiv
            Button14.Refresh()
            KzWeichenAnzeige = True
            ' Otherwise the form is switched to expect the next start address: the route display
            ' is turned on and the prompt is shown in red.
            GroupBox5.Text = PlanEx_Main.GlAnl_Name & "   ...Erwartet wird: Start-Adresse bestimmen (oder Adress-Verlegung betreiben)"
            GroupBox5.ForeColor = Color.Red
            GroupBox5.Refresh()

            ' KzWeicheSchaltErl, KzStaZiLoesch, KzWegZwei and KzDiePlOk are cleared, and their
            ' buttons are greyed.
            KzWeicheSchaltErl = False
            KzStaZiLoesch = False
            Button6.ForeColor = Color.Gray : Button6.Refresh()
            KzWegZwei = False
            Button7.ForeColor = Color.Gray
            KzDiePlOk = False
            Button4.ForeColor = Color.Gray

        End If

    End Sub

    '================================================================================================================================================
    '
    '   Eine bestehende Dienstplanzeile ändern
    '
    '================================================================================================================================================

    Private Sub P94_DienstplanZeileAendern()

        Dim DiPla_Temp As Byte                                              ' Arbeitsspeicher für Dienstplan-Index

        ' The row count is saved because DiPla_Index is reused below to pass the selected row to
        ' the change dialog, and it is restored afterwards.
        DiPla_Temp = PlanEx_Main.DiPla_Index                                ' den aktuellen Index sichern 

        ' The change is refused with a beep while copy mode or start/target delete mode is active.
        If KzDiePlUeb Or KzStaZiLoesch Then
            Beep()
            Exit Sub
        End If

        ' The index of the focused list item is taken as the plan row to change, e.g. the third
        ' entry gives row 2.
        PlanEx_Main.DiPla_Index = ListView1.FocusedItem.Index               ' Positionsmarkierung als Zeilennummer auswerten
        KzDiePlLoesch = False
        KzDiePlAend = False
        Button8.Image = PlanEx_Main.Sym_StaZiLoesch_Deakt                    ' Grafische Anzeige Ändern-Aufruf
        Button5.Image = PlanEx_Main.Sym_DieZeiAend_Deakt

        '  Auswahl-Kreuz entfernen

        P16_WeichenStrMarkEntfernen()

        ' The dialog is modal, so the row count is restored only after it closes.
        PlanEx_Main.FormAendDiePlaZeile.ShowDialog()

        PlanEx_Main.DiPla_Index = DiPla_Temp
        P18_DetailAnzeigeVorbereiten()
        P19_DetailsAnzeigen()

    End Sub

    '================================================================================================================================================
    '
    '   Dem Benutzer eine Protokollierung seiner Dienstplangestaltung ermöglichen  ...Aufruf über Button4 
    '
    '================================================================================================================================================

    Private Sub P95_DienstplanProtokollDatei()

        ' No log is written when the plan is empty, or when the layout has no name or is named
        ' "[Neu]", since that name becomes the file name; message type "H" is shown instead.
        If PlanEx_Main.DiPla_Index = 0 Or PlanEx_Main.GlAnl_Name = Nothing Or PlanEx_Main.GlAnl_Name = "[Neu]" Then
            PlanEx_Main.P98_FehlerBehandlungGrundstellen()
            PlanEx_Main.Fehl_Art = "H"
            PlanEx_Main.Fehl_Code = "H-F08-P9501"
            PlanEx_Main.P99_FehlerBehandlung()
            Exit Sub
        End If

        Dim Start_A As String
        ' CreateDirectory does nothing when the folder already exists.
        Directory.CreateDirectory(PlanEx_Main.Pfad_PlanEx & "Dienstplan")

        Dim Datei_Pfad As String = PlanEx_Main.Pfad_PlanEx & "Dienstplan\" & PlanEx_Main.GlAnl_Name & ".txt"
        ' FileMode.Create replaces any earlier log written for the same layout name.
        Dim Datei_Stream As New FileStream(Datei_Pfad, FileMode.Create)
        ' Declared As Object, so WriteLine and Close are bound at run time.
        Dim Datei_Writer As Object = New StreamWriter(Datei_Stream)          ' Definitionsschritt 2
        Try

        Dim Start_B As String
        Dim Start_C As String
        Dim Start_D As String
        Dim Start_E As String = "Dienstplan der Anlage: "
        Dim Start_F As String = "---------------------- "
        ' Column headings; the Mid positions below put each value under its heading.
        Dim Start_G As String = "Lfd.Nr. Von Gleis Ziel(e)         Züge                           Umk. Verz. Prio Signal                                             Zw.Weg Sound bei Halt       Sound bei Fahrt      km/h Strecke "
        Dim Start_H As String = "------- --------- --------------- ------------------------------ ---- ----- ---- -------------------------------------------------- ------ -------------------- -------------------- -------------"

        Start_A = Start_E & Trim(PlanEx_Main.GlAnl_Name)
        Datei_Writer.WriteLine(Start_A)     ' Dateneingabe
        Start_A = Start_F
        Datei_Writer.WriteLine(Start_A)     ' Dateneingabe
        Start_A = Start_G
        Datei_Writer.WriteLine(Start_A)     ' Dateneingabe
        Start_A = Start_H
        Datei_Writer.WriteLine(Start_A)     ' Dateneingabe

        Dim k As Byte
        Dim m As Short                      ' Arbeitsspeicher für Index
        Dim n As Byte                       ' Arbeitsspeicher = Obergrenze in der DiPla-Tabelle
        ' Index of the last row to write; the loop can stop earlier at a 255 end marker.
        n = PlanEx_Main.DiPla_Index - 1

        For k = 0 To n                                          '*** WERTE EINTRAGEN ***
            ' A start track or first target of 255 marks the end of the plan, so no rows after it
            ' are written.
            If PlanEx_Main.DiPla_StartGleis(k) = 255 Or PlanEx_Main.DiPla_ZielGleise(k, 0) = 255 Then Exit For

            ' Each row starts as a fixed-width blank line; the Mid statement overwrites characters
            ' in place and never lengthens the string, so every value keeps its column.
            Start_A = "                                                                                                                                                                                                  "
            ' Row numbers are 1-based; Mid replaces only as many characters as the text has, so
            ' row 1 writes just "1" at column 1.
            Mid(Start_A, 1, 3) = (k + 1).ToString("##0")
            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_StartGleis(k), cBuchst)
            Mid(Start_A, 13, 1) = cBuchst

            Start_C = ""
            ' The first target's letter code starts the target list; further targets from columns
            ' 1 to 7 are appended with commas until a 255 entry is reached.
            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(k, 0), Start_C)

            Dim l As Byte
            For l = 1 To 7
                If PlanEx_Main.DiPla_ZielGleise(k, l) = 255 Then Exit For
                PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_ZielGleise(k, l), cBuchst)
                Start_C = Start_C & "," & cBuchst
            Next

            If PlanEx_Main.DiPla_ZielGleisPlus(k) Then
                ' With ZielGleisPlus the second character becomes "+", e.g. targets "A,B" print as
                ' "A+B"; the length check skips this when there is only a single one-character
                ' target.
                If Len(Start_C) >= 2 Then Mid(Start_C, 2, 1) = "+"
            End If

            Mid(Start_A, 19, Len(Start_C)) = Start_C

            If PlanEx_Main.DiPla_StandFilter(k) Then
                Start_D = "S =  "
            ElseIf PlanEx_Main.DiPla_RoutenFilter(k) Then
                Start_D = "R =  "
            Else
                Start_D = "I =  "
            End If

            Start_D = Start_D & PlanEx_Main.DiPla_Filter(k, 0)

            ' An empty or eight-blank first filter entry means no filter, and the whole text is
            ' replaced by "Alle Züge".
            If PlanEx_Main.DiPla_Filter(k, 0) = Nothing Or PlanEx_Main.DiPla_Filter(k, 0) = "        " Then
                Start_D = "Alle Züge"
            Else

                ' Further filter entries up to DiPla_DimFilter are appended with commas, stopping
                ' at the first eight-blank entry.
                For m = 1 To PlanEx_Main.DiPla_DimFilter
                    If PlanEx_Main.DiPla_Filter(k, m) = "        " Then
                        Exit For
                    End If
                    Start_D = Start_D & "," & PlanEx_Main.DiPla_Filter(k, m)
                Next
            End If

            ' The train text is cut to its 30-character column: the first 26 characters stay and "
            ' ..." fills positions 27 to 30, e.g. a 40-character list prints as 26 characters plus
            ' " ...".
            If Len(Start_D) > 30 Then
                Start_B = Mid(Start_D, 1, 30)
                Mid(Start_B, 27, 4) = " ..."
                Start_D = Start_B
            End If

            Mid(Start_A, 35, Len(Start_D)) = Start_D

            ' "ja" is written at 67 so that it sits inside the four places "nein" takes from 66 to
            ' 69; the priority and second-way columns follow the same pattern.
            If PlanEx_Main.DiPla_RichtUmkehr(k) Then
                Mid(Start_A, 67, 2) = "ja"
            Else
                Mid(Start_A, 66, 4) = "nein"
            End If

            ' The format pads nothing, so the delay is written left-aligned from column 72, e.g. 5
            ' gives "5" at 72.
            Mid(Start_A, 72, 4) = PlanEx_Main.DiPla_Verzoegerung(k).ToString("###0")

            If PlanEx_Main.DiPla_Prioritaet(k) Then
                Mid(Start_A, 78, 2) = "ja"
            Else
                Mid(Start_A, 77, 4) = "nein"
            End If

            ' In the signal column, a set signal-function flag adds in parentheses the function
            ' name selected by the row's travel state; otherwise the parentheses stay empty.
            If PlanEx_Main.StaZi_SigKzFunc(PlanEx_Main.DiPla_StartGleis(k)) = True Then
                Start_E = PlanEx_Main.StaZi_Signal(PlanEx_Main.DiPla_StartGleis(k)) & " (" & PlanEx_Main.StaZi_SigFunName(PlanEx_Main.DiPla_StartGleis(k), PlanEx_Main.DiPla_SigStFahrt(k)) & ")"
            Else
                Start_E = PlanEx_Main.StaZi_Signal(PlanEx_Main.DiPla_StartGleis(k)) & " ()"
            End If

            ' Same truncation rule for the 50-character column, with " ..." at positions 47 to 50.
            If Len(Start_E) > 50 Then
                Start_B = Mid(Start_E, 1, 50)
                Mid(Start_B, 47, 4) = " ..."
                Start_E = Start_B
            End If

            Mid(Start_A, 82, Len(Start_E)) = Start_E

            If PlanEx_Main.DiPla_ZweitWeg(k) Then
                Mid(Start_A, 135, 2) = "ja"
            Else
                Mid(Start_A, 134, 4) = "nein"
            End If

            ' The halt sound name is cut to 20 characters with " ..." at 17 to 20; "kein Sound" is
            ' written when the flag is off.
            If PlanEx_Main.DiPla_KzSoundH(k) Then
                Start_F = PlanEx_Main.DiPla_SoundNameH(k)
                If Len(Start_F) > 20 Then
                    Start_B = Mid(Start_F, 1, 20)
                    Mid(Start_B, 17, 4) = " ..."
                    Start_F = Start_B
                End If

                Mid(Start_A, 140, Len(Start_F)) = Start_F
            Else
                Mid(Start_A, 140, 10) = "kein Sound"
            End If

            ' The travel sound uses the same rule, starting at column 161.
            If PlanEx_Main.DiPla_KzSoundF(k) Then
                Start_F = PlanEx_Main.DiPla_SoundNameF(k)
                If Len(Start_F) > 20 Then
                    Start_B = Mid(Start_F, 1, 20)
                    Mid(Start_B, 17, 4) = " ..."
                    Start_F = Start_B
                End If

                Mid(Start_A, 161, Len(Start_F)) = Start_F
            Else
                Mid(Start_A, 161, 10) = "kein Sound"
            End If

            ' For a numeric field, comparing with Nothing means comparing with zero, so a speed of
            ' 0 prints "keine Vorgabe" from column 182.
            If PlanEx_Main.DiPla_StreGesch(k) <> Nothing Then
                Mid(Start_A, 185, 3) = PlanEx_Main.DiPla_StreGesch(k).ToString("##0")
            Else
                Mid(Start_A, 182, 14) = "keine Vorgabe"
            End If

            Datei_Writer.WriteLine(Start_A)
        Next k                                                  '*** WERTE EINTRAGEN ***

        Finally
            ' Closing the StreamWriter also closes the FileStream under it, and this runs even if
            ' building a line throws.
            Datei_Writer.Close()
        End Try

        ' The completion message is reached only when the loop ends without an exception.
        PlanEx_Main.P98_FehlerBehandlungGrundstellen()
        PlanEx_Main.Fehl_Art = "H"
        PlanEx_Main.Fehl_Code = "H-F08-P9502"
        PlanEx_Main.P99_FehlerBehandlung()

    End Sub

    '================================================================================================================================================
    '
    '   Eine bestehende Dienstplanzeile in der Reihenfolge verlagern 
    '
    '================================================================================================================================================

    Private Sub P96_DienstplanZeileVerschieben()

        ' The move dialog is modal, and the details are shown again after it closes.
        PlanEx_Main.FormMoveDiePlaZeile.ShowDialog()
        P19_DetailsAnzeigen()

    End Sub

    '=================================================================================================================================================
    '
    '   Funktionalität zum Prüfen, dass die bei der Anlage zugeordneten Dienstpläne nicht zu Startkonflikten führen
    '
    '=================================================================================================================================================
    Private Sub P97_DienstplanAnalyse()

        ' The analysis needs at least one plan row; an empty plan only beeps.
        If PlanEx_Main.DiPla_Index = 0 Then
            Beep() : Exit Sub
        End If

        PlanEx_Main.FormDiPlaAnalyse.ShowDialog()

    End Sub

    '================================================================================================================================================
    '
    '   Programmende bestätigen und regulär beenden
    '
    '================================================================================================================================================

    Private Sub P99_ProgrammEnde()

        ' Unsaved changes bring up a type "F" message with the layout name and the options Ja and
        ' Nein; choosing the first option saves through P24_AnlageSpeichern.
        If PlanEx_Main.KzVeraendert Then
            PlanEx_Main.P98_FehlerBehandlungGrundstellen()
            PlanEx_Main.Fehl_Art = "F"
            PlanEx_Main.Fehl_Code = "F-F08-P9900"
            PlanEx_Main.Fehl_Inserts(0) = PlanEx_Main.GlAnl_Name
            PlanEx_Main.Fehl_KzOpt1 = True
            PlanEx_Main.Fehl_TextOpt1 = "Ja"
            PlanEx_Main.Fehl_KzOpt2 = True
            PlanEx_Main.Fehl_TextOpt2 = "Nein"
            PlanEx_Main.P99_FehlerBehandlung()

            If PlanEx_Main.Fehl_RetOpt1 Then
                P24_AnlageSpeichern()
            End If
        End If

        ' After the optional save, the track tables and then the plan are reset, and 255 is stored
        ' at the row DiPla_Index now points to, the end marker the log writer stops at.
        PlanEx_Main.P57_GleisTabellenGrundstellen()
        PlanEx_Main.P55_DienstPlanLoeschen(True)
        P18_DetailAnzeigeVorbereiten()
        PlanEx_Main.DiPla_StartGleis(PlanEx_Main.DiPla_Index) = 255
        ' KzWunschForm is set to 0 and KzProgrammEnde is set; this routine does not close the form
        ' itself.
        PlanEx_Main.KzWunschForm = 0

        GroupBox5.BackColor = Color.LightSteelBlue
        KzDetailAnzeige = False
        KzProgrammEnde = True

    End Sub

End Class
