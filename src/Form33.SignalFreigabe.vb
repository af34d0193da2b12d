Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class Form33
	Inherits System.Windows.Forms.Form
	
	
	Private Sub P7085S_SignalFreigabe(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
		'Alle Gleisabschnitte zwischen Start- und Zielsignal werden im StrRangier-Baustein EIN_GBS_WS_Akt. Hier wird die Standbedingungsmatrix
		'aufgebaut. D.h. die Bedingungsmatrix wird aufgebaut, die die Auswertung der freizugebenden Modellglt. im Standstreckenbetrieb regelt
		'  Sub P7085S_SignalFreigabe(x, Y, xw)
		Dim GBS_Weg As Char
		Dim GBS_Eing As Char
		Dim GelbAusleuchten As String
		Dim x1 As Byte
		Dim y1 As Byte
		Dim x2 As Byte
		Dim y2 As Byte
		Dim Schalt As String
		Dim Ind1 As Byte
		Dim ind As Short
		Dim GleisAufSta As Byte
		Dim GleisSym As Byte
		Dim GleisAus As Byte
		Dim GleisSym1 As Byte
		Dim GleisAus1 As Byte
		
		GelbAusleuchten = "      " 'GelbLuecke
		Schalt = "   "
		GleisAufSta = PlanEx_Main.GBS_WeiStra_Start(xw)
		ZielGleis = PlanEx_Main.GBS_WeiStra_Ziel(xw)
		KOGleisNr = SteuStreck_WSGleisNr(x, y) 'Kontaktgleisnummer ist immer das Weichen-Gleis vor dem ausgefahrenen Start-Chip
		' This routine reads the turnout row above the contact (y - 1), while the other P7085
		' routines read the row below (y + 1). y must therefore be at least 1.
		WSGleisNr = SteuStreck_WSGleisNr(x, y - 1)
		WSWeicheNr = SteuStreck_WSWeicheNr(x, y - 1)
		WSBedGrust = SteuStreck_BedGrust(x, y - 1)
		'  Anzahl der auszuleuchtenden Gleise
		If WSGleisNr = 3534 Then Ind1 = 1
		' Den letzten Step löschen
		'IN 291 = Ende Freigabe Signal
		Kon_ZielTyp = "M"
		Kon_Typ = "W"
		Kon_ZielNr = WSWeicheNr
		Kon_ZielAdresse = WSGleisNr
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "A"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = 0
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
		' Jetzt Bedingungen für gelb / weiß setzgen:
		Kon_ZielTyp = "G"
		Kon_Typ = "S"
		' Der erste Input ist als N-Signal zu definieren.
		' Es wird immer ein Startsignal ausgewertet. Also immer als letzten Eintrag die Variable HaltFahrt(SigLfdNr) ausgeben
		' x1 bzw Y1 ist die Koordinate des Start-Gleis
		x1 = PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(xw))
		y1 = PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(xw))
		GleisSym = PlanEx_Main.GlAnl_GleisSymbol(x1, y1)
		GleisAus = PlanEx_Main.GlAnl_Ausrichtung(x1, y1)
		x2 = PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Ziel(xw))
		y2 = PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Ziel(xw))
		GleisSym1 = PlanEx_Main.GlAnl_GleisSymbol(x2, y2)
		GleisAus1 = PlanEx_Main.GlAnl_Ausrichtung(x2, y2)
		Select Case GleisSym
			Case 3 'Bahnhofsgleis
				Kon_ZielNr = PlanEx_Main.GBS_WeiStra_Start(xw) + 1
				Kon_ZielAdresse = PlanEx_Main.GlAnl_GleisNummer(x1, y1)
				' A station track's address is taken from its neighbour: orientation 0 or 1 uses
				' the cell to the left, any other orientation uses the cell to the right. A
				' neighbour with symbol 14 shifts the address by GlSym_AnzGlTyp(14, 0) instead of
				' 1. Example: track number 40, orientation 1, plain left neighbour gives 39. With
				' orientation 0 or 1, x1 must be at least 1.
				If GleisAus = 0 Or GleisAus = 1 Then
					If PlanEx_Main.GlAnl_GleisSymbol(x1 - 1, y1) = 14 Then
						Kon_ZielAdresse = Kon_ZielAdresse - PlanEx_Main.GlSym_AnzGlTyp(14, 0)
					Else
						Kon_ZielAdresse = Kon_ZielAdresse - 1
					End If
					' From here on GleisAus holds the neighbour's orientation, not the start
					' track's.
					GleisAus = PlanEx_Main.GlAnl_Ausrichtung(x1 - 1, y1)
				Else
					If PlanEx_Main.GlAnl_GleisSymbol(x1 + 1, y1) = 14 Then
						Kon_ZielAdresse = Kon_ZielAdresse + PlanEx_Main.GlSym_AnzGlTyp(14, 0)
					Else
						Kon_ZielAdresse = Kon_ZielAdresse + 1
					End If
					GleisAus = PlanEx_Main.GlAnl_Ausrichtung(x1 + 1, y1)
				End If
			Case 12 'Kehrgleis
				' For a reversing track with orientation 0 or 2 the address is two past its track
				' number. Otherwise it is the track number itself.
				If GleisAus = 0 Or GleisAus = 2 Then
					Kon_ZielAdresse = PlanEx_Main.GlAnl_GleisNummer(x1, y1) + 2
				Else
					Kon_ZielAdresse = PlanEx_Main.GlAnl_GleisNummer(x1, y1)
				End If
				Kon_ZielNr = PlanEx_Main.GBS_WeiStra_Start(xw) + 1
			Case Else
				Kon_ZielNr = PlanEx_Main.GBS_WeiStra_Start(xw) + 1
				Kon_ZielAdresse = PlanEx_Main.GlAnl_GleisNummer(x1, y1)
		End Select
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		'   =1    Freimeldekontakt im Anfangs-,
		'         Endstück oder '
		'         Fahrzeuglänge von b0 b4-2 oder b4-1 von dieser Adresse aus
		' 2 realisiert Mantelstück
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "F"
		' Es sind keine spez. Funktionen wie Fahren im GBS-Strecken-Betrieb bei der Kontakt-Bed. zu berücksichtigen
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_Signal = ""
		' StaZi_SigKzFunc of the start track decides which of the values 1 and 2 means halt.
		If PlanEx_Main.StaZi_SigKzFunc(PlanEx_Main.GBS_WeiStra_Start(xw)) Then
			Kon_SigHalt = 1
			Kon_SigFahrt = 2
		Else
			Kon_SigHalt = 2
			Kon_SigFahrt = 1
		End If
		P71_KontaktEinfuegen()
		' Nur hier und bei Spuren untersuchen, ob es sich  um ein Kurzes Anfangs/ Endstück oder auch nur ein Mantelstück handelt, mit der Folge, das von der Gleis-Nr abgesehen wird.
		If GleisSym1 = 12 Then
			If GleisAus1 = 0 Or GleisAus1 = 2 Then GoTo 10
			GoTo 20
		Else
			GoTo 20
		End If
