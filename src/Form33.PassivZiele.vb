' Finds passive targets: cells of symbol 12 that hold a target or a start and whose station
' direction is opposite to the direction of the route's start track. It checks the switch routes
' (GBS_WeiStra) first, then each timetable entry (DiPla) per target track and per path. The start
' track's direction is swapped between "W" and "O" when its cell has symbol 3, and only then
' compared. Each store at the current index global is followed by its P32xx call. A final pass
' merges the per-path buffers into DiPla_KonfliktPassZie and tallies every target in
' Pas_AnzProPassZie.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form33
	Inherits System.Windows.Forms.Form
#Region "Deklarationen"
#End Region
	

    Private Sub P24_PassivZieleVerwalten()
        '******************************************************************
        'Infos über aktuelle Station aussammeln hinsichtlich Pass_Ziele
        '******************************************************************
        Dim Schritt As Short
        Dim x As Byte
        Dim w As Byte
        Dim hp As Byte
        Dim xl As Byte
        Dim xh As Byte
        Dim xm As Byte
        Dim xn As Byte
        Dim xo As Byte
        Dim PassivZiel As Byte
        Dim Richtung As Char
MicNeuStart:
        If Not GBS_Gewuenscht Then
            GoTo GBS_Passiv
        End If

        w = 0
        ' After a route, Schritt normally rests on that route's 128 end marker, so Schritt + 1 is
        ' the next route's first step. A 255 there, or passing GBS_WeiStra_Dim, ends the scan; on
        ' the first pass Schritt is still 0.
        Do Until (w > GBS_WeiStra_Dim) Or (GBS_WeiStep_X(Schritt + 1) = 255)
            Schritt = GBS_WeiStra_ErstStep(w)

            ' Steps are read until the 128 marker. A route whose start is 255 is skipped without
            ' examining any step.
            Do Until (GBS_WeiStep_X(Schritt) = 128) Or (GBS_WeiStra_Start(w) = 255)
                hp = GBS_WeiStep_X(Schritt)
                xl = GBS_WeiStep_Y(Schritt)
                ' And/Or here do not short-circuit, so every lookup runs even when the symbol is
                ' not 12.
                If ((GlAnl_GleisSymbol(hp, xl) = 12) And ((GlAnl_Ziel(hp, xl)) Or (Not GlAnl_Start(hp, xl) = 0))) Then
                    'Ziele sind dabei
                    xh = GBS_WeiStra_Start(w)
                    Richtung = StaZi_GleisRicht(xh)
                    ' Symbol 3 on the start track reverses its effective direction, e.g. a start
                    ' track stored as "W" on a symbol-3 cell is compared as "O".
                    If GlAnl_GleisSymbol(StaZi_Gleis_X(xh), StaZi_Gleis_Y(xh)) = 3 Then
                        If CStr(Richtung) = "W" Then
                            Richtung = "O"
                        Else
                            Richtung = "W"
                        End If
                    End If
                    ' A target whose station direction differs from the adjusted start direction
                    ' is recorded as passive; a matching one is ignored.
                    If Not (Richtung = StaZi_GleisRicht(GlAnl_StartZiel(hp, xl))) Then
                        'Ziel ist dann passiv
                        PassivZiel = GlAnl_StartZiel(hp, xl)
                        GBS_WeiStra_PassZie(w, GBS_WeiStra_PassZie_Ind) = PassivZiel
                        P3224_GBSWeiStraPassZieInd_Einstellen()
                    End If
                End If
                Schritt += 1
            Loop
            w += 1
        Loop
GBS_Passiv:
        '******************************************************************
        'Infos über aktuelle Station aussammeln (für Fahrstraßenauflösung bei Ankunft bzw Ausfahrt)
        '******************************************************************

        For w = 0 To DiPla_Index - 1
            ' Indices are reset per entry. Inside the target-track loop they are reset again only
            ' when DiPla_ZielGleisPlus is off, so with it on, findings of all target tracks
            ' accumulate behind each other.
            DiPla_IndPassZie = 0
            DiPla_IndPassZieWeg1 = 0
            DiPla_IndPassZieWeg2 = 0
            For xh = 0 To 7
                If Not DiPla_ZielGleisPlus(w) Then
                    DiPla_IndPassZie = 0
                    DiPla_IndPassZieWeg1 = 0
                    DiPla_IndPassZieWeg2 = 0
                End If
                ' hp names the path: 1 for cells before a 128 separator in DiPla_Weg_X, 2 after
                ' it. 255 ends a path, and a 255 target track ends the list of at most eight.
                hp = 1
                If DiPla_ZielGleise(w, xh) = 255 Then Exit For
                For x = 0 To DiPla_DimWeg - 1
                    If DiPla_Weg_X(w, xh, x) = 255 Then Exit For
                    If DiPla_Weg_X(w, xh, x) = 128 Then hp = 2
                    If Not DiPla_Weg_X(w, xh, x) = 128 Then
                        xl = DiPla_Weg_X(w, xh, x)
                        xm = DiPla_Weg_Y(w, xh, x)
                        If ((GlAnl_GleisSymbol(xl, xm) = 12) And ((GlAnl_Ziel(xl, xm)) Or (Not GlAnl_Start(xl, xm) = 0))) Then
                            'Ziele sind dabei
                            xn = DiPla_StartGleis(w)
                            Richtung = StaZi_GleisRicht(xn)
                            If GlAnl_GleisSymbol(StaZi_Gleis_X(xn), StaZi_Gleis_Y(xn)) = 3 Then
                                If CStr(Richtung) = "W" Then
                                    Richtung = "O"
                                Else
                                    Richtung = "W"
                                End If
                            End If
                            ' With DiPla_ZielGleisPlus all target tracks share slot 0; otherwise
                            ' each target track xh gets its own slot.
                            If DiPla_ZielGleisPlus(w) Then
                                xo = 0
                            Else
                                xo = xh
                            End If
                            ' Same direction test as for the switch routes, but against the
                            ' entry's start track DiPla_StartGleis(w).
                            If Not (Richtung = StaZi_GleisRicht(GlAnl_StartZiel(xl, xm))) Then
                                'Ziel ist dann passiv
                                PassivZiel = GlAnl_StartZiel(xl, xm)
                                If hp = 1 Then
                                    DiPla_KonfliktPassZieWeg1(w, xo, DiPla_IndPassZieWeg1) = PassivZiel
                                    P3212_DiPla_NaechstenIndPassZieWeg1Einstellen()
                                Else
                                    DiPla_KonfliktPassZieWeg2(w, xo, DiPla_IndPassZieWeg2) = PassivZiel
                                    P3213_DiPla_NaechstenIndPassZieWeg2Einstellen()
                                End If
                            End If
                        End If
                    End If
                Next x
            Next xh
        Next w
        '----------1-----------------------------
        w = 0
