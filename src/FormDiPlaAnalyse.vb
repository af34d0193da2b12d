Option Strict Off
Option Explicit On

'==================================================================================================
'   FormDiPlaAnalyse - Analyse des Dienstplans
'
'   Aufruf aus Form8_DienstPlan P97_DienstplanAnalyse über PlanEx_Main.FormDiPlaAnalyse.
'   Oben: je Dienstplanzeile und Zielgleis der Fahrweg (Anzahl Felder, ggf. Zweitweg) und die
'   beim Export ermittelten Konfliktpositionen (DiPla_KonfliktKnoten/-Weichen/-PassZie je Ziel und
'   DiPla_Gem*Konflikte der ganzen Zeile).
'   Unten: Paare von Zeilen, deren Fahrwege dieselben Knoten oder Weichen belegen und die daher
'   nicht gleichzeitig gestellt werden können (mögliche Startkonflikte).
'==================================================================================================
Partial Public Class FormDiPlaAnalyse
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Dienstplan-Analyse"
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.Location = New System.Drawing.Point(12, 44)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(960, 320)
        Me.ListView1.TabIndex = 0
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 374)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Gemeinsam belegte Knoten und Weichen (mögliche Startkonflikte)"
        '
        'ListView2
        '
        Me.ListView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView2.BackColor = System.Drawing.Color.White
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView2.Location = New System.Drawing.Point(12, 396)
        Me.ListView2.MultiSelect = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(960, 190)
        Me.ListView2.TabIndex = 1
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.Location = New System.Drawing.Point(872, 596)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 28)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Schließen"
        '
        'FormDiPlaAnalyse
        '
        Me.AcceptButton = Me.Button1
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(984, 636)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.Button1)
        Me.MinimizeBox = False
        Me.Name = "FormDiPlaAnalyse"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Dienstplan-Analyse"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub FormDiPlaAnalyse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both list views are rebuilt from the shared DiPla_* tables; each procedure clears its
        ' own list, so the order of the two calls does not matter.
        P01_ZeilenAnalysieren()
        P02_GemeinsameBelegungen()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    '----------------------------------------------------------------------------------------------
    '   Je Zeile und Zielgleis: Fahrweg und Konfliktpositionen
    '----------------------------------------------------------------------------------------------
    Private Sub P01_ZeilenAnalysieren()

        Dim d As Short
        Dim t As Short
        Dim w As Short
        Dim Felder As Short
        Dim FelderZweitweg As Short
        Dim KzZweitweg As Boolean
        Dim cBuchst As Char
        Dim ZugText As String
        Dim ZweitwegText As String
        Dim lvt As ListViewItem

        With ListView1
            ' ListView.Clear removes columns as well as items, so the columns are added again on
            ' every run and never doubled.
            .Clear()
            .Columns.Add("Zeile", 50, HorizontalAlignment.Center)
            .Columns.Add("Von", 40, HorizontalAlignment.Center)
            .Columns.Add("Ziel", 40, HorizontalAlignment.Center)
            .Columns.Add("Züge", 200, HorizontalAlignment.Left)
            .Columns.Add("Felder", 50, HorizontalAlignment.Center)
            .Columns.Add("Zweitweg", 70, HorizontalAlignment.Center)
            .Columns.Add("Knoten", 170, HorizontalAlignment.Left)
            .Columns.Add("Weichen", 170, HorizontalAlignment.Left)
            .Columns.Add("Passiv-Ziele", 140, HorizontalAlignment.Left)
        End With

        ' Only the leading run of used rows is shown: rows after the first one without a start or
        ' first target are ignored.
        For d = 0 To P05_AnzahlZeilen() - 1

            ZugText = P06_ZugText(d)

            ' A row holds at most eight targets; the first 255 ends its target list.
            For t = 0 To 7
                If DiPla_ZielGleise(d, t) = 255 Then Exit For

                ' The path runs until 255; a 128 marks the switch to the second route.
                Felder = 0
                FelderZweitweg = 0
                KzZweitweg = False
                ' Example: entries 3, 5, 128, 7, 255 give Felder 2, FelderZweitweg 1 and
                ' KzZweitweg True; a path with no 255 is read up to DiPla_DimWeg - 1.
                For w = 0 To DiPla_DimWeg - 1
                    If DiPla_Weg_X(d, t, w) = 255 Then Exit For
                    If DiPla_Weg_X(d, t, w) = 128 Then
                        KzZweitweg = True
                    ElseIf KzZweitweg Then
                        FelderZweitweg = FelderZweitweg + 1
                    Else
                        Felder = Felder + 1
                    End If
                Next w
                ' The second route is reported only if the row's DiPla_ZweitWeg flag is set and
                ' the path actually contains the 128 marker; the Felder column counts the first
                ' route only.
                If DiPla_ZweitWeg(d) And KzZweitweg Then
                    ZweitwegText = "ja (" & FelderZweitweg.ToString & ")"
                Else
                    ZweitwegText = "nein"
                End If

                ' Only the first target line of a row carries its number, start track and trains;
                ' e.g. d = 4 shows "005". Later target lines leave these cells empty so that a row
                ' reads as one block.
                If t = 0 Then
                    lvt = New ListViewItem((d + 1).ToString("000"))
                    P94_BuchstabenKennungErmitteln(DiPla_StartGleis(d), cBuchst)
                    lvt.SubItems.Add(cBuchst)
                Else
                    lvt = New ListViewItem("")
                    lvt.SubItems.Add("")
                End If
                P94_BuchstabenKennungErmitteln(DiPla_ZielGleise(d, t), cBuchst)
                lvt.SubItems.Add(cBuchst)
                If t = 0 Then lvt.SubItems.Add(ZugText) Else lvt.SubItems.Add("")
                lvt.SubItems.Add(Felder.ToString)
                lvt.SubItems.Add(ZweitwegText)
                ' P04 appends the row-wide common conflicts to each target's own entries, so those
                ' common values repeat on every target line of the row.
                lvt.SubItems.Add(P03_WerteText(P04_Werte(DiPla_KonfliktKnoten, DiPla_GemKnotenKonflikte, d, t), False))
                lvt.SubItems.Add(P03_WerteText(P04_Werte(DiPla_KonfliktWeichen, DiPla_GemWeichenKonflikte, d, t), False))
                ' Passive targets are tracks, so they are shown as letter codes instead of
                ' numbers.
                lvt.SubItems.Add(P03_WerteText(P04_Werte(DiPla_KonfliktPassZie, DiPla_GemPassZieKonflikte, d, t), True))
                ListView1.Items.Add(lvt)
            Next t
        Next d

        ' P05 is evaluated again here; nothing in this method changes the tables, so the count
        ' matches the rows listed above.
        Label1.Text = "Dienstplan-Analyse der Anlage: " & GlAnl_Name & "   (" & P05_AnzahlZeilen().ToString & " Zeilen)"

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Zeilenpaare mit gemeinsam belegten Knoten bzw. Weichen
    '----------------------------------------------------------------------------------------------
    Private Sub P02_GemeinsameBelegungen()

        Dim i As Short
        Dim j As Short
        Dim n As Short
        Dim Knoten() As List(Of Short)
        Dim Weichen() As List(Of Short)
        Dim GemKnoten As List(Of Short)
        Dim GemWeichen As List(Of Short)
        Dim lvt As ListViewItem

        With ListView2
            .Clear()
            .Columns.Add("Zeile", 60, HorizontalAlignment.Center)
            .Columns.Add("Zeile", 60, HorizontalAlignment.Center)
            .Columns.Add("gemeinsame Knoten", 400, HorizontalAlignment.Left)
            .Columns.Add("gemeinsame Weichen", 400, HorizontalAlignment.Left)
        End With

        n = P05_AnzahlZeilen()
        ' ReDim with n gives n + 1 elements; only indices 0 to n - 1 are filled and read, and the
        ' last element stays Nothing.
        ReDim Knoten(n), Weichen(n)

        ' All nodes and switches a row can occupy, over all its targets.
        For i = 0 To n - 1
            Knoten(i) = New List(Of Short)
            Weichen(i) = New List(Of Short)
            For j = 0 To 7
                If DiPla_ZielGleise(i, j) = 255 Then Exit For
                ' Contains keeps each value once per row, so a node reached from several targets
                ' of the same row counts once.
                For Each Wert As Short In P04_Werte(DiPla_KonfliktKnoten, DiPla_GemKnotenKonflikte, i, j)
                    If Not Knoten(i).Contains(Wert) Then Knoten(i).Add(Wert)
                Next
                For Each Wert As Short In P04_Werte(DiPla_KonfliktWeichen, DiPla_GemWeichenKonflikte, i, j)
                    If Not Weichen(i).Contains(Wert) Then Weichen(i).Add(Wert)
                Next
            Next j
        Next i

        ' Each unordered pair is compared once because j starts after i; 4 rows give 6 pairs, and
        ' fewer than 2 rows give none.
        For i = 0 To n - 2
            For j = i + 1 To n - 1
                GemKnoten = New List(Of Short)
                GemWeichen = New List(Of Short)
                ' The row lists hold no duplicates, so each common value comes out once, in the
                ' order of row i.
                For Each Wert As Short In Knoten(i)
                    If Knoten(j).Contains(Wert) Then GemKnoten.Add(Wert)
                Next
                For Each Wert As Short In Weichen(i)
                    If Weichen(j).Contains(Wert) Then GemWeichen.Add(Wert)
                Next
                ' A pair is listed if it shares at least one node or one switch; the other column
                ' may then be empty.
                If GemKnoten.Count > 0 Or GemWeichen.Count > 0 Then
                    lvt = New ListViewItem((i + 1).ToString("000"))
                    lvt.SubItems.Add((j + 1).ToString("000"))
                    lvt.SubItems.Add(P03_WerteText(GemKnoten, False))
                    lvt.SubItems.Add(P03_WerteText(GemWeichen, False))
                    ListView2.Items.Add(lvt)
                End If
            Next j
        Next i

        ' Label2 is changed only when no pair was found; otherwise it keeps its designer text.
        If ListView2.Items.Count = 0 Then
            Label2.Text = "Gemeinsam belegte Knoten und Weichen (mögliche Startkonflikte): keine"
        End If

    End Sub

    '----------------------------------------------------------------------------------------------
    '   Werteliste als Text; Passiv-Ziele sind Start-/Zielgleise und werden als Buchstabe gezeigt
    '----------------------------------------------------------------------------------------------
    Private Function P03_WerteText(ByVal Werte As List(Of Short), ByVal KzGleis As Boolean) As String

        Dim Ausgabe As String = ""
        Dim cBuchst As Char

        ' Values are joined with ", "; e.g. 3 and 12 give "3, 12", and an empty list gives an
        ' empty string.
        For Each Wert As Short In Werte
            If Ausgabe <> "" Then Ausgabe = Ausgabe & ", "
            If KzGleis Then
                ' CByte throws OverflowException outside 0 to 255, so passive-target entries must
                ' fit in a byte.
                P94_BuchstabenKennungErmitteln(CByte(Wert), cBuchst)
                Ausgabe = Ausgabe & cBuchst
            Else
                Ausgabe = Ausgabe & Wert.ToString
            End If
        Next

        Return Ausgabe

    End Function

    ''' <summary>
    ''' Non-zero entries of a conflict table (row, target, position) for row d and target t,
    ''' followed by the row's common entries (row, position) not already listed. 0 marks an empty
    ''' position, as in Form33 P26.
    ''' </summary>
    Private Function P04_Werte(ByVal ZielFeld As Array, ByVal GemFeld As Array, ByVal d As Short, ByVal t As Short) As List(Of Short)

        Dim Werte As New List(Of Short)
        Dim c As Integer
        Dim Wert As Short

        ' A table that is Nothing contributes no values, so its column stays empty rather than
        ' failing.
        If ZielFeld IsNot Nothing Then
            ' All positions are scanned, not just those up to the first 0. Example: target entries
            ' 4, 0, 7, 4 and common entries 7, 9 yield 4, 7, 9.
            For c = 0 To ZielFeld.GetUpperBound(2)
                ' GetValue and CShort accept any numeric element type, provided the values fit in
                ' a Short.
                Wert = CShort(ZielFeld.GetValue(d, t, c))
                If Wert <> 0 And Not Werte.Contains(Wert) Then Werte.Add(Wert)
            Next c
        End If
        If GemFeld IsNot Nothing Then
            For c = 0 To GemFeld.GetUpperBound(1)
                Wert = CShort(GemFeld.GetValue(d, c))
                If Wert <> 0 And Not Werte.Contains(Wert) Then Werte.Add(Wert)
            Next c
        End If

        Return Werte

    End Function

    ''' <summary>
    ''' Number of rows 0 .. DiPla_Index - 1 up to the first row without start or first target.
    ''' </summary>
    Private Function P05_AnzahlZeilen() As Short

        Dim d As Short

        ' On Exit For, d is the index of the first unused row and thus the count; if all rows are
        ' used, d ends at DiPla_Index. Example: DiPla_Index 10 with row 3 unused gives 3.
        For d = 0 To DiPla_Index - 1
            If DiPla_StartGleis(d) = 255 Or DiPla_ZielGleise(d, 0) = 255 Then Exit For
        Next d
        Return d

    End Function

    ''' <summary>
    ''' Train filter text of row d as in the timetable list: "S = ", "R = " or "I = " and the
    ''' filters, or "Alle Züge".
    ''' </summary>
    Private Function P06_ZugText(ByVal d As Short) As String

        Dim Ausgabe As String
        Dim Zz As Short

        ' In Visual Basic, comparing a String to Nothing is also true for an empty string, so an
        ' unset, empty or eight-space first filter always means every train.
        If DiPla_Filter(d, 0) = Nothing Or DiPla_Filter(d, 0) = "        " Then Return "Alle Züge"

        ' The standing filter takes precedence over the route filter, and any other filter is
        ' shown with I; each prefix ends in two spaces.
        If DiPla_StandFilter(d) Then
            Ausgabe = "S =  "
        ElseIf DiPla_RoutenFilter(d) Then
            Ausgabe = "R =  "
        Else
            Ausgabe = "I =  "
        End If
        Ausgabe = Ausgabe & DiPla_Filter(d, 0)
        ' Further filters are appended with commas up to the first blank or empty entry; e.g.
        ' first filter F0, then F1, then an empty entry, with only the route flag set, gives "R =
        ' F0,F1".
        For Zz = 1 To DiPla_DimFilter
            If DiPla_Filter(d, Zz) = "        " Or DiPla_Filter(d, Zz) = "" Then Exit For
            Ausgabe = Ausgabe & "," & DiPla_Filter(d, Zz)
        Next Zz

        Return Ausgabe

    End Function

End Class
