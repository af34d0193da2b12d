Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports System.Math

Partial Public Class PlanEx_Main

#Region "Deklaration der globalen Variablen"
    Public Shared Symbol_Auswahl As Byte                        'Angewähltes Symbol aus Symbolauswahl
    Public Shared Symbol_Ausrichtung As Byte                    'Angewählte Ausrichtung aus SymAusw
    ''' <summary>
    ''' Always 100 × GrPlanQua; grid positions run 0..100 per axis.
    ''' </summary>
    Public Shared GrPlanTab As Short                              'Gleisanlagengröße zweidimensional
    Public Shared GrPlanQua As Short                              'Quadratgröße
    Public Shared GlSym_Temp() As Image                           'Temporäres Symbol
    Public Shared RB1, RB2, RB3, RB4 As Boolean                   'Anlagendefinition Bahnübergang und Drehscheibe
    Public Shared KzLoeschen As Boolean                           'Kopiersymbol Löschen angewählt
    Public Shared KzBauStop As Boolean                            'Position nicht frei
    Public Shared KzVeraendert As Boolean                         'Anlage geändert
    ''' <summary>
    ''' Indexes are zoom 0..3, symbol 0..16 and display variant (0 normal, 1 marked, 3 faulty).
    ''' </summary>
    Public Shared GlSym_Bild(,,) As Image                         'Gleissymbol zweidim.
    Public Shared GlSym_OstWest As Char = "W"c                    'W/O für Weichensymbol (Ost/West)
    Public Shared GlSym_LinksRechts As Char = "L"c                'L/R für Weichensymbol (Links/Rechts)
    Public Shared GlSym_Grund() As Image                          'Grundsymbol
    Public Shared GlSym_AnzGlTyp(,) As Byte                       'Anzahl Gleistyp im Symbol
    Public Shared KoSym_Bild(,) As Image                          'Kopiersymbol zweidim.
    Public Shared KoSym_KzAktiviert() As Boolean                  'Kopiersymbol aktiviert
    Public Shared DrSym_KzAktiviert() As Boolean                  'Dreh-Symbol aktiviert
    ''' <summary>
    ''' 255 means an empty square.
    ''' </summary>
    Public Shared GlAnl_GleisSymbol(,) As Byte                    'Kz, welches Gleissymbol auf Position
    Public Shared GlAnl_Ausrichtung(,) As Byte                    'Kz, welches Symbol für Ausrichtung
    Public Shared GlAnl_Markiert(,) As Byte                       '0=nicht mark. 1=Zeiger 2=Gleis mark.
    Public Shared GlAnl_FehlerNr(,) As Byte                       'Kz, welcher Symbolfehler auf Pos.
    Public Shared GlAnl_Laterne(,) As String                      'ABCD bei Signal (8 Stück)
    Public Shared GlAnl_DKWLat(,) As Char                         'Kz, welches DKW Laterne 1/2/A
    Public Shared GlAnl_DKWLatNr(,) As Short                      'Nr. des DKW, dem das Signal bel. ist
    Public Shared GlAnl_GleisNummer(,) As Short                   'Gleisnummer in der Anlage
    Public Shared GlAnl_GleisNrBlock(,) As Short                  'erste Gleisnummer im Block
    Public Shared GlAnl_LfdWeicheId(,) As Short                   'laufende Weichen-Nummer
    Public Shared GlAnl_Knoten(,) As String                       'vier Knotennummern je 3 Zeichen, "---" = frei
    Public Shared GlAnl_Ziel(,) As Boolean                        'Kz Zielgleis
    Public Shared GlAnl_WendeGleis(,) As Boolean                  'Kz Wendegleis
    Public Shared GlAnl_ZielKonflikt(,) As Boolean                'Kz Zielkonflikt
    Public Shared GlAnl_GBS_FreiKo(,) As Byte                     'GBS: Gleis verarbeitet
    Public Shared GlAnl_GBS_ResKon(,) As Byte                     'GBS: reservierter Kontakt
    Public Shared GlAnl_GBS_Symbol(,) As Short                    'GBS: Index auf GBS-Symbol-Liste
    Public Shared Glx_Low, Glx_High, Gly_Low, Gly_High As Byte   'Min./Max.-Wert x-, y-Richtung
    Public Shared Posx, Posy As Byte                              'x-, y-Position einer Quadr.
    Public Shared Posx_Alt, Posy_Alt As Byte                      'vorherige x-, y-Position
    Public Shared GlAnl_AnzGleiseAkt As Short                     'Anzahl Streckengleise
#End Region

#Region "Symbolauswahl je nach Ausrichtung drehen"
	Public Shared Sub P02_SymbolAuswahl_Drehen(ByRef MyForm As Form1_EditMain)

        'Arbeitsvariablen verwenden
		Dim GraphC As Graphics
		Dim IstAusr As Byte

		'Daten sichern
		IstAusr = Symbol_Ausrichtung

		'Bildausrichtung für Bildauswahl und Default Ausrichtung setzen
		Dim SollAusr As Byte
		' Orientation code from the two letters: W+L=0, W+R=1, O+L=3, O+R=2. O+R is 2, not 3.
		If GlSym_OstWest = "W" Then
			If GlSym_LinksRechts = "L" Then
				SollAusr = 0
			Else
				SollAusr = 1
			End If
		Else
			If GlSym_LinksRechts = "L" Then
				SollAusr = 3
			Else
				SollAusr = 2
			End If
		End If
		Symbol_Ausrichtung = SollAusr

		'Alle Symbole in allen Zoomstufen und Darstellungen in Temp drehen und retour kopieren
		Dim Sym As Byte
		Dim Ausr As Byte
		Dim ZoomStufe_1 As Byte
		' The third index of GlSym_Bild is the display variant, not an orientation, so variants
		' 0..3 are all turned alike. IstAusr must be the orientation the images are in now, which
		' is why Symbol_Ausrichtung was saved before being overwritten.
		For ZoomStufe_1 = 0 To 3
			For Sym = 0 To 16
				For Ausr = 0 To 3
					'Originalsymbol in Temp holen
					GraphC = Graphics.FromImage(GlSym_Temp(ZoomStufe_1))
					GraphC.DrawImage(GlSym_Bild(ZoomStufe_1, Sym, Ausr), 0, 0)
					GraphC.Dispose()
					'Temp drehen lassen
					P03_SymbolDrehen(Sym, IstAusr, SollAusr, ZoomStufe_1)
					'Und wieder zurück kopieren
					GraphC = Graphics.FromImage(GlSym_Bild(ZoomStufe_1, Sym, Ausr))
					GraphC.DrawImage(GlSym_Temp(ZoomStufe_1), 0, 0)
					GraphC.Dispose()
				Next
			Next
		Next

		'Symboleauswahl Icons für Grundstellung drehen
		P04_SymboleAuswahlGrundst(MyForm)

	End Sub
#End Region

#Region "Ein Symbol drehen"
	''' <summary>
	''' Turns the image in GlSym_Temp of the given zoom from the actual into the wanted orientation.
	''' Nothing happens when both are equal, and an actual orientation above 3 is handled like 0.
	''' </summary>
	Public Shared Sub P03_SymbolDrehen(ByVal P03_Symbol As Byte, ByVal P03_IstAusr As Byte, ByVal P03_SollAusr As Byte, ByVal P03_ZoomStufe As Byte)

		'Arbeitsvariablen verwenden
		Dim dummy4, dummy5, dummy6, dummy7 As Byte

		Select Case P03_Symbol

			'Fall 2nd Button zu Gleissymbol
			Case 12, 16
				'Ist-Ausrichtung 1
				If P03_IstAusr = 1 Then
					If Not (P03_SollAusr = 0 Or P03_SollAusr = 1) Then
						GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
					End If

					'Ist-Ausrichtung 2
				ElseIf P03_IstAusr = 2 Then
					If Not (P03_SollAusr = 2 Or P03_SollAusr = 3) Then
						GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
					End If

					'Ist-Ausrichtung 3
				ElseIf P03_IstAusr = 3 Then
					If Not (P03_SollAusr = 2 Or P03_SollAusr = 3) Then
						GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
					End If

					'Ist-Ausrichtung 0
				Else
					If Not (P03_SollAusr = 0 Or P03_SollAusr = 1) Then
						GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
					End If
				End If

			' The four orientations differ by one self-inverse transform. 0↔1 and 2↔3 are a
			' vertical flip (Rotate180FlipX), 0↔2 and 1↔3 are a horizontal flip, and 0↔3 and 1↔2
			' are a half turn. Since each is its own inverse the table is symmetric, so changing
			' one entry means changing its partner too.
			Case Else
				'Ist-Ausrichtung 1
				If P03_IstAusr = 1 Then
					'Je nach Soll-Ausrichtung drehen
					Select Case P03_SollAusr
						Case 0 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipX)
						Case 2 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
						Case 3 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.RotateNoneFlipX)
					End Select

					'Ist-Ausrichtung 2
				ElseIf P03_IstAusr = 2 Then
					'Je nach Soll-Ausrichtung drehen
					Select Case P03_SollAusr
						Case 0 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.RotateNoneFlipX)
						Case 1 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
						Case 3 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipX)
					End Select

					'Ist-Ausrichtung 3
				ElseIf P03_IstAusr = 3 Then
					'Je nach Soll-Ausrichtung drehen
					Select Case P03_SollAusr
						Case 0 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
						Case 1 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.RotateNoneFlipX)
						Case 2 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipX)
					End Select

					'Ist-Ausrichtung 0
				Else
					'Je nach Soll-Ausrichtung drehen
					Select Case P03_SollAusr
						Case 1 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipX)
						Case 2 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.RotateNoneFlipX)
						Case 3 : GlSym_Temp(P03_ZoomStufe).RotateFlip(RotateFlipType.Rotate180FlipNone)
					End Select
				End If

		End Select

	End Sub
#End Region

#Region "Symboleauswahl Icons für Grundstellung drehen"
	Public Shared Sub P04_SymboleAuswahlGrundst(ByRef MyForm As Form1_EditMain)

		'Default Ausrichtung holen
		MyForm.Button1.Image = GlSym_Bild(3, 0, 0)
		MyForm.Button2.Image = GlSym_Bild(3, 1, 0)
		MyForm.Button3.Image = GlSym_Bild(3, 2, 0)
		MyForm.Button4.Image = GlSym_Bild(3, 3, 0)
		MyForm.Button5.Image = GlSym_Bild(3, 4, 0)
		MyForm.Button6.Image = GlSym_Bild(3, 5, 0)
		MyForm.Button7.Image = GlSym_Bild(3, 6, 0)
		MyForm.Button8.Image = GlSym_Bild(3, 7, 0)
		MyForm.Button9.Image = GlSym_Bild(3, 8, 0)
		MyForm.Button10.Image = GlSym_Bild(3, 9, 0)
		MyForm.Button11.Image = GlSym_Bild(3, 10, 0)
		MyForm.Button12.Image = GlSym_Bild(3, 11, 0)
		' Button25 shows image 16 instead of 12 when RB1 and RB4, or RB2 and RB3, are set. P06 and
		' P07 use the same test.
		If (RB1 And RB4) Or (RB2 And RB3) Then
			MyForm.Button25.Image = GlSym_Bild(3, 16, 0)
		Else
			MyForm.Button25.Image = GlSym_Bild(3, 12, 0)
		End If
		MyForm.Button26.Image = GlSym_Bild(3, 13, 0)
		MyForm.Button27.Image = GlSym_Bild(3, 14, 0)
		MyForm.Button28.Image = GlSym_Bild(3, 15, 0)

		'Div. Gedöhns
		MyForm.Refresh()

	End Sub
#End Region

#Region "Symbol an neuer Position kopieren"
	Public Shared Sub P05_SymbolKopieren(ByRef MyForm As Form1_EditMain, ByVal P05_x As Short, ByVal P05_y As Short)

        'Ziel lt. Bauvorschrift vorhanden?
		P21_BahnstGleiseVertraeglichkeit(P05_x)
        If KzBauStop = True Then Exit Sub

        'Alten Marker löschen
		P08_QuadMarkAendern(MyForm, Posx, Posy, 0)

        'Neue Symbole lt. GlAnl (Quelle) ermitteln (Gleis- und Drehsymbol)
		Dim GlSym As Byte = GlAnl_GleisSymbol(Posx, Posy)
		Dim DrSym As Byte = GlAnl_Ausrichtung(Posx, Posy)
		Dim DrSym1 As Byte

		'Fall 2nd Button zu Gleissymbol
		If GlSym = 12 Then
			If DrSym = 1 Or DrSym = 3 Then
				DrSym1 = 16
			Else
				DrSym1 = 12
			End If
		Else
			DrSym1 = GlSym
		End If

		'Symbol in Temp holen
		Dim GraphC As Graphics = Graphics.FromImage(GlSym_Temp(ZoomStufe))
		GraphC.DrawImage(GlSym_Bild(ZoomStufe, DrSym1, 1), 0, 0)
		GraphC.Dispose()

        'Symbol drehen lassen, falls Soll- und Istrichtung nicht passen
		If GlSym < 14 And Not DrSym = Symbol_Ausrichtung Then P03_SymbolDrehen(DrSym1, Symbol_Ausrichtung, DrSym, ZoomStufe)

		'Adresse neuer Quadrat-Mittelpunkt berechnen
		Posx = Posx + P05_x
		Posy = Posy + P05_y

        'Anzahl Gleistypen um Gleise im alten Symbol an der Adresse vor Überschreiben verringern
		If GlAnl_GleisSymbol(Posx, Posy) <> 255 Then
			Dim GlSym_Alt As Byte = GlAnl_GleisSymbol(Posx, Posy)
			Dim DrSym_Alt As Byte = GlAnl_Ausrichtung(Posx, Posy)
			GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt - GlSym_AnzGlTyp(GlSym_Alt, DrSym_Alt)
		End If

		'Quadratanfangspixel neue Position berechnen
		Dim Pixel_x As Short = Posx * GrPlanQua
		Dim Pixel_y As Short = Posy * GrPlanQua

		'Symbol am neuen Ziel aufmalen
		GraphC = Graphics.FromImage(MyForm.PictureBox8.Image)
		GraphC.DrawImage(GlSym_Temp(ZoomStufe), Pixel_x, Pixel_y)
		GraphC.Dispose()

		'Mit altem Symbol und Ausrichtung rückstimmen
		Symbol_Alt = GlAnl_GleisSymbol(Posx, Posy)
		Ausrichtung_Alt = GlAnl_Ausrichtung(Posx, Posy)

		'Kenndaten mit kopierten Daten belegen
		GlAnl_GleisSymbol(Posx, Posy) = GlSym
		GlAnl_Ausrichtung(Posx, Posy) = DrSym

        'Dienstplanzuordnung anders als 0 erfolgt ggf. mit Konfliktprüfung
		If DiPla_Index <> 0 Then P83_DienstplanKonfliktePruefen()

		'Anzahl Gleistypen um Gleise im neuen Symbol übertragen
		GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt + GlSym_AnzGlTyp(GlSym, DrSym)

		'Grenzpositionen errechnen und voneinander unterscheiden
		P18_EckpunkteErmitteln(1)

		'Aktivierung Kopier- und Drehbuttons
		P13_AktivierungKopierButtons(MyForm)
		P15_AktivierungDrehButtons(MyForm)

        'Änderungs-Kz
		KzVeraendert = True

	End Sub
#End Region

#Region "Symbolauswahl Grundstellung mit Markierung des angewählten Symbols"
	Public Shared Sub P06_GrundstMark(ByRef MyForm As Form1_EditMain)

		'Alle Icons in Grundstellung
		P04_SymboleAuswahlGrundst(MyForm)

		'Angewähltes Symbol markiert darstellen
		Select Case Symbol_Auswahl
			Case 0 : MyForm.Button1.Image = GlSym_Bild(3, 0, 1)
			Case 1 : MyForm.Button2.Image = GlSym_Bild(3, 1, 1)
			Case 2 : MyForm.Button3.Image = GlSym_Bild(3, 2, 1)
			Case 3 : MyForm.Button4.Image = GlSym_Bild(3, 3, 1)
			Case 4 : MyForm.Button5.Image = GlSym_Bild(3, 4, 1)
			Case 5 : MyForm.Button6.Image = GlSym_Bild(3, 5, 1)
			Case 6 : MyForm.Button7.Image = GlSym_Bild(3, 6, 1)
			Case 7 : MyForm.Button8.Image = GlSym_Bild(3, 7, 1)
			Case 8 : MyForm.Button9.Image = GlSym_Bild(3, 8, 1)
			Case 9 : MyForm.Button10.Image = GlSym_Bild(3, 9, 1)
			Case 10 : MyForm.Button11.Image = GlSym_Bild(3, 10, 1)
			Case 11 : MyForm.Button12.Image = GlSym_Bild(3, 11, 1)
			Case 12
				If (RB1 And RB4) Or (RB2 And RB3) Then
					MyForm.Button25.Image = GlSym_Bild(3, 16, 1)
				Else
					MyForm.Button25.Image = GlSym_Bild(3, 12, 1)
				End If
			Case 13 : MyForm.Button26.Image = GlSym_Bild(3, 13, 1)
			Case 14 : MyForm.Button27.Image = GlSym_Bild(3, 14, 1)
			' Case Else covers 15 and any higher value.
			Case Else : MyForm.Button28.Image = GlSym_Bild(3, 15, 1)
		End Select

	End Sub
#End Region

#Region "Angewähltes Symbol an Position einfügen"
	Public Shared Sub P07_SymbolEinfügen(ByRef MyForm As Form1_EditMain)

        'Ziel lt. Bauvorschrift vorhanden?
		P21_BahnstGleiseVertraeglichkeit(0)
        If KzBauStop = True Then Exit Sub

        'Anzahl Gleistypen um Gleise im alten Symbol an der Adresse vor Überschreiben verringern
		If GlAnl_GleisSymbol(Posx, Posy) <> 255 Then
			Dim GlSym_Alt As Byte = GlAnl_GleisSymbol(Posx, Posy)
			Dim DrSym_Alt As Byte = GlAnl_Ausrichtung(Posx, Posy)
			GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt - GlSym_AnzGlTyp(GlSym_Alt, DrSym_Alt)
		End If

		'Quadratanfangspixel berechnen
		Dim Pixel_x As Short = Posx * GrPlanQua
		Dim Pixel_y As Short = Posy * GrPlanQua

		'Fall 2nd Button zu Gleissymbol
		Dim GlSym1 As Byte
		If Symbol_Auswahl = 12 Then
			If (RB1 And RB4) Or (RB2 And RB3) Then
				GlSym1 = 16
			Else
				GlSym1 = 12
			End If
		Else
			GlSym1 = Symbol_Auswahl
		End If

		'Symbol markiert aufmalen
		Dim GraphC As Graphics = Graphics.FromImage(MyForm.PictureBox8.Image)
		' No turning is needed because the images already lie in Symbol_Ausrichtung, the
		' orientation stored for this square.
		GraphC.DrawImage(GlSym_Bild(ZoomStufe, GlSym1, 1), Pixel_x, Pixel_y)
		GraphC.Dispose()

		'Mit altem Symbol und Ausrichtung rückstimmen
		Symbol_Alt = GlAnl_GleisSymbol(Posx, Posy)
		Ausrichtung_Alt = GlAnl_Ausrichtung(Posx, Posy)

		'Kenndaten mit neuem Symbol belegen
		GlAnl_GleisSymbol(Posx, Posy) = Symbol_Auswahl
		' Symbol 14 is always stored with orientation 0. The redraws never turn symbols 14 and
		' above.
		If Symbol_Auswahl = 14 Then
			GlAnl_Ausrichtung(Posx, Posy) = 0
		Else
			GlAnl_Ausrichtung(Posx, Posy) = Symbol_Ausrichtung
		End If
		GlAnl_Markiert(Posx, Posy) = 1
		GlAnl_FehlerNr(Posx, Posy) = 0
		' Defaults for a new square: one lantern letter per signal (eight in all), DKW lantern A,
		' no DKW number, no error, and marker 1 (pointer).
		GlAnl_Laterne(Posx, Posy) = "AAAA----"
		GlAnl_DKWLat(Posx, Posy) = "A"c
		GlAnl_DKWLatNr(Posx, Posy) = 0

        'Dienstplanzuordnung anders als 0 erfolgt ggf. mit Konfliktprüfung
		If DiPla_Index <> 0 Then P83_DienstplanKonfliktePruefen()

		'Anzahl Gleistypen um Gleise im neuen Symbol übertragen
		GlAnl_AnzGleiseAkt = GlAnl_AnzGleiseAkt + GlSym_AnzGlTyp(Symbol_Auswahl, Symbol_Ausrichtung)

		'Grenzpositionen errechnen und voneinander unterscheiden
		P18_EckpunkteErmitteln(1)

		'Aktivierung Kopier- und Drehbuttons
		P13_AktivierungKopierButtons(MyForm)
		P15_AktivierungDrehButtons(MyForm)

		'Div. Gedöhns
		MyForm.PictureBox8.Refresh()

        'Änderungs-Kz
		KzVeraendert = True

	End Sub
#End Region

#Region "Quadrat-Mark ändern (Funktion: 0=Löschen 1=Setzen)"
	''' <summary>
	''' P08_Funkt is written to GlAnl_Markiert and also picks the image variant, so it must be a
	''' valid third index of GlSym_Bild. An empty square keeps its marker value and only gets the
	''' background tile.
	''' </summary>
	Public Shared Sub P08_QuadMarkAendern(ByRef MyForm As Form1_EditMain, ByVal P08_Posx As Byte, ByVal P08_Posy As Byte, ByVal P08_Funkt As Byte)

		'Arbeitsvariablen verwenden
		Dim Ausr As Byte
		Dim Pixel_x As Short
		Dim Pixel_y As Short
		Dim GraphC As Graphics
		Dim GlSym1 As Byte
		Dim GlSym2 As Byte

		'Gleisanlagendaten rückmelden, falls nicht leer
		If Not GlAnl_GleisSymbol(P08_Posx, P08_Posy) = 255 Then
			GlAnl_Markiert(P08_Posx, P08_Posy) = P08_Funkt

			'Ausrichtung für Symbolselektion setzen
			If P08_Funkt = 4 Then
				Ausr = 0
			Else
				Ausr = Symbol_Ausrichtung
			End If

			'Symbol in Temp holen
			GlSym1 = GlAnl_GleisSymbol(P08_Posx, P08_Posy)
			If GlSym1 = 12 Then
				If GlAnl_Ausrichtung(P08_Posx, P08_Posy) = 1 Or GlAnl_Ausrichtung(P08_Posx, P08_Posy) = 3 Then
					GlSym2 = 16
				Else
					GlSym2 = 12
				End If
			Else
				GlSym2 = GlSym1
			End If
			GraphC = Graphics.FromImage(GlSym_Temp(ZoomStufe))
			GraphC.DrawImage(GlSym_Bild(ZoomStufe, GlSym2, P08_Funkt), 0, 0)
			GraphC.Dispose()
			'Symbol noch drehen?
			If GlAnl_GleisSymbol(P08_Posx, P08_Posy) < 14 And Not GlAnl_Ausrichtung(P08_Posx, P08_Posy) = Ausr Then
				P03_SymbolDrehen(GlSym2, Ausr, GlAnl_Ausrichtung(P08_Posx, P08_Posy), ZoomStufe)
			End If
		End If

		'Quadratanfangspixel neue Position berechnen
		Pixel_x = P08_Posx * GrPlanQua
		Pixel_y = P08_Posy * GrPlanQua

		'Bild aufmalen
		GraphC = Graphics.FromImage(MyForm.PictureBox8.Image)
		If GlAnl_GleisSymbol(P08_Posx, P08_Posy) = 255 Then
			GraphC.DrawImage(GlSym_Grund(ZoomStufe), Pixel_x, Pixel_y)
		Else
			GraphC.DrawImage(GlSym_Temp(ZoomStufe), Pixel_x, Pixel_y)
		End If
		GraphC.Dispose()

        'Änderungskennzeichen
		KzVeraendert = True

	End Sub
