' Checks the version identifiers in Anlage_Version against the shared VersKon counters and version
' lists, and opens Form24 when they disagree. P96 first builds Plx_Kennung from fixed character
' positions of Anlage_Version. It then tests, in order, the file marker, the track and SKA counts,
' the SKG count (only when GBS_Gewuenscht is set), and every stored track and switch-box
' identifier against Plx_Kennung. The first failing test leaves its code in Ftext and FDetails for
' the dialog.
Imports PLX261.PlanEx_Main

Partial Public Class Form12_Automatic
    Inherits System.Windows.Forms.Form

    Public Shared Plx_Kennung As String

    Private Sub P96_BlockVersionsKontrolle(ByRef KzFehler As Boolean)
        'Plx-Kennung für PlxInfo1 und -2 ermitteln und vergleichen
        Dim j As Byte
        Dim x As Single

        KzFehler = False

        ' Characters 4-6 get a three-digit sum: fields "01", "02" and "03" at positions 42, 45 and
        ' 48 give 10+20+3 = 33, written as "033".
        Mid(Plx_Kennung, 1, 2) = Mid(Anlage_Version, 31, 2)
        x = Convert.ToSingle(Mid(Anlage_Version, 42, 2)) * 10
        x += Convert.ToSingle(Mid(Anlage_Version, 45, 2)) * 10
        x += Convert.ToSingle(Mid(Anlage_Version, 48, 2))
        Mid(Plx_Kennung, 4, 3) = x.ToString("000")        'vgl. Form34-Flag-2

        ' Only the success path reaches Exit Sub. The Ftext 1, 2 and 3 branches fall through the
        ' End Ifs into Schluss, just like the GoTo jumps.
        If Mid(Anlage_Version, 28, 2) <> "EX" Then
            'kein PlanEx-PLX-File
            Ftext = 1
            FDetails = False

        Else
            'PLX-File von PlanEx
            j = CByte(Mid(Anlage_Version, 51, 2))
            If VersKon_Gleise_Ind <> j Then
                'Gleis-Version differiert zur Anlage-Version
                Ftext = 2
                FDetails = True

            Else
                j = CByte(Mid(Anlage_Version, 54, 2))        'SK-Ablauf
                If VersKon_SKA_Ind <> j Then
                    'SKA-Version differiert zur Anlage-Version
                    Ftext = 3
                    FDetails = True

                Else
                    If GBS_Gewuenscht = True Then
                        j = CByte(Mid(Anlage_Version, 57, 2))        'SK-Gleisbildstellwerk
                        If VersKon_SKG_Ind <> j Then
                            'SKG-Version differiert zur Anlage-Version
                            Ftext = 4
                            FDetails = True
                            GoTo Schluss
                        End If
                    End If

                    'Übereinstimmungsprüfung Gleis-Versionen (PlxInfo1 <--> PlxInfo3)
                    For j = 0 To VersKon_Gleise_Ind - 1
                        ' The first list entry that differs from Plx_Kennung ends the scan.
                        If VersKon_Gleise(j) <> Plx_Kennung Then
                            'Gleis-Versionen nicht übereinstimmend
                            Ftext = 6
                            FDetails = True
                            GoTo Schluss
                        End If
                    Next

                    'Übereinstimmungsprüfung Schaltkasten-Versionen (PlxInfo1 <--> PlxInfo6)
                    For j = 0 To VersKon_SKA_Ind - 1
                        If VersKon_SKA(j) <> Plx_Kennung Then
                            'Schaltkasten-Versionen nicht übereinstimmend
                            Ftext = 7
                            FDetails = True
                            GoTo Schluss
                        End If
                    Next
                    Exit Sub
                End If
            End If
        End If

' Every failure ends here: KzFehler reports it to the caller and Form24 is shown modally.
Schluss:
        KzFehler = True
        Dim a As New Form24()
        a.ShowDialog()
    End Sub

End Class
