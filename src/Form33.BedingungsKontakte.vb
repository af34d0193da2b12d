Option Strict Off
Option Explicit On
Partial Public Class Form33
	Inherits System.Windows.Forms.Form
#Region "Deklarationen"
#End Region
#Region "MACRO: P7010G_KonBauenUndEinfuegen () Schalter Signal in Zielsteuerung durchfahren"
	''' <summary>
	''' Builds one "X" entry for the switching signal from SchaltSigNr, SchaltSigGleis and
	''' KOGleisNr, which must already be set. With KzGBS it also records a reset entry in row xw.
	''' </summary>
	Private Sub P7010G_KonBauenUndEinfuegen_TypX(ByVal KzGBS As Boolean, ByVal xw As Short) ' KzGBS = True, wenn Weichen auf Grundstellung 
		' Mit Grundstellung der Weichen
		Kon_ZielTyp = "M"c ' Objektart z.B. 'W'
		Kon_Typ = "X"c ' Objektart z.B. 'W'
		Kon_ZielNr = SchaltSigNr ' Nr des Zielschalter wird benötigt von UP Aufstellen Fahrstraße
		Kon_ZielAdresse = SchaltSigGleis ' Gleis des Zielschalter wird benötigt von UP Aufstellen Fahrstraße
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		Kon_KontaktAdresse = KOGleisNr ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0!
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = "H"c ' Kontaktfunktion 'H'
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird (hier immer 0, da kein Schalter)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		' Kon_SigHalt and Kon_SigFahrt are set only by this builder and P7010S. Later builds keep
		' these values.
		Kon_SigHalt = 2
		Kon_SigFahrt = 1
		' The reset call below reads Kon_ZielNr and Kon_ZielAdresse, so it must stay after these
		' fields are set.
		P71_KontaktEinfuegen()
		' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"

		If KzGBS = True Then P7010G_Reset(xw) ' Einfügen der Reset- Konntakte, falls Weichen in die entgegengesetzte Richtung stehen
	End Sub
#End Region
#Region "MACRO: P7010G_Reset () Einfügen der Reset- Konntakte, falls Weichen in die entgegengesetzte Richtung stehen"
	''' <summary>
	''' Stores the target of the entry just built (Kon_ZielNr, Kon_ZielAdresse) as the next reset
	''' entry in row xw, then grows the table. Before the call the arrays must already be sized
	''' (300, Reset_Dim) and Reset_Ind(xw) must not exceed Reset_Dim. xw must lie between 0 and 300.
	''' </summary>
	Private Sub P7010G_Reset(ByVal xw As Short)

		Reset_ZielNr(xw, Reset_Ind(xw)) = Kon_ZielNr ' Nr des zuletzt bearbeiteten Zielschalter für Grundstellung der Weichen
		Reset_ZielAdresse(xw, Reset_Ind(xw)) = Kon_ZielAdresse ' Gleis des zuletzt bearbeiteten Zielschalter für Grundstellung der Weichen
		Reset_Ind(xw) = Reset_Ind(xw) + 1
		' Growth comes after the write, so the next slot always exists. Example: with Reset_Dim =
		' 4, the write goes to slot 4, Reset_Ind becomes 5 > 4, and Reset_Dim becomes 9. Reset_Dim
		' is shared by all rows, so one full row widens every row.
		If Reset_Ind(xw) > Reset_Dim Then
			Reset_Dim = Reset_Dim + 5
			' ReDim Preserve may only change the last dimension, so the first bound must stay 300
			' here and in the line below.
			ReDim Preserve Reset_ZielNr(300, Reset_Dim)
			ReDim Preserve Reset_ZielAdresse(300, Reset_Dim)
		End If
	End Sub
#End Region
#Region "MACRO: P7010G_KonBauenUndEinfuegen () Einfügen der Reset- Konntakte, falls Weichen in die entgegengesetzte Richtung stehen"
	''' <summary>
	''' Sets only the contact part of the entry. Kon_ZielTyp, Kon_Typ, Kon_ZielNr, Kon_ZielAdresse
	''' and the signal values keep whatever the previous build left, so this must run after a build
	''' that set the intended target.
	''' </summary>
	Private Sub P7010G_KonBauenUndEinfuegen_TypW(ByRef Funkt As Char) ' Funkt = Funktion für Weichengrundstellung oder Schutzweiche 
		' Ohne Kon_BedSchaltNr als Fortschaltebedingung
		' Mit Grundstellung der Weichen
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		Kon_KontaktAdresse = KOGleisNr ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = Funkt ' Kontaktfunktion 'F' oder 'A', wenn die Weichengrundstellungen überprüft werden
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
	End Sub
