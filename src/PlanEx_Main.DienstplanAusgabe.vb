' Appends a text block describing the current service-plan data to the file named by
' GlAnl_PfadName, reading only shared fields of PlanEx_Main and changing none of them. The block
' starts with the start/target track list, the GBS exclusions and the default switch settings,
' then the dimension counts and the node and switch reference records. After that, each plan entry
' gets its settings, its target tracks with their route steps and nonzero conflict entries, and
' its filters. Most records are built by overwriting fixed positions of a template string with
' Mid, and the templates are reused across iterations. Once the writer is closed, a message is
' raised only when KzMeldung is True.
Option Strict Off
Option Explicit On

Partial Public Class PlanEx_Main

    Public Shared Sub P66_DienstPlanErgaenzen(ByVal KzMeldung As Boolean)

        ' FileMode.Append creates the file if it is missing and positions at its end, so this
        ' block is added after whatever the file already holds.
        Dim fs As New System.IO.FileStream(GlAnl_PfadName, System.IO.FileMode.Append)
        ' sr is typed As Object, so WriteLine and Close are late-bound calls, which Option Strict
        ' Off permits; closing the StreamWriter also closes fs.
        Dim sr As Object = New System.IO.StreamWriter(fs)
        Try

        Dim Zeile As String
        Dim DiPla_Zeile As String = "StartGleis"
        Dim ZG_Zeile As String
        Dim Weg_Zeile As String
        Dim KnoKFZ_Zeile As String
        Dim KnoGKr_Zeile As String
        Dim KnoKK1_Zeile As String
        Dim KnoKK2_Zeile As String
        Dim WeiZWA_Zeile As String
        Dim WeiZGR_Zeile As String
        Dim WeiZK1_Zeile As String
        Dim WeiZK2_Zeile As String
        Dim PZiZWA_Zeile As String
        Dim PZiZGR_Zeile As String
        Dim PZiZK1_Zeile As String
        Dim PZiZK2_Zeile As String
        Dim PZiWeg2_Zeile As String
        Dim KnoRef_Zeile As String
        Dim WeiRef_Zeile As String

        ' iy and iz are Byte, so the upper bounds of the inner loops (8 target tracks, the
        ' DiPla_Dim* sizes) must stay within 0 to 255.
        Dim ix As Short
        Dim iy As Byte
        Dim iz As Byte

        ' Vergleich der Codierung für StartGleis
        '°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°°
        '       10        20        30        40        50        60
        '123456789 123456789 123456789 123456789 123456789 123456789 
        'DienstPlan=Index=198,StartGleis=148,ZielGleisPlus=X
        '°°°°°°°°°°°°°°°°°
        '       10        
        '123456789 123456789 
        'StartGleis=198

        Zeile = "StaZiGleis=X=nnn,Y=nnn,Richtung=W"
        ' At most 52 entries are written, and the first entry whose X is 255 ends the list, so
        ' entries after that marker are never written.
        For ix = 0 To 51
            If StaZi_Gleis_X(ix) = 255 Then Exit For
            ' The template is reset each pass so that the direction letter and the signal suffix
            ' of the previous entry do not carry over; for example X=5, Y=12, direction W gives
            ' "StaZiGleis=X=005,Y=012,Richtung=W".
            Zeile = "StaZiGleis=X=nnn,Y=nnn,Richtung=x"
            Mid(Zeile, 14, 3) = StaZi_Gleis_X(ix).ToString("000")
            Mid(Zeile, 20, 3) = StaZi_Gleis_Y(ix).ToString("000")
            Mid(Zeile, 33, 1) = CStr(StaZi_GleisRicht(ix))
            ' Only entries that have a signal name get the SigTyp and Signal fields appended.
            If StaZi_Signal(ix) <> Nothing Then
                ' A Mid assignment never lengthens its target, so the 33-character line is padded
                ' with spaces first so that positions 34 onward can be written; the padding stays
                ' in the written line as trailing spaces.
                Zeile = Zeile & "                                                                 "
                Mid(Zeile, 34, 8) = ",SigTyp="
                ' SigKzFunc True writes SigTyp=M, any other value writes SigTyp=E.
                If StaZi_SigKzFunc(ix) = True Then Mid(Zeile, 42, 1) = "M" Else Mid(Zeile, 42, 1) = "E"
                Mid(Zeile, 43, 8) = ",Signal="
                ' Mid copies at most the trimmed length of the signal name, starting at position
                ' 51.
                Mid(Zeile, 51, Len(Trim(StaZi_Signal(ix)))) = StaZi_Signal(ix)
            End If
            sr.WriteLine(Zeile)
        Next ix

        ix = 0
        ' Unlike the loop above, this scan covers all 52 slots and does not stop at a 255 marker;
        ' each excluded slot writes its two-digit index.
        Do While ix <= 51
            If StaZi_GBS_Ausschluss(ix) = True Then
                Zeile = "GBSAusschlGleis=" & ix.ToString("00")
                sr.WriteLine(Zeile)
            End If
            ix = ix + 1
        Loop

        ' The count line is always written, even when it is zero, but the per-switch defaults
        ' follow only when it is nonzero.
        Zeile = "AnzStrassenSKM=" & AnzSteuerGleise.ToString("00000")
        sr.WriteLine(Zeile)
        If AnzSteuerGleise <> 0 Then
            ' The range runs from 0 to WeiGruSt_SKM_Dim inclusive; a stored "A" is written as A
            ' and a stored "X" as F, and any other value writes no line.
            For ix = 0 To WeiGruSt_SKM_Dim
                If WeichenGrundSt_SKM(ix) = "A" Then
                    Zeile = "WchenGrdStMFuer=" & ix.ToString("00000") & ",A"
                    sr.WriteLine(Zeile)
                End If
                If WeichenGrundSt_SKM(ix) = "X" Then
                    Zeile = "WchenGrdStMFuer=" & ix.ToString("00000") & ",F"
                    sr.WriteLine(Zeile)
                End If
            Next ix
        End If

        'AnzStrassenSKM=00007

        Zeile = "DienstPlanNextIndex=" & DiPla_Index.ToString("000")
        sr.WriteLine(Zeile)

        'DienstPlan=Index=nnn,StartGleis=nnn,WAnfEinf=nnn,ZielGleisPlus=nnn,ZweitWeg=nnn,Umkehr=n,
        '          StreckenFilter=nn,Prioritaet=n,SigStHalt=n,SigStFahrt=n,Sigkmh=nnn,SFoZiHalt=n,SFoZiFahrt=n,
        '          Verzoegerung=nnnn,ZWAnfEinf=nnn,
        '          ZiGleis=nnn,WegNr=nnn, KFZ=den letzten Fahrwegtabellen-Index
        '          K=nnn,nnn,nnn,nnn, W=nnn,nnn,nnn,nnn, P=nnn,nnn,nnn,nnn

        DiPla_Zeile = "DienstPlan=Index=nnn,"
        ZG_Zeile = "ZielGleisIndex=nnn,"
        ' Field positions in this template: WegIndex at 10, X at 16, Y at 22, N at 28, M at 32, S
        ' at 36, V at 40, W at 44, R at 48 and K at 52, which is always written as 000.
        Weg_Zeile = "WegIndex=nnn,X=nnn,Y=nnn,N=n,M=n,S=n,V=x,W=x,R=x,K=nnn"
        KnoKFZ_Zeile = "K=nnn,nnn,nnn,nnn,W=nnn,nnn,nnn,nnn,P=nnn,nnn,nnn,nnn"
        ' The key written for each of these conflict lines comes from the template text, not from
        ' the variable name; for example KnoGKr_Zeile writes KKAIndex and WeiZWA_Zeile writes
        ' KK2Index. All of them put the index at position 10 and the value at position 23.
        KnoGKr_Zeile = "KKAIndex=nnn,KnotenNr=nnn"
        KnoKK1_Zeile = "KKGIndex=nnn,KnotenNr=nnn"
        KnoKK2_Zeile = "KK1Index=nnn,KnotenNr=nnn"
        WeiZWA_Zeile = "KK2Index=nnn,KnotenNr=nnn"
        WeiZGR_Zeile = "KWAIndex=nnn,WeicheNr=nnn"
        WeiZK1_Zeile = "KWGIndex=nnn,WeicheNr=nnn"
        WeiZK2_Zeile = "KW1Index=nnn,WeicheNr=nnn"
        PZiZWA_Zeile = "KW2Index=nnn,WeicheNr=nnn"
        PZiZGR_Zeile = "KPAIndex=nnn,PassZiNr=nnn"
        PZiZK1_Zeile = "KPGIndex=nnn,PassZiNr=nnn"
        PZiZK2_Zeile = "KP1Index=nnn,PassZiNr=nnn"
        PZiWeg2_Zeile = "KP2Index=nnn,PassZiNr=nnn"
        KnoRef_Zeile = "KReIndex=nnn,KnoAnz=nnnn,KnoAX=nnn,KnoAY=nnn,KnoBX=nnn,KnoBY=nnn,KnoCX=nnn,KnoCY=nnn,KnoDX=nnn,KnoDY=nnn"
        WeiRef_Zeile = "WReIndex=nnn,WeiAnz=nnnn,WeiX=nnn,WeiY=nnn"

        ' The twelve conflict-array sizes are written into one line in the order nodes, switches,
        ' pass targets, each as total, common, way 1 and way 2; the K group starts at position 3,
        ' the W group at 21 and the P group at 39.
        Mid(KnoKFZ_Zeile, 3, 3) = DiPla_DimKnoten.ToString("000")
        Mid(KnoKFZ_Zeile, 7, 3) = DiPla_DimGemKnoten.ToString("000")
        Mid(KnoKFZ_Zeile, 11, 3) = DiPla_DimKnoWeg1.ToString("000")
        Mid(KnoKFZ_Zeile, 15, 3) = DiPla_DimKnoWeg2.ToString("000")
        Mid(KnoKFZ_Zeile, 21, 3) = DiPla_DimWeichen.ToString("000")
        Mid(KnoKFZ_Zeile, 25, 3) = DiPla_DimGemWeichen.ToString("000")
        Mid(KnoKFZ_Zeile, 29, 3) = DiPla_DimWeichWeg1.ToString("000")
        Mid(KnoKFZ_Zeile, 33, 3) = DiPla_DimWeichWeg2.ToString("000")
        Mid(KnoKFZ_Zeile, 39, 3) = DiPla_DimPassZie.ToString("000")
        Mid(KnoKFZ_Zeile, 43, 3) = DiPla_DimGemPassZie.ToString("000")
        Mid(KnoKFZ_Zeile, 47, 3) = DiPla_DimPassZieWeg1.ToString("000")
        Mid(KnoKFZ_Zeile, 51, 3) = DiPla_DimPassZieWeg2.ToString("000")

        Zeile = "DienstPlanKonflDim=" & KnoKFZ_Zeile
        sr.WriteLine(Zeile)

        ' The switch and node reference counts are written before their reference records, so a
        ' line consumer knows the sizes first.
        Zeile = "DienstPlanAnzWeiRef=" & Wei_Dim.ToString("0000")
        sr.WriteLine(Zeile)

        Zeile = "DienstPlanAnzKnoRef=" & Kno_Dim.ToString("0000")
        sr.WriteLine(Zeile)

        ' When Kno_Dim is 0 no node reference line is written at all; otherwise indices 0 through
        ' Kno_Dim inclusive are scanned and only nodes counted more than once are written.
        If Kno_Dim > 0 Then
            For ix = 0 To Kno_Dim
                If Kno_AnzProKnoten(ix) > 1 Then
                    ' Every field of KnoRef_Zeile is overwritten on each pass, so no value from an
                    ' earlier node can leak into this line.
                    Mid(KnoRef_Zeile, 10, 3) = ix.ToString("000")
                    Mid(KnoRef_Zeile, 21, 4) = Kno_AnzProKnoten(ix).ToString("0000")
                    Mid(KnoRef_Zeile, 32, 3) = Kno_LoeQA_PosX(ix).ToString("000")
                    Mid(KnoRef_Zeile, 42, 3) = Kno_LoeQA_PosY(ix).ToString("000")
                    Mid(KnoRef_Zeile, 52, 3) = Kno_LoeQB_PosX(ix).ToString("000")
                    Mid(KnoRef_Zeile, 62, 3) = Kno_LoeQB_PosY(ix).ToString("000")
                    Mid(KnoRef_Zeile, 72, 3) = Kno_LoeQC_PosX(ix).ToString("000")
                    Mid(KnoRef_Zeile, 82, 3) = Kno_LoeQC_PosY(ix).ToString("000")
                    Mid(KnoRef_Zeile, 92, 3) = Kno_LoeQD_PosX(ix).ToString("000")
                    Mid(KnoRef_Zeile, 102, 3) = Kno_LoeQD_PosY(ix).ToString("000")
                    Zeile = "KnotenReferenz=" & KnoRef_Zeile
                    sr.WriteLine(Zeile)
                End If
            Next ix
        End If

        ' Same scheme for switches: only switches counted more than once are written, with the
        ' index, a four-digit count and an X/Y position.
        If Wei_Dim > 0 Then
            For ix = 0 To Wei_Dim
                If Wei_AnzProWeiche(ix) > 1 Then
                    Mid(WeiRef_Zeile, 10, 3) = ix.ToString("000")
                    Mid(WeiRef_Zeile, 21, 4) = Wei_AnzProWeiche(ix).ToString("0000")
                    Mid(WeiRef_Zeile, 31, 3) = Wei_PosX(ix).ToString("000")
                    Mid(WeiRef_Zeile, 40, 3) = Wei_PosY(ix).ToString("000")
                    Zeile = "WeichenReferenz=" & WeiRef_Zeile
                    sr.WriteLine(Zeile)
                End If
            Next ix
        End If

        ' Comparing a number with Nothing compares it with 0, so the block is skipped when there
        ' are no plan entries.
        If DiPla_Index <> Nothing Then

            For ix = 0 To (DiPla_Index - 1)

                ' A start track of 255 ends the plan list early, even when DiPla_Index is larger.
                If DiPla_StartGleis(ix) = 255 Then Exit For
                Mid(DiPla_Zeile, 18, 3) = ix.ToString("000")

                Zeile = DiPla_Zeile & "StartGleis=" & DiPla_StartGleis(ix).ToString("000")
                sr.WriteLine(Zeile)

                ' Fields without a format string are converted to text implicitly, so their width
                ' depends on the stored value.
                Zeile = DiPla_Zeile & "ZielGleisPlus=" & DiPla_ZielGleisPlus(ix)
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "ZweitWeg=" & DiPla_ZweitWeg(ix)
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "RichtUmkehr=" & DiPla_RichtUmkehr(ix)
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "Verzoegerung=" & DiPla_Verzoegerung(ix).ToString("0000")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "WendeVerz=" & DiPla_WendeVerz(ix).ToString("0000")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "Prioritaet=" & DiPla_Prioritaet(ix)
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "StandardFilter=" & DiPla_StandFilter(ix)
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "RoutenFilter=" & DiPla_RoutenFilter(ix)
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "SigStHalt=" & DiPla_SigStHalt(ix).ToString("0")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "SigStFahrt=" & DiPla_SigStFahrt(ix).ToString("0")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "Sigkmh=" & DiPla_Sigkmh(ix).ToString("000")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "SFoZiHalt=" & DiPla_SigStFoZiHalt(ix).ToString("0")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "SFoZiFahrt=" & DiPla_SigStFoZiFahrt(ix).ToString("0")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "SigFokmh=" & DiPla_SigFokmh(ix).ToString("000")
                sr.WriteLine(Zeile)

                Zeile = DiPla_Zeile & "StrKmh=" & DiPla_StreGesch(ix).ToString("000")
                sr.WriteLine(Zeile)

                ' The sound lines are optional and are written only when the matching flag is set.
                If DiPla_KzSoundH(ix) = True Then
                    Zeile = DiPla_Zeile & "SoundH=" & DiPla_SoundNameH(ix)
                    sr.WriteLine(Zeile)
                End If

                If DiPla_KzSoundF(ix) = True Then
                    Zeile = DiPla_Zeile & "SoundF=" & DiPla_SoundNameF(ix)
                    sr.WriteLine(Zeile)
                End If

                ' Each plan entry has at most 8 target tracks, and the first 255 ends the list.
                For iy = 0 To 7
                    If DiPla_ZielGleise(ix, iy) = 255 Then Exit For

                    ' ZG_Zeile holds "ZielGleisIndex=" in positions 1 to 15, so the target number
                    ' goes into positions 16 to 18 and all lines below carry both the plan prefix
                    ' and the target prefix.
                    Mid(ZG_Zeile, 16, 3) = iy.ToString("000")
                    Zeile = DiPla_Zeile & ZG_Zeile & "ZielGleis=" & DiPla_ZielGleise(ix, iy).ToString("000")
                    sr.WriteLine(Zeile)

                    ' A route step with X=255 is written before the loop exits, so the end marker
                    ' appears in the file; for example, if step 2 holds X=255, lines for steps
                    ' 000, 001 and 002 are written.
                    For iz = 0 To (DiPla_DimWeg - 1)
                        Mid(Weg_Zeile, 10, 3) = iz.ToString("000")
                        Mid(Weg_Zeile, 16, 3) = DiPla_Weg_X(ix, iy, iz).ToString("000")
                        Mid(Weg_Zeile, 22, 3) = DiPla_Weg_Y(ix, iy, iz).ToString("000")
                        ' Each Boolean flag is written as the digit 0 or 1.
                        If DiPla_Weg_N(ix, iy, iz) = False Then
                            Mid(Weg_Zeile, 28, 1) = "0"
                        Else
                            Mid(Weg_Zeile, 28, 1) = "1"
                        End If
                        If DiPla_Weg_M(ix, iy, iz) = False Then
                            Mid(Weg_Zeile, 32, 1) = "0"
                        Else
                            Mid(Weg_Zeile, 32, 1) = "1"
                        End If
                        If DiPla_Weg_S(ix, iy, iz) = False Then
                            Mid(Weg_Zeile, 36, 1) = "0"
                        Else
                            Mid(Weg_Zeile, 36, 1) = "1"
                        End If
                        ' Mid with length 1 keeps only the first character of the converted V, W
                        ' and R values.
                        Mid(Weg_Zeile, 40, 1) = CStr(DiPla_Weg_V(ix, iy, iz))
                        Mid(Weg_Zeile, 44, 1) = CStr(DiPla_Weg_W(ix, iy, iz))
                        Mid(Weg_Zeile, 48, 1) = CStr(DiPla_Weg_R(ix, iy, iz))
                        Mid(Weg_Zeile, 52, 3) = "000"

                        Zeile = DiPla_Zeile & ZG_Zeile & Weg_Zeile
                        sr.WriteLine(Zeile)
                        If DiPla_Weg_X(ix, iy, iz) = 255 Then Exit For

                    Next iz

                    ' In every conflict section the bound is inclusive and only nonzero entries
                    ' are written, as an index/value pair.
                    For iz = 0 To DiPla_DimKnoten
                        If DiPla_KonfliktKnoten(ix, iy, iz) <> 0 Then
                            Mid(KnoGKr_Zeile, 10, 3) = iz.ToString("000")
                            Mid(KnoGKr_Zeile, 23, 3) = DiPla_KonfliktKnoten(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & KnoGKr_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    ' The common node conflicts are two-dimensional (per plan entry, not per
                    ' target track), so they are written once, inside the first target track, and
                    ' carry the prefix ZielGleisIndex=000.
                    If iy = 0 Then
                        For iz = 0 To DiPla_DimGemKnoten
                            If DiPla_GemKnotenKonflikte(ix, iz) <> 0 Then
                                Mid(KnoKK1_Zeile, 10, 3) = iz.ToString("000")
                                Mid(KnoKK1_Zeile, 23, 3) = DiPla_GemKnotenKonflikte(ix, iz).ToString("000")
                                Zeile = DiPla_Zeile & ZG_Zeile & KnoKK1_Zeile
                                sr.WriteLine(Zeile)
                            End If
                        Next iz
                    End If

                    For iz = 0 To DiPla_DimKnoWeg1
                        If DiPla_KonfliktKnoWeg1(ix, iy, iz) <> 0 Then
                            Mid(KnoKK2_Zeile, 10, 3) = iz.ToString("000")
                            Mid(KnoKK2_Zeile, 23, 3) = DiPla_KonfliktKnoWeg1(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & KnoKK2_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    For iz = 0 To DiPla_DimKnoWeg2
                        If DiPla_KonfliktKnoWeg2(ix, iy, iz) <> 0 Then
                            Mid(WeiZWA_Zeile, 10, 3) = iz.ToString("000")
                            Mid(WeiZWA_Zeile, 23, 3) = DiPla_KonfliktKnoWeg2(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & WeiZWA_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    For iz = 0 To DiPla_DimWeichen
                        If DiPla_KonfliktWeichen(ix, iy, iz) <> 0 Then
                            Mid(WeiZGR_Zeile, 10, 3) = iz.ToString("000")
                            Mid(WeiZGR_Zeile, 23, 3) = DiPla_KonfliktWeichen(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & WeiZGR_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    ' The common switch conflicts are written only once per plan entry, under
                    ' target track 000, for the same reason.
                    If iy = 0 Then
                        For iz = 0 To DiPla_DimGemWeichen
                            If DiPla_GemWeichenKonflikte(ix, iz) <> 0 Then
                                Mid(WeiZK1_Zeile, 10, 3) = iz.ToString("000")
                                Mid(WeiZK1_Zeile, 23, 3) = DiPla_GemWeichenKonflikte(ix, iz).ToString("000")
                                Zeile = DiPla_Zeile & ZG_Zeile & WeiZK1_Zeile
                                sr.WriteLine(Zeile)
                            End If
                        Next iz
                    End If

                    For iz = 0 To DiPla_DimWeichWeg1
                        If DiPla_KonfliktWeichWeg1(ix, iy, iz) <> 0 Then
                            Mid(WeiZK2_Zeile, 10, 3) = iz.ToString("000")
                            Mid(WeiZK2_Zeile, 23, 3) = DiPla_KonfliktWeichWeg1(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & WeiZK2_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    For iz = 0 To DiPla_DimWeichWeg2
                        If DiPla_KonfliktWeichWeg2(ix, iy, iz) <> 0 Then
                            Mid(PZiZWA_Zeile, 10, 3) = iz.ToString("000")
                            Mid(PZiZWA_Zeile, 23, 3) = DiPla_KonfliktWeichWeg2(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & PZiZWA_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    For iz = 0 To DiPla_DimPassZie
                        If DiPla_KonfliktPassZie(ix, iy, iz) <> 0 Then
                            Mid(PZiZGR_Zeile, 10, 3) = iz.ToString("000")
                            Mid(PZiZGR_Zeile, 23, 3) = DiPla_KonfliktPassZie(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & PZiZGR_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    ' The common pass-target conflicts follow the same rule and appear only under
                    ' target track 000.
                    If iy = 0 Then
                        For iz = 0 To DiPla_DimGemPassZie
                            If DiPla_GemPassZieKonflikte(ix, iz) <> 0 Then
                                Mid(PZiZK1_Zeile, 10, 3) = iz.ToString("000")
                                Mid(PZiZK1_Zeile, 23, 3) = DiPla_GemPassZieKonflikte(ix, iz).ToString("000")
                                Zeile = DiPla_Zeile & ZG_Zeile & PZiZK1_Zeile
                                sr.WriteLine(Zeile)
                            End If
                        Next iz
                    End If

                    For iz = 0 To DiPla_DimPassZieWeg1
                        If DiPla_KonfliktPassZieWeg1(ix, iy, iz) <> 0 Then
                            Mid(PZiZK2_Zeile, 10, 3) = iz.ToString("000")
                            Mid(PZiZK2_Zeile, 23, 3) = DiPla_KonfliktPassZieWeg1(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & PZiZK2_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                    For iz = 0 To DiPla_DimPassZieWeg2
                        If DiPla_KonfliktPassZieWeg2(ix, iy, iz) <> 0 Then
                            Mid(PZiWeg2_Zeile, 10, 3) = iz.ToString("000")
                            Mid(PZiWeg2_Zeile, 23, 3) = DiPla_KonfliktPassZieWeg2(ix, iy, iz).ToString("000")
                            Zeile = DiPla_Zeile & ZG_Zeile & PZiWeg2_Zeile
                            sr.WriteLine(Zeile)
                        End If
                    Next iz

                Next iy

                ' Filters are written in index order until the first slot that is eight spaces or
                ' unset; later slots are not examined.
                For iy = 0 To DiPla_DimFilter
                    If DiPla_Filter(ix, iy) = "        " Or DiPla_Filter(ix, iy) = Nothing Then Exit For
                    Zeile = DiPla_Zeile & "Filter=" & DiPla_Filter(ix, iy)
                    sr.WriteLine(Zeile)
                Next

            Next ix

        End If

        Finally
            ' Finally closes the writer, which flushes it, even when writing fails; in that case
            ' the exception still propagates, so the message step below does not run.
            sr.Close()
        End Try

        ' P98_FehlerBehandlungGrundstellen is called before Fehl_Art and Fehl_Code are assigned,
        ' and P99_FehlerBehandlung is called only once both are set.
        If KzMeldung = True Then
            Call P98_FehlerBehandlungGrundstellen()
            Fehl_Art = "H"
            Fehl_Code = "H-C01-P6600"
            Call P99_FehlerBehandlung()         'Dateien auf Festplatte gesichert
        End If

    End Sub

End Class