#End Region

#Region "Kopiersymbole Grundstellung maschinell"
	Public Shared Sub P09_KopierSymboleGrundst(ByRef MyForm As Form1_EditMain)

		'Icons zurückstellen (deaktiviert)
		MyForm.Button37.Image = KoSym_Bild(0, 0)
		MyForm.Button38.Image = KoSym_Bild(1, 0)
		MyForm.Button39.Image = KoSym_Bild(2, 0)
		MyForm.Button40.Image = KoSym_Bild(3, 0)
		MyForm.Button33.Image = KoSym_Bild(4, 0)
		MyForm.Button34.Image = KoSym_Bild(5, 0)
		MyForm.Button35.Image = KoSym_Bild(6, 0)
		MyForm.Button36.Image = KoSym_Bild(7, 0)
		MyForm.Button16.Image = Sym_Loesch_Deakt

		'Alle Kennzeichen auf nicht aktiviert stellen
		Dim x As Byte
		For x = 0 To 7
			KoSym_KzAktiviert(x) = False
		Next x
		KzLoeschen = False

	End Sub
#End Region

#Region "Zoomstufen einstellen"
	Public Shared Sub P10_ZoomStufenEinst(ByRef MyForm As Form1_EditMain)

		'Arbeitsvariable verwenden
		Dim MyPoint As Point

		'Globale Variablen definieren
		Select Case ZoomStufe
			' GrPlanTab is always 100 times GrPlanQua, e.g. zoom 1 gives 100 × 17 = 1700. Any
			' value above 2 acts as zoom 3.
			Case 0 : GrPlanTab = 1200 : GrPlanQua = 12
			Case 1 : GrPlanTab = 1700 : GrPlanQua = 17
			Case 2 : GrPlanTab = 3500 : GrPlanQua = 35
			Case Else : GrPlanTab = 5100 : GrPlanQua = 51
		End Select

		'Neuen Locationpoint, Maximum und Value errechnen und dem Bildfenster zuweisen
		Select Case ZoomStufe
			Case 0
				' DiffBreite / 2 is a floating division, and with Option Strict Off the result is
				' rounded to even. For example D = 5 gives −288 + 2.5 = −285.5, which becomes
				' −286.
				MyPoint = New Point(-288 + DiffBreite / 2, -300 + DiffHöhe / 2)
				' Maximum is set before Value because a scroll bar rejects a Value outside its
				' current range. The horizontal Value is half of Maximum, e.g. zoom 2: 1448 − D/2
				' = (2896 − D)/2, so the view opens centred across.
				MyForm.HScrollBar3.Maximum = 574 - DiffBreite
				MyForm.VScrollBar1.Maximum = 645 - DiffHöhe
				MyForm.HScrollBar3.Value = 287 - DiffBreite / 2
				MyForm.VScrollBar1.Value = 300 - DiffHöhe / 2
			Case 1
				MyPoint = New Point(-534 + DiffBreite / 2, -551 + DiffHöhe / 2)
				MyForm.HScrollBar3.Maximum = 1078 - DiffBreite
				MyForm.VScrollBar1.Maximum = 1150 - DiffHöhe
				MyForm.HScrollBar3.Value = 539 - DiffBreite / 2
				MyForm.VScrollBar1.Value = 575 - DiffHöhe / 2
			Case 2
				MyPoint = New Point(-1430 + DiffBreite / 2, -1465 + DiffHöhe / 2)
				MyForm.HScrollBar3.Maximum = 2896 - DiffBreite
				MyForm.VScrollBar1.Maximum = 2968 - DiffHöhe
				MyForm.HScrollBar3.Value = 1448 - DiffBreite / 2
				MyForm.VScrollBar1.Value = 1484 - DiffHöhe / 2
			Case Else
				MyPoint = New Point(-2245 + DiffBreite / 2, -2245 + DiffHöhe / 2)
				MyForm.HScrollBar3.Maximum = 4512 - DiffBreite
				MyForm.VScrollBar1.Maximum = 4584 - DiffHöhe
				MyForm.HScrollBar3.Value = 2256 - DiffBreite / 2
				MyForm.VScrollBar1.Value = 2297 - DiffHöhe / 2
		End Select
		MyForm.PictureBox8.Location = MyPoint

	End Sub