PassZie_Start:
        xh = 0
        Do
            DiPla_IndPassZie = 0
            ' Without a second path, every nonzero Weg1 entry is moved into DiPla_KonfliktPassZie
            ' and cleared in Weg1.
            If DiPla_ZweitWeg(w) Then GoTo PassZie_Einzel

            For x = 0 To DiPla_DimPassZieWeg1
                If Not DiPla_KonfliktPassZieWeg1(w, xh, x) = 0 Then
                    DiPla_KonfliktPassZie(w, xh, DiPla_IndPassZie) = DiPla_KonfliktPassZieWeg1(w, xh, x)
                    DiPla_KonfliktPassZieWeg1(w, xh, x) = 0
                    P3211_DiPla_NaechstenIndPassZieEinstellen()
                End If
            Next x
            GoTo PassZie_ZweitWeg
PassZie_Einzel:
            x = 0
            ' With a second path, only targets present in both paths are moved. Each match clears
            ' the Weg2 entry and leaves the inner loop, so a duplicate in Weg1 needs its own copy
            ' in Weg2. Example: Weg1 {5,7} and Weg2 {7,9} move 7 and leave 5 in Weg1 and 9 in
            ' Weg2.
            Do
                If Not (DiPla_KonfliktPassZieWeg1(w, xh, x) = 0) Then
                    'auf DiPla_KonfliktPassZieWeg 2 reagieren
                    hp = 0
                    Do
                        If DiPla_KonfliktPassZieWeg2(w, xh, hp) = DiPla_KonfliktPassZieWeg1(w, xh, x) Then
                            DiPla_KonfliktPassZie(w, xh, DiPla_IndPassZie) = DiPla_KonfliktPassZieWeg1(w, xh, x)
                            P3211_DiPla_NaechstenIndPassZieEinstellen()
                            DiPla_KonfliktPassZieWeg1(w, xh, x) = 0
                            DiPla_KonfliktPassZieWeg2(w, xh, hp) = 0
                            Exit Do
                        End If
                        hp += 1
                    Loop While hp <= DiPla_DimPassZieWeg2
                End If
                x += 1
            Loop While x <= DiPla_DimPassZieWeg1

            '****************************************************************************************************
            '                   alle passiven Ziele
            'DiPla_ZielGleisPlus Ausschaltpunkt ist das 1.Zielgleis somit keine Neuberechnung notwendig
            '****************************************************************************************************
PassZie_ZweitWeg:
            ' Each nonzero merged target adds one to Pas_AnzProPassZie at the Pas_Ind read right
            ' after P3214 is called with that target.
            For x = 0 To DiPla_DimPassZie 'nach neuen Element suchen (unterschiedliche)
                If Not DiPla_KonfliktPassZie(w, xh, x) = 0 Then
                    P3214_Index_Pas_IndEinstellen(DiPla_KonfliktPassZie(w, xh, x))
                    Pas_AnzProPassZie(Pas_Ind) += 1
                End If
            Next x
            ' For two-path entries the leftovers are counted too, so in the example 5, 7 and 9
            ' each add one: a shared target counts once, not once per path.
            If Not DiPla_ZweitWeg(w) Then GoTo PassZie_NaechsterAnlauf
            For x = 0 To DiPla_DimPassZieWeg1
                If Not DiPla_KonfliktPassZieWeg1(w, xh, x) = 0 Then
                    P3214_Index_Pas_IndEinstellen(DiPla_KonfliktPassZieWeg1(w, xh, x))
                    Pas_AnzProPassZie(Pas_Ind) += 1
                End If
            Next x
            For x = 0 To DiPla_DimPassZieWeg2
                If Not DiPla_KonfliktPassZieWeg2(w, xh, x) = 0 Then
                    P3214_Index_Pas_IndEinstellen(DiPla_KonfliktPassZieWeg2(w, xh, x))
                    Pas_AnzProPassZie(Pas_Ind) += 1
                End If
            Next x

            '****************************************************************************************************
            'es müssen alle Zielgleise untersucht werden, wenn negativ Neuanlauf
            '****************************************************************************************************

PassZie_NaechsterAnlauf:
            ' Advances to the next target track, stopping after eight or at a 255 entry.
            xh += 1
            If (xh > 7) Then Exit Do
            If DiPla_ZielGleise(w, xh) = 255 Then Exit Do
        Loop
PassZie_Naechste:
        w += 1
        ' Repeats the merge and count for the next timetable entry until DiPla_Index is reached.
        If w < DiPla_Index Then GoTo PassZie_Start
    End Sub

End Class
