' Writes the contact table and a few settings to the layout file, and maintains the data
' structures behind it. Contacts are kept as parallel Tak_ arrays in PlanEx_Main:
' P71_KontaktEinfuegen copies the current Kon_ fields into slot Tak_Index and advances it.
' P7099_KontakteAusgeben later walks slots 0 to Tak_Index-1 and appends one fixed-template line
' per contact. P72_WeichenFahrSchemaVerwalten marks travel positions in a six-character J/N scheme
' per switch, and P73_WeichenTabErhoehen advances the switch-table index, growing the table when
' needed.
Imports System.IO

Partial Public Class Form33
    Inherits System.Windows.Forms.Form

    '----- Kon: Dekl für Kontakt

    '----- für GleisBesetztAbf -----

    '----- Sonderbehandlung für Weichen
    '...... Allgemein

    Private Sub P7099_KontakteAusgeben()
        '----- Version bereitstellen
        Mid$(PlanEx_Main.Anlage_Version, 54, 2) = "01"
        ' The Mid statement overwrites characters in place without changing the length, so
        ' Anlage_Version must already reach at least position 61 for all three two-digit fields to
        ' be written in full.
        Mid$(PlanEx_Main.Anlage_Version, 57, 2) = "00"
        Mid$(PlanEx_Main.Anlage_Version, 60, 2) = "00"
        '----- EditTeile ausgeben:
        PlanEx_Main.P56_EditTeileAusgeben()
        '----- Dienstplaene nachziehen
        PlanEx_Main.P66_DienstPlanErgaenzen(False)
        '----- Anlage ausgeben:
        Dim fs As New System.IO.FileStream(PlanEx_Main.GlAnl_PfadName, System.IO.FileMode.Append)
        ' FileMode.Append adds the lines after whatever the file already holds and creates the
        ' file if it is missing; w is typed Object, so its WriteLine and Close calls are
        ' late-bound.
        Dim w As Object = New StreamWriter(fs)
        ' Finally closes the writer, and with it the stream, even if a write throws; in that case
        ' the reset of KzVeraendert below is not reached.
        Try
        Dim Txt, Pos1Schrift, Pos2Schrift As String
        Dim TxtPos As Short
        '----- GBS
        If PlanEx_Main.GBS_Verfuegbar Then
            ' GBS lines are written only when GBS is available; the row count follows only when
            ' GBS is also wanted, padded to three digits.
            Txt = "GBSVerfuegbar=J"
            w.WriteLine(Txt)
            If PlanEx_Main.GBS_Gewuenscht Then
                Txt = "GBSGewuenscht=J"
                w.WriteLine(Txt)
                Txt = "GBSAnzZeilen=" & PlanEx_Main.GBS_AnzZeilen.ToString("000")
                w.WriteLine(Txt)
            Else
                Txt = "GBSGewuenscht=N"
                w.WriteLine(Txt)
            End If
        End If
        '----- Allg.(nur Signal aus Sig-Tabelle!)
        Pos1Schrift = "Kontakt=Nr=nnnnn,ZielTyp=x,KontTyp=x,ZielNr=nnnnn,ZielAdr=nnnnn,KontAdrTyp=x,KontAdr=nnnnn,AdrInGl=nn.nn,Richt=n,Funkt=x,AOderE=x,Verz=nnnn,Umkehr=x,BedSchaltNr=0000,BedValue=n"
        Pos2Schrift = ",SigHalt=n,SigFahrt=n,Signal=                              "
        '----- Kontakte:
        For Ind As Short = 0 To PlanEx_Main.Tak_Index - 1
            ' With Tak_Index = 0 the loop does not run and no contact lines are written.
            Mid$(Pos1Schrift, 12, 5) = Ind.ToString("00000")
            Mid$(Pos1Schrift, 26, 1) = PlanEx_Main.Tak_ZielTyp(Ind)
            Mid$(Pos1Schrift, 36, 1) = PlanEx_Main.Tak_Typ(Ind)
            Mid$(Pos1Schrift, 45, 5) = PlanEx_Main.Tak_ZielNr(Ind).ToString("00000")
            Mid$(Pos1Schrift, 59, 5) = PlanEx_Main.Tak_ZielAdresse(Ind).ToString("00000")
            Mid$(Pos1Schrift, 76, 1) = PlanEx_Main.Tak_KontaktAdresseTyp(Ind)
            Mid$(Pos1Schrift, 86, 5) = PlanEx_Main.Tak_KontaktAdresse(Ind).ToString("00000")
            ' For example, 3.5 becomes "03.50"; the decimal separator follows the current culture.
            Mid$(Pos1Schrift, 100, 5) = PlanEx_Main.Tak_AdrInGleis(Ind).ToString("00.00")
            Mid$(Pos1Schrift, 112, 1) = PlanEx_Main.Tak_Richtung(Ind).ToString("0")
            Mid$(Pos1Schrift, 120, 1) = PlanEx_Main.Tak_Funktion(Ind)
            Mid$(Pos1Schrift, 129, 1) = PlanEx_Main.Tak_AnfangOderEnde(Ind)
            Mid$(Pos1Schrift, 136, 4) = PlanEx_Main.Tak_Verzoegerung(Ind).ToString("0000")
            ' The Boolean reversal flag is written as J or N.
            If PlanEx_Main.Tak_Umkehr(Ind) = True Then Mid$(Pos1Schrift, 148, 1) = "J" Else Mid$(Pos1Schrift, 148, 1) = "N"
            Mid$(Pos1Schrift, 162, 4) = PlanEx_Main.Tak_BedSchaltNr(Ind).ToString("0000")
            Mid$(Pos1Schrift, 176, 1) = PlanEx_Main.Tak_BedValue(Ind).ToString("0")
            Txt = Pos1Schrift
            ' Only the signal-related types S, Y and O get the signal suffix, matching P71, which
            ' stores signal data only for these types.
            If PlanEx_Main.Tak_Typ(Ind) = "S" Or PlanEx_Main.Tak_Typ(Ind) = "Y" Or PlanEx_Main.Tak_Typ(Ind) = "O" Then
                Mid$(Pos2Schrift, 10, 1) = PlanEx_Main.Tak_SigHalt(Ind).ToString("0")
                Mid$(Pos2Schrift, 21, 1) = PlanEx_Main.Tak_SigFahrt(Ind).ToString("0")
                ' The name field is blanked first because Mid$ writes no more characters than the
                ' new name has, so a shorter name would otherwise keep the tail of the previous
                ' one; longer names are cut at 30 characters.
                Mid$(Pos2Schrift, 30, 30) = "                              "
                Mid$(Pos2Schrift, 30, 30) = RTrim(PlanEx_Main.Tak_Signal(Ind))
                Txt = Txt & RTrim(Pos2Schrift)
            End If
            ' RTrim removes template padding before the optional parts; Filter and Route are left
            ' out entirely when empty.
            If PlanEx_Main.Tak_Filter(Ind) <> "" Then Txt = RTrim(Txt) & ",Filter=" & PlanEx_Main.Tak_Filter(Ind)
            If PlanEx_Main.Tak_Route(Ind) <> "" Then Txt = RTrim(Txt) & ",Route=" & PlanEx_Main.Tak_Route(Ind)
            w.WriteLine(Txt)
        Next Ind
        '----- Zeile für die SchaltObjekte erzeugen
        Txt = "SchAutos=nnnn"
        ' "SchAutos=" is 9 characters, so the four-digit value from SteuStreck_WSGleisNr at the
        ' AdrSchaltAuto coordinates starts at position 10.
        Mid$(Txt, 10, 4) = SteuStreck_WSGleisNr(AdrSchaltAuto_X, AdrSchaltAuto_Y).ToString("0000")
        w.WriteLine(Txt)
        '----- Schluss:
        Finally
            w.Close()
        End Try
        ' The change flag is cleared only after the file has been written without an exception.
        PlanEx_Main.KzVeraendert = False
    End Sub

    ''' <summary>
    ''' Appends the contact described by the Kon_ fields at slot Tak_Index, first growing every Tak_
    ''' array by 10 when Tak_Index has reached Tak_Dimension.
    ''' </summary>
    Private Sub P71_KontaktEinfuegen()
        Dim Fall As Byte
    
        '----- Einfuegen am Ende, wenn alles klar:
        If PlanEx_Main.Tak_Index < PlanEx_Main.Tak_Dimension Then
            '===== Einfuegen: Platz war noch genügend vorhanden:

        Else
            '===== Einfuegen erst nach Erhoehen der Arraygroesse:
            PlanEx_Main.Tak_Dimension = PlanEx_Main.Tak_Dimension + 10
            '+++++ alle Takte:
            ReDim Preserve PlanEx_Main.Tak_ZielTyp(PlanEx_Main.Tak_Dimension)
            ' ReDim uses Tak_Dimension as the upper bound, e.g. Dimension 20 becomes 30 and each
            ' array then has 31 slots. Every parallel array must be grown here together, or a
            ' later write at Tak_Index would fall outside a shorter array.
            ReDim Preserve PlanEx_Main.Tak_Typ(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_ZielNr(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_ZielAdresse(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_EEPKontaktZiel(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_EEPKeyId(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_KontaktAdresseTyp(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_KontaktAdresse(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_AdrInGleis(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Richtung(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Funktion(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_AnfangOderEnde(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Verzoegerung(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Umkehr(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Filter(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Route(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_Signal(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_SigHalt(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_SigFahrt(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_BedSchaltNr(PlanEx_Main.Tak_Dimension)
            ReDim Preserve PlanEx_Main.Tak_BedValue(PlanEx_Main.Tak_Dimension)
        End If
    
        '***** Für Debug SBBTest
        If PlanEx_Main.Tak_Index = 3232 Then
            ' Fall is only set for this one index and is not read afterwards, so this branch does
            ' not affect the stored data.
            Fall = 1
        End If
    
        '***** neuen Takt eintragen:
        '----- Kontakt:
        PlanEx_Main.Tak_ZielTyp(PlanEx_Main.Tak_Index) = Kon_ZielTyp
        PlanEx_Main.Tak_Typ(PlanEx_Main.Tak_Index) = Kon_Typ
        PlanEx_Main.Tak_ZielNr(PlanEx_Main.Tak_Index) = Kon_ZielNr
        PlanEx_Main.Tak_ZielAdresse(PlanEx_Main.Tak_Index) = Kon_ZielAdresse
        ' The EEP fields always start at 0 for a new contact.
        PlanEx_Main.Tak_EEPKontaktZiel(PlanEx_Main.Tak_Index) = 0
        PlanEx_Main.Tak_EEPKeyId(PlanEx_Main.Tak_Index) = 0
        PlanEx_Main.Tak_KontaktAdresseTyp(PlanEx_Main.Tak_Index) = Kon_KontaktAdresseTyp
        PlanEx_Main.Tak_KontaktAdresse(PlanEx_Main.Tak_Index) = Kon_KontaktAdresse
        PlanEx_Main.Tak_AdrInGleis(PlanEx_Main.Tak_Index) = Kon_AdrInGleis
        PlanEx_Main.Tak_Richtung(PlanEx_Main.Tak_Index) = Kon_Richtung
        PlanEx_Main.Tak_Funktion(PlanEx_Main.Tak_Index) = Kon_Funktion
        PlanEx_Main.Tak_AnfangOderEnde(PlanEx_Main.Tak_Index) = Kon_AnfangOderEnde
        PlanEx_Main.Tak_Verzoegerung(PlanEx_Main.Tak_Index) = Kon_Verzoegerung
        PlanEx_Main.Tak_Umkehr(PlanEx_Main.Tak_Index) = Kon_Umkehr
        PlanEx_Main.Tak_Filter(PlanEx_Main.Tak_Index) = Kon_Filter
        PlanEx_Main.Tak_Route(PlanEx_Main.Tak_Index) = Kon_Route
        PlanEx_Main.Tak_BedSchaltNr(PlanEx_Main.Tak_Index) = Kon_BedSchaltNr
        PlanEx_Main.Tak_BedValue(PlanEx_Main.Tak_Index) = Kon_BedValue
        '----- Kontakte für Signale:
        If Kon_Typ = "S" Or Kon_Typ = "Y" Or Kon_Typ = "O" Then
            PlanEx_Main.Tak_Signal(PlanEx_Main.Tak_Index) = Kon_Signal
            PlanEx_Main.Tak_SigHalt(PlanEx_Main.Tak_Index) = Kon_SigHalt
            PlanEx_Main.Tak_SigFahrt(PlanEx_Main.Tak_Index) = Kon_SigFahrt
        Else
            ' For non-signal types the signal fields are cleared; the export reads them only for
            ' S, Y and O.
            PlanEx_Main.Tak_Signal(PlanEx_Main.Tak_Index) = Nothing
            PlanEx_Main.Tak_SigHalt(PlanEx_Main.Tak_Index) = 0
            PlanEx_Main.Tak_SigFahrt(PlanEx_Main.Tak_Index) = 0
        End If
        ' Tak_Index is advanced last; it is both the contact count and the next free slot.
        PlanEx_Main.Tak_Index = PlanEx_Main.Tak_Index + 1
    End Sub

    ''' <summary>
    ''' Builds a position from the direction and the branch: O gives base 0 and W gives base 3, then
    ''' N, M and S add 1, 2 and 3. For example, W with M sets character 5 of the scheme to J.
    ''' </summary>
    Private Sub P72_WeichenFahrSchemaVerwalten(ByVal DA As Short, ByVal WeicheNr As Short, ByVal Symbol As Byte, ByVal Ausrichtung As Byte, ByVal Rich As Char, ByVal Verz As Char)
        '----- Dekl:
        Dim FSch As Byte

        '----- Init
        Call P3210_Index_Wei_IndEinstellen(WeicheNr)

        '----- Wei prüfen
        If PlanEx_Main.Wei_FahrSchema(WeicheNr) = vbNullString Then
            '===== noch ganz neues Fahrschema:
            PlanEx_Main.Wei_FahrSchema(WeicheNr) = "NNNNNN"
        End If

        '----- aktuelle Lage des Ziels aus dem Fahrschema heraussuchen
        ' => Default Index=0
        Select Case Rich
            ' If Rich is neither O nor W, FSch keeps its default of 0 and only the branch letter
            ' counts.
            Case "O"
                FSch = 0
            Case "W"
                FSch = 3
            Case Else
                'do nothing
        End Select
        ' Verz must be N, M or S, because a start position of 0 makes the Mid statement throw.
        Select Case Verz      ' "N" oder "M" oder "S"
            Case "N"
                FSch = FSch + 1
            Case "M"
                FSch = FSch + 2
            Case "S"
                FSch = FSch + 3
        End Select

        '----- Fahrschema aktualisieren
        Mid$(PlanEx_Main.Wei_FahrSchema(WeicheNr), FSch, 1) = "J"

        '----- Symbol und Ausrichtung eintragen
        PlanEx_Main.Wei_Symbol(WeicheNr) = Symbol
        PlanEx_Main.Wei_Ausrichtung(WeicheNr) = Ausrichtung

        '----- locked
        PlanEx_Main.Wei_KzFrei(WeicheNr) = False
    End Sub

    Private Sub P73_WeichenTabErhoehen()
        ' The table grows only when the index has reached the upper bound, e.g. Ind = Dim = 10
        ' gives Dim 20 and then Ind 11, so the new index always stays within the array.
        If WeichenTab_Ind = WeichenTab_Dim Then
            '----- erhoehen:
            WeichenTab_Dim = WeichenTab_Dim + 10
            ReDim Preserve WeichenTab(WeichenTab_Dim)
        End If

        '=====> Eintragen kann immer gleich geschehen:
        WeichenTab_Ind = WeichenTab_Ind + 1
    End Sub

End Class
