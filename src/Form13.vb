' Shows a read-only property table for the layout cell at Posx/Posy. On load the form is placed
' relative to the screen size and Button3 is enabled by symbol type. P01 then builds the columns
' and P02 fills one row per property through P03. P02 also sets KzBauplan, which decides whether
' Button2 opens Form14 or only beeps. P04 turns a contact bit mask into a comma list of positions.
Imports PLX261.PlanEx_Main

Public Class Form13

    Private P As New PlanEx_Main
    Private KzBauplan As Boolean

    Private Sub Form13_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The offsets are taken from a 1024x768 reference, and only the width shift moves the
        ' form: on a 1280-wide screen it sits at x = 424 + 256 = 680.
        DiffBreite = BildBreite - 1024
        DiffHöhe = BildHöhe - 768
        Dim Point0 As New Point(424 + DiffBreite, 200)
        Me.Location = Point0

        ' Button3 (Form32) can be used only on cells whose symbol is 4, 5, 6, 7, 9 or 10.
        Select Case GlAnl_GleisSymbol(Posx, Posy)
            Case 4, 5, 6, 7, 9, 10
                Button3.Enabled = True
            Case Else
                Button3.Enabled = False
        End Select

        P01_AnzeigenVorbereiten()
        P02_AnzeigeDurchfuehren()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If KzBauplan = False Then
            Beep()
        Else
            Dim Form14 As New Form14
            Form14.ShowDialog()
            ' Closing a modal form does not dispose it, so each dialog is released here after
            ' ShowDialog returns.
            Form14.Dispose()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Form32 As New Form32
        Form32.ShowDialog()
        Form32.Dispose()
    End Sub

    Private Sub P01_AnzeigenVorbereiten()
        With ListView1
            .Clear()

            ' The zero-width first column holds the row number that P03 puts in the item text, so
            ' only property and value are visible.
            .Columns.Add("", 0, HorizontalAlignment.Center)
            .Columns.Add("Eigenschaft", 220, HorizontalAlignment.Center)
            .Columns.Add("Wert", 221, HorizontalAlignment.Center)
        End With
    End Sub

    Private Sub P02_AnzeigeDurchfuehren()
        Dim GlX As Byte = Posx
        Dim GlY As Byte = Posy
        Dim i As Byte
        Dim j As Byte
        Dim k As Byte
        Dim m As Byte
        Dim n As Byte
        Dim AnzTeile As Byte
        Dim x As Decimal
        Dim GleisNummer As Int16
        Dim AnzGleise As Byte
        Dim Position As Int16
        Dim Z As Byte
        Dim Eigenschaft As String
        Dim Wert As String

        ' Linear cell index with 101 cells per row: GlX 5 and GlY 2 give 207.
        Position = GlY * 101 + GlX
        TextBox3.Text = Position.ToString
        TextBox1.Text = Posx.ToString
        TextBox2.Text = Posy.ToString

        Eigenschaft = "Status"
        ' Symbol 255 marks an empty cell. Only the status row is shown, Button2 is greyed, and
        ' KzBauplan is cleared so a click just beeps.
        If GlAnl_GleisSymbol(GlX, GlY) <> 255 Then
            Wert = "bebaut"
            KzBauplan = True
            Button2.ForeColor = Color.Black
        Else
            Wert = "f r e i, unbebaut"
            Z = 1
            P03_ZeileEinfuegen(Z, Eigenschaft, Wert)
            KzBauplan = False
            Button2.ForeColor = Color.Gray
            Exit Sub
        End If
        Z = 1
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)
        Eigenschaft = "Symbol"
        Wert = GlAnl_GleisSymbol(GlX, GlY).ToString
        Z = 2
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Ausrichtung"
        Wert = GlAnl_Ausrichtung(GlX, GlY).ToString
        ' Symbols 0-7 and 12-14 only distinguish east and west, with 0/1 and 2/3 sharing a label.
        ' Symbols 8-11 also name north or south. Any other symbol keeps the bare number.
        Select Case GlAnl_GleisSymbol(GlX, GlY)
            Case 0 To 7, 12 To 14
                Select Case GlAnl_Ausrichtung(GlX, GlY)
                    Case 0
                        Wert &= " (ost/rechts)"
                    Case 1
                        Wert &= " (ost/rechts)"
                    Case 2
                        Wert &= " (west/links)"
                    Case Else
                        Wert &= " (west/links)"
                End Select
            Case 8 To 11
                Select Case GlAnl_Ausrichtung(GlX, GlY)
                    Case 0
                        Wert &= " (ost/nord)"
                    Case 1
                        Wert &= " (ost/süd)"
                    Case 2
                        Wert &= " (west/nord)"
                    Case Else
                        Wert &= " (west/süd)"
                End Select
        End Select
        Z = 3
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Als Start-Gleis verwendet"
        ' Values outside 0-3 are shown as "nein".
        Select Case GlAnl_Start(GlX, GlY)
            Case 0
                Wert = "nein"
            Case 1
                Wert = "ja"
            Case 2
                Wert = "ja mit Folgeziel"
            Case 3
                Wert = "ja und mit Folgeziel"
            Case Else
                Wert = "nein"
        End Select
        Z = 4
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Als Ziel-Gleis verwendet"
        If GlAnl_Ziel(GlX, GlY) = False Then
            Wert = "nein"
        Else
            Wert = "ja"
        End If
        Z = 5
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Gleis-Nummer(n)"
        Wert = GlAnl_GleisNummer(GlX, GlY).ToString
        GleisNummer = GlAnl_GleisNummer(GlX, GlY)
        ' A cell's track numbers run consecutively from GlAnl_GleisNummer. Below symbol 14 the
        ' count comes from GlSym_AnzGlTyp for symbol and orientation, so number 12 with count 3
        ' gives "12,13,14". Otherwise one number is added per leading nonzero GlSym_BahnstGlTeile
        ' entry, stopping at the first zero.
        If GlAnl_GleisSymbol(GlX, GlY) < 14 Then
            For i = 1 To GlSym_AnzGlTyp(GlAnl_GleisSymbol(GlX, GlY), GlAnl_Ausrichtung(GlX, GlY)) - 1
                GleisNummer += 1
                Wert &= ","
                Wert &= GleisNummer.ToString
            Next i
        Else
            For i = 1 To 9             'Abkrzg: 1 <--> GlMagBf_Bahnanlage.GlSym_BahnstGlTeile.Getupperbound(0)
                If GlSym_BahnstGlTeile(i) = 0 Then Exit For
                GleisNummer += 1
                Wert &= ","
                Wert &= GleisNummer.ToString
            Next i
        End If
        Z = 6
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Weiche-o.Kreuzung-Nr."
        If GlAnl_LfdWeicheId(GlX, GlY) = 0 Then
            Wert = "keine Weiche/Kreuzung"
        Else
            GleisNummer = GlAnl_LfdWeicheId(GlX, GlY)
            ' Number of switch parts, each getting the next consecutive id: 1 for symbols 4-8, 11
            ' and 12, 2 for symbol 9, and 4 for every other symbol.
            Select Case GlAnl_GleisSymbol(GlX, GlY)
                Case 4, 5, 6, 7, 8, 11, 12
                    AnzTeile = 1
                Case 9
                    AnzTeile = 2
                Case Else
                    AnzTeile = 4
            End Select
            Wert = GlAnl_LfdWeicheId(GlX, GlY).ToString
            ' From character 5 onward, GlAnl_Laterne holds for each part either "-" or a digit k
            ' that points to a character of the same string. That character is appended to the id,
            ' so "2" at position 5 appends character 2.
            If Mid(GlAnl_Laterne(GlX, GlY), 5, 1) <> "-" Then
                k = CByte(Mid(GlAnl_Laterne(GlX, GlY), 5, 1))
                Wert &= Mid(GlAnl_Laterne(GlX, GlY), k, 1)
            End If
            For i = 2 To AnzTeile
                GleisNummer += 1
                Wert &= ","
                Wert &= GleisNummer.ToString
                If Mid(GlAnl_Laterne(GlX, GlY), i + 4, 1) <> "-" Then
                    k = CByte(Mid(GlAnl_Laterne(GlX, GlY), i + 4, 1))
                    Wert &= Mid(GlAnl_Laterne(GlX, GlY), k, 1)
                End If
            Next i
            ' Symbol 10 cells also show GlAnl_DKWLat when BS1_DKW_Laterne is set.
            If GlAnl_GleisSymbol(GlX, GlY) = 10 And BS1_DKW_Laterne = True Then
                Wert &= " BS1-Laterne=" & GlAnl_DKWLat(GlX, GlY)
            End If
        End If
        Z = 7
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Konflikt-Punkt"
        If GlAnl_ZielKonflikt(GlX, GlY) = True Then
            Wert = "ja"
        Else
            Wert = "nein"
        End If
        Z = 8
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        ' Row 9 is never written, so the numbering jumps from 8 to 10.
        Eigenschaft = "Rel. Start-Adresse Länge"
        k = GlX - Glx_Low
        ' The distance from the low x bound is scaled by GlAnl_LaengeObj/100: LaengeObj 250 and an
        ' offset of 4 give 10.00.
        x = GlAnl_LaengeObj * k / 100
        Wert = x.ToString("###0.00")
        Z = 10
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Rel. Start-Adresse Breite"
        k = GlY - Gly_Low
        ' The width uses GlAnl_Abstand per row, without the /100 scaling applied to the length.
        x = GlAnl_Abstand * k
        Wert = x.ToString("###0.00")
        Z = 11
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)

        Eigenschaft = "Fehler-Nr."
        If GlAnl_FehlerNr(GlX, GlY) = 0 Then
            Wert = "fehlerfrei"
        Else
            Wert = GlAnl_FehlerNr(GlX, GlY).ToString
        End If
        Z = 12
        P03_ZeileEinfuegen(Z, Eigenschaft, Wert)
    End Sub

    Private Sub P03_ZeileEinfuegen(ByRef z As Byte, ByRef SpEigenschaft As String, ByRef SpWert As String)
        'Zeile erzeugen
        With ListView1
            Dim q As New ListViewItem(CStr(z))

            ' These lines switch columns 1 and 2 to left alignment on each insert, which replaces
            ' the centered alignment set in P01 once the first row is added.
            ListView1.Columns.Item(1).TextAlign = HorizontalAlignment.Left
            ListView1.Columns.Item(2).TextAlign = HorizontalAlignment.Left

            q.SubItems.Add(SpEigenschaft)
            q.SubItems.Add(SpWert)
            ListView1.Items.Add(q)
        End With
    End Sub

    ''' <summary>
    ''' Decodes the bit mask a (values 1 to 63) greedily from the highest bit down and appends the
    ''' set positions 1-6 to Liste, which is not cleared first: 37 = 32+4+1 gives "1,3,6".
    ''' </summary>
    Private Sub P04_KontaktPositionenErmitteln(ByVal a As Byte, ByRef Liste As String)
        'Kontakt-Positionen im Block 8 ermitteln (bin. verschlsselt)
        Dim KtPos(6) As Boolean
        Dim Anz As Byte = 0
        Dim i As Byte

        For i = 1 To 6
            KtPos(i) = False
        Next i
        Do
            Select Case a
                Case Is > 31
                    KtPos(6) = True
                    a -= 32
                Case Is > 15
                    KtPos(5) = True
                    a -= 16
                Case Is > 7
                    KtPos(4) = True
                    a -= 8
                Case Is > 3
                    KtPos(3) = True
                    a -= 4
                Case Is > 1
                    KtPos(2) = True
                    a -= 2
                Case Else
                    KtPos(1) = True
                    a -= 1
            End Select
        Loop Until a = 0

        For i = 1 To 6
            If KtPos(i) = True Then
                ' A comma goes before every position except the first one found in this call.
                If Anz > 0 Then
                    Liste &= ","
                End If

                Liste &= i.ToString
                Anz += 1
            End If
        Next i
    End Sub

End Class
