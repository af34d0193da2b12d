' Turns the filter entries of a timetable entry (the DiPla tables) into the form's FilterTab list,
' one row per concrete filter, expanding '*' placeholders in the first four characters through the
' jTab1/jTab2 work tables. The other routines resolve node attributes, track capacities, travel
' direction, signal position and reversal sequences, fill the list view and text boxes with block
' file paths, and append lantern records to the layout file. FilterTab/FilterTabDim and
' jTab1/jTab2/jTabDim are form-level arrays that only grow; P82 and P83 must be called before the
' next slot is written. cBuchst, GleisKap and KzFehler are form-level results shared with the
' caller.
Option Strict Off
Option Explicit On

Partial Public Class Form33
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Starts writing at FilterTab(0) and reads filter slots of entry d from slot 0 until a blank
	''' slot. Each pass ends in GoTo Start1 with h1 advanced, and "*END*" always closes the table.
	''' </summary>
	Private Sub P81_FilterAufbereiten(ByRef d As Byte)

        Dim i, g, j As Short
        Dim k As String
        Dim FilterTeil(4) As Char
        Dim t, h1 As Short
        t = 0

        h1 = 0
Start1:
        ' A blank slot ends the list. A slot of five stars writes a single empty row before the
        ' terminator.
        If RTrim(PlanEx_Main.DiPla_Filter(d, h1)) = "" Then
            GoTo ExitSub
        ElseIf PlanEx_Main.DiPla_Filter(d, h1) = "*****" Then
            FilterTab(t) = ""
            P82_NaechsterFilterPlatz(t)
            GoTo ExitSub
        End If

        i = 8
        ' k is padded to 8 characters so that every Mid read or write on positions 1 to 8 stays in
        ' range.
        k = Space(8)
        Mid(k, 1, Len(RTrim(PlanEx_Main.DiPla_Filter(d, h1)))) = RTrim(PlanEx_Main.DiPla_Filter(d, h1))

' Clears trailing stars and spaces from the right. Afterwards any star left in positions 1 to 4 is
' followed by a non-blank character, so the RTrim'd copies in jTab2 are still long enough for the
' Mid write at that position. Example: "AB**" becomes "AB" and is written unchanged.
Rep1:
        If Mid(k, i, 1) = "*" Or Mid(k, i, 1) = " " Then
            Mid(k, i, 1) = " "
        Else
            GoTo ExitRep1
        End If
        i = i - 1
        If i > 0 Then GoTo Rep1
ExitRep1:

        ' FilterTeil(0) records whether any of positions 1 to 4 holds a star.
        FilterTeil(0) = "N"
        For i = 1 To 4
            If Mid(k, i, 1) = "*" Then
                FilterTeil(i) = "J"
                FilterTeil(0) = "J"
            Else
                FilterTeil(i) = "N"
            End If
        Next i

        ' No star: the text is written as a single row and the next filter slot is read.
        If FilterTeil(0) = "N" Then
            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_StartGleis(d), cBuchst)
            FilterTab(t) = cBuchst & "S" & "$" & RTrim(k)
            P82_NaechsterFilterPlatz(t)
            h1 = h1 + 1
            GoTo Start1
        End If

        ' Expands positions from 4 down to 1. jTab1 always holds the current variant list, closed
        ' by "*END*".
        i = 4
        g = 0
        jTab1(0) = k
        jTab1(1) = "*END*"