#End Region
#Region "MACRO: P7010K_BedingungKnoten () Auswerten der linken Weichen- Kette, Ausgabe auf Texti, Flag = 1 = es gibt Bedingungen "
	''' <summary>
	''' Writes two entries for the turnout next to cell (x, y). The first is checked against the
	''' contact KOGleisNr with the opposite of the home position, under the switch taken from
	''' KnoRef_SchaZiNr. The second is checked against a contact on the turnout's own track with the
	''' home position itself.
	''' </summary>
	Private Sub P7010K_BedingungKnoten(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)
		'Eröffnung
		Dim WSBed As Char
		Dim WSGrSt2 As Char
		Dim xw As Byte
		Dim yw As Byte
		'Aufgabe
		Select Case SteuStreck_BedRicht(x, y)
			Case "X"c
				xw = x + 1
				yw = y
			Case "Y"c
				xw = x
				yw = y + 1
		End Select
		WSGleisNr = SteuStreck_WSGleisNr(xw, yw)
		WSWeicheNr = SteuStreck_WSWeicheNr(xw, yw)
		' Here the home position comes from the condition cell (x, y), not from the turnout cell
		' (xw, yw).
		WSBedGrust = SteuStreck_BedGrust(x, y)
		KOGleisNr = SteuStreck_WSGleisNr(x, y)
		' WSBed is the opposite of the home position and WSGrSt2 the same. Any value other than
		' "A" or "F" leaves both at ChrW(0), and that value goes into both entries.
		Select Case WSBedGrust
			Case "A"c
				WSBed = "F"c
				WSGrSt2 = "A"c
			Case "F"c
				WSBed = "A"c
				WSGrSt2 = "F"c
		End Select
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		Kon_KontaktAdresse = KOGleisNr ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = WSBed ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = PlanEx_Main.KnoRef_SchaZiNr(SteuStreck_BedValue1(x, y)) ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		' Example: turnout track 40 with home "A" gives contact 41. Home "F", or any other value,
		' gives 42.
		If WSBedGrust = "A" Then
			Kon_KontaktAdresse = WSGleisNr + 1
		Else
			Kon_KontaktAdresse = WSGleisNr + 2
		End If
		Kon_AdrInGleis = 0.5! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = WSGrSt2 ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
	End Sub
