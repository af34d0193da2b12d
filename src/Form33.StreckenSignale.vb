' Generates track-side signal contact records for a grid-based layout and passes each one to
' P71_KontaktEinfuegen. P7020_StreckenSignaleStellen first marks which grid cells are start cells,
' target cells and reversal tracks. It then scans the grid once per contact kind and, for each
' matching cell, fills the shared Kon_* fields before inserting a record. P85, P86 and P87 are
' used to work out which track end a contact belongs to and where inside the track it sits.
' P7030_PrioAktivierungDeaktivierung writes a fixed pair of records for one priority-switch
' signal. Every record in both methods is assembled in the same shared Kon_* fields.
Option Strict Off
Option Explicit On
Partial Public Class Form33
	Inherits System.Windows.Forms.Form

	'UPGRADE_WARNING: Dim han Kon_Typ wurde hochgestuft auf Char. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	'UPGRADE_WARNING: Kon_Verzoegerung wurde hochgestuft auf Short. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    ''' <summary>
    ''' GlAnl_Start and GlAnl_WendeGleis are filled first because the contact blocks below read
    ''' them. The DKW lamp block comes last because it leaves the method early when BS1_DKW_Laterne
    ''' is False, so any block placed after it would be skipped in that case.
    ''' </summary>
    Private Overloads Sub P7020_StreckenSignaleStellen()
        ' Neighbour flag passed to P85_GleisendenFestlegen in the target block: X when the
        ' neighbouring cell has symbol 14, otherwise A.
        Dim anl_SteuMod3 As Char
        'UPGRADE_WARNING: Dim anl_Richtung wurde hochgestuft auf Byte. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_Richtung As Byte
        ' Symbol of the current cell, passed to P85_GleisendenFestlegen in the emergency-stop and
        ' reversal blocks.
        Dim anl_SteuMod As Byte
        'UPGRADE_WARNING: Dim anl_AusgangStart wurde hochgestuft auf Char. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_AusgangStart As Char
        'UPGRADE_WARNING: Dim anl_AusgangStart2 wurde hochgestuft auf Char. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_AusgangStart2 As Char
        'UPGRADE_WARNING: Dim anl_DiPla_i wurde hochgestuft auf Byte. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_DiPla_i As Byte
        ' Direction value obtained from P87_SignalPosUndRichtung and copied into Kon_Richtung for
        ' each record.
        Dim anl_SigTr As Byte
        'UPGRADE_WARNING: Dim anl_x wurde hochgestuft auf Byte. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_x As Byte
        'UPGRADE_WARNING: Dim anl_y wurde hochgestuft auf Byte. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_y As Byte
        ' Index into the StaZi_ tables. A StartZiel value of 255 is replaced by 1 before it is
        ' used here.
        Dim anl_SigNr As Short
        'UPGRADE_WARNING: Dim anl_j wurde hochgestuft auf Byte. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim anl_j As Byte
        ' Track address of a DKW lamp contact: the cell's GleisNummer plus 6 or 7, chosen by
        ' alignment and lamp side.
        Dim anl_SymbolDKWorZungenRechts As Short
        ' Half of the scaled symbol-10 block length. Each DKW contact is placed one step before or
        ' after this middle position.
        Dim anl_LengthC As Single

        '############################# GibZiele_SignalAbschaltbar

        For anl_x = Glx_Low To Glx_High  'Abarbeitung Kontaktgleise
            ' Every cell in the grid range is reset to 0 first, so start codes from an earlier run
            ' are not kept. In GBS mode without DiPla analogy, each symbol-3 cell becomes both a
            ' target and a start cell with code 1.
            For anl_y = Gly_Low To Gly_High
                GlAnl_Start(anl_x, anl_y) = 0
                If GBS_Gewuenscht And Not GlAnl_GBS_DiPlaAnalogie Then
                    If GlAnl_GleisSymbol(anl_x, anl_y) = 3 Then
                        GlAnl_Ziel(anl_x, anl_y) = True
                        GlAnl_Start(anl_x, anl_y) = 1
                    End If
                End If
            Next anl_y
        Next anl_x
        ' Each of the DiPla_Index entries sets the cell of its start track to code 1, regardless
        ' of what the first pass gave it.
        If DiPla_Index <> 0 Then
            For anl_DiPla_i = 0 To DiPla_Index - 1
                anl_x = StaZi_Gleis_X(DiPla_StartGleis(anl_DiPla_i))
                anl_y = StaZi_Gleis_Y(DiPla_StartGleis(anl_DiPla_i))
                GlAnl_Start(anl_x, anl_y) = 1
            Next anl_DiPla_i
        End If
        If DiPla_Index <> 0 Then
            For anl_DiPla_i = 0 To DiPla_Index - 1
                ' Entries with ZielGleisPlus add 2 to the cell of their first target track. The
                ' below-2 guard keeps codes in the range 0..3. A cell that is both start and first
                ' target goes from 1 to 3, and a plain target goes from 0 to 2. A second entry
                ' naming the same target leaves the code unchanged.
                If DiPla_ZielGleisPlus(anl_DiPla_i) Then
                    anl_x = StaZi_Gleis_X(DiPla_ZielGleise(anl_DiPla_i, 0))
                    anl_y = StaZi_Gleis_Y(DiPla_ZielGleise(anl_DiPla_i, 0))
                    If GlAnl_Start(anl_x, anl_y) < 2 Then
                        GlAnl_Start(anl_x, anl_y) = CByte(GlAnl_Start(anl_x, anl_y) + 2)
                    End If
                End If
            Next anl_DiPla_i
        End If

        '############################# GibZiele_Wenden

        If GBS_Gewuenscht And Not GlAnl_GBS_DiPlaAnalogie Then
            ' In GBS mode all 52 station slots are scanned, and an X coordinate of 255 marks an
            ' unused slot. A symbol-12 cell aligned 0 or 2 is flagged as a reversal track.
            For anl_DiPla_i = 0 To 51
                anl_x = StaZi_Gleis_X(anl_DiPla_i)
                anl_y = StaZi_Gleis_Y(anl_DiPla_i)
                If Not anl_x = 255 Then
                    If GlAnl_GleisSymbol(anl_x, anl_y) = 12 Then
                        If GlAnl_Ausrichtung(anl_x, anl_y) = 0 Or GlAnl_Ausrichtung(anl_x, anl_y) = 2 Then
                            GlAnl_WendeGleis(anl_x, anl_y) = True
                        End If
                    End If
                End If
            Next anl_DiPla_i
        Else
            ' Otherwise only the target tracks of each DiPla entry are scanned, at most 8 per
            ' entry and stopping at the first 255. A symbol-12 target aligned 0 or 2 is flagged
            ' only when that entry has DiPla_RichtUmkehr set. This method only ever sets these
            ' flags to True, so cells that are not matched keep their previous value.
            If DiPla_Index <> 0 Then
                For anl_DiPla_i = 0 To DiPla_Index - 1
                    For anl_j = 0 To 7
                        If DiPla_ZielGleise(anl_DiPla_i, anl_j) = 255 Then Exit For
                        anl_x = StaZi_Gleis_X(DiPla_ZielGleise(anl_DiPla_i, anl_j))
                        anl_y = StaZi_Gleis_Y(DiPla_ZielGleise(anl_DiPla_i, anl_j))
                        If GlAnl_GleisSymbol(anl_x, anl_y) = 12 Then
                            If DiPla_RichtUmkehr(anl_DiPla_i) Then
                                If GlAnl_Ausrichtung(anl_x, anl_y) = 0 Or GlAnl_Ausrichtung(anl_x, anl_y) = 2 Then
                                    GlAnl_WendeGleis(anl_x, anl_y) = True
                                End If
                            End If
                        End If
                    Next anl_j
                Next anl_DiPla_i
            End If
        End If

        '############################# KontEinträge_NotAus

        For anl_x = Glx_Low To Glx_High
            For anl_y = Gly_Low To Gly_High
                ' Emergency-stop contacts: a cell with a nonzero start code (1, 2 or 3) and track
                ' symbol 0 or 2 gets one holding record.
                If GlAnl_Start(anl_x, anl_y) > 0 And (GlAnl_GleisSymbol(anl_x, anl_y) = 0 Or GlAnl_GleisSymbol(anl_x, anl_y) = 2) Then
                    anl_SteuMod = GlAnl_GleisSymbol(anl_x, anl_y)
                    anl_Richtung = GlAnl_Ausrichtung(anl_x, anl_y)
                    anl_SigNr = GlAnl_StartZiel(anl_x, anl_y)
                    ' A value of 255 means no station is assigned, and signal 1 is used instead.
                    ' Kon_ZielNr below is still computed from the raw StartZiel value.
                    If anl_SigNr = 255 Then anl_SigNr = 1
                    Kon_ZielTyp = "G"c
                    Kon_Typ = "S"c
                    ' The target number is one above StartZiel; for example, StartZiel 4 gives
                    ' target number 5.
                    Kon_ZielNr = CShort(GlAnl_StartZiel(anl_x, anl_y) + 1)
                    Kon_ZielAdresse = GlAnl_GleisNummer(anl_x, anl_y)
                    ' P86 receives the cell and anl_AusgangStart. P87 then combines alignment and
                    ' that end into the contact direction (anl_SigTr) and the placement code that
                    ' is read next.
                    P86_EndGleisOstOderWest(anl_x, anl_y, anl_AusgangStart)
                    P87_SignalPosUndRichtung(anl_Richtung, anl_AusgangStart, anl_SigTr, anl_AusgangStart2)
                    Kon_KontaktAdresseTyp = "G"c
                    Kon_KontaktAdresse = Kon_ZielAdresse
                    ' Placement A puts the contact at position 1. Otherwise
                    ' P85_GleisendenFestlegen is called for this symbol before GleisKap is read,
                    ' and the contact sits one position below GleisKap; for example, GleisKap 20
                    ' gives position 19.
                    If anl_AusgangStart2 = "A" Then
                        Kon_AdrInGleis = 1
                    Else
                        P85_GleisendenFestlegen(anl_SteuMod, ChrW(0))
                        Kon_AdrInGleis = GleisKap - 1
                    End If
                    Kon_Richtung = anl_SigTr
                    Kon_Funktion = "H"c
                    If KzSignalStopp Then
                        Kon_AnfangOderEnde = "A"c
                    Else
                        Kon_AnfangOderEnde = "E"c
                    End If
                    Kon_Verzoegerung = 0
                    Kon_Umkehr = False
                    Kon_Filter = ""
                    Kon_Route = ""
                    Kon_BedSchaltNr = 0
                    Kon_BedValue = 0
                    Kon_Signal = StaZi_Signal(anl_SigNr)
                    ' StaZi_SigKzFunc swaps the halt and go values between 1 and 2 for this
                    ' station's signal.
                    If StaZi_SigKzFunc(anl_SigNr) Then
                        Kon_SigHalt = 1
                        Kon_SigFahrt = 2
                    Else
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                    End If
                    ' All Kon_* fields assigned above form the record handed to this call.
                    P71_KontaktEinfuegen()
                End If
            Next anl_y
        Next anl_x

        '############################# SigEinträge_Zielfahrt

        For anl_x = Glx_Low To Glx_High 'Abarbeitung Kontaktgleise
            For anl_y = Gly_Low To Gly_High
                ' Target-run signals: each symbol-3 cell flagged as a target gets its contact on a
                ' neighbouring cell. For alignment 0 or 1 that is the cell at x-1 on side W;
                ' otherwise it is the cell at x+1 on side O.
                If GlAnl_GleisSymbol(anl_x, anl_y) = 3 And GlAnl_Ziel(anl_x, anl_y) Then
                    anl_SteuMod = GlAnl_GleisSymbol(anl_x, anl_y)
                    anl_Richtung = GlAnl_Ausrichtung(anl_x, anl_y)
                    anl_SigNr = GlAnl_StartZiel(anl_x, anl_y)
                    If anl_SigNr = 255 Then anl_SigNr = 1
                    Kon_ZielTyp = "G"c
                    Kon_Typ = "S"c
                    Kon_ZielNr = CShort(GlAnl_StartZiel(anl_x, anl_y) + 1)
                    Kon_ZielAdresse = GlAnl_GleisNummer(anl_x, anl_y)
                    If anl_Richtung = 0 Or anl_Richtung = 1 Then 'Richtung
                        ' A symbol-14 neighbour shifts the address by GlSym_AnzGlTyp(14, 0) and is
                        ' flagged X for P85, while any other neighbour shifts it by 1 and is
                        ' flagged A. Example: GleisNummer 40, alignment 0 and an ordinary
                        ' neighbour give address 39 on side W.
                        If GlAnl_GleisSymbol(anl_x - 1, anl_y) = 14 Then
                            Kon_ZielAdresse = CShort(Kon_ZielAdresse - GlSym_AnzGlTyp(14, 0))
                            anl_SteuMod3 = "X"c
                        Else
                            Kon_ZielAdresse = CShort(Kon_ZielAdresse - 1)
                            anl_SteuMod3 = "A"c
                        End If
                        ' From this point on, the neighbour's alignment decides the contact
                        ' direction, not the target cell's alignment.
                        anl_Richtung = GlAnl_Ausrichtung(anl_x - 1, anl_y)
                        anl_AusgangStart = "W"c
                    Else
                        If GlAnl_GleisSymbol(anl_x + 1, anl_y) = 14 Then
                            Kon_ZielAdresse = CShort(Kon_ZielAdresse + GlSym_AnzGlTyp(14, 0))
                            anl_SteuMod3 = "X"c
                        Else
                            Kon_ZielAdresse = CShort(Kon_ZielAdresse + 1)
                            anl_SteuMod3 = "A"c
                        End If
                        anl_Richtung = GlAnl_Ausrichtung(anl_x + 1, anl_y)
                        anl_AusgangStart = "O"c
                    End If
                    P87_SignalPosUndRichtung(anl_Richtung, anl_AusgangStart, anl_SigTr, anl_AusgangStart2)
                    Kon_KontaktAdresseTyp = "G"c
                    Kon_KontaktAdresse = Kon_ZielAdresse
                    If anl_AusgangStart2 = "A" Then
                        Kon_AdrInGleis = 1
                    Else
                        ' Unlike the other blocks, P85 is given symbol 0 together with the
                        ' neighbour flag. The contact then sits at the full GleisKap position
                        ' rather than one below it.
                        P85_GleisendenFestlegen(0, anl_SteuMod3)
                        Kon_AdrInGleis = GleisKap
                    End If
                    Kon_Richtung = anl_SigTr
                    Kon_Funktion = "H"c
                    If KzSignalStopp Then
                        Kon_AnfangOderEnde = "A"c
                    Else
                        Kon_AnfangOderEnde = "E"c
                    End If
                    Kon_Verzoegerung = 0
                    Kon_Umkehr = False
                    Kon_Filter = ""
                    Kon_Route = ""
                    Kon_BedSchaltNr = 0
                    Kon_BedValue = 0
                    Kon_Signal = StaZi_Signal(anl_SigNr)
                    If StaZi_SigKzFunc(anl_SigNr) Then
                        Kon_SigHalt = 1
                        Kon_SigFahrt = 2
                    Else
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                    End If
                    P71_KontaktEinfuegen()
                End If
            Next anl_y
        Next anl_x

        '############################# SigEinträge_Wenden

        For anl_x = Glx_Low To Glx_High
            For anl_y = Gly_Low To Gly_High
                ' Reversal tracks: every symbol-12 cell gets a holding record of type Y. Aligned 0
                ' or 2, its address is GleisNummer + 2; otherwise it is GleisNummer itself. Its
                ' side is O for alignment 0 or 1 and W otherwise.
                If GlAnl_GleisSymbol(anl_x, anl_y) = 12 Then
                    anl_SteuMod = GlAnl_GleisSymbol(anl_x, anl_y)
                    anl_Richtung = GlAnl_Ausrichtung(anl_x, anl_y)
                    anl_SigNr = GlAnl_StartZiel(anl_x, anl_y)
                    If anl_SigNr = 255 Then anl_SigNr = 1
                    Kon_ZielTyp = "G"c
                    Kon_Typ = "Y"c
                    Kon_ZielNr = CShort(GlAnl_StartZiel(anl_x, anl_y) + 1)
                    If anl_Richtung = 0 Or anl_Richtung = 2 Then
                        Kon_ZielAdresse = CShort(GlAnl_GleisNummer(anl_x, anl_y) + 2)
                    Else
                        Kon_ZielAdresse = GlAnl_GleisNummer(anl_x, anl_y)
                    End If
                    If anl_Richtung = 0 Or anl_Richtung = 1 Then
                        anl_AusgangStart = "O"c
                    Else
                        anl_AusgangStart = "W"c
                    End If
                    P87_SignalPosUndRichtung(anl_Richtung, anl_AusgangStart, anl_SigTr, anl_AusgangStart2)
                    Kon_KontaktAdresseTyp = "G"c
                    Kon_KontaktAdresse = Kon_ZielAdresse
                    If anl_AusgangStart2 = "A" Then
                        Kon_AdrInGleis = 1
                    Else
                        P85_GleisendenFestlegen(anl_SteuMod, ChrW(0))
                        Kon_AdrInGleis = GleisKap - 1
                    End If
                    Kon_Richtung = anl_SigTr
                    Kon_Funktion = "H"c
                    If KzSignalStopp Then
                        Kon_AnfangOderEnde = "A"c
                    Else
                        Kon_AnfangOderEnde = "E"c
                    End If
                    Kon_Verzoegerung = 0
                    Kon_Umkehr = False
                    Kon_Filter = ""
                    Kon_Route = ""
                    Kon_BedSchaltNr = 0
                    Kon_BedValue = 0
                    Kon_Signal = StaZi_Signal(anl_SigNr)
                    If StaZi_SigKzFunc(anl_SigNr) Then
                        Kon_SigHalt = 1
                        Kon_SigFahrt = 2
                    Else
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                    End If
                    P71_KontaktEinfuegen()
                    ' Cells flagged as reversal tracks also get a reversing record at address
                    ' GleisNummer + 1, with the turn delay and a fixed halt/go pair of 2/1.
                    ' Example: GleisNummer 50 with alignment 0 puts the holding contact at 52 and
                    ' the reversing contact at 51. Kon_ZielTyp and Kon_Typ are not reassigned for
                    ' this record.
                    If GlAnl_WendeGleis(anl_x, anl_y) Then
                        Kon_ZielNr = CShort(GlAnl_StartZiel(anl_x, anl_y) + 1)
                        Kon_ZielAdresse = CShort(GlAnl_GleisNummer(anl_x, anl_y) + 1)
                        If anl_Richtung = 0 Or anl_Richtung = 1 Then
                            anl_AusgangStart = "O"c
                        Else
                            anl_AusgangStart = "W"c
                        End If
                        P87_SignalPosUndRichtung(anl_Richtung, anl_AusgangStart, anl_SigTr, anl_AusgangStart2)
                        Kon_KontaktAdresseTyp = "G"c
                        Kon_KontaktAdresse = Kon_ZielAdresse
                        If anl_AusgangStart2 = "A" Then
                            Kon_AdrInGleis = 1
                        Else
                            P85_GleisendenFestlegen(anl_SteuMod, ChrW(0))
                            Kon_AdrInGleis = GleisKap - 1
                        End If
                        Kon_Richtung = anl_SigTr
                        Kon_Funktion = "U"c
                        If KzSignalStopp Then
                            Kon_AnfangOderEnde = "A"c
                        Else
                            Kon_AnfangOderEnde = "E"c
                        End If
                        Kon_Verzoegerung = WendeVerzAuswahl
                        Kon_Umkehr = True
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_BedSchaltNr = 0
                        Kon_BedValue = 0
                        Kon_Signal = SigName_Unsi
                        Kon_SigHalt = 2
                        Kon_SigFahrt = 1
                        P71_KontaktEinfuegen()
                    End If
                End If
            Next anl_y
        Next anl_x

        '############################# SigEinträge_KoppelungsendeSonderfall

        For anl_x = Glx_Low To Glx_High
            For anl_y = Gly_Low To Gly_High
                ' Coupling-end records apply to each symbol-3 cell that has a station (StartZiel
                ' not 255) and a nonzero StaZi_StopSignalNr. Each such cell gets a reversing
                ' record at position 1 of its own track.
                If GlAnl_GleisSymbol(anl_x, anl_y) = 3 And GlAnl_StartZiel(anl_x, anl_y) <> 255 Then
                    Kon_ZielTyp = "G"c
                    Kon_Typ = "S"c
                    Kon_ZielNr = StaZi_StopSignalNr(GlAnl_StartZiel(anl_x, anl_y))
                    If Kon_ZielNr <> 0 Then
                        Kon_ZielAdresse = GlAnl_GleisNummer(anl_x, anl_y)
                        Kon_KontaktAdresseTyp = "G"c
                        Kon_KontaktAdresse = GlAnl_GleisNummer(anl_x, anl_y)
                        Kon_AdrInGleis = 1
                        Kon_Richtung = 0
                        ' Target cells get function U and other symbol-3 cells get K; both carry
                        ' the turn delay and the reversal flag.
                        If GlAnl_Ziel(anl_x, anl_y) Then
                            Kon_Funktion = "U"c
                        Else
                            Kon_Funktion = "K"c
                        End If
                        Kon_Umkehr = True
                        Kon_Verzoegerung = WendeVerzAuswahl
                        Kon_AnfangOderEnde = "A"c
                        Kon_Filter = ""
                        Kon_Route = ""
                        Kon_BedSchaltNr = 0
                        Kon_BedValue = 0
                        Kon_Signal = SigName_KoE
                        ' Here SigFuncBock decides the halt and go values, not the station table.
                        If SigFuncBock Then
                            Kon_SigHalt = 1
                            Kon_SigFahrt = 2
                        Else
                            Kon_SigHalt = 2
                            Kon_SigFahrt = 1
                        End If
                        P71_KontaktEinfuegen()
                    End If
                End If
            Next anl_y
        Next anl_x

        '############################# KontEinträge_DKWLaterne

        If BS1_DKW_Laterne = False Then Exit Sub
        ' The block length is divided by 100 and then halved to give the middle of the DKW.
        ' Example: a length of 3000 gives 15, so contacts sit at 14 or 16.
        anl_LengthC = GBlock_Laenge(10, 0, 7) / 100 / 2
        For anl_x = Glx_Low To Glx_High
            For anl_y = Gly_Low To Gly_High
                ' DKW lamp records: symbol-10 cells whose lamp setting is not V get a record at an
                ' address 6 or 7 above GleisNummer. Direction and position depend on the alignment
                ' and on whether the lamp side is L.
                If GlAnl_GleisSymbol(anl_x, anl_y) = 10 And Not GlAnl_DKWLat(anl_x, anl_y) = "V" Then
                    Kon_ZielTyp = "G"c
                    Kon_Typ = "S"c
                    Kon_ZielNr = GlAnl_DKWLatNr(anl_x, anl_y)
                    ' Alignments 0/3 and 1/2 mirror each other: lamp L uses offset 6 in the first
                    ' pair and offset 7 in the second. Alignments outside 0–3 match no case, so
                    ' direction and position are not assigned for that cell. In that case
                    ' anl_SymbolDKWorZungenRechts keeps the previous cell's value, or 0 for the
                    ' first such cell.
                    Select Case GlAnl_Ausrichtung(anl_x, anl_y)
                        Case 0, 3
                            If GlAnl_DKWLat(anl_x, anl_y) = "L" Then
                                anl_SymbolDKWorZungenRechts = CShort(GlAnl_GleisNummer(anl_x, anl_y) + 6)
                                Kon_Richtung = 1
                                Kon_AdrInGleis = anl_LengthC - 1
                            Else
                                anl_SymbolDKWorZungenRechts = CShort(GlAnl_GleisNummer(anl_x, anl_y) + 7)
                                Kon_Richtung = 1
                                Kon_AdrInGleis = anl_LengthC + 1
                            End If
                        Case 1, 2
                            If GlAnl_DKWLat(anl_x, anl_y) = "L" Then
                                anl_SymbolDKWorZungenRechts = CShort(GlAnl_GleisNummer(anl_x, anl_y) + 7)
                                Kon_Richtung = 0
                                Kon_AdrInGleis = anl_LengthC + 1
                            Else
                                anl_SymbolDKWorZungenRechts = CShort(GlAnl_GleisNummer(anl_x, anl_y) + 6)
                                Kon_Richtung = 0
                                Kon_AdrInGleis = anl_LengthC - 1
                            End If
                    End Select
                    Kon_ZielAdresse = anl_SymbolDKWorZungenRechts
                    Kon_KontaktAdresseTyp = "G"c
                    Kon_KontaktAdresse = anl_SymbolDKWorZungenRechts
                    Kon_Funktion = "N"c
                    Kon_Umkehr = False
                    Kon_Verzoegerung = 0
                    Kon_AnfangOderEnde = "A"c
                    Kon_Filter = ""
                    Kon_Route = ""
                    Kon_BedSchaltNr = 0
                    Kon_BedValue = 0
                    ' Kon_SigHalt and Kon_SigFahrt are not assigned in this block.
                    Kon_Signal = SigName_DKW
                    P71_KontaktEinfuegen()
                End If
            Next anl_y
        Next anl_x

    End Sub
    ''' <summary>
    ''' Writes two records for the priority signal at SigSchaltPrio_X/Y, whose number is
    ''' SigSchaltPrio_Nr, with all addresses taken from the SteuStreck_WSGleisNr grid. The first is
    ''' a holding record (H) on the track one column past PriSchaltGleis_X. The second is an F
    ''' record on the PriSchaltGleis track itself. SigSchaltPrio_* and PriSchaltGleis_* must be set
    ''' before the call.
    ''' </summary>
    Private Overloads Sub P7030_PrioAktivierungDeaktivierung()
        GleisNr = SteuStreck_WSGleisNr(SigSchaltPrio_X, SigSchaltPrio_Y)
        SigLfdNr = SigSchaltPrio_Nr
        Kon_ZielTyp = "M"c
        Kon_Typ = "X"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = GleisNr
        Kon_KontaktAdresseTyp = "M"c
        ' The holding contact is taken from column PriSchaltGleis_X + 1.
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(PriSchaltGleis_X + 1, PriSchaltGleis_Y)
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "H"c
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"c
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        ' Kon_Signal, Kon_SigHalt and Kon_SigFahrt are not assigned in either record of this
        ' method.
        P71_KontaktEinfuegen()
        ' GleisNr and SigLfdNr are recomputed from the same inputs, so both records name the same
        ' target. Only the contact column and the function differ.
        GleisNr = SteuStreck_WSGleisNr(SigSchaltPrio_X, SigSchaltPrio_Y)
        SigLfdNr = SigSchaltPrio_Nr
        Kon_ZielTyp = "M"c
        Kon_Typ = "X"c
        Kon_ZielNr = SigLfdNr
        Kon_ZielAdresse = GleisNr
        Kon_KontaktAdresseTyp = "M"c
        Kon_KontaktAdresse = SteuStreck_WSGleisNr(PriSchaltGleis_X, PriSchaltGleis_Y)
        Kon_AdrInGleis = 1
        Kon_Richtung = 0
        Kon_Funktion = "F"c
        Kon_Umkehr = False
        Kon_Verzoegerung = 0
        Kon_AnfangOderEnde = "A"c
        Kon_Filter = ""
        Kon_Route = ""
        Kon_BedSchaltNr = 0
        Kon_BedValue = 0
        P71_KontaktEinfuegen()
    End Sub
End Class