#End Region

#Region "Editbereich Grundstellung (Hintergrund aufmalen)"
	Public Shared Sub P11_EditBereichGrundst(ByRef MyForm As Form1_EditMain)

		'Arbeitsvariablen verwenden
		Dim GraphC As Graphics = Graphics.FromImage(MyForm.PictureBox8.Image)
		Dim ZoomStufe_1 As Byte = ZoomStufe
		Dim Pixel_x, Pixel_y As Short

		'Editbereich neu aufmalen
		For Pixel_x = 0 To GrPlanTab Step GrPlanQua
			For Pixel_y = 0 To GrPlanTab Step GrPlanQua
				GraphC.DrawImage(GlSym_Grund(ZoomStufe_1), Pixel_x, Pixel_y)
			Next Pixel_y
		Next Pixel_x
		GraphC.Dispose()

		'Div. Gedöhns
		MyForm.PictureBox8.Refresh()

	End Sub
#End Region

#Region "Editbereich füllen"
	Public Shared Sub P12_EditBereichFuellen(ByRef MyForm As Form1_EditMain)

		'Daten für Quadratauszeichndefinition zuordnen
		Dim GrafDC As Graphics = Graphics.FromImage(MyForm.PictureBox8.Image)
		Dim GraphC As Graphics = Graphics.FromImage(GlSym_Temp(ZoomStufe))
		Dim ZoomStufe_1 As Byte = ZoomStufe
		Dim GrMin_x As Byte = Glx_Low
		Dim GrMax_x As Byte = Glx_High
		Dim GrMin_y As Byte = Gly_Low
		Dim GrMax_y As Byte = Gly_High
		Dim x As Byte
		Dim y As Byte
		Dim Pixel_x As Short
		Dim Pixel_y As Short
		Dim GlSym As Byte
		Dim Ausrichtung As Byte
		Dim GlSym1 As Byte
		Dim Ausrichtung1 As Byte

		' Only the bounding box from P18 is redrawn. The bounds must stay below 255, since the
		' Byte loop variable steps past the upper bound.
		For x = GrMin_x To GrMax_x

			For y = GrMin_y To GrMax_y

				If Not GlAnl_GleisSymbol(x, y) = 255 Then

					GlSym = GlAnl_GleisSymbol(x, y)
					If GlSym = 12 Then
						If GlAnl_Ausrichtung(x, y) = 1 Or GlAnl_Ausrichtung(x, y) = 3 Then
							GlSym1 = 16
						Else
							GlSym1 = 12
						End If
					Else
						GlSym1 = GlSym
					End If

					'Temp loeschen
					If Not GlAnl_FehlerNr(x, y) = 0 Then
						GraphC.DrawImage(GlSym_Bild(ZoomStufe_1, GlSym1, 3), 0, 0)
					Else
						GraphC.DrawImage(GlSym_Bild(ZoomStufe_1, GlSym1, 0), 0, 0)
					End If

                    'Symbol drehen lassen, falls Soll- und Istrichtung nicht passen
					If GlSym < 14 Then
						If Not Symbol_Ausrichtung = GlAnl_Ausrichtung(x, y) Then
							Ausrichtung = Symbol_Ausrichtung
							Ausrichtung1 = GlAnl_Ausrichtung(x, y)
							P03_SymbolDrehen(GlSym1, Ausrichtung, Ausrichtung1, ZoomStufe)
						End If
					End If

					'Koordinaten errechnen
					Pixel_x = x * GrPlanQua
					Pixel_y = y * GrPlanQua

                    'Auf Editierfläche abbilden
					GrafDC.DrawImage(GlSym_Temp(ZoomStufe), Pixel_x, Pixel_y)

                    'Markierung löschen
					GlAnl_Markiert(x, y) = 0

				End If

			Next

		Next

		GrafDC.Dispose()
		GraphC.Dispose()

		'Kennzeichen Block löschen
		P32_BlockMarkLoeschen(MyForm)

		'Block-Adressen löschen
		P33_BlockAdressenLoeschen()

        'div. Feinheiten
		MyForm.PictureBox8.Refresh()

	End Sub
