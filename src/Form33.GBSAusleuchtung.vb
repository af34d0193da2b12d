' Builds GBS contacts by filling the form-level Kon_ fields and calling P71_KontaktEinfuegen once
' per contact. P7088 and P7089 add contacts on an M-type address for the start, target and signal
' elements of one route entry, and P7088 asks P7090 for a lighting code. P7090 finds that code
' through WeichenTab and the GBSSym tables. P7092 walks the GBS_WeiStep list and then the StaZi
' list, adding function-1 contacts on track addresses. The state is shared: Symbol, Ausrichtung,
' SigLfdNr, GleisKap and the Kon_ fields. Each contact takes whatever those fields hold at the
' moment of the call, so the order of assignments matters.
Option Strict Off
Option Explicit On

Partial Public Class Form33
	Inherits System.Windows.Forms.Form
	
	' Kontaktdaten


	Private Sub P7088_GBSAusleuchten_Passiv(ByVal DA As Byte, ByVal z As Byte, ByVal w As Short, ByVal StartGleisSym As Byte, ByVal StartGleisAus As Byte, ByVal GBS_Symbol_Index As Short, ByVal WegW As Char, ByVal WegEingang As Char, ByVal KOGleisNr As Short)
		' Adds up to two contacts on KOGleisNr, both aimed at the start track's GBS element. The
		' symbol test reads the form-level Symbol set by the caller, not StartGleisSym.
		Dim LeuchtKz As Char
		Dim Schalt, GBSBild As String
		Dim dp, GBS_Ziel_StaZi As Byte
		Dim i As Short
		' ----------------------------------------------------------------------------------------------------------------------
		' GBS: Ausleuchten des Start- und Zielgleises sowie des Signals nur dann, wenn ein Weichengleis im Weg liegt
		' ----------------------------------------------------------------------------------------------------------------------
		Schalt = "      "
		GBSBild = "   "
		
		dp = PlanEx_Main.DiPla_StartGleis(DA)
		GBS_Ziel_StaZi = PlanEx_Main.DiPla_ZielGleise(DA, z)
		
		' Example: with Symbol 13 a contact with the fixed code 3 is added here; with Symbol 5
		' nothing is added and LeuchtKz stays unset until P7090 runs.
		If Symbol = 0 Or Symbol = 1 Or Symbol = 2 Or Symbol = 12 Or Symbol = 13 Or Symbol = 14 Then ' -- Start-Endgleis mit Signal
			LeuchtKz = "3"
			SigLfdNr = PlanEx_Main.GBS_SigNr(GBS_Symbol_Index)

			' Every Kon_ field is assigned before the call, so this contact does not depend on
			' values left by earlier contacts.
			Kon_ZielTyp = "M"
			Kon_Typ = "B"
			Kon_ZielNr = SigLfdNr
			Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(dp))
			Kon_KontaktAdresseTyp = "M"
			Kon_KontaktAdresse = KOGleisNr
			Kon_AdrInGleis = 1
			Kon_Richtung = 0
			Kon_Funktion = LeuchtKz
			Kon_Umkehr = False
			Kon_Verzoegerung = 0
			Kon_AnfangOderEnde = "A"
			Kon_Filter = ""
			Kon_Route = ""
			Kon_BedSchaltNr = 0
			Kon_BedValue = 0
			Call P71_KontaktEinfuegen()
		End If
		
		' Schalt and GBSBild are passed by value, so they are still blank for every call here;
		' only LeuchtKz comes back. If P7090 finds no row or image code, LeuchtKz keeps the value
		' it had before the call.
		If PlanEx_Main.DiPla_Weg_V(DA, z, w) = "A" Or PlanEx_Main.DiPla_Weg_V(DA, z, w) = "V" Or PlanEx_Main.DiPla_Weg_V(DA, z, w) = "P" Then
			' GBS - Leuchtkz. bestimmen
			Call P7090_GBS_LeuchtKzErmitteln(PlanEx_Main.DiPla_Weg_R(DA, z, w), PlanEx_Main.DiPla_Weg_W(DA, z, w), Schalt, WegEingang, GBSBild, "R", LeuchtKz)
			
			SigLfdNr = PlanEx_Main.GBS_SigNr(GBS_Symbol_Index)
			
			Kon_ZielTyp = "M"
			Kon_Typ = "B"
			Kon_ZielNr = SigLfdNr
			Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(dp))
			Kon_KontaktAdresseTyp = "M"
			Kon_KontaktAdresse = KOGleisNr
			Kon_AdrInGleis = 1
			Kon_Richtung = 0
			Kon_Funktion = LeuchtKz
			Kon_Umkehr = False
			Kon_Verzoegerung = 0
			Kon_AnfangOderEnde = "A"
			Kon_Filter = ""
			Kon_Route = ""
			Kon_BedSchaltNr = 0
			Kon_BedValue = 0
			Call P71_KontaktEinfuegen()
		End If
	End Sub
	
	''' <summary>
	''' Adds up to three contacts on KOGleisNr. A code-3 contact goes to the start track and another
	''' to the target track, each only when that track's GBS track number is nonzero. A code-2
	''' contact for the start signal follows under the start track's condition. dp and
	''' GBS_Ziel_StaZi index the StaZi arrays.
	''' </summary>
	Private Sub P7089_GBSAusleuchten_StartZiel(ByVal DA As Byte, ByVal z As Byte, ByVal KOGleisNr As Short)
		Dim LeuchtKz As Char
		Dim Schalt, GBSBild As String
		Dim dp, GBS_Ziel_StaZi As Byte
		Dim i As Short
		' ----------------------------------------------------------------------------------------------------------------------
		' GBS
		' Der Zug startet oder endet im Gleisbild => Ausleuchten des Start- und Zielgleises
		' ----------------------------------------------------------------------------------------------------------------------
		Schalt = "      "
		GBSBild = "   "
		
		dp = PlanEx_Main.DiPla_StartGleis(DA)
		GBS_Ziel_StaZi = PlanEx_Main.DiPla_ZielGleise(DA, z)
		
		If PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(dp)) <> 0 Then
			LeuchtKz = "3"
			SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(PlanEx_Main.StaZi_Gleis_X(dp), PlanEx_Main.StaZi_Gleis_Y(dp)))
			
			Kon_ZielTyp = "M"
			Kon_Typ = "B"
			Kon_ZielNr = SigLfdNr
			Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(dp))
			Kon_KontaktAdresseTyp = "M"
			Kon_KontaktAdresse = KOGleisNr
			Kon_AdrInGleis = 1
			Kon_Richtung = 0
			Kon_Funktion = LeuchtKz
			Kon_Umkehr = False
			Kon_Verzoegerung = 0
			Kon_AnfangOderEnde = "A"
			Kon_Filter = ""
			Kon_Route = ""
			Kon_BedSchaltNr = 0
			Kon_BedValue = 0
			Call P71_KontaktEinfuegen()
		End If
		
		If PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Ziel(GBS_Ziel_StaZi)) <> 0 Then 
			LeuchtKz = "3"
			SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(PlanEx_Main.StaZi_Gleis_X(GBS_Ziel_StaZi), PlanEx_Main.StaZi_Gleis_Y(GBS_Ziel_StaZi)))
			 
			Kon_ZielTyp = "M"
			Kon_Typ = "B"
			Kon_ZielNr = SigLfdNr
			Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Ziel(GBS_Ziel_StaZi))
			Kon_KontaktAdresseTyp = "M"
			Kon_KontaktAdresse = KOGleisNr
			Kon_AdrInGleis = 1
			Kon_Richtung = 0
			Kon_Funktion = LeuchtKz
			Kon_Umkehr = False
			Kon_Verzoegerung = 0
			Kon_AnfangOderEnde = "A"
			Kon_Filter = ""
			Kon_Route = ""
			Kon_BedSchaltNr = 0
			Kon_BedValue = 0
			Call P71_KontaktEinfuegen()
		End If
		
		If PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(dp)) <> 0 Then
			' Unlike the first contact, the signal number comes from StaZi_GBS_Signal of the start
			' entry, and the function is fixed at 2.
			SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_Signal(dp))

			Kon_ZielTyp = "M"
			Kon_Typ = "B"
			Kon_ZielNr = SigLfdNr
			Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(dp))
			Kon_KontaktAdresseTyp = "M"
			Kon_KontaktAdresse = KOGleisNr
			Kon_AdrInGleis = 1
			Kon_Richtung = 0
			Kon_Funktion = "2"
			Kon_Umkehr = False
			Kon_Verzoegerung = 0
			Kon_AnfangOderEnde = "A"
			Kon_Filter = ""
			Kon_Route = ""
			Kon_BedSchaltNr = 0
			Kon_BedValue = 0
			Call P71_KontaktEinfuegen()
		End If
	End Sub
	
	''' <summary>
	''' Builds a six-character key from the two-digit Symbol, Ausrichtung, R, WegEingang and W, and
	''' matches it against the first six characters of the WeichenTab rows. The first hit supplies a
	''' three-character image code from columns 42 to 44. That code picks one of ten GBSSym tables
	''' indexed by Symbol and Ausrichtung: the G set for Farbe G, the R set otherwise. Example:
	''' Symbol 5 with Ausrichtung 2 gives a key starting 052.
	''' </summary>
	Private Sub P7090_GBS_LeuchtKzErmitteln(ByVal R As Char, ByVal W As Char, ByVal Schalt As String, ByVal WegEingang As Char, ByVal GBSBild As String, ByVal Farbe As Char, ByRef LeuchtKz As Char)
		Dim i As Short
		' ----------------------------------------------------------------------------------------------------------------------
		' GBS - Leuchtkennzeichen für das Bildsymbol ermitteln
		' ----------------------------------------------------------------------------------------------------------------------
		Mid(Schalt, 1, 2) = Symbol.ToString("00")
		' Mid overwrites characters in place, so Schalt must already be six characters long; the
		' callers pass six spaces.
		Mid(Schalt, 3, 1) = Ausrichtung
		Mid(Schalt, 4, 1) = R
		Mid(Schalt, 5, 1) = WegEingang
		Mid(Schalt, 6, 1) = W
		
		' Suchen, ob eine gültige Schaltung für dieses Bildsymbol gefunden wird.
		For i = 0 To WeichenTab_Ind - 1
			' Rows are searched in order and the first match wins. Without a match GBSBild stays
			' blank, no Case below applies and LeuchtKz is left unchanged.
			If Schalt = Mid(WeichenTab(i), 1, 6) Then GBSBild = Mid(WeichenTab(i), 42, 3) : Exit For
		Next 
		
		' Leuchtkennzeichen bestimmen
		If Farbe = "G" Then 
			Select Case GBSBild
				Case "GA "
					' ToString("0") turns the table value into its digit text, which is then
					' stored in the Char LeuchtKz.
					LeuchtKz = PlanEx_Main.GBSSym_GGA(Symbol, Ausrichtung).ToString("0")
				Case "WF "
					LeuchtKz = PlanEx_Main.GBSSym_GWF(Symbol, Ausrichtung).ToString("0")
				Case "WA "
					LeuchtKz = PlanEx_Main.GBSSym_GWA(Symbol, Ausrichtung).ToString("0")
				Case "WX "
					LeuchtKz = PlanEx_Main.GBSSym_GWX(Symbol, Ausrichtung).ToString("0")
				Case "KG "
					LeuchtKz = PlanEx_Main.GBSSym_GKG(Symbol, Ausrichtung).ToString("0")
				Case "KD "
					LeuchtKz = PlanEx_Main.GBSSym_GKD(Symbol, Ausrichtung).ToString("0")
				Case "KAG"
					LeuchtKz = PlanEx_Main.GBSSym_GKAG(Symbol, Ausrichtung).ToString("0")
				Case "KGA"
					LeuchtKz = PlanEx_Main.GBSSym_GKGA(Symbol, Ausrichtung).ToString("0")
				Case "DO "
					LeuchtKz = PlanEx_Main.GBSSym_GDO(Symbol, Ausrichtung).ToString("0")
				Case "DU "
					LeuchtKz = PlanEx_Main.GBSSym_GDU(Symbol, Ausrichtung).ToString("0")
			End Select
		Else
			Select Case GBSBild
				Case "GA "
					LeuchtKz = PlanEx_Main.GBSSym_RGA(Symbol, Ausrichtung).ToString("0")
				Case "WF "
					LeuchtKz = PlanEx_Main.GBSSym_RWF(Symbol, Ausrichtung).ToString("0")
				Case "WA "
					LeuchtKz = PlanEx_Main.GBSSym_RWA(Symbol, Ausrichtung).ToString("0")
				Case "WX "
					LeuchtKz = PlanEx_Main.GBSSym_RWX(Symbol, Ausrichtung).ToString("0")
				Case "KG "
					LeuchtKz = PlanEx_Main.GBSSym_RKG(Symbol, Ausrichtung).ToString("0")
				Case "KD "
					LeuchtKz = PlanEx_Main.GBSSym_RKD(Symbol, Ausrichtung).ToString("0")
				Case "KAG"
					LeuchtKz = PlanEx_Main.GBSSym_RKAG(Symbol, Ausrichtung).ToString("0")
				Case "KGA"
					LeuchtKz = PlanEx_Main.GBSSym_RKGA(Symbol, Ausrichtung).ToString("0")
				Case "DO "
					LeuchtKz = PlanEx_Main.GBSSym_RDO(Symbol, Ausrichtung).ToString("0")
				Case "DU "
					LeuchtKz = PlanEx_Main.GBSSym_RDU(Symbol, Ausrichtung).ToString("0")
			End Select
		End If
	End Sub
	
	''' <summary>
	''' Adds function-1 contacts on G-type track addresses in two passes: first over GBS_WeiStep,
	''' then over up to 52 StaZi entries. Each pass sets Symbol and Ausrichtung per grid cell before
	''' P85_GleisendenFestlegen and P71_KontaktEinfuegen use them.
	''' </summary>
	Private Sub P7092_GBS_ResourcenFreigeben()
		Dim AnzGleise, OderNeben As Byte
		Dim x, y, W As Byte
		Dim GleisNr, k As Short
		Dim Wid As Byte
		Dim GBSRicht As Char
		Dim GBSSym As Byte
		Dim GBSAus As String
		Dim HAS, Ri As Char
		' ----------------------------------------------------------------------------------------------------------------------
		' GBS - Iniz. der Kontakte - MA und Ri
		' ----------------------------------------------------------------------------------------------------------------------
		GBSAus = "1X0X 2C0X 1X0X 1X0X 1A0X 1A0X 1A0X 1A0X 1X2X 1A4X 1A4X 1X2X 3S0X 1X0X 1X0X "
		
		' GBSAus holds one five-character entry for each symbol 0 to 14: a track count, an end
		' code for P85, the offset for a second contact, and that contact's end code. Example:
		' Symbol 1 reads 2C0X, giving AnzGleise 2, HAS C and OderNeben 0, so no second contact is
		' added.
		For k = 0 To PlanEx_Main.GBS_WeiStep_Ind - 1 ' letzter Belegungsindex im Aufbaufeld
			' The 255 marker leaves the whole Sub. The reset block and the second pass therefore
			' run only if no marker appears before GBS_WeiStep_Ind.
			If PlanEx_Main.GBS_WeiStep_X(k) = 255 Then Exit Sub ' zeigt das Ende der Belegungen an
			
			' An X value of 128 marks a step entry that is skipped.
			If PlanEx_Main.GBS_WeiStep_X(k) <> 128 Then ' Eintrag nicht löschen
				x = PlanEx_Main.GBS_WeiStep_X(k)
				y = PlanEx_Main.GBS_WeiStep_Y(k)
				
				If PlanEx_Main.GlAnl_GBS_FreiKo(x, y) = 0 Then ' Gleis noch nicht verarbeitet
					Symbol = PlanEx_Main.GlAnl_GleisSymbol(x, y)
					
					If Symbol = 255 Then ' leers Symbol unzulässig
					Else
						Ausrichtung = PlanEx_Main.GlAnl_Ausrichtung(x, y)
						' The flag is set before the contacts are built, so a cell listed several
						' times gets its contacts only once.
						PlanEx_Main.GlAnl_GBS_FreiKo(x, y) = 1
						' ---- Aufbauen der Kontakte - Bereich MA
						' Bestimmen des im Symbol belegten Anfangs- und Endgleis-Bereiches
						AnzGleise = CByte(Mid(GBSAus, 1 + (Symbol * 5), 1))
						HAS = Mid(GBSAus, 2 + (Symbol * 5), 1)
						OderNeben = CByte(Mid(GBSAus, 3 + (Symbol * 5), 1))
						Ri = Mid(GBSAus, 4 + (Symbol * 5), 1)
						
						Wid = 2 ' alle Symbole sind links=>rechts aufgebaut - Code 2=>0
						' Symbol 12 overrides its table entry with one track and direction 1. Its
						' end code is N for Ausrichtung 1 or 3 and A otherwise.
						If Symbol = 12 Then 'Kodierung dreht sich im Kreuz
							AnzGleise = 1
							Wid = 1
							Select Case Ausrichtung
								Case 3, 1
									HAS = "N"
								Case Else
									HAS = "A"
							End Select
						End If
						
						Call P85_GleisendenFestlegen(Symbol, HAS)
						' The position is half of GleisKap as it stands after
						' P85_GleisendenFestlegen; for example, GleisKap 8 gives position 4.
						Kon_AdrInGleis = GleisKap / 2
						
						' Example: Symbol 1 on track 40 puts the contact on track 41. Symbol 12
						' stays on 40 because AnzGleise was forced to 1.
						GleisNr = PlanEx_Main.GlAnl_GleisNummer(x, y) + (AnzGleise - 1)
						SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(x, y))
						Kon_ZielTyp = "M"
						Kon_Typ = "B"
						Kon_ZielNr = SigLfdNr
						Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.GlAnl_GBS_Symbol(x, y)) ' dem aktuellen GBS-Symbol zugehörige Kontakt-Adr einsetzen
						Kon_Richtung = Wid
						Kon_KontaktAdresseTyp = "G" 
						Kon_KontaktAdresse = GleisNr
						Kon_Funktion = "1"
						Kon_Umkehr = False
						Kon_Verzoegerung = 0
						Kon_AnfangOderEnde = "E"
						Kon_Filter = ""
						Kon_Route = ""
						Kon_BedSchaltNr = 0
						Kon_BedValue = 0
						Call P71_KontaktEinfuegen()
						
						' --- Test, ob Kontakt-Adresse bei 2 oder 3 Gleisen
						If OderNeben > 0 Then
							' Gleisadresse hochzählen und neue Gleis-Kontaktadresse bestimmen
							GleisNr = PlanEx_Main.GlAnl_GleisNummer(x, y) + (OderNeben - 1)
							' The second contact keeps every other Kon_ field of the first and
							' changes only the address and the position. Example: Symbol 9 has
							' OderNeben 4, so from base track 40 it lands on track 43.
							Kon_KontaktAdresse = GleisNr
							' Endgleisbereich festlegen!
							Call P85_GleisendenFestlegen(Symbol, Ri)
							Kon_AdrInGleis = GleisKap / 2
							Call P71_KontaktEinfuegen()
						End If
					End If
				End If
			End If
		Next 
		
		' --  Zurücksetzen der Variablen
		Kon_ZielTyp = "M"
		' The second pass sets only target, direction, address and position per contact, so the
		' fixed fields are restored here; Kon_Funktion therefore stays 1 for all its contacts.
		Kon_Typ = "B"
		Kon_KontaktAdresseTyp = "G" 
		Kon_Funktion = "1"
		Kon_Umkehr = False
		Kon_Verzoegerung = 0 
		Kon_AnfangOderEnde = "E"
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = 0
		Kon_BedValue = 0
		
		
		' Kontaktadresse Weichenbereich (Mitte der Weiche)
		For k = 0 To 51
			' The 255 marker ends this pass early; otherwise all 52 entries are read.
			If PlanEx_Main.StaZi_Gleis_X(k) = 255 Then Exit For ' zeigt das Ende der Belegungen an
			x = PlanEx_Main.StaZi_Gleis_X(k)
			y = PlanEx_Main.StaZi_Gleis_Y(k)
			Symbol = PlanEx_Main.GlAnl_GleisSymbol(x, y)
			Ausrichtung = PlanEx_Main.GlAnl_Ausrichtung(x, y)
			
			' ---- Aufbauen der Kontakte - Bereich Mitte des Kreuzes
			SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(x, y))
			Kon_ZielNr = SigLfdNr
			' A nonzero GBS track number on the StaZi start entry takes precedence over the
			' element at the cell as the target address.
			If PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(k)) = 0 Then
				Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.GlAnl_GBS_Symbol(x, y)) ' dem aktuellen GBS-Symbol zugehörige Kontakt-Adr einsetzen
			Else
				Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(k)) ' für englisches Kreuz
			End If
			' Direction 2 holds for the Case Else branch; symbols 3 and 12 overwrite it.
			Kon_Richtung = 2
			Select Case Symbol
				Case 3 'Kreuzung 
					Kon_Richtung = 1
					Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y)
					Kon_AdrInGleis = 1
					Call P71_KontaktEinfuegen()
				Case 12 ' English. Wechsel
					' Symbol 12 gets two contacts: direction 0 at position GleisKap - 1 and
					' direction 1 at position 1. For Ausrichtung 1 or 3 both sit on the base
					' track; otherwise the direction-0 contact moves to base track plus 2.
					Select Case Ausrichtung
						Case 1, 3
							Kon_Richtung = 0
							Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y)
							Call P85_GleisendenFestlegen(Symbol, "N")
							Kon_AdrInGleis = GleisKap - 1
							Call P71_KontaktEinfuegen()
							Kon_Richtung = 1
							Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y)
							Kon_AdrInGleis = 1
							Call P71_KontaktEinfuegen()
						Case Else
							Kon_Richtung = 0
							Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y) + 2
							Call P85_GleisendenFestlegen(Symbol, "S")
							Kon_AdrInGleis = GleisKap - 1
							Call P71_KontaktEinfuegen()
							Kon_Richtung = 1
							Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y)
							Kon_AdrInGleis = 1
							Call P71_KontaktEinfuegen()
					End Select
				Case Else
					Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y)
					Call P85_GleisendenFestlegen(Symbol, "")
					GBSRicht = PlanEx_Main.StaZi_GleisRicht(k)
					' W with Ausrichtung 0 or 1 gives position 1, and so does any other
					' StaZi_GleisRicht with Ausrichtung 2 or 3; the other two combinations give
					' GleisKap - 1. Example: GleisKap 8, W and Ausrichtung 2 give 7.
					If GBSRicht = "W" Then
						If Ausrichtung = 0 Or Ausrichtung = 1 Then
							Kon_AdrInGleis = 1
						Else
							Kon_AdrInGleis = GleisKap - 1
						End If
					Else
						If Ausrichtung = 0 Or Ausrichtung = 1 Then
							Kon_AdrInGleis = GleisKap - 1
						Else
							Kon_AdrInGleis = 1
						End If
					End If
					Call P71_KontaktEinfuegen()
			End Select
			
			' Signal contacts are added for start codes 1 or 3, and for symbols 3 and 12 when GBS
			' is wanted without DiPla analogy.
			If PlanEx_Main.GlAnl_Start(x, y) = 1 Or PlanEx_Main.GlAnl_Start(x, y) = 3 Or (Not PlanEx_Main.GlAnl_GBS_DiPlaAnalogie And PlanEx_Main.GBS_Gewuenscht And (Symbol = 3 Or Symbol = 12)) Then 
				' Start/Ziel Kontakte am Signal
				Kon_KontaktAdresse = PlanEx_Main.GlAnl_GleisNummer(x, y)
				SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_Signal(k))
				Kon_ZielNr = SigLfdNr
				If PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(k)) = 0 Then
					Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.GlAnl_GBS_Symbol(x, y)) ' dem aktuellen GBS-Symbol zugehörige Kontakt-Adr einsetzen
				Else
					Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(k)) ' für englisches Kreuz
				End If
				Select Case Symbol
					Case 12
						Call P85_GleisendenFestlegen(Symbol, "S")
						If Ausrichtung = 0 Or Ausrichtung = 2 Then
							Kon_AdrInGleis = 1
							Kon_Richtung = 1
							Call P71_KontaktEinfuegen()
							' The second contact goes on base track plus 2 at GleisKap - 1,
							' matching the direction-0 contact the first Select placed for this
							' orientation.
							Kon_KontaktAdresse = Kon_KontaktAdresse + 2
							Kon_AdrInGleis = GleisKap - 1
							Kon_Richtung = 0
							Call P71_KontaktEinfuegen()
						Else
							Kon_Richtung = 0
							Kon_AdrInGleis = GleisKap - 1
							Call P71_KontaktEinfuegen()
						End If
					Case Else
						' No position or direction is set here, so this contact inherits
						' Kon_Richtung and Kon_AdrInGleis from the first Select; for Symbol 3 that
						' means direction 1 at position 1.
						Call P71_KontaktEinfuegen()
				End Select
			End If

		Next 
	End Sub
End Class