#End Region
#Region "MACRO: P7010P_BedingungPrioritaet () Auswerten des Prioritäts- Schalters der Weichenkette"
	''' <summary>
	''' Like P7010K, but the neighbour is always the next row, whatever SteuStreck_BedRicht holds.
	''' The functions are fixed at "F" for the first entry and "A" for the second, independent of
	''' the home position.
	''' </summary>
	Private Sub P7010P_BedingungPrioritaet(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)
		Dim yw As Byte
		yw = y + 1
		WSGleisNr = SteuStreck_WSGleisNr(x, yw)
		WSWeicheNr = SteuStreck_WSWeicheNr(x, yw)
		WSBedGrust = SteuStreck_BedGrust(x, y)
		KOGleisNr = SteuStreck_WSGleisNr(x, y)
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		Kon_KontaktAdresse = KOGleisNr ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = "F"c ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		' SigSchaltPrio_Nr is 0 when there is no priority switch, so the entry then has no
		' condition switch.
		Kon_BedSchaltNr = SigSchaltPrio_Nr ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		' Always track + 1, unlike P7010K, P7010W and P7010Z, which choose +1 or +2 by the home
		' position.
		Kon_KontaktAdresse = WSGleisNr + 1
		Kon_AdrInGleis = 0.5! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = "A"c ' Kontaktfunktion 'A'
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
	End Sub
#End Region
#Region "MACRO: P7010Q_PrioWeichenGrundstellung () Grundstellung der Prioritätsweichen ausführen"
	''' <summary>
	''' Copies the home position of cell (x, y) into WeichenGrundSt_SKM, indexed by track number.
	''' This also overwrites the field WSGleisNr.
	''' </summary>
	Private Sub P7010Q_PrioWeichenGrundstellung(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)
		WSGleisNr = SteuStreck_WSGleisNr(x, y)
		PlanEx_Main.WeichenGrundSt_SKM(WSGleisNr) = SteuStreck_BedGrust(x, y)
	End Sub
#End Region
#Region "MACRO: P7010S_SchalterSignale () Schalter für die Anordnung S, Kontakte, die Steuersignale schalten"
	''' <summary>
	''' Builds two entries for the signal in cell (x, y). Its running number is taken from
	''' SteuStreck_BedValue1, not from SteuStreck_WSWeicheNr.
	''' </summary>
	Private Sub P7010S_SchalterSignale(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)
		SigGleisNr = SteuStreck_WSGleisNr(x, y)
		SigLfdNr = SteuStreck_BedValue1(x, y)
		Kon_ZielTyp = "M"c ' Objektart z.B. 'W'
		Kon_Typ = "X"c ' Objektart z.B. 'W'
		Kon_ZielNr = SigLfdNr ' Nr des Zielschalter wird benötigt von UP Aufstellen Fahrstraße (Lfd. Nr)
		Kon_ZielAdresse = SigGleisNr ' Gleis des Zielschalter wird benötigt von UP Aufstellen Fahrstraße
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		' The contact of the first entry is the signal's own track.
		Kon_KontaktAdresse = Kon_ZielAdresse ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0!
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = "X"c ' Kontaktfunktion 'X'
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird (hier immer 0, da kein Schalter)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		Kon_SigHalt = 2
		Kon_SigFahrt = 1
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
		' The second entry reuses every field of the first. Only the contact, the function and the
		' delay change. The contact comes from cell (Reset_X, Reset_Y), which must be set before
		' this call.
		Kon_KontaktAdresse = SteuStreck_WSGleisNr(Reset_X, Reset_Y)
		Kon_Funktion = "F"c
		Kon_Verzoegerung = 0
		P71_KontaktEinfuegen() ' Kontaktfunktion 'F' auswerten
	End Sub
#End Region
#Region "MACRO: P7010W_BedingungWeichen () Auswerten der rechten Weichen- Kette, Ausgabe auf Textc, Flag = 1 = es gibt Bedingungen "
	''' <summary>
	''' Same steps as P7010K, but the condition switch is looked up in WeiRef_SchaZiNr. Neighbour
	''' choice, the ChrW(0) case and the +1/+2 contact rule are identical.
	''' </summary>
	Private Sub P7010W_BedingungWeichen(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)
		'Eröffnung
		Dim WSBed As Char
		Dim WSGrSt2 As Char
		Dim xw As Byte
		Dim yw As Byte
		'Aufgabe
		Select Case SteuStreck_BedRicht(x, y)
			Case "X"c
				xw = x + 1
				yw = y
			Case "Y"c
				xw = x
				yw = y + 1
		End Select
		WSGleisNr = SteuStreck_WSGleisNr(xw, yw)
		WSWeicheNr = SteuStreck_WSWeicheNr(xw, yw)
		' The home position comes from the condition cell (x, y), as in P7010K.
		WSBedGrust = SteuStreck_BedGrust(x, y)
		KOGleisNr = SteuStreck_WSGleisNr(x, y)
		Select Case WSBedGrust
			Case "A"c
				WSBed = "F"c
				WSGrSt2 = "A"c
			Case "F"c
				WSBed = "A"c
				WSGrSt2 = "F"c
		End Select
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		Kon_KontaktAdresse = KOGleisNr ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = WSBed ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = PlanEx_Main.WeiRef_SchaZiNr(SteuStreck_BedValue1(x, y)) ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		If WSBedGrust = "A" Then
			Kon_KontaktAdresse = WSGleisNr + 1
		Else
			Kon_KontaktAdresse = WSGleisNr + 2
		End If
		Kon_AdrInGleis = 0.5! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = WSGrSt2 ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
	End Sub
#End Region
#Region "MACRO: P7010Z_BedingungZiele () Auswerten der rechten Ziel- Kette, Ausgabe auf Textc, Flag = 1 = es gibt Bedingungen"
	''' <summary>
	''' Same two entries as P7010W, but the condition switch comes from ZielRef.
	''' </summary>
	Private Sub P7010Z_BedingungZiele(ByVal x As Byte, ByVal y As Byte, ByVal DA As Short, ByVal B2 As Short)
		'Eröffnung
		Dim Zielwerte As Char
		Dim Zielgegenteil As Char
		Dim xw As Byte
		Dim yw As Byte
		'Aufgabe

		Select Case SteuStreck_BedRicht(x, y)
			Case "X"c
				xw = x + 1
				yw = y
			Case "Y"c
				xw = x
				yw = y + 1
		End Select
		WSGleisNr = SteuStreck_WSGleisNr(xw, yw)
		WSWeicheNr = SteuStreck_WSWeicheNr(xw, yw)
		' Unlike P7010K and P7010W, the home position is read from the target cell (xw, yw).
		' Moving these reads to (x, y) changes the functions and the +1/+2 contact choice.
		WSBedGrust = SteuStreck_BedGrust(xw, yw)
		KOGleisNr = SteuStreck_WSGleisNr(x, y)
		' A value other than "A" or "F" leaves Zielwerte and Zielgegenteil at ChrW(0).
		Select Case WSBedGrust
			Case "A"c
				Zielwerte = "F"c
				Zielgegenteil = "A"c
			Case "F"c
				Zielwerte = "A"c
				Zielgegenteil = "F"c
		End Select
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		Kon_KontaktAdresse = KOGleisNr ' Nummer des Erkennungskontaktes
		Kon_AdrInGleis = 1.0! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = Zielwerte ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = PlanEx_Main.ZielRef(SteuStreck_BedValue1(x, y)) ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
		Kon_ZielTyp = "M"c ' Objektart z.B.'W'
		Kon_Typ = "W"c ' Objektart z.B.'W'
		Kon_ZielNr = WSWeicheNr ' Nr des 1.Zielschalter
		Kon_ZielAdresse = WSGleisNr ' Gleis des 1.Zielschalter
		Kon_KontaktAdresseTyp = "M"c ' Objekt des Kontaktes, bei Gleisen unbenutzt, sonst = "M"
		' Example: track 40 with home "A" gives contact 41. Otherwise it gives 42.
		If WSBedGrust = "A" Then
			Kon_KontaktAdresse = WSGleisNr + 1
		Else
			Kon_KontaktAdresse = WSGleisNr + 2
		End If
		Kon_AdrInGleis = 0.5! ' Abstand vom Stellenanfang, falls Kontakt auf anderem Stellenabschnitt liegt
		Kon_Richtung = 0 ' Richtung, in der die Weiche eine bestimmte Stelle hat
		Kon_Funktion = Zielgegenteil ' Kontaktfunktion 'F', wenn Abfrage "Fahrt" und auf Abfrage "Sperrung" aber auf Grundstellung Abzweig
		Kon_AnfangOderEnde = "A"c ' Kontaktbereich: "A"= Anfang, "E"= Ende des Abschnittes 
		Kon_Verzoegerung = 0 ' Wird oft zur Sicherung verwendet, um kurzfristige Anfahrten und Belegungen auszufiltern
		Kon_Umkehr = 0 ' Richtung kehrt sich um
		Kon_Filter = "" ' Filterstring : Fx + 'Filterschalter-Name, mehrere Filter als "||" getrennt
		Kon_Route = "" ' Wird von UC aus der Tabelle Routen-Namen entnommen und enthält die Nummer der zuletzt gesetzten Stellung in Ampelabschnitten
		Kon_BedSchaltNr = 0 ' Schaltbedingung, dessen Wert auswertet wird ( = 0, wenn keiner)
		Kon_BedValue = 0 ' Wert der Schaltbedingung, sonst immer 0
		P71_KontaktEinfuegen() ' P71_KontaktEinfuegen() beinhaltet: "Kon_Ind = Kon_Ind + 1"
	End Sub
#End Region
End Class