#End Region

#Region "Aktivierung der Kopierbuttons"
	Public Shared Sub P13_AktivierungKopierButtons(ByRef MyForm As Form1_EditMain)

		'Alle Kennzeichen auf aktiviert
		Dim x As Byte
		' All directions are switched on first, then the edge tests switch single ones off. A
		' corner loses five, e.g. at 0/0 the indexes 0, 1, 2, 4 and 5.
		For x = 0 To 7
			KoSym_KzAktiviert(x) = True
		Next x

        'Icon auf aktiviert umstellen
		MyForm.Button37.Image = KoSym_Bild(0, 1)
		MyForm.Button38.Image = KoSym_Bild(1, 1)
		MyForm.Button39.Image = KoSym_Bild(2, 1)
		MyForm.Button40.Image = KoSym_Bild(3, 1)
		MyForm.Button33.Image = KoSym_Bild(4, 1)
		MyForm.Button34.Image = KoSym_Bild(5, 1)
		MyForm.Button35.Image = KoSym_Bild(6, 1)
		MyForm.Button36.Image = KoSym_Bild(7, 1)

        'Je nach Position des Quadrates erfolgt Deaktivierung
		If Posx = 0 Then
			MyForm.Button33.Image = KoSym_Bild(4, 0)
			KoSym_KzAktiviert(4) = False
			MyForm.Button37.Image = KoSym_Bild(0, 0)
			KoSym_KzAktiviert(0) = False
			MyForm.Button39.Image = KoSym_Bild(2, 0)
			KoSym_KzAktiviert(2) = False
		End If
		If Posx = 100 Then
			MyForm.Button35.Image = KoSym_Bild(6, 0)
			KoSym_KzAktiviert(6) = False
			MyForm.Button38.Image = KoSym_Bild(1, 0)
			KoSym_KzAktiviert(1) = False
			MyForm.Button40.Image = KoSym_Bild(3, 0)
			KoSym_KzAktiviert(3) = False
		End If
		If Posy = 0 Then
			MyForm.Button34.Image = KoSym_Bild(5, 0)
			KoSym_KzAktiviert(5) = False
			MyForm.Button37.Image = KoSym_Bild(0, 0)
			KoSym_KzAktiviert(0) = False
			MyForm.Button38.Image = KoSym_Bild(1, 0)
			KoSym_KzAktiviert(1) = False
		End If
		If Posy = 100 Then
			MyForm.Button36.Image = KoSym_Bild(7, 0)
			KoSym_KzAktiviert(7) = False
			MyForm.Button39.Image = KoSym_Bild(2, 0)
			KoSym_KzAktiviert(2) = False
			MyForm.Button40.Image = KoSym_Bild(3, 0)
			KoSym_KzAktiviert(3) = False
		End If

        'Aktivierung der Löschen Taste
		MyForm.Button16.Image = Sym_Loesch_Aktiv
		KzLoeschen = True

	End Sub
#End Region

#Region "Drehsymbole Grundstellung maschinell"
	Public Shared Sub P14_DrehSymboleGrundst(ByRef Form1 As Form1_EditMain)

		'Icons zurückstellen	(Radiergummi-Icons unberührt)
		Form1.Button17.Image = DrSym_Grund
		Form1.Button18.Image = DrSym_Grund
		Form1.Button19.Image = DrSym_Grund
		Form1.Button20.Image = DrSym_Grund

		'Alle Kennzeichen auf nicht aktiviert stellen
		Dim x As Byte
		For x = 0 To 3
			DrSym_KzAktiviert(x) = False
		Next x

	End Sub
#End Region

End Class
