Option Strict Off
Option Explicit On

'==================================================================================================
'   FormMoveDiePlaZeile - eine Dienstplanzeile in der Reihenfolge verlagern
'
'   Aufruf aus Form8_DienstPlan P96_DienstplanZeileVerschieben über PlanEx_Main.FormMoveDiePlaZeile.
'   Die ausgewählte Zeile wird an die eingestellte Position gesetzt; die Zeilen dazwischen rücken
'   um eine Position nach. Verschoben werden alle zeilenbezogenen DiPla_*-Tabellen (erster Index =
'   Dienstplanzeile) in ihrer vollen Größe, so dass jede Zeile alle ihre Werte behält.
'==================================================================================================
Partial Public Class FormMoveDiePlaZeile
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Holds the target position counted from 1. P01 sets its maximum to the number of listed rows,
    ''' and Button1 subtracts one from it to get the row index.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Button2 is also the form's CancelButton, so pressing Esc closes the dialog the same way.
    ''' </summary>
    Friend WithEvents Button2 As System.Windows.Forms.Button

    ''' <summary>
    ''' Can be lower than DiPla_Index, because the listing stops at the first row without a start or
    ''' target. It caps the position box and limits the row that P01 selects.
    ''' </summary>
    Private AnzZeilen As Short                          'Anzahl der angezeigten Dienstplanzeilen

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Dienstplanzeile verschieben"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(12, 44)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(560, 340)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 400)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Ausgewählte Zeile verschieben auf Position:"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(250, 397)
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown1.TabIndex = 1
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button1
        '
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(362, 394)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Verschieben"
        '
        'Button2
        '
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.Location = New System.Drawing.Point(472, 394)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 28)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Schließen"
        '
        'FormMoveDiePlaZeile
        '
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(584, 434)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMoveDiePlaZeile"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dienstplanzeile verschieben"
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub FormMoveDiePlaZeile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lists the rows and selects the first one, so a row is already selected when the dialog
        ' opens.
        P01_ZeilenAnzeigen(0)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedIndices.Count = 0 Then Exit Sub
        ' Keeps the position box on the selected row itself: selecting the row at index 2 shows 3.
        ' Pressing Verschieben without changing the box then beeps, because Von equals Nach.
        NumericUpDown1.Value = ListView1.SelectedIndices(0) + 1
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim Von As Short
        Dim Nach As Short

        ' A row must be chosen and the new position must differ from the old one.
        If ListView1.SelectedIndices.Count = 0 Then
            Beep()
            Exit Sub
        End If
        ' The list index equals the service-plan row index, because P01 adds rows from 0 upward
        ' without gaps.
        Von = CShort(ListView1.SelectedIndices(0))
        ' The box runs from 1 to AnzZeilen, so Nach always lies within the listed rows; position 4
        ' gives index 3.
        Nach = CShort(NumericUpDown1.Value - 1)
        If Von = Nach Then
            Beep()
            Exit Sub
        End If

        ' All row tables are rotated in place before the list is rebuilt, so the new listing shows
        ' the new order.
        P02_ZeileVerschieben(Von, Nach)
        ' Marks the plan as changed; P56 clears this flag again after a save.
        KzVeraendert = True
        ' Rebuilding with Markierung = Nach keeps the moved row selected at its new place.
        P01_ZeilenAnzeigen(Nach)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Moves are already written into the shared tables, so closing the dialog does not undo
        ' them.
        Me.Close()
    End Sub

    '----------------------------------------------------------------------------------------------
    '   Dienstplanzeilen 0 bis DiPla_Index - 1 auflisten (wie Form8 P19, ohne Signal-Spalte)
    '----------------------------------------------------------------------------------------------
    Private Sub P01_ZeilenAnzeigen(ByVal Markierung As Short)

        Dim Stind As Short
        Dim Zz As Short
        Dim cBuchst As Char
        Dim ZielText As String
        Dim ZielFix As String
        Dim lvt As ListViewItem

        With ListView1
            ' Clear removes the columns as well as the items, which is why the four columns are
            ' added again on every call.
            .Clear()
            .Columns.Add("Lfd.Nr.", 60, HorizontalAlignment.Center)
            .Columns.Add("Von Gleis", 70, HorizontalAlignment.Center)
            .Columns.Add("Ziel(e)", 120, HorizontalAlignment.Left)
            .Columns.Add("Züge", 280, HorizontalAlignment.Left)
        End With

        AnzZeilen = 0
        ' With DiPla_Index 0 nothing is listed, AnzZeilen stays 0 and the move button is disabled
        ' further down.
        For Stind = 0 To DiPla_Index - 1
            ' 255 marks an unset track; the list ends at the first row without start or target.
            If DiPla_StartGleis(Stind) = 255 Or DiPla_ZielGleise(Stind, 0) = 255 Then Exit For

            ' P94 returns the track's letter code through cBuchst, which is then copied into the
            ' target text.
            P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(Stind, 0), cBuchst)
            ZielText = cBuchst
            ' Up to seven more targets follow in slots 1 to 7, and the first 255 stops them. Three
            ' targets with codes A, B and C give "A,B,C".
            For Zz = 1 To 7
                If DiPla_ZielGleise(Stind, Zz) = 255 Then Exit For
                P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(Stind, Zz), cBuchst)
                ZielText = ZielText & "," & cBuchst
            Next Zz
            ' For a plus row the character after the first code, which is the first comma, becomes
            ' "+", so "A,B,C" turns into "A+B,C". A single code stays unchanged because its length
            ' is 1.
            If DiPla_ZielGleisPlus(Stind) And Len(ZielText) > 1 Then Mid(ZielText, 2, 1) = "+"

            If DiPla_StandFilter(Stind) Then
                ZielFix = "S =  "
            ElseIf DiPla_RoutenFilter(Stind) Then
                ZielFix = "R =  "
            Else
                ZielFix = "I =  "
            End If
            ' In VB a string compared to Nothing also matches an empty string. So an empty or
            ' blank first filter shows "Alle Züge" and drops the S/R/I prefix.
            If DiPla_Filter(Stind, 0) = Nothing Or DiPla_Filter(Stind, 0) = "        " Then
                ZielFix = "Alle Züge"
            Else
                ZielFix = ZielFix & DiPla_Filter(Stind, 0)
                ' Further filters in slots 1 to DiPla_DimFilter are appended up to the first empty
                ' one, giving for example "S =  ICE,IC".
                For Zz = 1 To DiPla_DimFilter
                    If DiPla_Filter(Stind, Zz) = "        " Or DiPla_Filter(Stind, Zz) = "" Then Exit For
                    ZielFix = ZielFix & "," & DiPla_Filter(Stind, Zz)
                Next Zz
            End If

            ' The first column shows the 1-based row number with three digits, so row 0 appears as
            ' "001".
            lvt = New ListViewItem((Stind + 1).ToString("000"))
            P94_BuchstabenKennungErmitteln(DiPla_StartGleis(Stind), cBuchst)
            lvt.SubItems.Add(cBuchst)
            lvt.SubItems.Add(ZielText)
            lvt.SubItems.Add(ZielFix)
            ListView1.Items.Add(lvt)
            AnzZeilen = AnzZeilen + 1
        Next Stind

        If AnzZeilen > 0 Then
            ' Maximum is set before Value below, because assigning a Value above Maximum raises an
            ' exception.
            NumericUpDown1.Maximum = AnzZeilen
            ' Clamps the requested row to the last listed one; with 5 rows, 7 becomes 4.
            If Markierung > AnzZeilen - 1 Then Markierung = AnzZeilen - 1
            ' Selecting raises SelectedIndexChanged, which already sets the position box; the
            ' assignment below sets the same value again.
            ListView1.Items(Markierung).Selected = True
            ListView1.Items(Markierung).Focused = True
            ListView1.Items(Markierung).EnsureVisible()
            NumericUpDown1.Value = Markierung + 1
        Else
            Button1.Enabled = False
        End If
        ListView1.Focus()

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Zeile Von auf Position Nach setzen; die Zeilen dazwischen rücken um eins nach
    '----------------------------------------------------------------------------------------------
    Private Sub P02_ZeileVerschieben(ByVal Von As Short, ByVal Nach As Short)

        ' Werte je Zeile
        P03_FeldVerschieben(DiPla_StartGleis, Von, Nach)
        ' Each call rotates one table. The calls are independent, so their order does not matter,
        ' but every table indexed by plan row must appear here, or its values would stay behind at
        ' the old position.
        P03_FeldVerschieben(DiPla_ZielGleisPlus, Von, Nach)
        P03_FeldVerschieben(DiPla_ZweitWeg, Von, Nach)
        P03_FeldVerschieben(DiPla_RichtUmkehr, Von, Nach)
        P03_FeldVerschieben(DiPla_Verzoegerung, Von, Nach)
        P03_FeldVerschieben(DiPla_WendeVerz, Von, Nach)
        P03_FeldVerschieben(DiPla_Prioritaet, Von, Nach)
        P03_FeldVerschieben(DiPla_StandFilter, Von, Nach)
        P03_FeldVerschieben(DiPla_RoutenFilter, Von, Nach)
        P03_FeldVerschieben(DiPla_SigStHalt, Von, Nach)
        P03_FeldVerschieben(DiPla_SigStFahrt, Von, Nach)
        P03_FeldVerschieben(DiPla_Sigkmh, Von, Nach)
        P03_FeldVerschieben(DiPla_SigStFoZiHalt, Von, Nach)
        P03_FeldVerschieben(DiPla_SigStFoZiFahrt, Von, Nach)
        P03_FeldVerschieben(DiPla_SigFokmh, Von, Nach)
        P03_FeldVerschieben(DiPla_KzSoundH, Von, Nach)
        P03_FeldVerschieben(DiPla_SoundNameH, Von, Nach)
        P03_FeldVerschieben(DiPla_KzSoundF, Von, Nach)
        P03_FeldVerschieben(DiPla_SoundNameF, Von, Nach)
        P03_FeldVerschieben(DiPla_StreGesch, Von, Nach)
        P03_FeldVerschieben(DiPla_AnzAltZielGleise, Von, Nach)
        P03_FeldVerschieben(DiPla_AnzGemAltKnotenKonflikte, Von, Nach)
        P03_FeldVerschieben(DiPla_AnzGemAltWeiKonflikte, Von, Nach)
        P03_FeldVerschieben(DiPla_AnzGemAltPassZieKonflikte, Von, Nach)
        P03_FeldVerschieben(DiPlaLoeschZeilen, Von, Nach)

        ' Ziele, Züge und gemeinsame Konflikte
        P03_FeldVerschieben(DiPla_ZielGleise, Von, Nach)
        ' These tables are two-dimensional, and P03 moves the whole second dimension of each row.
        P03_FeldVerschieben(DiPla_Filter, Von, Nach)
        P03_FeldVerschieben(DiPla_GemKnotenKonflikte, Von, Nach)
        P03_FeldVerschieben(DiPla_GemWeichenKonflikte, Von, Nach)
        P03_FeldVerschieben(DiPla_GemWeiKonStat, Von, Nach)
        P03_FeldVerschieben(DiPla_GemWeiKonRich, Von, Nach)
        P03_FeldVerschieben(DiPla_GemWeiKonVerz, Von, Nach)
        P03_FeldVerschieben(DiPla_GemWeiKonSymb, Von, Nach)
        P03_FeldVerschieben(DiPla_GemWeiKonAusr, Von, Nach)
        P03_FeldVerschieben(DiPla_GemPassZieKonflikte, Von, Nach)

        ' Fahrwege je Ziel
        P03_FeldVerschieben(DiPla_Weg_X, Von, Nach)
        ' These three-dimensional tables are indexed by row, target and step, and P03 moves every
        ' target and step of the row.
        P03_FeldVerschieben(DiPla_Weg_Y, Von, Nach)
        P03_FeldVerschieben(DiPla_Weg_N, Von, Nach)
        P03_FeldVerschieben(DiPla_Weg_M, Von, Nach)
        P03_FeldVerschieben(DiPla_Weg_S, Von, Nach)
        P03_FeldVerschieben(DiPla_Weg_V, Von, Nach)
        P03_FeldVerschieben(DiPla_Weg_W, Von, Nach)
        P03_FeldVerschieben(DiPla_Weg_R, Von, Nach)

        ' Konfliktpositionen je Ziel
        P03_FeldVerschieben(DiPla_KonfliktKnoten, Von, Nach)
        ' The loader sizes these tables with rows 0 to 100 regardless of DiPla_Index. Only rows
        ' Von to Nach are touched, so their size need not match the listed rows.
        P03_FeldVerschieben(DiPla_KonfliktKnoWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktKnoWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeichen, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiStat, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiRich, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiVerz, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiSymb, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiAusr, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeichWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiStatWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiRichWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiVerzWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiSymbWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiAusrWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeichWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiStatWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiRichWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiVerzWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiSymbWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktWeiAusrWeg2, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktPassZie, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktPassZieWeg1, Von, Nach)
        P03_FeldVerschieben(DiPla_KonfliktPassZieWeg2, Von, Nach)

    End Sub

    ''' <summary>
    ''' Moves the entries of row Von to row Nach in a table whose first index is the timetable
    ''' row, for every further index (1 to 3 dimensions). The rows in between move by one towards
    ''' Von. Example: Von 1, Nach 3 turns rows A,B,C,D into A,C,D,B.
    ''' </summary>
    Private Sub P03_FeldVerschieben(ByVal Feld As Array, ByVal Von As Short, ByVal Nach As Short)

        Dim Schritt As Short
        Dim z As Short
        Dim j As Integer
        Dim k As Integer
        ' Wert is Object because GetValue returns any element type boxed, and SetValue converts it
        ' back.
        Dim Wert As Object

        ' Tables that were never dimensioned are skipped instead of failing in GetValue.
        If Feld Is Nothing Then Exit Sub
        ' Schritt points from Von towards Nach, so every row in between copies from its neighbour
        ' on the Nach side.
        If Von < Nach Then Schritt = 1 Else Schritt = -1

        ' Tables of rank above 3 match no case and are left unchanged.
        Select Case Feld.Rank
            Case 1
                ' The Von entry is saved first because the loop overwrites it. With Von 3 and Nach
                ' 1, the loop copies row 2 to 3 and row 1 to 2, then the saved value goes to 1,
                ' turning A,B,C,D into A,D,B,C.
                Wert = Feld.GetValue(Von)
                ' If Von equals Nach, Schritt is -1 and this range is empty, so the table stays as
                ' it is.
                For z = Von To Nach - Schritt Step Schritt
                    Feld.SetValue(Feld.GetValue(z + Schritt), z)
                Next z
                Feld.SetValue(Wert, Nach)
            Case 2
                ' All columns up to the upper bound are moved, including unused slots, so a row
                ' carries everything it holds.
                For j = 0 To Feld.GetUpperBound(1)
                    Wert = Feld.GetValue(Von, j)
                    For z = Von To Nach - Schritt Step Schritt
                        Feld.SetValue(Feld.GetValue(z + Schritt, j), z, j)
                    Next z
                    Feld.SetValue(Wert, Nach, j)
                Next j
            Case 3
                ' Each pair of second and third index is rotated separately, the same way as in
                ' the one-dimensional case.
                For j = 0 To Feld.GetUpperBound(1)
                    For k = 0 To Feld.GetUpperBound(2)
                        Wert = Feld.GetValue(Von, j, k)
                        For z = Von To Nach - Schritt Step Schritt
                            Feld.SetValue(Feld.GetValue(z + Schritt, j, k), z, j, k)
                        Next z
                        Feld.SetValue(Wert, Nach, j, k)
                    Next k
                Next j
        End Select

    End Sub

End Class