Rep2:
        If FilterTeil(i) = "N" Then
            GoTo naechsterFilter
        End If

        ' Copies the current list into jTab2 so jTab1 can be rebuilt from it. P83 keeps both
        ' arrays ahead of g.
        For g = 0 To jTabDim
            jTab2(g) = RTrim(jTab1(g))
            If jTab1(g) = "*END*" Then
                Exit For
            Else
                P83_NaechsterJokerPlatz(g)
            End If
        Next g

        g = 0

        ' Each source entry is replaced by one variant per letter of that position (2 at position
        ' 4, 4 at position 3, 6 at positions 2 and 1), so at most 288 variants arise. Example:
        ' "E*T" becomes EAT, EBT, ECT, EDT, EET, EFT.
        Select Case i
            Case 4
                For j = 0 To jTabDim
                    ' Called before each group of up to six writes, so the group and the following
                    ' "*END*" fit.
                    P83_NaechsterJokerPlatz(g)
                    If jTab2(j) = "*END*" Then
                        jTab1(g) = jTab2(j)
                        Exit For
                    Else
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 4, 1) = "J"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 4, 1) = "N"
                        g = g + 1
                    End If
                Next j

            Case 3
                For j = 0 To jTabDim
                    P83_NaechsterJokerPlatz(g)
                    If jTab2(j) = "*END*" Then
                        jTab1(g) = jTab2(j)
                        Exit For
                    Else
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 3, 1) = "E"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 3, 1) = "S"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 3, 1) = "T"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 3, 1) = "D"
                        g = g + 1
                    End If
                Next j
            Case 2
                For j = 0 To jTabDim
                    P83_NaechsterJokerPlatz(g)
                    If jTab2(j) = "*END*" Then
                        jTab1(g) = jTab2(j)
                        Exit For
                    Else
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 2, 1) = "A"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 2, 1) = "B"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 2, 1) = "C"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 2, 1) = "D"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 2, 1) = "E"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 2, 1) = "F"
                        g = g + 1
                    End If
                Next j
            Case 1
                For j = 0 To jTabDim
                    P83_NaechsterJokerPlatz(g)
                    If jTab2(j) = "*END*" Then
                        jTab1(g) = jTab2(j)
                        Exit For
                    Else
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 1, 1) = "X"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 1, 1) = "F"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 1, 1) = "S"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 1, 1) = "E"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 1, 1) = "P"
                        g = g + 1
                        jTab1(g) = jTab2(j)
                        Mid(jTab1(g), 1, 1) = "G"
                        g = g + 1
                    End If
                Next j

        End Select

naechsterFilter:
        i = i - 1
        If i > 0 Then GoTo Rep2
        ' i is 0 here. Every expanded variant gets the same prefix as a plain filter, up to
        ' "*END*" or jTabDim.
        Do While jTab1(i) <> "*END*"
            PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_StartGleis(d), cBuchst)
            FilterTab(t) = cBuchst & "S" & "$" & jTab1(i)
            P82_NaechsterFilterPlatz(t)
            i = i + 1
            If i >= jTabDim Then
                Exit Do
            End If
        Loop
        h1 = h1 + 1

        GoTo Start1

