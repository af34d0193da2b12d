' Two shared routines support saving a plant on the main editing form. The first takes the path
' chosen in the save dialog, cuts out the plant name between the "Anlagen_20\" folder marker and
' the next dot, stores it in GlAnl_Name and shows it in GroupBox4. The second resets symbol state
' and validates the plan. If the duty plan is empty or flagged for deletion, it reports this and
' deletes the plan. Otherwise it closes the gaps left by rows marked for deletion and then
' completes the plan. Both routines work through shared globals, and the error fields must be set
' before P99_FehlerBehandlung is called.
Option Strict Off
Option Explicit On

Partial Public Class PlanEx_Main

#Region "Sub P50_SaveFileDialog1"

    Public Shared Sub P50_SaveFileDialog1(ByRef MyForm As Form1_EditMain)
        '######################################################################
        '
        '   Leitet den AnlagenName aus dem gewaehlten Dateipfad ab.
        '   Iostream:
        '       Inp: AnlagenName, Ausgabe:  GlAnl_Name
        '
        '######################################################################

        Dim i, j As Short
        Dim y As Short

        Dim AnlagenName As String

        ' y is the next write position in AnlagenName and starts at 1 because Mid$ positions are
        ' 1-based.
        y = 1

        '----------------------------------------------------------------------
        ' Pruefung Unterverzeichnis und Ableiten des Dateinamens aus GlanlPfadName
        '----------------------------------------------------------------------
        GlAnl_PfadName = MyForm.SaveFileDialog1.FileName

        For i = 1 To Len(GlAnl_PfadName) - 1
            ' The first match wins because of the GoTo below. For example,
            ' "...\Anlagen_20\Werk1.dat" yields "Werk1".
            If Mid$(GlAnl_PfadName, i, 11) = "Anlagen_20\" Then
                ' Buffer of 50 blanks, lengthened for a longer name and filled in place by Mid$;
                ' RTrim removes the unused padding afterwards.
                AnlagenName = "                                                  "

                For j = i + 11 To Len(GlAnl_PfadName) - 1

                    ' Copying stops at the first dot after the marker, so only the part before the
                    ' extension becomes the name.
                    If Mid$(GlAnl_PfadName, j, 1) = "." Then
                        Exit For
                    End If

                    If y > Len(AnlagenName) Then AnlagenName = AnlagenName & " "
                    Mid$(AnlagenName, y, 1) = Mid$(GlAnl_PfadName, j, 1)
                    y = y + 1
                Next
                GoTo AnlagenNameGefunden
            End If
        Next

        ' This is reached only when the marker never occurs in the path. Error A-C01-P5000 is
        ' reported and GlAnl_Name keeps its previous value.
        P98_FehlerBehandlungGrundstellen()

        Fehl_Art = "A"
        Fehl_Code = "A-C01-P5000"

        P99_FehlerBehandlung()

        Exit Sub

AnlagenNameGefunden:
        '----------------------------------------------------------------------
        '  Anlagenname wird uebernommen
        '----------------------------------------------------------------------
        GlAnl_Name = RTrim(AnlagenName)

        '----------------------------------------------------------------------
        '  Anzeige Anlagennamen in der Titelzeile
        '----------------------------------------------------------------------
        MyForm.GroupBox4.Text = GlAnl_Name
        MyForm.GroupBox4.Refresh()

    End Sub

#End Region

#Region "Sub P51_AnlagenDateiSchreiben"

    Public Shared Sub P51_AnlagenDateiSchreiben(ByRef Form1 As Form1_EditMain)

        Dim a, b, c As Byte
        Dim y, z As Short

        P09_KopierSymboleGrundst(Form1)
        P14_DrehSymboleGrundst(Form1)

        P52_AnlagenValidierung(Form1)

        ' Validation sets KzSaveStop to stop the routine before any edit parts are output.
        If KzSaveStop = True Then Exit Sub

        P56_EditTeileAusgeben()

        P12_EditBereichFuellen(Form1)

        ' An empty plan reports H-C01-P5100 and a plan flagged for deletion reports H-C01-P5101,
        ' each with the plant name as insert, before the plan is deleted.
        If DiPla_Index = 0 Or KzDiPlaLoeschen = True Then

            P98_FehlerBehandlungGrundstellen()

            Fehl_Inserts(0) = GlAnl_Name

            Fehl_Art = "H"

            If DiPla_Index = 0 Then
                Fehl_Code = "H-C01-P5100"
            Else
                Fehl_Code = "H-C01-P5101"
            End If

            P99_FehlerBehandlung()

            P55_DienstPlanLoeschen(True)

            Exit Sub
        End If

        ' a counts rows already removed, so a marked row with original index c now sits at c - a.
        ' For example, if rows 3 and 5 are marked, then after 3 is removed, row 5 is found at 4.
        a = 0

        KzDiPlaZeilenGeloescht = False

        '----------------------------------------------------------------------
        ' alle zu loeschenden Zeilen Loeschen
        '----------------------------------------------------------------------
        For c = 0 To 99

            If DiPlaLoeschZeilen(c) = True Then

                ' Kopieren nach unten (auf loeschende Zeilen)
                DiPlaLoeschZeilen(c) = False

                KzDiPlaZeilenGeloescht = True

                b = c - a

                ' Each following row is shifted down by one. With DiPla_Index = 6 and b = 4, row 5
                ' is copied to 4 and row 6 to 5, then the loop ends.
                Do

                    y = b + 1
                    z = b

                    P84_DienstplanZeileUbertragen(y, z)

                    b = b + 1

                Loop Until b = DiPla_Index

                DiPla_Index = DiPla_Index - 1

                a = a + 1
            End If
        Next

        '----------------------------------------------------------------------
        ' Dienstplan ergaenzen, falls alle Zeilen verschoben sind
        '----------------------------------------------------------------------
        P66_DienstPlanErgaenzen(True)

    End Sub

#End Region

End Class
