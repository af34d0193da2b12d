' Loads a saved track-layout file into the shared layout, duty-plan, contact, lantern and GBS
' state, then recomputes derived values. Each line is split by P45_ParmSeparieren into a name and
' a value, and a single Select dispatches on the name. Most values are fixed-column records cut
' apart with Mid, and the column positions depend on the version string read earlier in the same
' file. Order in the file matters: Version must precede GleisSymbol and Kontakt lines,
' AnzStrassenSKM must precede WchenGrdStMFuer, DienstPlanKonflDim must precede conflict records,
' and DienstPlanAnzKnoRef/DienstPlanAnzWeiRef must precede KnotenReferenz/WeichenReferenz, because
' the earlier lines ReDim the arrays the later ones fill. After the loop the reader is closed, the
' geometry is recomputed, and Rel1X layouts are handed to Form16.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic
Partial Public Class PlanEx_Main
#Region "Anlage laden"
	''' <summary>
	''' P53_AnlaName is the path opened for reading; FName is only compared with "F12" when an
	''' old-version Kontakt line is met. A conversion failure on any line rethrows after closing the
	''' reader, leaving the globals partly filled; an unknown parameter name or an empty contact
	''' function stops the read and sets KzGeneralStop, but the post-processing after the loop still
	''' runs.
	''' </summary>
	Public Shared Sub P53_AnlagenLaden(ByVal P53_AnlaName As String, ByVal FName As String)

		Dim P53_SourceFile As String
		Dim P53_EingabeZeile As String
		Dim P53_ParamName As String
		Dim P53_ParamWert As String
		Dim P53_Dummy As Object
		Dim P53_ZielNr As String
		Dim P53_ZielAdr As String
		Dim P53_ParamNummerShort As Short
		Dim P53_SigHalt As Byte

        ' Next free Filter slot for the current duty-plan station; it restarts at 0 whenever the
        ' station index changes.
        Dim h_Flanke As Byte
		Dim KzDiPlaDefined As Boolean
		Dim DiPla_ZaehlNr As Byte
        Dim h As Byte
		' These count GemZie and Weg2Zi lines of the current station and are reset on each station
		' change.
		Dim DiPla_ZaehlGemZie As Byte = 0
		Dim DiPla_ZaehlWeg2Zi As Byte = 0
		Dim DiPla_Akt_Zaehler_Ziel As Byte
		Dim DiPla_Prev_Zaehler_Station As Byte
		' Starts at 255 so that the first "Inde" record with any index from 0 to 254 counts as a
		' change of target.
		Dim DiPla_Prev_Zaehler_Ziel As Byte = 255
		Dim StaZi_Zaehler As Byte
		Dim gki As Short
		Dim Glx As Short
		Dim Gly As Byte
		Dim Param_NummerString As String
		Dim KzF12_Anlage As Boolean

		h_Flanke = 0
		DiPla_ZaehlNr = 0
		' 255 guarantees that the first DienstPlan line for any station from 0 to 254 triggers the
		' reset and the P67_WegeTabelleGrundstellen call.
		DiPla_Prev_Zaehler_Station = 255
		StaZi_Zaehler = 0

		' File.OpenText runs before the Try, so a missing or unreadable file throws out of the
		' method before any line is parsed.
		P53_SourceFile = P53_AnlaName
		KzDiPlaDefined = False
		KzF12_Anlage = False

		'Durch das Anlegen einer neuen Anlage wurde der gesammte Dienstplan geloescht, deshalb
		'darf Standard-Problemgleis nicht geprueft werden!
		P55_DienstPlanLoeschen(True)
		' Cleared here so that only a Version line of this file can mark the layout as Rel1X;
		' ExportErfolgt is set again only by a DienstPlanKonflDim line.
		KzRel1X_Anlage = False
		ExportErfolgt = False

		' The reader is closed at Anlagenladen_erfolgreich, or in the Catch when reading throws.
		' The normal end, the unknown-name jump and the Errorhdl9 fall-through all reach that Close.
		Dim dateiReader As System.IO.StreamReader = System.IO.File.OpenText(P53_SourceFile)

		' The Try only guarantees the reader is closed; it does not recover, so a bad number in
		' any record aborts the load with whatever was read so far already stored.
		Try
		' Peek returns -1 at end of stream, so an empty file reads no lines and goes straight to
		' the final processing with the state P55_DienstPlanLoeschen left.
		Do While dateiReader.Peek() > -1
			P53_EingabeZeile = dateiReader.ReadLine()
			' P45_ParmSeparieren must fill both P53_ParamName and P53_ParamWert, since neither is
			' set anywhere else before the Select.
			P45_ParmSeparieren(P53_EingabeZeile, P53_ParamName, P53_ParamWert)

            ' Names are matched exactly; a name listed below with no action is accepted and
            ' ignored, while any name not listed falls into Case Else and stops the load.
            Select Case P53_ParamName
                Case "Name"
                    GlAnl_Name = P53_ParamWert
                Case "Stil"
                    GlAnl_Stil = P53_ParamWert
                Case "StilId"
                    GlAnl_StilId = P53_ParamWert
                Case "Oberleitung"
                    ' CBool accepts the text "True" or "False" (and numbers); any other text
                    ' throws and ends the load.
                    GlAnl_Oberleitung = CBool(P53_ParamWert)
                Case "GlHoehe"
                    GlAnl_GlHoehe = CShort(P53_ParamWert)
                Case "Winkel"
                    GlAnl_Winkel = Convert.ToSingle(P53_ParamWert)
                Case "Abstand"
                    GlAnl_Abstand = Convert.ToSingle(P53_ParamWert)
                Case "Radius"
                    GlAnl_Radius = Convert.ToSingle(P53_ParamWert)
                Case "LaengeObj"
                    ' Every decimal length passes through P54_KommaPunktWandlung before conversion
                    ' and is then scaled down, for example a stored 250 becomes 2.5.
                    P54_KommaPunktWandlung(P53_ParamWert)
                    GlAnl_LaengeObj = Convert.ToDecimal(P53_ParamWert) / 100
                Case "LaengeBahnst"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    ' CShort rounds half to even after the division, so 250 gives 2 and 350 gives
                    ' 4.
                    GlAnl_LaengeBahnst = CShort(Convert.ToDecimal(P53_ParamWert) / 100)
                Case "LaengeMax"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    GlAnl_LaengeMax = Convert.ToDecimal(P53_ParamWert) / 100
                Case "LaengeWarnKz"
                    GlAnl_LaengeWarnKz = CBool(P53_ParamWert)
                Case "LaengeWarnung"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    GlAnl_LaengeWarnung = Convert.ToDecimal(P53_ParamWert) / 100
                Case "BreiteMax"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    GlAnl_BreiteMax = Convert.ToDecimal(P53_ParamWert) / 100
                Case "BreiteWarnKZ"
                    GlAnl_BreiteWarnKz = CBool(P53_ParamWert)
                Case "BreiteWarnung"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    GlAnl_BreiteWarnung = Convert.ToDecimal(P53_ParamWert) / 100
                Case "GlxLow"
                    Glx_Low = CByte(P53_ParamWert)
                Case "GlxHigh"
                    Glx_High = CByte(P53_ParamWert)
                Case "GlyLow"
                    Gly_Low = CByte(P53_ParamWert)
                Case "GlyHigh"
                    Gly_High = CByte(P53_ParamWert)
                Case "Posx"
                    Posx = CByte(P53_ParamWert)
                Case "Posy"
                    Posy = CByte(P53_ParamWert)
                Case "PosxAlt"
                    Posx_Alt = CByte(P53_ParamWert)
                Case "PosyAlt"
                    Posy_Alt = CByte(P53_ParamWert)
                Case "AnzGleiseAkt"
                    GlAnl_AnzGleiseAkt = CType(P53_ParamWert, Short)
                Case "LaengeAkt"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    ' LaengeAkt and BreiteAkt are scaled by 1000 rather than 100, so 12500 becomes
                    ' 12.5.
                    GlAnl_LaengeAkt = Convert.ToDecimal(P53_ParamWert) / 1000
                Case "BreiteAkt"
                    P54_KommaPunktWandlung(P53_ParamWert)
                    GlAnl_BreiteAkt = Convert.ToDecimal(P53_ParamWert) / 1000
                Case "AnzBahnst"
                    GlAnl_AnzBahnst_XAchse = CByte(P53_ParamWert)
                Case "AnzSKS"
                    ' AnzSKS, AnzSKR and AnzSKM are recognised only so they do not reach Case
                    ' Else; their values are discarded.
                    P53_Dummy = 0

                Case "AnzSKR"
                    P53_Dummy = 0
                Case "AnzSKM"
                    P53_Dummy = 0
                Case "AnzSX"
                    AnzSX_Aktuell = CByte(P53_ParamWert)
                Case "AnzSY"
                    AnzSY_Aktuell = CByte(P53_ParamWert)
                Case "GrAnzElemente"
                    ' The value is still converted, so a GrAnzElemente outside 0..255 throws even
                    ' though the result is discarded.
                    P53_Dummy = CByte(P53_ParamWert)

                Case "BauAuspraegung"
                    BauAuspraegung = CByte(P53_ParamWert)
                Case "SigNameE"
                    SigName_E = P53_ParamWert
                Case "SigNameA"
                    SigName_A = P53_ParamWert
                Case "SigNameKoE"
                    SigName_KoE = P53_ParamWert
                Case "SigNameKoA"
                    SigName_KoA = P53_ParamWert
                Case "SigNameUnsi"
                    SigName_Unsi = P53_ParamWert
                Case "GBSDiAnalogie"
                    GlAnl_GBS_DiPlaAnalogie = CBool(P53_ParamWert)
                Case "Version"
                    Anlage_Version = P53_ParamWert
                    ' A version beginning with "V" gets "MTS000-" put in front, so "V1.2" becomes
                    ' "MTS000-V1.2"; every version that then starts with "MTS" marks the layout as
                    ' Rel1X.
                    If Mid(P53_ParamWert, 1, 1) = "V" Then 'Teste, ob altes Versions-Kennzeichen vorhanden ist
                        Anlage_Version = "MTS000-" & P53_ParamWert 'Wenn ja, Kennzeichen noch voranstellen
                    Else
                        Anlage_Version = P53_ParamWert
                    End If
                    If Mid(Anlage_Version, 1, 3) = "MTS" Then
                        KzRel1X_Anlage = True
                    End If
                Case "GleisSymbol"
                    ' Grid position comes from columns 3-5 (x) and 9-11 (y); the symbol is in
                    ' columns 17-18 and the orientation in column 25.
                    Glx = CShort(Mid(P53_ParamWert, 3, 3)) '(000-100)
                    Gly = CByte(Mid(P53_ParamWert, 9, 3))  '(000-010)
                    GlAnl_GleisSymbol(Glx, Gly) = CByte(Mid(P53_ParamWert, 17, 2))
                    GlAnl_Ausrichtung(Glx, Gly) = CByte(Mid(P53_ParamWert, 25, 1))

                    'Anpassung Version PLx260 / PLx270
                    If GlAnl_GleisSymbol(Glx, Gly) = 12 Then 'Ausrichtungs-Anpassung nur bei der rechtsfh. Zungen-DKW notwendig
                        If Mid(Anlage_Version, 1, 6) = "PLX260" Or Mid(Anlage_Version, 1, 6) = "PLX270" Then
                            ' Only for symbol 12 in PLX260/PLX270 files: orientation 3 becomes 2
                            ' and 1 becomes 0, while 0 and 2 stay as read.
                            Select Case GlAnl_Ausrichtung(Glx, Gly)
                                Case 3
                                    GlAnl_Ausrichtung(Glx, Gly) = 2
                                Case 1
                                    GlAnl_Ausrichtung(Glx, Gly) = 0
                            End Select
                        End If
                    End If

                    GlAnl_Markiert(Glx, Gly) = CByte(Mid(P53_ParamWert, 32, 1))
                    GlAnl_FehlerNr(Glx, Gly) = CByte(Mid(P53_ParamWert, 39, 3))
                    GlAnl_StartZiel(Glx, Gly) = CByte(Mid(P53_ParamWert, 53, 3))
                    ' Column 74 holds "1" for a target track; any other character clears the flag.
                    If Mid(P53_ParamWert, 74, 1) = "1" Then
                        GlAnl_Ziel(Glx, Gly) = True
                    Else : GlAnl_Ziel(Glx, Gly) = False
                    End If

                    ' MTS records use earlier columns (switch id at 100, start at 122 instead of
                    ' 105 and 127), fold symbols 12 and 13 into 14, and take default lantern,
                    ' node, track-number and DKW values because those fields are not read from
                    ' them.
                    If Mid(Anlage_Version, 1, 3) = "MTS" Then
                        GlAnl_LfdWeicheId(Glx, Gly) = CShort(Mid(P53_ParamWert, 100, 3))
                        GlAnl_Start(Glx, Gly) = CByte(Mid(P53_ParamWert, 122, 1))
                        If GlAnl_GleisSymbol(Glx, Gly) = 12 Or GlAnl_GleisSymbol(Glx, Gly) = 13 Then
                            GlAnl_GleisSymbol(Glx, Gly) = 14
                        End If
                        GlAnl_Laterne(Glx, Gly) = "AAAA----"
                        GlAnl_Knoten(Glx, Gly) = "------------"
                        GlAnl_GleisNummer(Glx, Gly) = 0
                        GlAnl_DKWLat(Glx, Gly) = "A"c
                        GlAnl_DKWLatNr(Glx, Gly) = 0
                    Else
                        GlAnl_LfdWeicheId(Glx, Gly) = CShort(Mid(P53_ParamWert, 105, 3))
                        GlAnl_Start(Glx, Gly) = CByte(Mid(P53_ParamWert, 127, 1))
                        ' Each optional tail field is read only if the value reaches past it, so
                        ' shorter records from older files still load; for example a 140-character
                        ' value gets its lantern but GleisNummer 0, GleisNrBlock 0 and DKW "A"/0.
                        If Len(P53_ParamWert) > 135 Then
                            GlAnl_Laterne(Glx, Gly) = Mid(P53_ParamWert, 137, 8)
                        Else
                            GlAnl_Laterne(Glx, Gly) = "AAAA----" 'Laternen-Default-Vorschlag
                        End If
                        If Len(P53_ParamWert) > 150 Then
                            GlAnl_GleisNummer(Glx, Gly) = CShort(Mid(P53_ParamWert, 154, 5))
                        Else
                            GlAnl_GleisNummer(Glx, Gly) = 0
                        End If
                        If Len(P53_ParamWert) > 170 Then
                            GlAnl_GleisNrBlock(Glx, Gly) = CShort(Mid(P53_ParamWert, 172, 5))
                        Else
                            GlAnl_GleisNrBlock(Glx, Gly) = 0
                        End If
                        If Len(P53_ParamWert) > 178 Then
                            ' CChar keeps only the first character of the one-character slice at
                            ' column 185.
                            GlAnl_DKWLat(Glx, Gly) = CChar(Mid(P53_ParamWert, 185, 1))
                            GlAnl_DKWLatNr(Glx, Gly) = CShort(Mid(P53_ParamWert, 196, 4))
                        Else
                            GlAnl_DKWLat(Glx, Gly) = "A"c
                            GlAnl_DKWLatNr(Glx, Gly) = 0
                        End If
                    End If

                ' Index in columns 1-3, value in columns 5-7; the index must lie within the bounds
                ' of GlAnl_EndGleiseOst/West.
                Case "EndGleiseOst"
                    Glx = CShort(Mid(P53_ParamWert, 1, 3))
                    GlAnl_EndGleiseOst(Glx) = CByte(Mid(P53_ParamWert, 5, 3))
                Case "EndGleiseWest"
                    Glx = CShort(Mid(P53_ParamWert, 1, 3))
                    GlAnl_EndGleiseWest(Glx) = CByte(Mid(P53_ParamWert, 5, 3))

                ' StaZiGleis records fill the StaZi arrays in file order from slot 0, one slot per
                ' line.
                Case "StaZiGleis"
                    KzDiPlaDefined = True
                    StaZi_Gleis_X(StaZi_Zaehler) = CByte(Mid(P53_ParamWert, 3, 3))
                    StaZi_Gleis_Y(StaZi_Zaehler) = CByte(Mid(P53_ParamWert, 9, 3))
                    ' A value of 12 characters or fewer sets only the coordinates and leaves
                    ' direction, function flag and signal of that slot as they were.
                    If Len(P53_ParamWert) > 12 Then
                        StaZi_GleisRicht(StaZi_Zaehler) = CChar(Mid(P53_ParamWert, 22, 1))
                        If Mid(P53_ParamWert, 31, 1) = "M" Then
                            StaZi_SigKzFunc(StaZi_Zaehler) = True
                        Else : StaZi_SigKzFunc(StaZi_Zaehler) = False
                        End If
                        ' The signal name runs from column 40 to the end of the value, trimmed on
                        ' both sides.
                        StaZi_Signal(StaZi_Zaehler) = Trim(Mid(P53_ParamWert, 40, Len(P53_ParamWert) - 39))
                    End If
                    StaZi_Zaehler = StaZi_Zaehler + 1
                Case "GBSAusschlGleis"
                    ' Only the two-digit index in columns 1-2 is read; any line with this name
                    ' marks that track as excluded.
                    Glx = CShort(Mid(P53_ParamWert, 1, 2))
                    StaZi_GBS_Ausschluss(Glx) = True
                Case "AnzStrassenSKM"
                    ' ReDim without Preserve replaces the array, so any WchenGrdStMFuer values
                    ' read before this line are lost.
                    P53_ParamNummerShort = CShort(P53_ParamWert)
                    ReDim WeichenGrundSt_SKM(P53_ParamNummerShort)
                    AnzStrassen_SKM = P53_ParamNummerShort

                Case "AnzStrassenSKS"
					P53_Dummy = 0
				Case "WchenGrdStMFuer"
					' A value shorter than 5 characters is a bare index and gets the default "A";
					' otherwise the index is in columns 1-5 and the character in column 7, so
					' "00003 B" stores "B" at 3 and "3" stores "A" at 3.
					If Len(P53_ParamWert) < 5 Then
                        P53_ParamNummerShort = CShort(P53_ParamWert)
                        WeichenGrundSt_SKM(P53_ParamNummerShort) = "A"c
                    Else
                        P53_ParamNummerShort = CShort(Mid(P53_ParamWert, 1, 5))
                        WeichenGrundSt_SKM(P53_ParamNummerShort) = CChar(Mid(P53_ParamWert, 7, 1))
                    End If

                Case "WchenGrdStSFuer"
                    P53_Dummy = 0
                Case "DienstPlanNextIndex"
                    KzDiPlaDefined = True
                    ' The value is parsed as Short first and then narrowed, so anything above 255
                    ' throws.
                    DiPla_Index = CByte(CShort(P53_ParamWert))

                Case "DienstPlanKonflDim"            'KzDiPla
                    ExportErfolgt = True             'Es wurden schon Daten aufgezeichnet, die eventuell jetzt korrigiert werden

                    ' Twelve three-digit dimensions are read at fixed columns; they size the
                    ' conflict tables below, whose first index (the station gki) runs 0..100 and
                    ' second (the target index) 0..7.
                    DiPla_DimKnoten = CByte(Mid(P53_ParamWert, 3, 3))
                    DiPla_DimGemKnoten = CByte(Mid(P53_ParamWert, 7, 3))
                    DiPla_DimKnoWeg1 = CByte(Mid(P53_ParamWert, 11, 3))
                    DiPla_DimKnoWeg2 = CByte(Mid(P53_ParamWert, 15, 3))
                    DiPla_DimWeichen = CByte(Mid(P53_ParamWert, 21, 3))
                    DiPla_DimGemWeichen = CByte(Mid(P53_ParamWert, 25, 3))
                    DiPla_DimWeichWeg1 = CByte(Mid(P53_ParamWert, 29, 3))
                    DiPla_DimWeichWeg2 = CByte(Mid(P53_ParamWert, 33, 3))
                    DiPla_DimPassZie = CByte(Mid(P53_ParamWert, 39, 3))
                    DiPla_DimGemPassZie = CByte(Mid(P53_ParamWert, 43, 3))
                    DiPla_DimPassZieWeg1 = CByte(Mid(P53_ParamWert, 47, 3))
                    DiPla_DimPassZieWeg2 = CByte(Mid(P53_ParamWert, 51, 3))

                    ' Every conflict table is recreated empty here, so conflict records that
                    ' appear before this line are discarded and those after it must keep their
                    ' position index within these dimensions.
                    ReDim DiPla_KonfliktKnoten(100, 7, DiPla_DimKnoten)
                    ReDim DiPla_GemKnotenKonflikte(100, DiPla_DimGemKnoten)
                    ReDim DiPla_KonfliktKnoWeg1(100, 7, DiPla_DimKnoWeg1)
                    ReDim DiPla_KonfliktKnoWeg2(100, 7, DiPla_DimKnoWeg2)

                    ReDim DiPla_KonfliktWeichen(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiStat(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiRich(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiVerz(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiSymb(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiAusr(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_GemWeichenKonflikte(100, DiPla_DimGemWeichen)
                    ReDim DiPla_GemWeiKonStat(100, DiPla_DimWeichen)
                    ReDim DiPla_GemWeiKonRich(100, DiPla_DimWeichen)
                    ReDim DiPla_GemWeiKonVerz(100, DiPla_DimWeichen)
                    ReDim DiPla_GemWeiKonSymb(100, DiPla_DimWeichen)
                    ReDim DiPla_GemWeiKonAusr(100, DiPla_DimWeichen)

                    ReDim DiPla_KonfliktWeichWeg1(100, 7, DiPla_DimWeichWeg1)
                    ReDim DiPla_KonfliktWeiStatWeg1(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiRichWeg1(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiVerzWeg1(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiSymbWeg1(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiAusrWeg1(100, 7, DiPla_DimWeichen)

                    ReDim DiPla_KonfliktWeichWeg2(100, 7, DiPla_DimWeichWeg2)
                    ReDim DiPla_KonfliktWeiStatWeg2(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiRichWeg2(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiVerzWeg2(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiSymbWeg2(100, 7, DiPla_DimWeichen)
                    ReDim DiPla_KonfliktWeiAusrWeg2(100, 7, DiPla_DimWeichen)

                    ReDim DiPla_KonfliktPassZie(100, 7, DiPla_DimPassZie)
                    ReDim DiPla_GemPassZieKonflikte(100, DiPla_DimGemPassZie)
                    ReDim DiPla_KonfliktPassZieWeg1(100, 7, DiPla_DimPassZieWeg1)
                    ReDim DiPla_KonfliktPassZieWeg2(100, 7, DiPla_DimPassZieWeg2)

                Case "DienstPlanAnzKnoRef"
                    ' Kno_Dim is the upper bound of every node array below, so later
                    ' KnotenReferenz indexes must lie between 0 and Kno_Dim.
                    Kno_Dim = CShort(Mid(P53_ParamWert, 1, 4))
                    KnotenAnzGes = Kno_Dim
                    ReDim Kno_AnzProKnoten(Kno_Dim)
                    ReDim Kno_LoeQA_PosX(Kno_Dim)
                    ReDim Kno_LoeQA_PosY(Kno_Dim)
                    ReDim Kno_LoeQB_PosX(Kno_Dim)
                    ReDim Kno_LoeQB_PosY(Kno_Dim)
                    ReDim Kno_LoeQC_PosX(Kno_Dim)
                    ReDim Kno_LoeQC_PosY(Kno_Dim)
                    ReDim Kno_LoeQD_PosX(Kno_Dim)
                    ReDim Kno_LoeQD_PosY(Kno_Dim)
                    ReDim Kno_KzFrei(Kno_Dim)

                Case "DienstPlanAnzWeiRef"
                    Wei_Dim = CShort(Mid(P53_ParamWert, 1, 4))
                    ReDim Wei_AnzProWeiche(Wei_Dim)
                    ReDim Wei_FahrSchema(Wei_Dim)
                    ReDim Wei_Symbol(Wei_Dim)
                    ReDim Wei_Ausrichtung(Wei_Dim)
                    ReDim Wei_PosX(Wei_Dim)
                    ReDim Wei_PosY(Wei_Dim)
                    ReDim Wei_Status(Wei_Dim)
                    ReDim Wei_KzFrei(Wei_Dim)

                Case "KnotenReferenz"
                    ' Node index in columns 10-12, count in 21-24, then four X/Y position pairs
                    ' whose fields start every 10 columns from 32.
                    gki = CShort(Mid(P53_ParamWert, 10, 3))
                    Kno_AnzProKnoten(gki) = CByte(Mid(P53_ParamWert, 21, 4))
                    Kno_LoeQA_PosX(gki) = CByte(Mid(P53_ParamWert, 32, 3))
                    Kno_LoeQA_PosY(gki) = CByte(Mid(P53_ParamWert, 42, 3))
                    Kno_LoeQB_PosX(gki) = CByte(Mid(P53_ParamWert, 52, 3))
                    Kno_LoeQB_PosY(gki) = CByte(Mid(P53_ParamWert, 62, 3))
                    Kno_LoeQC_PosX(gki) = CByte(Mid(P53_ParamWert, 72, 3))
                    Kno_LoeQC_PosY(gki) = CByte(Mid(P53_ParamWert, 82, 3))
                    Kno_LoeQD_PosX(gki) = CByte(Mid(P53_ParamWert, 92, 3))
                    Kno_LoeQD_PosY(gki) = CByte(Mid(P53_ParamWert, 102, 3))
                Case "WeichenReferenz"
                    ' Switch index in columns 10-12, count in 21-24, X at 31-33 and Y at 40-42;
                    ' the index must be within Wei_Dim from DienstPlanAnzWeiRef.
                    gki = CShort(Mid(P53_ParamWert, 10, 3))
                    Wei_AnzProWeiche(gki) = CByte(Mid(P53_ParamWert, 21, 4))
                    Wei_PosX(gki) = CByte(Mid(P53_ParamWert, 31, 3))
                    Wei_PosY(gki) = CByte(Mid(P53_ParamWert, 40, 3))

                ' Station index in columns 7-9 and a six-character sub-key in columns 11-16 select
                ' what the rest of the record holds.
                Case "DienstPlan"
                    KzDiPlaDefined = True
                    gki = CShort(Mid(P53_ParamWert, 7, 3))

                    ' The reset happens only on a change of station, so a station's lines must be
                    ' contiguous; if a station reappeared later, P67_WegeTabelleGrundstellen would
                    ' run again and its filters would be written again from slot 0.
                    If DiPla_Prev_Zaehler_Station <> gki Then
                        h_Flanke = 0
                        DiPla_ZaehlGemZie = 0
                        DiPla_ZaehlWeg2Zi = 0
                        DiPla_ZaehlNr = 0

                        P67_WegeTabelleGrundstellen(gki)
                    End If
                    DiPla_Prev_Zaehler_Station = CByte(gki)
                    Param_NummerString = Mid(P53_ParamWert, 11, 6)
                    Select Case Param_NummerString
                        Case "StartG"
                            DiPla_StartGleis(gki) = CByte(Mid(P53_ParamWert, 22, 3))
                        Case "RichtU"
                            ' Boolean sub-keys compare four characters at a key-specific column
                            ' with "True"; any other text, including "true", stores False.
                            If Mid(P53_ParamWert, 23, 4) = "True" Then
                                DiPla_RichtUmkehr(gki) = True
                            Else : DiPla_RichtUmkehr(gki) = False
                            End If
                        Case "Priori"
                            If Mid(P53_ParamWert, 22, 4) = "True" Then
                                DiPla_Prioritaet(gki) = True
                            Else : DiPla_Prioritaet(gki) = False
                            End If
                        Case "Standa"
                            If Mid(P53_ParamWert, 26, 4) = "True" Then
                                DiPla_StandFilter(gki) = True
                            Else : DiPla_StandFilter(gki) = False
                            End If
                        Case "Routen"
                            If Mid(P53_ParamWert, 24, 4) = "True" Then
                                DiPla_RoutenFilter(gki) = True
                            Else : DiPla_RoutenFilter(gki) = False
                            End If
                        Case "WendeV"
                            DiPla_WendeVerz(gki) = CShort(Mid(P53_ParamWert, 21, 4))
                        Case "Verzoe"
                            DiPla_Verzoegerung(gki) = CShort(Mid(P53_ParamWert, 24, 4))
                        Case "StrKmh"
                            DiPla_StreGesch(gki) = CShort(Mid(P53_ParamWert, 18, 3))
                        Case "SigFoKmh"
                            DiPla_SigFokmh(gki) = CShort(Mid(P53_ParamWert, 18, 3))
                        Case "SigKmh"
                            DiPla_Sigkmh(gki) = CShort(Mid(P53_ParamWert, 18, 3))
                        ' GemZie and Weg2Zi only count their lines; the converted number is
                        ' discarded.
                        Case "GemZie"
                            P53_Dummy = CByte(Mid(P53_ParamWert, 28, 2))
                            DiPla_ZaehlGemZie += 1
                        Case "Weg2Zi"
                            P53_Dummy = CByte(Mid(P53_ParamWert, 29, 2))
                            DiPla_ZaehlWeg2Zi += 1
                        Case "ZielGl"
                            ' A four-character selector in columns 20-23 chooses between the
                            ' "Plus" flag and indexed "Inde" records.
                            Param_NummerString = Mid(P53_ParamWert, 20, 4)

                            Select Case Param_NummerString
                                Case "Plus"
                                    If Mid(P53_ParamWert, 25, 4) = "True" Then
                                        DiPla_ZielGleisPlus(gki) = True
                                    Else : DiPla_ZielGleisPlus(gki) = False
                                    End If
                                Case "Inde"
                                    ' Target index in columns 26-28; columns 30-32 name the record
                                    ' kind, and for the indexed kinds the position is in 39-41 and
                                    ' the value in 52-54.
                                    DiPla_Akt_Zaehler_Ziel = CByte(Mid(P53_ParamWert, 26, 3))
                                    ' DiPla_ZaehlNr restarts whenever the target index differs
                                    ' from the one on the previous Inde line.
                                    If DiPla_Prev_Zaehler_Ziel <> DiPla_Akt_Zaehler_Ziel Then
                                        DiPla_ZaehlNr = 0
                                        DiPla_Prev_Zaehler_Ziel = DiPla_Akt_Zaehler_Ziel
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "Zie" Then
                                        DiPla_ZielGleise(gki, DiPla_Akt_Zaehler_Ziel) = CByte(Mid(P53_ParamWert, 40, 3))
                                    End If

                                    If Mid(P53_ParamWert, 30, 3) = "Weg" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        ' P60_DimDiAnpassenWege is called only when the position
                                        ' equals DiPla_DimWeg - 2 exactly, before that slot is
                                        ' written; with DiPla_DimWeg = 50 it is called at position
                                        ' 48.
                                        If h = DiPla_DimWeg - 2 Then
                                            P60_DimDiAnpassenWege()
                                        End If
                                        DiPla_Weg_X(gki, DiPla_Akt_Zaehler_Ziel, h) = CByte(Mid(P53_ParamWert, 45, 3))
                                        DiPla_Weg_Y(gki, DiPla_Akt_Zaehler_Ziel, h) = CByte(Mid(P53_ParamWert, 51, 3))
                                        ' Flags N, M and S are "1" in columns 57, 61 and 65; the
                                        ' characters V, W and R come from columns 69, 73 and 77.
                                        If Mid(P53_ParamWert, 57, 1) = "1" Then
                                            DiPla_Weg_N(gki, DiPla_Akt_Zaehler_Ziel, h) = True
                                        Else : DiPla_Weg_N(gki, DiPla_Akt_Zaehler_Ziel, h) = False
                                        End If
                                        If Mid(P53_ParamWert, 61, 1) = "1" Then
                                            DiPla_Weg_M(gki, DiPla_Akt_Zaehler_Ziel, h) = True
                                        Else : DiPla_Weg_M(gki, DiPla_Akt_Zaehler_Ziel, h) = False
                                        End If
                                        If Mid(P53_ParamWert, 65, 1) = "1" Then
                                            DiPla_Weg_S(gki, DiPla_Akt_Zaehler_Ziel, h) = True
                                        Else : DiPla_Weg_S(gki, DiPla_Akt_Zaehler_Ziel, h) = False
                                        End If
                                        DiPla_Weg_V(gki, DiPla_Akt_Zaehler_Ziel, h) = CChar(Mid(P53_ParamWert, 69, 1))
                                        DiPla_Weg_W(gki, DiPla_Akt_Zaehler_Ziel, h) = CChar(Mid(P53_ParamWert, 73, 1))
                                        DiPla_Weg_R(gki, DiPla_Akt_Zaehler_Ziel, h) = CChar(Mid(P53_ParamWert, 77, 1))
                                    End If
                                    ' KKA/KK1/KK2, KWA/KW1/KW2 and KPA/KP1/KP2 fill tables indexed
                                    ' by station, target and position, while KKG, KWG and KPG
                                    ' ignore the target and index by station and position only.
                                    If Mid(P53_ParamWert, 30, 3) = "KKA" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktKnoten(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KKG" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_GemKnotenKonflikte(gki, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KK1" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktKnoWeg1(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KK2" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktKnoWeg2(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KWA" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktWeichen(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KWG" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_GemWeichenKonflikte(gki, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KW1" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktWeichWeg1(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KW2" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktWeichWeg2(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KPA" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktPassZie(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KPG" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_GemPassZieKonflikte(gki, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KP1" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktPassZieWeg1(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                                    If Mid(P53_ParamWert, 30, 3) = "KP2" Then
                                        h = CByte(Mid(P53_ParamWert, 39, 3))
                                        DiPla_KonfliktPassZieWeg2(gki, DiPla_Akt_Zaehler_Ziel, h) = CShort(Mid(P53_ParamWert, 52, 3))
                                    End If
                            End Select
                        Case "ZweitW"
                            If Mid(P53_ParamWert, 20, 4) = "True" Then
                                DiPla_ZweitWeg(gki) = True
                            Else : DiPla_ZweitWeg(gki) = False
                            End If
                        Case "Filter"
                            ' Filter text is columns 18-47, right-trimmed, stored in the next
                            ' slot; P79_DimDiAnpassenFilter is called when the slot counter
                            ' reaches DiPla_DimFilter - 2.
                            DiPla_Filter(gki, h_Flanke) = RTrim(Mid(P53_ParamWert, 18, 30))
                            h_Flanke += 1
                            If h_Flanke = DiPla_DimFilter - 2 Then
                                P79_DimDiAnpassenFilter()
                            End If
                        Case "SigStH"
                            DiPla_SigStHalt(gki) = CByte(Mid(P53_ParamWert, 21, 1))
                        Case "SigStF"
                            DiPla_SigStFahrt(gki) = CByte(Mid(P53_ParamWert, 22, 1))
                        Case "Sigkmh"
                            DiPla_Sigkmh(gki) = CShort(Mid(P53_ParamWert, 18, 3))
                        Case "SFoZiH"
                            DiPla_SigStFoZiHalt(gki) = CByte(Mid(P53_ParamWert, 21, 1))
                        Case "SFoZiF"
                            DiPla_SigStFoZiFahrt(gki) = CByte(Mid(P53_ParamWert, 22, 1))
                        Case "SigFok"
                            DiPla_SigFokmh(gki) = CShort(Mid(P53_ParamWert, 20, 3))
                        Case "SoundH"
                            ' The name runs from column 18 up to the trimmed length, so a
                            ' 25-character value without leading spaces yields 8 characters; the
                            ' matching sound flag is set either way.
                            DiPla_SoundNameH(gki) = Mid(P53_ParamWert, 18, Len(Trim(P53_ParamWert)) - 17)
                            DiPla_KzSoundH(gki) = True
                        Case "SoundF"
                            DiPla_SoundNameF(gki) = Mid(P53_ParamWert, 18, Len(Trim(P53_ParamWert)) - 17)
                            DiPla_KzSoundF(gki) = True
                    End Select

                Case "Kontakt"
                    ' This is a string comparison of version characters 13-15, so "108" passes and
                    ' "107" does not; a version shorter than 13 characters yields "" and its
                    ' contact lines are skipped.
                    If Mid(Anlage_Version, 13, 3) > "107" Then
                        Tak_Index = CShort(Mid(P53_ParamWert, 4, 5))
                        ' P69_KontaktTabelleDimensionieren is called before any field is written
                        ' whenever the index exceeds the current dimension.
                        If Tak_Index > Tak_Dimension Then P69_KontaktTabelleDimensionieren()
                        Tak_ZielTyp(Tak_Index) = CChar(Mid(P53_ParamWert, 18, 1))
                        Tak_Typ(Tak_Index) = CChar(Mid(P53_ParamWert, 28, 1))
                        Tak_ZielNr(Tak_Index) = CShort(Mid(P53_ParamWert, 37, 5))
                        Tak_ZielAdresse(Tak_Index) = CShort(Mid(P53_ParamWert, 51, 5))
                        Tak_KontaktAdresseTyp(Tak_Index) = CChar(Mid(P53_ParamWert, 68, 1))
                        Tak_KontaktAdresse(Tak_Index) = CShort(Mid(P53_ParamWert, 78, 5))
                        Tak_AdrInGleis(Tak_Index) = Convert.ToSingle(Mid(P53_ParamWert, 92, 5))
                        Tak_Richtung(Tak_Index) = CByte(Mid(P53_ParamWert, 104, 1))
                        Tak_Funktion(Tak_Index) = CChar(Mid(P53_ParamWert, 112, 1))
                        ' An empty function column jumps to Errorhdl9 with the contact number and
                        ' a message as inserts; the jump leaves the loop, so no further lines are
                        ' read.
                        If Trim(Mid(P53_ParamWert, 112, 1)) = "" Then
                            P53_ZielNr = "Kontakt-Nr " & Tak_Index.ToString
                            P53_ZielAdr = "Parameter 'Funktion' ist leer"
                            GoTo Errorhdl9
                        End If
                        Tak_AnfangOderEnde(Tak_Index) = CChar(Mid(P53_ParamWert, 121, 1))

                        Tak_Verzoegerung(Tak_Index) = CShort(Mid(P53_ParamWert, 128, 4))
                        If Mid(P53_ParamWert, 140, 1) = "J" Then
                            Tak_Umkehr(Tak_Index) = True
                        Else : Tak_Umkehr(Tak_Index) = False
                        End If
                        ' MTS records carry no condition switch fields, so both are zeroed instead
                        ' of read from columns 154 and 168.
                        If Mid(Anlage_Version, 1, 3) = "MTS" Then
                            Tak_BedSchaltNr(Tak_Index) = 0
                            Tak_BedValue(Tak_Index) = 0
                        Else
                            Tak_BedSchaltNr(Tak_Index) = CShort(Mid(P53_ParamWert, 154, 4))
                            Tak_BedValue(Tak_Index) = CByte(Mid(P53_ParamWert, 168, 1))
                        End If

                        Tak_EEPKontaktZiel(Tak_Index) = 0
                        ' Types S, Y and O carry signal data; every other type clears the signal
                        ' fields and looks for Filter= or Route= at column 170.
                        If Tak_Typ(Tak_Index) = "S" Or Tak_Typ(Tak_Index) = "Y" Or Tak_Typ(Tak_Index) = "O" Then
                            If Tak_Typ(Tak_Index) = "O" Then
                                P53_SigHalt = 0
                            End If
                            ' Rel1X layouts get the placeholder signal "***Rel.1***" and zero
                            ' signal states, with Filter= or Route= expected at column 142.
                            If KzRel1X_Anlage Then
                                Tak_SigHalt(Tak_Index) = 0
                                Tak_SigFahrt(Tak_Index) = 0
                                Tak_Signal(Tak_Index) = "***Rel.1***"
                                If Mid(P53_ParamWert, 142, 7) = "Filter=" Then
                                    Tak_Filter(Tak_Index) = RTrim(Mid(P53_ParamWert, 149, Len(P53_ParamWert) - 148))
                                End If
                                If Mid(P53_ParamWert, 142, 6) = "Route=" Then
                                    Tak_Route(Tak_Index) = RTrim(Mid(P53_ParamWert, 148, Len(P53_ParamWert) - 147))
                                End If
                            Else
                                Tak_SigHalt(Tak_Index) = CByte(Mid(P53_ParamWert, 178, 1))
                                Tak_SigFahrt(Tak_Index) = CByte(Mid(P53_ParamWert, 189, 1))
                                Tak_Signal(Tak_Index) = ""
                                ' The signal name is copied from column 198 for at most 31
                                ' characters, stopping at a comma or space; for "A12," the loop
                                ' stops with gki = 3, at the comma in column 201.
                                For gki = 0 To 30
                                    If Mid(P53_ParamWert, 198 + gki, 1) = "," Or Mid(P53_ParamWert, 198 + gki, 1) = " " Then Exit For
                                    Tak_Signal(Tak_Index) = Tak_Signal(Tak_Index) & Mid(P53_ParamWert, 198 + gki, 1)
                                Next gki
                                If Mid(P53_ParamWert, 229, 7) = "Filter=" Then
                                    Tak_Filter(Tak_Index) = RTrim(Mid(P53_ParamWert, 236, Len(P53_ParamWert) - 235))
                                End If
                                ' Filter= and Route= are looked for both at fixed column 229 and
                                ' right after the signal name's stop character; for the "A12,"
                                ' example that is column 202.
                                If Mid(P53_ParamWert, 198 + gki + 1, 7) = "Filter=" Then
                                    Tak_Filter(Tak_Index) = RTrim(Mid(P53_ParamWert, 198 + gki + 8, Len(P53_ParamWert) - (198 + gki + 7)))
                                End If
                                If Mid(P53_ParamWert, 229, 6) = "Route=" Then
                                    Tak_Route(Tak_Index) = RTrim(Mid(P53_ParamWert, 235, Len(P53_ParamWert) - 234))
                                End If
                                If Mid(P53_ParamWert, 198 + gki + 1, 6) = "Route=" Then
                                    Tak_Route(Tak_Index) = RTrim(Mid(P53_ParamWert, 198 + gki + 7, Len(P53_ParamWert) - (198 + gki + 6)))
                                End If
                            End If
                        Else
                            Tak_Signal(Tak_Index) = Nothing
                            Tak_SigHalt(Tak_Index) = 0
                            Tak_SigFahrt(Tak_Index) = 0
                            If Mid(P53_ParamWert, 170, 7) = "Filter=" Then
                                Tak_Filter(Tak_Index) = RTrim(Mid(P53_ParamWert, 177, Len(P53_ParamWert) - 176))
                            End If
                            If Mid(P53_ParamWert, 170, 6) = "Route=" Then
                                Tak_Route(Tak_Index) = RTrim(Mid(P53_ParamWert, 176, Len(P53_ParamWert) - 175))
                            End If
                        End If
                    Else
                        ' Contact lines of older versions are not loaded; when FName is "F12" a
                        ' single message is raised per load, guarded by KzF12_Anlage.
                        If FName = "F12" Then 'Repä vom 21.12.12

                            If Not KzF12_Anlage Then
                                P98_FehlerBehandlungGrundstellen()
                                Fehl_Art = "H"c
                                Fehl_Code = "H-C01-P5302"
                                Fehl_Detail = True
                                Fehl_Inserts(0) = RTrim(P53_ParamName)
                                P99_FehlerBehandlung()
                                KzF12_Anlage = True
                            End If
                        End If
                    End If
                Case "SchAutos"
                    ' A value starting with "SKS" means address 0; otherwise the address is the
                    ' four digits in columns 1-4.
                    If Mid(P53_ParamWert, 1, 3) = "SKS" Then
                        AdrSchaltAuto = 0
                    Else
                        AdrSchaltAuto = CShort(Mid(P53_ParamWert, 1, 4))
                    End If

                Case "LaterneNr"

                    ' P75_Naechster_Lat_Index advances Lat_Ind before the track number (text in
                    ' columns 14-18) and the parameter character (column 30) are stored.
                    P75_Naechster_Lat_Index()
                    Lat_GleisNr(Lat_Ind) = Mid(P53_ParamWert, 14, 5)
                    Lat_Parm(Lat_Ind) = Mid(P53_ParamWert, 30, 1)

                Case "GBSPlan"
                    ' GBS lines are read only if GBS_Verfuegbar is already true before this load;
                    ' no record here sets it.
                    If GBS_Verfuegbar Then
                        GBS_Index = CShort(Mid(P53_ParamWert, 4, 4))
                        ' After P97_Naechster_GBS_Index the index is parsed again, so the value
                        ' written comes from the record and not from what the call left in
                        ' GBS_Index.
                        If GBS_Dimension = 0 Or GBS_Index > GBS_Dimension Then
                            P97_Naechster_GBS_Index()
                            GBS_Index = CShort(Mid(P53_ParamWert, 4, 4))
                        End If
                        GBS_GleisNr(GBS_Index) = CShort(Mid(P53_ParamWert, 18, 5))
                        GBS_PosInGleis(GBS_Index) = CSng(Mid(P53_ParamWert, 32, 5))
                        GBS_SigNr(GBS_Index) = CShort(Mid(P53_ParamWert, 44, 4))
                        GBS_Name(GBS_Index) = RTrim(Mid(P53_ParamWert, 57, 45))
                    End If
                Case "GBSHoehe"
                    If GBS_Verfuegbar Then
                        GBS_Hoehe = CShort(Mid(P53_ParamWert, 1, 5))
                        ' Negative heights are multiplied by 10, so -5 becomes -50; zero and
                        ' positive heights stay as read.
                        If GBS_Hoehe < 0 Then
                            GBS_Hoehe = GBS_Hoehe * 10
                        End If
                    End If

                ' GBSVerfuegbar is accepted only so it does not reach Case Else; its value is
                ' ignored.
                Case "GBSVerfuegbar"
                Case "GBSGewuenscht"
                    If GBS_Verfuegbar Then
                        If Mid(P53_ParamWert, 1, 1) = "J" Then
                            GBS_Gewuenscht = True
                        Else : GBS_Gewuenscht = False
                        End If
                    End If

                Case "GBSAnzZeilen"
                    If GBS_Verfuegbar Then
                        GBS_AnzZeilen = CByte(Mid(P53_ParamWert, 1, 3))
                    End If

                Case Else
                    ' An unknown name raises a general-stop error and jumps straight to the final
                    ' processing, leaving the remaining lines unread.
                    P98_FehlerBehandlungGrundstellen()
                    Fehl_Art = "A"c
                    Fehl_Code = "A-C01-P5300"
                    Fehl_Detail = True
                    Fehl_Inserts(0) = RTrim(P53_ParamName)
                    P99_FehlerBehandlung()
                    KzGeneralStop = True
                    GoTo Anlagenladen_erfolgreich
            End Select
		Loop
		Catch
			' The reader is closed before rethrowing, and Throw without an argument keeps the
			' original exception and stack.
			dateiReader.Close()
			Throw
		End Try

		' The normal end of the file jumps over Errorhdl9.
		GoTo Anlagenladen_erfolgreich

' Reached only by the jump from a Kontakt record with an empty function; after reporting, it falls
' through into the common close and post-processing.
Errorhdl9: 'Fehlerbehandlung
		P98_FehlerBehandlungGrundstellen()
		Fehl_Art = "A"c
		Fehl_Code = "A-C01-P5303"
		Fehl_Detail = True
		Fehl_Inserts(0) = RTrim(P53_ParamName)
		Fehl_Inserts(1) = P53_ZielNr
		Fehl_Inserts(2) = P53_ZielAdr
		P99_FehlerBehandlung()
		KzGeneralStop = True

Anlagenladen_erfolgreich:
		' This Close serves all three ways in; the post-processing below runs even after an error
		' stop.
		dateiReader.Close()
        KzEckpunkte = True

        ' MTS layouts store the curve as a code: 0 gives angle 3.2 with radius 1000, 1 gives 6.4
        ' with 190, 2 gives 9.6 with 100, and other codes are left as read; the spacing is always
        ' set to 4.5.
        If Mid(Anlage_Version, 1, 3) = "MTS" Then
            GlAnl_Abstand = 4.5
            Select Case GlAnl_Winkel
                Case 0
                    GlAnl_Winkel = 3.2
                    GlAnl_Radius = 1000
                Case 1
                    GlAnl_Winkel = 6.4
                    GlAnl_Radius = 190
                Case 2
                    GlAnl_Winkel = 9.6
                    GlAnl_Radius = 100
            End Select
        End If

        ' The derived values are rebuilt from the freshly loaded grid in this order: corner
        ' points, then station lengths, then the track count.
        P18_EckpunkteErmitteln(0)
        P24_BahnstBerechnen()
		P59_AnzGleiseAktualisieren()
		'Ermittle die Anzahl der Zielgleise neu
		AnzZiele = 0
		KzVeraendert = False ' Anlage neu geladen, deshalb darf nicht gespeichert werden
		' The warning is raised only when duty-plan lines were read, the edit form is active and
		' the next duty-plan index is not zero.
		If KzDiPlaDefined And KzEditForm And (DiPla_Index <> 0) Then
			P98_FehlerBehandlungGrundstellen()
			Fehl_Art = "W"c
			Fehl_Code = "W-C01-P5301"
			Fehl_Detail = True
			P99_FehlerBehandlung()
		End If

		'AutoModus sorgt für automatische Überleitung
		If Not KzAutoForm Then
			' Outside auto mode, a Rel1X layout shows Form16 modally, disposes it because
			' ShowDialog does not, and then clears the duty plan again, so any duty plan read from
			' such a file does not survive the load.
			If KzRel1X_Anlage Then
				Dim f16REp As New Form16
				f16REp.ShowDialog()
				f16REp.Dispose()
				P55_DienstPlanLoeschen(True)
			End If
		End If
	End Sub
#End Region
End Class
