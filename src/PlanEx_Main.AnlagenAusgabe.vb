' Saves the current track layout as a text file. It first recalculates the derived layout data:
' stations, track count, single-track numbering and switch numbering. It then writes the
' layout-wide settings as Key=value lines, then one fixed-width GleisSymbol line per occupied grid
' cell, then the east and west end-track entries. The modified flag is cleared only after all of
' this has been written.
Partial Public Class PlanEx_Main

    Public Shared Sub P56_EditTeileAusgeben()

        Dim f1 As System.IO.FileStream
        Dim y As Object
        Dim cText As String
        Dim i_X As Byte
        Dim i_Y As Byte

        ' These recalculations run before anything is written, so the counts and numbers stored in
        ' the file match the current grid.
        Call P24_BahnstBerechnen()

        Call P59_AnzGleiseAktualisieren()
        Call P61_EinzelGleisNumerierung()
        Call P64_WeichenNumerierung()

        ' The file is named after the layout and placed in the Anlagen_20 subfolder of the program
        ' path with the .plx extension.
        GlAnl_PfadName = Pfad_PlanEx & "Anlagen_20\" & GlAnl_Name & ".plx"
        ' The Mid statement overwrites at most the first 26 characters of Anlage_Version with the
        ' program version and never changes the string's length.
        Mid(Anlage_Version, 1, 26) = Pgm_Version

        ' FileMode.Create replaces any existing file of that name. The stream is opened before the
        ' Try, so if opening fails, the Finally block does not run.
        f1 = New System.IO.FileStream(GlAnl_PfadName, IO.FileMode.Create)
        Try

        ' y is declared As Object, so WriteLine and Close on it are bound at run time.
        y = New System.IO.StreamWriter(f1)

        cText = "Name=" & GlAnl_Name
        y.WriteLine(cText)
        cText = "Stil=" & GlAnl_Stil
        y.WriteLine(cText)
        cText = "StilId=" & GlAnl_StilId
        y.WriteLine(cText)
        cText = "Oberleitung=" & CStr(GlAnl_Oberleitung)
        y.WriteLine(cText)
        ' Zero-padding format strings give fixed-width values, e.g. a height of 42 is written as
        ' "000042".
        cText = "GlHoehe=" & GlAnl_GlHoehe.ToString("000000")
        y.WriteLine(cText)
        cText = "Winkel=" & GlAnl_Winkel.ToString("#0.00")
        y.WriteLine(cText)
        cText = "Abstand=" & GlAnl_Abstand.ToString("##0.00")
        y.WriteLine(cText)
        cText = "Radius=" & GlAnl_Radius.ToString("#000")
        y.WriteLine(cText)
        cText = "LaengeObj=" & GlAnl_LaengeObj.ToString("0000.00")
        y.WriteLine(cText)
        cText = "LaengeBahnst=" & GlAnl_LaengeBahnst.ToString("0000.00")
        y.WriteLine(cText)
        cText = "LaengeMax=" & GlAnl_LaengeMax.ToString("0000.00")
        y.WriteLine(cText)
        cText = "LaengeWarnKz=" & CStr(GlAnl_LaengeWarnKz)
        y.WriteLine(cText)
        cText = "LaengeWarnung=" & GlAnl_LaengeWarnung.ToString("0000.00")
        y.WriteLine(cText)
        cText = "BreiteMax=" & GlAnl_BreiteMax.ToString("0000.00")
        y.WriteLine(cText)
        cText = "BreiteWarnKZ=" & CStr(GlAnl_BreiteWarnKz)
        y.WriteLine(cText)
        cText = "BreiteWarnung=" & GlAnl_BreiteWarnung.ToString("0000.00")
        y.WriteLine(cText)
        cText = "GlxLow=" & Glx_Low.ToString("000")
        y.WriteLine(cText)
        cText = "GlxHigh=" & Glx_High.ToString("000")
        y.WriteLine(cText)
        cText = "GlyLow=" & Gly_Low.ToString("000")
        y.WriteLine(cText)
        cText = "GlyHigh=" & Gly_High.ToString("000")
        y.WriteLine(cText)
        cText = "Posx=" & Posx.ToString("000")
        y.WriteLine(cText)
        cText = "Posy=" & Posy.ToString("000")
        y.WriteLine(cText)
        cText = "PosxAlt=" & Posx_Alt.ToString("000")
        y.WriteLine(cText)
        cText = "PosyAlt=" & Posy_Alt.ToString("000")
        y.WriteLine(cText)
        cText = "AnzGleiseAkt=" & GlAnl_AnzGleiseAkt.ToString("0000")
        y.WriteLine(cText)
        cText = "LaengeAkt=" & GlAnl_LaengeAkt.ToString("0000.000")
        y.WriteLine(cText)
        cText = "BreiteAkt=" & GlAnl_BreiteAkt.ToString("0000.000")
        y.WriteLine(cText)
        cText = "AnzBahnst=" & GlAnl_AnzBahnst_XAchse.ToString("000")
        y.WriteLine(cText)
        cText = "AnzSX=" & AnzSX_Aktuell.ToString("000")
        y.WriteLine(cText)
        cText = "AnzSY=" & AnzSY_Aktuell.ToString("000")
        y.WriteLine(cText)
        cText = "BauAuspraegung=" & BauAuspraegung.ToString("0")
        y.WriteLine(cText)
        cText = "SigNameE=" & SigName_E
        y.WriteLine(cText)
        cText = "SigNameA=" & SigName_A
        y.WriteLine(cText)
        cText = "SigNameKoE=" & SigName_KoE
        y.WriteLine(cText)
        cText = "SigNameKoA=" & SigName_KoA
        y.WriteLine(cText)
        cText = "SigNameUnsi=" & SigName_Unsi
        y.WriteLine(cText)
        cText = "GBSDiAnalogie=" & CStr(GlAnl_GBS_DiPlaAnalogie)
        y.WriteLine(cText)
        cText = "Version=" & Anlage_Version
        y.WriteLine(cText)
        ' The template doubles as a header line and a reusable buffer. Mid writes each value at a
        ' fixed 1-based position right after its label: "GleisSymbol=X=" is 14 characters, so X
        ' goes at 15 and Y at 21.
        cText = "GleisSymbol=X=nnn,Y=nnn,Sym=nn,Ausr=n,Mark=n,Fehl=nnn," _
              & "StartZiel=nnn,AlsZielDefiniert=n,Knoten=xxxxxxxxxxxx,WeicheNr=nnn," _
              & "AlsStartDefiniert=n,Laterne=xxxx----,GleisNr=nnnnn,GlNrImBlock=nnnnn,DKWLat=A,DKWLatNr=nnnn"

        ' The grid is scanned over 0..100 on both axes, and cells whose symbol is 255 are treated
        ' as empty and skipped.
        For i_X = 0 To 100
            For i_Y = 0 To 100
                If GlAnl_GleisSymbol(i_X, i_Y) <> 255 Then
                    ' Every field is overwritten on each pass, so values from the previous cell
                    ' are replaced in the shared buffer. Mid never writes beyond the given field
                    ' width.
                    Mid(cText, 15, 3) = i_X.ToString("000")
                    Mid(cText, 21, 3) = i_Y.ToString("000")
                    Mid(cText, 29, 2) = GlAnl_GleisSymbol(i_X, i_Y).ToString("00")
                    Mid(cText, 37, 1) = GlAnl_Ausrichtung(i_X, i_Y).ToString("0")
                    Mid(cText, 44, 1) = GlAnl_Markiert(i_X, i_Y).ToString("0")
                    Mid(cText, 51, 3) = GlAnl_FehlerNr(i_X, i_Y).ToString("000")
                    Mid(cText, 65, 3) = GlAnl_StartZiel(i_X, i_Y).ToString("000")
                    ' The target flag is tested as a Boolean, while the start value further down
                    ' counts as set when it is greater than zero. Both are written as 1 or 0.
                    If GlAnl_Ziel(i_X, i_Y) Then
                        Mid(cText, 86, 1) = "1"
                    Else
                        Mid(cText, 86, 1) = "0"
                    End If
                    Mid(cText, 95, 12) = GlAnl_Knoten(i_X, i_Y)
                    Mid(cText, 117, 3) = GlAnl_LfdWeicheId(i_X, i_Y).ToString("000")
                    If GlAnl_Start(i_X, i_Y) > 0 Then
                        Mid(cText, 139, 1) = "1"
                    Else
                        Mid(cText, 139, 1) = "0"
                    End If
                    Mid(cText, 149, 8) = GlAnl_Laterne(i_X, i_Y)
                    Mid(cText, 166, 5) = GlAnl_GleisNummer(i_X, i_Y).ToString("00000")
                    Mid(cText, 184, 5) = GlAnl_GleisNrBlock(i_X, i_Y).ToString("00000")
                    Mid(cText, 197, 1) = CStr(GlAnl_DKWLat(i_X, i_Y))
                    Mid(cText, 208, 4) = GlAnl_DKWLatNr(i_X, i_Y).ToString("0000")
                    y.WriteLine(cText)
                End If
            Next
        Next

        ' Per index, 255 means no end track on the east side. Index 5 holding 12 is written as
        ' "EndGleiseOst=005,012".
        For i_X = 0 To 100
            If GlAnl_EndGleiseOst(i_X) <> 255 Then
                cText = "EndGleiseOst=" & i_X.ToString("000") & "," & GlAnl_EndGleiseOst(i_X).ToString("000")
                y.WriteLine(cText)
            End If
        Next

        ' Same format for the west side, written after all east entries.
        For i_X = 0 To 100
            If GlAnl_EndGleiseWest(i_X) <> 255 Then
                cText = "EndGleiseWest=" & i_X.ToString("000") & "," & GlAnl_EndGleiseWest(i_X).ToString("000")
                y.WriteLine(cText)
            End If
        Next

        Finally
            ' Closing the writer also closes the underlying stream. If the writer was never
            ' created, the stream is closed directly.
            If y Is Nothing Then f1.Close() Else y.Close()
        End Try
        ' This is reached only when writing succeeded. An exception propagates after the Finally
        ' block and leaves the modified flag set.
        KzVeraendert = False

    End Sub

End Class
