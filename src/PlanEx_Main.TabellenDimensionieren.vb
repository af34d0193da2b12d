Option Strict Off
Option Explicit On

Partial Public Class PlanEx_Main

#Region "P00 Tabellen dimensionieren und Gleisanlage grundstellen"

    Public Shared Sub P00_TabellenDimensionieren()

        '-----------------------------------------------------------------------------
        ' Dimensioniert einmalig beim Programmstart alle Tabellen mit fester Größe und
        ' legt die wachsenden Tabellen mit ihrer Anfangsgröße an.
        '   Gleisraster 0-100, Dienstplanzeilen 0-100 (8 Ziele), Start/Ziel 0-51
        '-----------------------------------------------------------------------------

        Pgm_Version = "PLX261-V2.6.108"
        ' Aufgefüllt ohne Doppel-Leerzeichen: P45 beendet den Wert der Zeile "Version=" am ersten "  "
        Anlage_Version = Pgm_Version.PadRight(26, "-"c) & " ME 01.01.2000 00:00:00 00 00 00 00"

        ' Symbole (Zoomstufe 0-3, Symbol 0-16, Ausrichtung 0-3)
        ReDim GlSym_Grund(3), GlSym_Block(3), GlSym_Temp(4)
        ReDim GlSym_Bild(3, 16, 3), GlSym_AnzGlTyp(255, 3)
        ReDim KoSym_Bild(7, 1), KoSym_KzAktiviert(7)
        ReDim DrSym_Bild(13, 3), DrSym_KzAktiviert(13)
        ReDim GlSym_Steu(12, 1), GlSym_WeiStra(3, 24)
        ReDim BuGrund(3, 51), BuStart(3, 51), BuZiel(3, 51), BuAusschl(3, 51), BuBlau(3, 51)
        ReDim BuSteuRot(51), BuSteuGruen(51), BuSteuBlau(51)
        ReDim GlSym_BahnstGlTeile(9)
        ReDim Fehl_Inserts(9)

        ' Gleisanlage 101 x 101
        ReDim GlAnl_GleisSymbol(100, 100), GlAnl_Ausrichtung(100, 100), GlAnl_Markiert(100, 100)
        ReDim GlAnl_FehlerNr(100, 100), GlAnl_Laterne(100, 100), GlAnl_DKWLat(100, 100), GlAnl_DKWLatNr(100, 100)
        ReDim GlAnl_StartZiel(100, 100), GlAnl_Start(100, 100)
        ReDim GlAnl_GleisNummer(100, 100), GlAnl_GleisNrBlock(100, 100), GlAnl_LfdWeicheId(100, 100)
        ReDim GlAnl_Knoten(100, 100), GlAnl_Ziel(100, 100), GlAnl_WendeGleis(100, 100), GlAnl_ZielKonflikt(100, 100)
        ReDim GlAnl_GBS_FreiKo(100, 100), GlAnl_GBS_ResKon(100, 100), GlAnl_GBS_Symbol(100, 100)
        ReDim GlAnl_EndGleiseOst(100), GlAnl_EndGleiseWest(100)
        ReDim ValiTab(255, 3, 5)

        ' Blockparameter (Symbol 0-16, Gleis 0-3, Teil 0-7)
        ReDim GBlock_LfdGlNr(16, 3, 7), GBlock_GleisTyp(16, 3, 7), GBlock_KzHoehe(16, 3, 7), GBlock_KzWinkel(16, 3, 7)
        ReDim GBlock_Kruemmung(16, 3, 7), GBlock_Ext_Anf(16, 3, 7), GBlock_Ext_End(16, 3, 7)
        ReDim GBlock_Int_Anf(16, 3, 7), GBlock_Int_End(16, 3, 7), GBlock_Int_Abz(16, 3, 7), GBlock_Int_Koa(16, 3, 7)
        ReDim GBlock_Fol_Anf(16, 3, 7), GBlock_Fol_End(16, 3, 7), GBlock_Fol_Abz(16, 3, 7), GBlock_Fol_Koa(16, 3, 7)
        ReDim GBlock_Adresse(16, 3, 7), GBlock_Laenge(16, 3, 7)
        ReDim SBlock_LfdGlNr(16, 3, 7), SBlock_GleisTyp(16, 3, 7), SBlock_KzHoehe(16, 3, 7), SBlock_KzWinkel(16, 3, 7)
        ReDim SBlock_Kruemmung(16, 3, 7), SBlock_Ext_Anf(16, 3, 7), SBlock_Ext_End(16, 3, 7)
        ReDim SBlock_Int_Anf(16, 3, 7), SBlock_Int_End(16, 3, 7), SBlock_Int_Abz(16, 3, 7), SBlock_Int_Koa(16, 3, 7)
        ReDim SBlock_Fol_Anf(16, 3, 7), SBlock_Fol_End(16, 3, 7), SBlock_Fol_Abz(16, 3, 7), SBlock_Fol_Koa(16, 3, 7)
        ReDim SBlock_Adresse(16, 3, 7), SBlock_Laenge(16, 3, 7)
        ReDim GlNrTab(16, 3, 7), GlNrTab_SK(16, 3, 7)
        ReDim BlockTab_AbzwWinkel(5, 3), BlockTab_Kruemmung(5), BlockTab_HoehenDiff(4)

        ' Start-/Zielgleise 0-51
        ReDim StaZi_Gleis_X(51), StaZi_Gleis_Y(51), StaZi_Gleis_P(51), StaZi_SchaSi_X(51), StaZi_SchaSi_Y(51)
        ReDim StaZi_GleisRicht(51), StaZi_Signal(51), StaZi_SigKzFunc(51), StaZi_SigFunCode(51, 10), StaZi_SigFunName(51, 10)
        ReDim StaZi_GBS_Ausschluss(51), StaZi_GBS_Start(51), StaZi_GBS_Ziel(51), StaZi_GBS_Signal(51), StaZi_GBS_RiUm(51)
        ReDim StaZi_GBS_SchaGleisStart(51), StaZi_GBS_ZielAuswWeiGl(51), StaZi_GBS_ZielAuswWeiNr(51)
        ReDim StaZi_KontaktAdrAnmeld(51), StaZi_KontaktAdrAbmeld(51), StaZi_KontRichtAnmeld(51), StaZi_KontRichtAbmeld(51)
        ReDim StaZi_StopSignalNr(51), ZielRef(51), GBS_GleisID_Ausw(4)

        ' Dienstplan 0-100
        ReDim DiPla_StartGleis(100), DiPla_ZielGleise(100, 7), DiPla_ZielGleisPlus(100), DiPla_ZweitWeg(100)
        ReDim DiPla_RichtUmkehr(100), DiPla_Verzoegerung(100), DiPla_WendeVerz(100), DiPla_Prioritaet(100)
        ReDim DiPla_StandFilter(100), DiPla_RoutenFilter(100), DiPla_SigStHalt(100), DiPla_SigStFahrt(100)
        ReDim DiPla_Sigkmh(100), DiPla_SigStFoZiHalt(100), DiPla_SigStFoZiFahrt(100), DiPla_SigFokmh(100)
        ReDim DiPla_KzSoundH(100), DiPla_SoundNameH(100), DiPla_KzSoundF(100), DiPla_SoundNameF(100)
        ReDim DiPla_StreGesch(100), DiPlaLoeschZeilen(100), DiPla_AnzAltZielGleise(100)
        ReDim DiPla_AnzGemAltKnotenKonflikte(100), DiPla_AnzGemAltWeiKonflikte(100), DiPla_AnzGemAltPassZieKonflikte(100)
        DiPla_DimWeg = 50 : DiPla_DimFilter = 20        'Anfangsgrößen (P60/P79 lassen sie wachsen)
        ReDim DiPla_Weg_X(100, 7, DiPla_DimWeg), DiPla_Weg_Y(100, 7, DiPla_DimWeg), DiPla_Weg_N(100, 7, DiPla_DimWeg)
        ReDim DiPla_Weg_M(100, 7, DiPla_DimWeg), DiPla_Weg_S(100, 7, DiPla_DimWeg), DiPla_Weg_V(100, 7, DiPla_DimWeg)
        ReDim DiPla_Weg_W(100, 7, DiPla_DimWeg), DiPla_Weg_R(100, 7, DiPla_DimWeg), DiPla_Filter(100, DiPla_DimFilter)
        P86_KonfliktTabellenGrundstellen()
        ReDim DiWid_DiPlaZeiQ(0), DiWid_DiPlaZeiZ(0), DiWid_DiPlaFilQ(0), DiWid_DiPlaFilZ(0)

        ' Knotendefinitionen (KnotenDef1-3.txt, 0-200)
        ReDim Kno_Sarea(200), Kno_Q(200), Kno_Z(200), Kno_GART(200), Kno_SymAQ(200)
        ReDim Kno_QAFu(200), Kno_QBFu(200), Kno_QCFu(200), Kno_QDFu(200)
        ReDim Kno_QALs(200), Kno_QBLs(200), Kno_QCLs(200), Kno_QDLs(200)

        ' Wachsende Tabellen mit ihrer Anfangsgröße
        ReDim Tak_ZielTyp(0), Tak_Typ(0), Tak_ZielNr(0), Tak_ZielAdresse(0), Tak_EEPKontaktZiel(0), Tak_EEPKeyId(0)
        ReDim Tak_KontaktAdresseTyp(0), Tak_KontaktAdresse(0), Tak_AdrInGleis(0), Tak_Richtung(0), Tak_Funktion(0)
        ReDim Tak_AnfangOderEnde(0), Tak_Verzoegerung(0), Tak_Umkehr(0), Tak_Filter(0), Tak_Route(0), Tak_Signal(0)
        ReDim Tak_SigHalt(0), Tak_SigFahrt(0), Tak_BedSchaltNr(0), Tak_BedValue(0)
        ReDim GBS_WeiStra_Start(0), GBS_WeiStra_Ziel(0), GBS_WeiStra_Richt(0), GBS_WeiStra_ErstStep(0)
        ReDim GBS_WeiStra_AnmWeich_X(0), GBS_WeiStra_AnmWeich_Y(0)
        ReDim GBS_WeiStep_X(0), GBS_WeiStep_Y(0), GBS_WeiStep_N(0), GBS_WeiStep_M(0), GBS_WeiStep_S(0)
        ReDim GBS_WeiStep_V(0), GBS_WeiStep_W(0), GBS_WeiStep_R(0)
        ReDim GleisTeilX_Low(0), GleisTeilX_High(0), GleisTeilY_Low(0), GleisTeilY_High(0)
        ReDim AllgWeiAusStart(0), AllgWeiAusZiel(0), Lat_Parm(0)
        ZugDim = 10
        ReDim ZugTab(ZugDim)

        ' Automatik: Anmeldekontakte je Start/Ziel (0-51), Versionskontrolle (0-24)
        ReDim Form12_Automatic.Koinf_Ind(51), Form12_Automatic.Koinf_Zug(51, 1), Form12_Automatic.Koinf_SIR(51, 1)
        ReDim Form12_Automatic.VersKon_Gleise(24), Form12_Automatic.VersKon_SKA(24), Form12_Automatic.VersKon_SKG(24)
        Form12_Automatic.Plx_Kennung = "00.000"

    End Sub

    Public Shared Sub P00_GrundstGleisanlage(ByRef Form1 As Form1_EditMain)

        ' Setzt den Editor auf eine leere Gleisanlage: Gleistabellen, Dienstplan,
        ' Blockadressen, Position und Statistik.
        P57_GleisTabellenGrundstellen()
        P55_DienstPlanLoeschen(True)
        P33_BlockAdressenLoeschen()
        Posx = 0 : Posy = 0
        Posx_Alt = 0 : Posy_Alt = 0
        Form1.GroupBox4.Text = GlAnl_Name
        P19_EditStatistik(Form1, 0, 0)

    End Sub

    Public Shared Sub P21_KnotenImGleisfeldFeststellen()

        ' Nummeriert die Knoten im Gleisfeld fortlaufend ab 1: Kno_Q aus KnotenDef1.txt ist
        ' Symbol (2) und Ausrichtung (1), Kno_Z zeigt mit vier Feldern zu je 3 Zeichen, welche
        ' Knoten das Symbol hat ("---" = kein Knoten). Ein Knoten liegt auf einer Feldecke
        ' (NW NO SW SO); die bis zu vier Felder an derselben Ecke erhalten dieselbe Nummer.
        Dim x, y As Byte
        Dim k, i As Short
        Dim KnotenNr As Short = 0
        Dim Schluessel As String
        Dim EckNr(101, 101) As Short

        For y = 0 To 100
            For x = 0 To 100
                GlAnl_Knoten(x, y) = "------------"
                If GlAnl_GleisSymbol(x, y) <> 255 Then
                    Schluessel = GlAnl_GleisSymbol(x, y).ToString("00") & GlAnl_Ausrichtung(x, y).ToString("0")
                    For k = 0 To 200
                        If Kno_Q(k) = Schluessel Then
                            For i = 0 To 3
                                If Mid(Kno_Z(k), 1 + i * 3, 3) <> "---" And Mid(Kno_Z(k), 1 + i * 3, 3) <> "" Then
                                    If EckNr(x + i Mod 2, y + i \ 2) = 0 Then
                                        KnotenNr = KnotenNr + 1
                                        EckNr(x + i Mod 2, y + i \ 2) = KnotenNr
                                    End If
                                    Mid(GlAnl_Knoten(x, y), 1 + i * 3, 3) = EckNr(x + i Mod 2, y + i \ 2).ToString("000")
                                End If
                            Next
                            Exit For
                        End If
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' The program's paths use backslashes; a path handed on to another program (a PDF reader)
    ''' or to libgdiplus is not mapped under Mono, so they become the system's separator here (on
    ''' Windows nothing changes).
    ''' </summary>
    Public Shared Function SystemPfad(ByVal Pfad As String) As String
        Return Pfad.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' Image.FromFile hands the path to libgdiplus unmapped under Mono (SystemPfad). The image
    ''' is returned as a 32-bit ARGB copy: libgdiplus corrupts its memory when RotateFlip turns a
    ''' 24-bit image, and the copy leaves the file unlocked.
    ''' </summary>
    Public Shared Function BildVonDatei(ByVal Pfad As String) As Image
        Using Datei As Image = Image.FromFile(SystemPfad(Pfad))
            Return New Bitmap(Datei)
        End Using
    End Function

    ''' <summary>
    ''' Opens a web or mail address. Under Mono, Process.Start of an address finds no handler and
    ''' throws, so off Windows the address goes to the desktop's opener xdg-open.
    ''' </summary>
    Public Shared Sub AdresseOeffnen(ByVal Adresse As String)
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Process.Start(Adresse)
        Else
            Process.Start(New ProcessStartInfo("xdg-open", """" & Adresse & """") With {.UseShellExecute = False})
        End If
    End Sub

#End Region

End Class