10: 
		WeicheNr = PlanEx_Main.GlAnl_LfdWeicheId(x2, y2)
		GleisNr = PlanEx_Main.GlAnl_GleisNummer(x2, y2)
		Kon_ZielTyp = "G"
		Kon_Typ = "W"
		Kon_ZielNr = WeicheNr
		Kon_ZielAdresse = GleisNr
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "F"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		' With the occupancy system active and the target having a P track, two entries are
		' written: "F" with condition value 1 and "A" with value 2. Otherwise a single "F" entry
		' is written with no condition number.
		If Not PlanEx_Main.GlAnl_GBS_DiPlaAnalogie And PlanEx_Main.GBS_Gewuenscht And PlanEx_Main.StaZi_Gleis_P(PlanEx_Main.GBS_WeiStra_Ziel(xw)) <> 255 Then
			Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_RiUm(ZielGleis))
			Kon_BedValue = 1
			P71_KontaktEinfuegen()
			Kon_Funktion = "A"
			Kon_BedValue = 2
			P71_KontaktEinfuegen()
		Else
			Kon_BedSchaltNr = 0
			Kon_BedValue = 1
			P71_KontaktEinfuegen()
		End If
20: 
		'  Gibt es ein Kopfgleis muss die Freigabe des Signales an diesem Gleis vorgenommen werden und das Aktuelle Signal der A-Seite hat zu sein
		If GleisSym = 3 Then
			Kon_ZielTyp = "G"
			Kon_Typ = "S"
			' Stop-signal numbers are handed out in order from KopfgleisZielNr. A start track that
			' already holds a nonzero number reuses it, so repeated routes from the same head
			' track share one signal.
			If PlanEx_Main.StaZi_StopSignalNr(PlanEx_Main.GBS_WeiStra_Start(xw)) = 0 Then
				Kon_ZielNr = KopfgleisZielNr
				PlanEx_Main.StaZi_StopSignalNr(PlanEx_Main.GBS_WeiStra_Start(xw)) = KopfgleisZielNr
				KopfgleisZielNr = KopfgleisZielNr + 1
			Else
				Kon_ZielNr = PlanEx_Main.StaZi_StopSignalNr(PlanEx_Main.GBS_WeiStra_Start(xw))
			End If
			Kon_ZielAdresse = PlanEx_Main.GlAnl_GleisNummer(x1, y1)
			' Sonst würde das Sigal nicht auf Halt gestellt, wenn zwei Züge unmittelbar hintereinander kommen.
			Kon_KontaktAdresseTyp = "M"
			Kon_KontaktAdresse = KOGleisNr
			Kon_AdrInGleis = 1
			Kon_Richtung = 0
			Kon_Funktion = "F"
			Kon_AnfangOderEnde = "A"
			Kon_Verzoegerung = PlanEx_Main.WendeVerzAuswahl
			Kon_Umkehr = False
			Kon_Filter = ""
			Kon_Route = ""
			Kon_Signal = ""
			Kon_BedSchaltNr = 0
			Kon_BedValue = 0
			' SigFuncBock decides which of 1 and 2 means halt for this entry.
			If PlanEx_Main.SigFuncBock = True Then
				Kon_SigHalt = 1
				Kon_SigFahrt = 2
			Else
				Kon_SigHalt = 2
				Kon_SigFahrt = 1
			End If
			P71_KontaktEinfuegen()
		End If
		
		'  Auslesen der Informationen, die für die Gewünschten Wendeschleife bzw. Prellbock vorlieden
		Dim StaZiP As Byte
		Dim Pla_GleisSym As Byte
		Dim Pla_GleisAus As Byte
		Dim PreBo As Byte
		Dim PreBoZiel As Byte
		' 255 means the start track has no buffer-stop track, and every P block below is skipped.
		StaZiP = PlanEx_Main.StaZi_Gleis_P(GleisAufSta) 'Nun wird abgefragt, ob ein Prellbock existiert. Wenn ja, wird dieses Gleis ausgelesen.
		
		If StaZiP <> 255 Then 'Enthält der Bahnhofsvektor kein Prellbockgleis, kann der der Block zur Ausleuchtung von P übersprungen werden
			x1 = PlanEx_Main.StaZi_Gleis_X(StaZiP)
			y1 = PlanEx_Main.StaZi_Gleis_Y(StaZiP)
			
			If Not PlanEx_Main.GlAnl_GBS_DiPlaAnalogie And PlanEx_Main.GBS_Gewuenscht Then 'Nur wenn Gleisbelegtsystem gewünscht wird, werden die Kontakte definiert, welche den WeicheNr Anderer Weichen freigeben
				Pla_GleisSym = PlanEx_Main.GlAnl_GleisSymbol(x1, y1)
				Pla_GleisAus = PlanEx_Main.GlAnl_Ausrichtung(x1, y1)
				'Der erste Input ist als N-Signal zu definieren.
				' Es wird immer ein Anfangssignal ausgewertet. Also immer als letzten Eintrag die Variable EreignisSignal(SigLfdNr) ausgeben
				'Kontakt für Prellböcke über alle Stufen
				'Die Kontaktkofigurationen gelten für alle Kopfgleise/ Wendeschleifen, die von einem P-Gleis direkt schalten.
				If Pla_GleisSym = 12 And (Pla_GleisAus = 0 Or Pla_GleisAus = 2) Then
					Kon_ZielTyp = "G"
					Kon_Typ = "S"
					PreBo = PlanEx_Main.StaZi_Gleis_X(StaZiP)
					PreBoZiel = PlanEx_Main.StaZi_Gleis_Y(StaZiP)
					Kon_ZielNr = StaZiP
					' PreBo and PreBoZiel are the P track's X and Y. The address is one past that
					' track's number.
					Kon_ZielAdresse = PlanEx_Main.GlAnl_GleisNummer(PreBo, PreBoZiel) + 1
					Kon_KontaktAdresseTyp = "M"
					Kon_KontaktAdresse = KOGleisNr
					Kon_AdrInGleis = 1
					Kon_Richtung = 0
					Kon_Funktion = "F"
					Kon_AnfangOderEnde = "A"
					Kon_Verzoegerung = PlanEx_Main.WendeVerzAuswahl
					Kon_Umkehr = False
					Kon_Filter = ""
					Kon_Route = ""
					Kon_Signal = ""
					Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_RiUm(StaZiP))
					Kon_BedValue = 2
					Kon_SigHalt = 2
					Kon_SigFahrt = 1
					P71_KontaktEinfuegen()
				End If
			End If
		End If
		' Vom P-Gleis aus die Kontakte für die Prellbockbelegung bei den Gleisen schaffen, die vom P-Gleis aus erreichbar sind
		'Die Stufen vergleichen, ob diese von Gleisen im P-Bereich aufgerufen werden.
		If StaZiP <> 255 Then
			x1 = PlanEx_Main.StaZi_Gleis_X(StaZiP)
			y1 = PlanEx_Main.StaZi_Gleis_Y(StaZiP)
			'Unterscheidung abfragen: Wenn Diamond-Plan--- dann nur bei den Gleisen ausleuchten, die a) nicht die Ausfahrgleise sind, b) keine Prellbockgleise sind und c) nicht mehr in dieser Phase sind
			'Wenn Gleisbelegungsystem, dann alle Gleise, die mit einem P-Gleis verbunden sind, ausleuchten. Es reichen hier nur die Starts, nicht für alle Stufen wiederholen.
			If Not PlanEx_Main.GlAnl_GBS_DiPlaAnalogie And PlanEx_Main.GBS_Gewuenscht Then 'Nur wenn Gleisbelegtsystem gewünscht wird, werden die Kontakte definiert, welche den WeicheNr Anderer Weichen freigeben
				SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_RiUm(StaZiP))
				Kon_ZielTyp = "M"
				Kon_Typ = "B"
				Kon_ZielNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_RiUm(StaZiP))
				Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_RiUm(StaZiP))
				Kon_KontaktAdresseTyp = "M"
				Kon_KontaktAdresse = KOGleisNr
				Kon_AdrInGleis = 1
				Kon_Richtung = 0
				Kon_Funktion = "1"
				Kon_Umkehr = False
				' The delay is one unit longer than the P-track signal entry above, so this block
				' entry is delayed beyond it.
				Kon_Verzoegerung = PlanEx_Main.WendeVerzAuswahl + 1
				Kon_AnfangOderEnde = "A"
				Kon_Filter = ""
				Kon_Route = ""
				Kon_BedSchaltNr = 0
				Kon_BedValue = 0
				P71_KontaktEinfuegen()
			End If
		End If
		' This pass uses colour "R", so the stored yellow list is neither cleared nor filled here.
		P7087_GBSAusleuchten_Aktiv(xw, GleisAufSta, ZielGleis, GleisSym, GleisAus, GBS_Weg, GBS_Eing, GelbAusleuchten, "R") 'Zunächst alle Gleisabschnitte ausleuchten, die NICHT! gelb ausleuchten
		' Mit der StA-Funktion werden alle Gleise ausgeleuchtet, wenn es nicht gelbe gleise sind. Danach die Gelbe Ausleuchtung orgn.
		If KzFehler Then
			GoTo Modul_Exit
		End If
		
		' Die Auswertung der Gelben Gleise wird hier grundsätzlich aktiv ausgeführt.
		'Dann werden an der GelbAusleuchtung der Modellgleise, durch die Signalfreigabe entschieden, ob der rote, weiße oder gelbe Block ausgeleuchtet wird
		' Entscheiden als Bedingung, ob ein Modellgleis gelb werden soll, nur wenn die vierte Stelle = <> ' ' also nur wenn es sch um eine DiPla-Strecke handelt.
		'Der Block wird innerhalb des Moduls StrGlBelegung bei der Sub GBS_Ausleuchtung ausgeführt, wie auch vom Moduln-Start und - Zielgleis
		'-------------------------------------------------------------------------------
		' Wie die Routine ermitteln welche MGL ausgeleuchtet werden? Alle Modellgleise, die zwischen Startgleis und Zielgleis liegen und
		' nicht dem Zielgleis entsprechen. Zielsignal ermitteln ----- danach GBS_GleisNummer abfragen
		SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(PlanEx_Main.StaZi_Gleis_X(ZielGleis), PlanEx_Main.StaZi_Gleis_Y(ZielGleis)))
		Kon_ZielTyp = "M"
		Kon_Typ = "B"
		Kon_ZielNr = SigLfdNr
		Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(GleisAufSta))
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "3"
		Kon_Umkehr = False
		Kon_Verzoegerung = 0
		Kon_AnfangOderEnde = "A"
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = 0
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
		
		SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(PlanEx_Main.StaZi_Gleis_X(GleisAufSta), PlanEx_Main.StaZi_Gleis_Y(GleisAufSta)))
		Kon_ZielTyp = "M"
		Kon_Typ = "B"
		Kon_ZielNr = SigLfdNr
		Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(GleisAufSta))
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "1"
		Kon_Umkehr = False
		Kon_Verzoegerung = 5
		Kon_AnfangOderEnde = "A"
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = 0
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
		' Vom Start
		If StaZiP <> 255 Then
			x1 = PlanEx_Main.StaZi_Gleis_X(StaZiP)
			y1 = PlanEx_Main.StaZi_Gleis_Y(StaZiP)
			' The P-track block entry is written only when that P track has a nonzero start value.
			If PlanEx_Main.GlAnl_Start(x1, y1) <> 0 Then 'Nur Thermoplan / Testbetrieb, wo nur Teile des Anlagenplans ausgefahren werden
				'Wenn ja, dann für die Prellbockgleise den Signalbaustein aufrufen
				SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(x1, y1))
				Kon_ZielTyp = "M"
				Kon_Typ = "B"
				Kon_ZielNr = SigLfdNr
				Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(StaZiP))
				Kon_KontaktAdresseTyp = "M"
				Kon_KontaktAdresse = KOGleisNr
				Kon_AdrInGleis = 1
				Kon_Richtung = 0
				Kon_Funktion = "1"
				Kon_Umkehr = False
				Kon_Verzoegerung = 5
				Kon_AnfangOderEnde = "A"
				Kon_Filter = ""
				Kon_Route = ""
				Kon_BedSchaltNr = 0
				Kon_BedValue = 0
				P71_KontaktEinfuegen()
			End If
		End If
		'Das WeicheNr wird abgeecheckt, um zu erkennen, welche WeicheNr korrespondierende WeicheNr Sperren oder Freigeben. Das wird in diesem Kontakt erfasst
		'Problem: Wenn Musterkontakt, dann ist der Insert mit This.Add... aktiv, ansonsten ist dieser nicht gefüllt! Problem, weil die nächste Adresse nicht gelesen werden kann
		'Deshalb zunächst auf jeden Fall die Tabelle einlesen und die fortlaufende AnlKopfID herausfinden, denn die Musterstruktur enthält immer mind. einen Eintrag und überschreibt somit auch den Beginn einer so aufgebrachten Rechtecksstruktur
		'Abgang 2: Ermittlung WS-ZielGleis
		WSGleisNr = SteuStreck_WSGleisNr(PlanEx_Main.GBS_WeiStra_AnmWeich_X(xw), PlanEx_Main.GBS_WeiStra_AnmWeich_Y(xw))
		WSWeicheNr = SteuStreck_WSWeicheNr(PlanEx_Main.GBS_WeiStra_AnmWeich_X(xw), PlanEx_Main.GBS_WeiStra_AnmWeich_Y(xw))
		WSBedGrust = SteuStreck_BedGrust(PlanEx_Main.GBS_WeiStra_AnmWeich_X(xw), PlanEx_Main.GBS_WeiStra_AnmWeich_Y(xw))
		Kon_ZielTyp = "M"
		Kon_Typ = "W"
		Kon_ZielNr = WSWeicheNr
		Kon_ZielAdresse = WSGleisNr
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "F"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = 0
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
Modul_Exit: 
	End Sub
	
	''' <summary>
	''' Writes the turnout entry for the row below the contact, conditioned on WeiRef_SchaZiNr(xw)
	''' with value 0, followed by the reset entry.
	''' </summary>
	Private Sub P7085W_BedingungWeiche(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
		'  Sub P7085W_BedingungWeiche(x, Y, xw)
		Dim xv As Short
		xv = xw
		KOGleisNr = SteuStreck_WSGleisNr(x, y) 'Kontaktgleisnummer ist immer das Weichen-Gleis vor dem ausgefahrenen Start-Chip
		WSGleisNr = SteuStreck_WSGleisNr(x, y + 1)
		WSWeicheNr = SteuStreck_WSWeicheNr(x, y + 1)
		WSBedGrust = SteuStreck_BedGrust(x, y + 1)
		Kon_ZielTyp = "M"
		Kon_Typ = "W"
		Kon_ZielNr = WSWeicheNr
		Kon_ZielAdresse = WSGleisNr
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "F"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = PlanEx_Main.WeiRef_SchaZiNr(xv)
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
		'Ergänzation: Bedingung wieder Reset, davor gestellt, also auf eine starke Erhöhung des Delays achten.
		P7086_BedingungZuruecksetzen()
	End Sub
	
	''' <summary>
	''' Writes the turnout entry for the row below the contact, conditioned on the start track's
	''' signal with value 2. No reset entry follows.
	''' </summary>
	Private Sub P7085X_WartenAufSignalFreigabe(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
		'  Sub P7085X_WartenAufSignalFreigabe(x, Y, xw)
		Dim xv As Byte
		xv = PlanEx_Main.GBS_WeiStra_Start(xw)
		KOGleisNr = SteuStreck_WSGleisNr(x, y) 'Kontaktgleisnummer ist immer das Weichen-Gleis vor dem ausgefahrenen Start-Chip
		WSGleisNr = SteuStreck_WSGleisNr(x, y + 1)
		WSWeicheNr = SteuStreck_WSWeicheNr(x, y + 1)
		WSBedGrust = SteuStreck_BedGrust(x, y + 1)
		Kon_ZielTyp = "M"
		Kon_Typ = "W"
		Kon_ZielNr = WSWeicheNr
		Kon_ZielAdresse = WSGleisNr
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "F"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.StaZi_GBS_Signal(xv))
		Kon_BedValue = 2
		P71_KontaktEinfuegen()
	End Sub
	
	''' <summary>
	''' Same as P7085W, but conditioned on ZielRef(xw).
	''' </summary>
	Private Sub P7085Z_BedingungZiel(ByVal x As Byte, ByVal y As Byte, ByVal xw As Short)
		'  Sub P7085Z_BedingungZiel(x, Y, xw)
		Dim xv As Byte
		' Narrowing Short to Byte: an xw outside 0..255 raises OverflowException.
		xv = xw
		KOGleisNr = SteuStreck_WSGleisNr(x, y) 'Kontaktgleisnummer ist immer das Weichen-Gleis vor dem ausgefahrenen Start-Chip
		WSGleisNr = SteuStreck_WSGleisNr(x, y + 1)
		WSWeicheNr = SteuStreck_WSWeicheNr(x, y + 1)
		WSBedGrust = SteuStreck_BedGrust(x, y + 1)
		Kon_ZielTyp = "M"
		Kon_Typ = "W"
		Kon_ZielNr = WSWeicheNr
		Kon_ZielAdresse = WSGleisNr
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = KOGleisNr
		Kon_AdrInGleis = 1
		Kon_Richtung = 0
		Kon_Funktion = "F"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = PlanEx_Main.ZielRef(xv)
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
		'Ergänzation: Bedingung wieder Reset, davor gestellt, also auf eine starke Erhöhung des Delays achten.
		P7086_BedingungZuruecksetzen()
	End Sub
	
	''' <summary>
	''' Uses WSGleisNr and WSWeicheNr as the caller last set them, so it must run after those are
	''' assigned. The contact sits halfway (0.5) along the track after the turnout track. Example:
	''' WSGleisNr 40 gives contact 41.
	''' </summary>
	Private Sub P7086_BedingungZuruecksetzen()
		' P7086_BedingungZuruecksetzen
		'Reset der Weiche im Zielgleis unmittelbar nach Brücke freigabe, durch das Ausrasten der Brücke!!! Problem: Typ der Bedingung ist W
		Kon_ZielTyp = "M"
		Kon_Typ = "W"
		Kon_ZielNr = WSWeicheNr
		Kon_ZielAdresse = WSGleisNr ' Wie in der Klausel definert wurde
		Kon_KontaktAdresseTyp = "M"
		Kon_KontaktAdresse = WSGleisNr + 1 ' Das ständig vorhandene Übergangsgleis
		Kon_AdrInGleis = 0.5!
		Kon_Richtung = 0
		Kon_Funktion = "A"
		Kon_AnfangOderEnde = "A"
		Kon_Verzoegerung = 0
		Kon_Umkehr = False
		Kon_Filter = ""
		Kon_Route = ""
		Kon_BedSchaltNr = 0
		Kon_BedValue = 0
		P71_KontaktEinfuegen()
	End Sub
	
	''' <summary>
	''' Emits one block entry per qualifying step of route xw. Farbe "A" gives function "1", "G"
	''' gives "2", anything else gives "3". For "G" each entry is also stored in the yellow list.
	''' </summary>
	Private Sub P7087_GBSAusleuchten_Aktiv(ByVal xw As Short, ByVal StartGleis As Byte, ByVal ZielGleis As Byte, ByVal StartGleisSym As Byte, ByVal StartGleisAus As Byte, ByVal WegW As Char, ByVal WegEingang As Char, ByVal Schalt As String, ByVal Farbe As Char)
		' Sub P7087_GBSAusleuchten_Aktiv(xw, StartGleis, ZielGleis, StartGleisSym, StartGleisAus, Weg, Eingang, schalt, farbe)
		'Scheck X,Y bereite Aufrief auf Plan, Icoordinaten werden nicht verwendet. Diese werden vom Bausteine schon bereitgehalten. Ist an dieser Stelle ein Bewegungsgleis, wird auch ausgerechnet, welches das nächste Bewegungsgleis ist
		'Als Parameter müssen auch die Ausrichtung des Startgleises mit übergeben werden.
		Dim Step1 As Byte
		Dim NextStep, ResetStep, NextStep_1 As Short 'Variable, die für NextStep, ResetStep und dem voherigen Step vun NextStep gebraucht wird
		Dim KlammerTab As Char 'Differenzierung, ob Zielausleuchtung bis zum Knoten oder bis zum Ende der Verknüpften Bewegungs- und Umsetzgleise im GBS-Bereich
		Dim ModellGleis As String
		Dim LeuchtKz As Char
		
		' The stored yellow list is cleared and refilled only for colour "G". Other colours
		' neither reset it nor add to it.
		If Farbe = "G" Then Leucht_Ind(xw) = 0
		' Walks at most 256 steps from the route's first step. If no end marker appears within
		' them, the loop simply stops after the 256th step.
		For NextStep = PlanEx_Main.GBS_WeiStra_ErstStep(xw) To PlanEx_Main.GBS_WeiStra_ErstStep(xw) + 255
			' An X of 128 or 255 marks the end of the route's step list. Nothing from that step on
			' is emitted.
			If PlanEx_Main.GBS_WeiStep_X(NextStep) = 128 Or PlanEx_Main.GBS_WeiStep_X(NextStep) = 255 Then
				Exit Sub
			End If
			Symbol = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.GBS_WeiStep_X(NextStep), PlanEx_Main.GBS_WeiStep_Y(NextStep))
			Ausrichtung = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.GBS_WeiStep_X(NextStep), PlanEx_Main.GBS_WeiStep_Y(NextStep))
			' The StartGleisSym and StartGleisAus passed in are replaced from the route's start
			' track on every step.
			StartGleisSym = PlanEx_Main.GlAnl_GleisSymbol(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(xw)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(xw)))
			StartGleisAus = PlanEx_Main.GlAnl_Ausrichtung(PlanEx_Main.StaZi_Gleis_X(PlanEx_Main.GBS_WeiStra_Start(xw)), PlanEx_Main.StaZi_Gleis_Y(PlanEx_Main.GBS_WeiStra_Start(xw)))
			If Symbol = 0 Or Symbol = 1 Or Symbol = 2 Or Symbol = 12 Or Symbol = 13 Or Symbol = 14 Then
				Select Case Farbe
					Case "A"c
						LeuchtKz = "1"
					Case "G"c
						LeuchtKz = "2"
					Case "B"c, "D"c, "E"c, "F"c
						LeuchtKz = "3"
					Case Else
						LeuchtKz = "3"
				End Select
				SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(PlanEx_Main.GBS_WeiStep_X(NextStep), PlanEx_Main.GBS_WeiStep_Y(NextStep)))
				Kon_ZielTyp = "M"
				Kon_Typ = "B"
				Kon_ZielNr = SigLfdNr
				Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(StartGleis))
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
				P71_KontaktEinfuegen()
				If Farbe = "G" Then P7087A_GelbAusleuchtungSpeichern(xw, SigLfdNr, Kon_ZielAdresse)
			End If
			' This block is independent of the symbol test above, so one step can produce two
			' entries: one for its symbol and one for its V code.
			If PlanEx_Main.GBS_WeiStep_V(NextStep) = "A" Or PlanEx_Main.GBS_WeiStep_V(NextStep) = "V" Or PlanEx_Main.GBS_WeiStep_V(NextStep) = "P" Then
				' The first step has no predecessor, so it uses path "M" and previous step 0. This
				' also keeps NextStep - 1 from reaching before the route's first step.
				If NextStep <> PlanEx_Main.GBS_WeiStra_ErstStep(xw) Then
					WegW = PlanEx_Main.GBS_WeiStep_W(NextStep - 1)
					NextStep_1 = NextStep
				Else
					WegW = "M"
					NextStep_1 = 0
				End If
				P79_WegEingangErmitteln(NextStep_1, StartGleisSym, StartGleisAus, PlanEx_Main.GBS_WeiStep_R(NextStep), WegW, WegEingang)
				' Kon_Funktion below takes LeuchtKz as it stands after this call.
				P7090_GBS_LeuchtKzErmitteln(PlanEx_Main.GBS_WeiStep_R(NextStep), PlanEx_Main.GBS_WeiStep_W(NextStep), Schalt, WegEingang, ModellGleis, Farbe, LeuchtKz)
				SigLfdNr = PlanEx_Main.GBS_SigNr(PlanEx_Main.GlAnl_GBS_Symbol(PlanEx_Main.GBS_WeiStep_X(NextStep), PlanEx_Main.GBS_WeiStep_Y(NextStep)))
				Kon_ZielTyp = "M"
				Kon_Typ = "B"
				Kon_ZielNr = SigLfdNr
				Kon_ZielAdresse = PlanEx_Main.GBS_GleisNr(PlanEx_Main.StaZi_GBS_Start(StartGleis))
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
				P71_KontaktEinfuegen()
				If Farbe = "G" Then P7087A_GelbAusleuchtungSpeichern(xw, SigLfdNr, Kon_ZielAdresse)
			End If
		Next
	End Sub
	
	''' <summary>
	''' Appends one yellow entry for route xw and grows both arrays by 5 columns when the next index
	''' would exceed Leucht_Dim.
	''' </summary>
	Private Sub P7087A_GelbAusleuchtungSpeichern(ByVal xw As Short, ByVal SigLfdNr As Short, ByVal ZielAdresse As Short)
		'  Sub P7087A_GelbAusleuchtungSpeichern(xw, SigLfdNr, ZielAdresse)
		Leucht_SigLfdNr(xw, Leucht_Ind(xw)) = SigLfdNr
		Leucht_ZielAdresse(xw, Leucht_Ind(xw)) = ZielAdresse
		Leucht_Ind(xw) = Leucht_Ind(xw) + 1
		If Leucht_Ind(xw) > Leucht_Dim Then
			Leucht_Dim = Leucht_Dim + 5
			' ReDim Preserve on a two-dimensional array can only resize the last dimension, so the
			' first bound must stay 300 and xw must lie in 0..300. The write above comes before
			' the growth check, so on entry Leucht_Ind(xw) must be at most Leucht_Dim. Example:
			' with Leucht_Dim = 10, a write at index 10 makes the index 11, and both arrays grow
			' to 15.
			ReDim Preserve Leucht_SigLfdNr(300, Leucht_Dim)
			ReDim Preserve Leucht_ZielAdresse(300, Leucht_Dim)
		End If
	End Sub
End Class