ExitSub:
        ' Overwrites the slot that P82 last reserved, so the terminator follows the last row
        ' directly.
        FilterTab(t) = "*END*"

    End Sub
	''' <summary>
	''' Advances the write index and grows FilterTab by 10 once z reaches FilterTabDim. Example:
	''' FilterTabDim 10 and z becoming 10 grows the array to 20 with its rows preserved.
	''' </summary>
	Private Sub P82_NaechsterFilterPlatz(ByRef z As Short)

		z = z + 1
		If z > FilterTabDim - 1 Then
			FilterTabDim = FilterTabDim + 10
			ReDim Preserve FilterTab(FilterTabDim)
		End If

	End Sub
	
	''' <summary>
	''' Grows jTab1 and jTab2 together by 10 once j exceeds jTabDim - 6, which leaves room for a
	''' six-way expansion.
	''' </summary>
	Private Sub P83_NaechsterJokerPlatz(ByRef j As Short)
		
		If j > jTabDim - 6 Then
			jTabDim = jTabDim + 10
			ReDim Preserve jTab1(jTabDim)
			ReDim Preserve jTab2(jTabDim)
		End If
		
	End Sub
	
	''' <summary>
	''' Builds a 4-character key (3 characters of s, then q) and searches Kno_SymAQ slots 0 to 160.
	''' On a match it splits Kno_GART into G, A, R and T.
	''' </summary>
	Private Sub P84_KonPosKnotenErmitteln(ByVal q As Char, ByVal s As String, ByRef G As Byte, ByRef A As Char, ByRef R As Byte, ByRef T As Char)
		
		Dim i As Byte
		Dim k As String
		k = Space(4)
		' The Mid statement copies at most 3 characters. A shorter s leaves spaces before q.
		Mid(k, 1, 3) = s
		Mid(k, 4, 1) = q
		For i = 0 To 160
			If PlanEx_Main.Kno_SymAQ(i) = k Then
				' Kno_GART layout: character 1 is a digit for G, character 2 is A, character 3 is
				' a digit for R, character 4 is T.
				G = CByte(Mid(PlanEx_Main.Kno_GART(i), 1, 1))
				A = CChar(Mid(PlanEx_Main.Kno_GART(i), 2, 1))
				R = CByte(Mid(PlanEx_Main.Kno_GART(i), 3, 1))
				T = CChar(Mid(PlanEx_Main.Kno_GART(i), 4, 1))
				Exit Sub
			End If
		Next i
		
		' No match: the outputs stay unchanged, error A-F33-P8401 is reported with the key as
		' insert, and the error flag is set on this form and on PlanEx_Main.
		PlanEx_Main.P98_FehlerBehandlungGrundstellen()
		PlanEx_Main.Fehl_Art = "A"
		PlanEx_Main.Fehl_Code = "A-F33-P8401"
		PlanEx_Main.Fehl_Inserts(0) = k
		PlanEx_Main.Fehl_Detail = True
		PlanEx_Main.P99_FehlerBehandlung()
		Me.Refresh()
		KzFehler = True
		PlanEx_Main.KzFehler = True
	End Sub
	''' <summary>
	''' Sets the form-level GleisKap from the track symbol and length type.
	''' </summary>
	Private Sub P85_GleisendenFestlegen(ByRef GleisSymbol As Byte, ByRef GleisLaengenTyp As Char)
		
		Select Case GleisSymbol
			' These symbols always take the full track capacity, whatever the length type.
			Case 0, 2, 3, 8, 11, 13, 14
				GleisKap = GleisKapGleis
			Case Else
				Select Case GleisLaengenTyp
					Case "A"
						GleisKap = GleisKapWeicheA
					Case "B"
						GleisKap = GleisKapWeicheB
					Case "C"
						' C subtracts the short straight switch length twice, S subtracts it once.
						' Example: GleisKapGleis 100 and length 10 give 80 for C and 90 for S.
						GleisKap = CSng(GleisKapGleis - (PlanEx_Main.Weichen_Lng_Gerade_Kurz * 2))
					Case "S"
						GleisKap = CSng(GleisKapGleis - (PlanEx_Main.Weichen_Lng_Gerade_Kurz))
					Case "N"
						GleisKap = GleisKapGleis
				End Select
		End Select
		
		' The inner Select has no "X" case, so for other symbols GleisKap keeps its previous value
		' and is only capped here at GlSym_BahnstGlTeile(0).
		If GleisLaengenTyp = "X" Then
			If GleisKap > PlanEx_Main.GlSym_BahnstGlTeile(0) Then GleisKap = PlanEx_Main.GlSym_BahnstGlTeile(0)
		End If
		
	End Sub
	''' <summary>
	''' Direction "O" when x is the west end track recorded at y, otherwise "W".
	''' </summary>
	Private Sub P86_EndGleisOstOderWest(ByRef x As Byte, ByRef y As Byte, ByRef KzFahrtRicht As Char)
		
		If PlanEx_Main.GlAnl_EndGleiseWest(y) = x Then
			KzFahrtRicht = "O"
		Else
			KzFahrtRicht = "W"
		End If
		
	End Sub
	''' <summary>
	''' Maps direction and StartGleisAus to Richtung 0/1 and start/end mark "A"/"E". The two
	''' directions give opposite results, and values outside 0 to 3 leave both outputs unchanged.
	''' </summary>
	Private Sub P87_SignalPosUndRichtung(ByRef StartGleisAus As Byte, ByRef KzFahrtRicht As Char, ByRef Richtung As Byte, ByRef KzAnfEnde As Char)
		
		Select Case KzFahrtRicht
			Case "W"
				Select Case StartGleisAus
					Case 0, 1
						Richtung = 1
						KzAnfEnde = "E"
					Case 2, 3
						Richtung = 0
						KzAnfEnde = "A"
				End Select
			Case "O"
				Select Case StartGleisAus
					Case 0, 1
						Richtung = 0
						KzAnfEnde = "A"
					Case 2, 3
						Richtung = 1
						KzAnfEnde = "E"
				End Select
		End Select
		
	End Sub
	
	''' <summary>
	''' Sets KzWendeFolge when an earlier entry with direction reversal has the start track of entry
	''' DA among its targets and shares a filter with DA. Entry 0 has no predecessor and always
	''' yields False.
	''' </summary>
	Private Sub P88_PruefungAufWendeFolge(ByVal DA As Byte, ByRef KzWendeFolge As Boolean)
		
		Dim ZGKorr As Byte
		Dim i As Byte
		Dim y As Short
		Dim KzGleicheFilter As Boolean
		
		KzWendeFolge = False
		
		If DA = 0 Then Exit Sub
		' The start track is translated through StaZi_Gleis_P before it is compared with target
		' tracks.
		ZGKorr = PlanEx_Main.StaZi_Gleis_P(PlanEx_Main.DiPla_StartGleis(DA))
		
		For y = DA - 1 To 0 Step -1
			If PlanEx_Main.DiPla_RichtUmkehr(y) Then
				For i = 0 To 7
					' 255 ends the target list of up to 8 tracks.
					If PlanEx_Main.DiPla_ZielGleise(y, i) = 255 Then Exit For
					If PlanEx_Main.DiPla_ZielGleise(y, i) = ZGKorr Then
						P89_PruefungAufGleicheFiltereinträge(DA, CByte(y), KzGleicheFilter)
						If KzGleicheFilter Then
							KzWendeFolge = True
							Exit Sub
						End If
					End If
				Next i
			End If
		Next y
		
	End Sub
	''' <summary>
	''' True if both entries are unfiltered, or if any filter of qd equals any filter of zd
	''' character for character. Each list ends at its first slot of 8 spaces.
	''' </summary>
	Private Sub P89_PruefungAufGleicheFiltereinträge(ByVal qd As Byte, ByVal zd As Byte, ByRef KzGleicheFilter As Boolean)
		
		Dim i, j As Short
		KzGleicheFilter = False
		
		' If only one entry is unfiltered, the loops end at once with False.
		If PlanEx_Main.DiPla_Filter(qd, 0) = Space(8) And PlanEx_Main.DiPla_Filter(zd, 0) = Space(8) Then
			KzGleicheFilter = True
			Exit Sub
		End If
		
		For i = 0 To PlanEx_Main.DiPla_DimFilter
			If PlanEx_Main.DiPla_Filter(qd, i) = Space(8) Then Exit Sub
			For j = 0 To PlanEx_Main.DiPla_DimFilter
				If PlanEx_Main.DiPla_Filter(zd, j) = Space(8) Then Exit For
				If PlanEx_Main.DiPla_Filter(qd, i) = PlanEx_Main.DiPla_Filter(zd, j) Then
					KzGleicheFilter = True
					Exit Sub
				End If
			Next j
		Next i
		
	End Sub
	''' <summary>
	''' Clear removes columns as well as items, so the columns are rebuilt each time.
	''' </summary>
	Private Sub P90_AnzeigenVorbereiten()

        With ListView1
            .Clear()
            .Columns.Add("Nr.", 28, HorizontalAlignment.Center)
            .Columns.Add("Pfad", 476, HorizontalAlignment.Center)
            .Columns.Add("Name", 160, HorizontalAlignment.Center)
        End With

    End Sub
	''' <summary>
	''' Lists one block file per block number, then fills the text boxes with the system circuit
	''' file and, if requested, the GBS file.
	''' </summary>
	Private Sub P91_DetailsAnzeigen()

        Dim Bl As String, Pfad As String
        Dim i As Byte
        Dim ListItems As System.Windows.Forms.ListViewItem

        With ListView1
            For i = 1 To PlanEx_Main.AnzBl
                If PlanEx_Main.KzPlanExOrdner Then
                    Pfad = PlanEx_Main.Pfad_EEP & "Blocks\Track_objects_Track\PlanEx_Anlagen\" & PlanEx_Main.GlAnl_Name & "\"
                Else
                    Pfad = PlanEx_Main.Pfad_EEP & "Blocks\Track_objects_Track\" & PlanEx_Main.GlAnl_Name & "\"
                End If
                ' Example: block 7 of layout "Name" shows "007" and "Name_07.bl6".
                Bl = PlanEx_Main.GlAnl_Name & "_" & i.ToString("00") & ".bl6"
                ListItems = New System.Windows.Forms.ListViewItem(i.ToString("000"))
                ListItems.SubItems.Add(Pfad)
                ListItems.SubItems.Add(Bl)
                ListView1.Items.Add(ListItems)
            Next i
        End With

        ' For build variant 2 only the block list is shown and the text boxes stay untouched.
        If PlanEx_Main.BauAuspraegung = 2 Then
            Exit Sub
        End If

        '   Systemkreise
        If PlanEx_Main.KzPlanExOrdner Then
            Pfad = PlanEx_Main.Pfad_EEP & "Blocks\Track_objects_waterway\PlanEx_StKreise\" & PlanEx_Main.GlAnl_Name & "\"
        Else
            Pfad = PlanEx_Main.Pfad_EEP & "Blocks\Track_objects_waterway\" & PlanEx_Main.GlAnl_Name & "\"
        End If
        Bl = PlanEx_Main.GlAnl_Name & "_STA.bl9"
        TextBox1.Text = Pfad & " " & Bl

        ' GBS
        If PlanEx_Main.GBS_Gewuenscht Then
            If PlanEx_Main.KzPlanExOrdner Then
                Pfad = PlanEx_Main.Pfad_EEP & "Blocks\Track_objects_waterway\PlanEx_GBS\" & PlanEx_Main.GlAnl_Name & "\"
            Else
                Pfad = PlanEx_Main.Pfad_EEP & "Blocks\Track_objects_waterway\" & PlanEx_Main.GlAnl_Name & "\"
            End If
            Bl = PlanEx_Main.GlAnl_Name & "_GBS.bl9"
            TextBox2.Text = Pfad & " " & Bl
        End If
    End Sub
	''' <summary>
	''' Appends one fixed-width record per lantern mark to the layout file. LaternNr counts across
	''' all grid cells.
	''' </summary>
	Private Sub P92_WeichenLaternenStellungen()

        Dim fs As New System.IO.FileStream(PlanEx_Main.GlAnl_PfadName, IO.FileMode.Append)
        ' Late-bound writer. Closing it in Finally also closes the FileStream.
        Dim SR As Object = New System.IO.StreamWriter(fs)
        Try
        Dim Satz As String
        Dim Signaladresse As Short
        Dim SignalTab(3) As Byte
        Dim j As Byte
        Dim y, g As Short
        Dim LaternNr As Short
        Dim v As Byte
        LaternNr = 0

        ' Fixed layout: lantern number at characters 11-14, track number at 24-28, parameter at
        ' 40.
        Satz = "LaterneNr=nnnn,GleisNr=nnnnn,Parameter=x                                            "

        For y = CShort(PlanEx_Main.Glx_Low) To PlanEx_Main.Glx_High
            For g = PlanEx_Main.Gly_Low To PlanEx_Main.Gly_High
                If Not Mid(PlanEx_Main.GlAnl_Laterne(y, g), 5, 4) = "----" Then
                    For j = 0 To 3
                        SignalTab(j) = 0
                    Next j
                    ' Address offsets for mark positions 5 to 8: symbol 9 uses 0 and 2, symbol 10
                    ' uses 0, 2, 3 and 5, all others use 0.
                    Select Case PlanEx_Main.GlAnl_GleisSymbol(y, g)
                        Case 9
                            SignalTab(0) = 0
                            SignalTab(1) = 2
                        Case 10
                            SignalTab(0) = 0
                            SignalTab(1) = 2
                            SignalTab(2) = 3
                            SignalTab(3) = 5
                        Case Else
                            SignalTab(0) = 0
                    End Select
                    For j = 5 To 8
                        If Not Mid(PlanEx_Main.GlAnl_Laterne(y, g), j, 1) = "-" Then
                            LaternNr = LaternNr + 1
                            Mid(Satz, 11, 4) = LaternNr.ToString("0000")
                            Signaladresse = PlanEx_Main.GlAnl_GleisNummer(y, g) + SignalTab(j - 5)
                            Mid(Satz, 24, 5) = Signaladresse.ToString("00000")
                            ' The mark digit is itself a position in the lantern string, and the
                            ' character found there is written as the parameter. Example: with
                            ' symbol 10 and digit "2" at character 6, the address is track number
                            ' + 2 and the parameter is the string's second character.
                            v = CByte(Mid(PlanEx_Main.GlAnl_Laterne(y, g), j, 1))
                            Mid(Satz, 40, 1) = Mid(PlanEx_Main.GlAnl_Laterne(y, g), v, 1)

                            SR.WriteLine(Satz)
                        End If
                    Next j

                End If
            Next g
        Next y

        Finally
            SR.Close()
        End Try

    End Sub
	
	
	''' <summary>
	''' Standard filters are expanded by P81. Otherwise each slot is copied trimmed with an "R" or
	''' "I" marker.
	''' </summary>
	Private Sub P93_FilterTabAufbereiten(ByVal DA As Byte, ByRef z As Short)
		
		Dim i As Byte
		
		If PlanEx_Main.DiPla_StandFilter(DA) Then
			P81_FilterAufbereiten(DA)
		Else
            ' z is reset and advanced only in this branch. P81 keeps its own index.
            z = 0
            For i = 0 To 150
                If RTrim(PlanEx_Main.DiPla_Filter(DA, i)) = "" Then
                    FilterTab(z) = "*END*"
                    Exit For
                End If
                PlanEx_Main.P94_BuchstabenKennungErmitteln(PlanEx_Main.DiPla_StartGleis(DA), cBuchst)
                If PlanEx_Main.DiPla_RoutenFilter(DA) Then
                    FilterTab(z) = cBuchst & "R" & "$" & Trim(PlanEx_Main.DiPla_Filter(DA, i))
                Else
                    FilterTab(z) = cBuchst & "I" & "$" & Trim(PlanEx_Main.DiPla_Filter(DA, i))
                End If
                P82_NaechsterFilterPlatz(z)
            Next i
        End If
	End Sub
End Class
