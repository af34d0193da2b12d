Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>A start of Form3_Main dimensions all tables anew (P00) while the counters of the
''' growing tables keep their values; a test that starts it puts the shared state back.</summary>
Friend Module Zustand

    ''' <summary>
    ''' Collects every static field of PlanEx_Main and Form12_Automatic, public or not. ReadOnly and
    ''' Const fields are left out because SetValue cannot write them. This is the set that Sichern
    ''' saves and Zuruecksetzen writes back.
    ''' </summary>
    Private ReadOnly Felder As FieldInfo() = {GetType(PlanEx_Main), GetType(Form12_Automatic)} _
        .SelectMany(Function(t) t.GetFields(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)) _
        .Where(Function(f) Not f.IsInitOnly AndAlso Not f.IsLiteral).ToArray()

    ''' <summary>
    ''' Reads each field with a Nothing target, since the fields are static. Arrays are kept by
    ''' reference, so a restore undoes reassigning a field, such as by ReDim, but not writes into an
    ''' array left in place.
    ''' </summary>
    Friend Function Sichern() As Dictionary(Of FieldInfo, Object)
        Return Felder.ToDictionary(Function(f) f, Function(f) f.GetValue(Nothing))
    End Function

    ''' <summary>
    ''' Reassigns each field to the object it held when the snapshot was taken.
    ''' </summary>
    Friend Sub Zuruecksetzen(ByVal Werte As Dictionary(Of FieldInfo, Object))
        For Each w In Werte
            w.Key.SetValue(Nothing, w.Value)
        Next
    End Sub

End Module

''' <summary>The shared tables of PlanEx_Main: dimensioned by the start, reset for an empty
''' layout, and the nodes of the track field.</summary>
Public Class TabellenTests

    ''' <summary>
    ''' The constructor runs for every test, but Einrichten sets the shared environment up only on
    ''' the first call, guarded by its Bereit flag.
    ''' </summary>
    Public Sub New()
        Einrichten()
    End Sub

    <Fact>
    Public Sub Start_dimensioniert_die_Tabellen_vor_ihrem_ersten_Gebrauch()
        ' Exceptions routed to Application.ThreadException while the form is shown are collected
        ' here, so Assert.Empty can fail the test with them.
        Dim Fehler As New List(Of Exception)
        Dim Melden As Threading.ThreadExceptionEventHandler = Sub(s, e) Fehler.Add(e.Exception)
        ' The snapshot is taken before the tables are cleared, so the Finally block restores the
        ' environment that Einrichten built.
        Dim Vorher = Sichern()
        Dim f As New Form3_Main
        ' wie bei einem frischen Programmstart
        Anlage_Version = Nothing : Fehl_Inserts = Nothing : GlSym_Bild = Nothing
        ' With these fields cleared, each assertion below can pass only if showing the form fills
        ' them again.
        GlAnl_GleisSymbol = Nothing : DiPla_StartGleis = Nothing : StaZi_Gleis_X = Nothing
        AddHandler Application.ThreadException, Melden
        Try
            f.Show()
            Assert.Empty(Fehler)
            Assert.Equal("ME", Mid(Anlage_Version, 28, 2))
            Assert.Equal({3, 16, 3}, {UBound(GlSym_Bild, 1), UBound(GlSym_Bild, 2), UBound(GlSym_Bild, 3)})
            Assert.NotNull(GlSym_Bild(3, 16, 3))                  ' von P01 gefüllt
            Assert.Equal({100, 100}, {UBound(GlAnl_GleisSymbol, 1), UBound(GlAnl_GleisSymbol, 2)})
            Assert.Equal(100, UBound(DiPla_StartGleis))
            Assert.Equal(51, UBound(StaZi_Gleis_X))
            Assert.NotNull(Fehl_Inserts)
        Finally
            RemoveHandler Application.ThreadException, Melden
            ' The form is closed only if it is not already disposed.
            If Not f.IsDisposed Then f.Close()
            ' Restoring comes last so that it also undoes the new tables and counters that the
            ' start allocated.
            Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub Grundstellung_leert_Gleisanlage_Dienstplan_Block_und_Statistik_des_Editors()
        Dim f As New Form1_EditMain
        Try
            ' Resetting first means the values written next are the only non-default entries.
            P57_GleisTabellenGrundstellen()
            GlAnl_GleisSymbol(5, 5) = 3 : GlAnl_Markiert(5, 5) = 1 : GlAnl_Name = "Alt" : GlAnl_AnzGleiseAkt = 4
            DiPla_Index = 1 : DiPla_StartGleis(0) = 2
            Blockx_Low = 3 : Blocky_High = 4 : Posx = 7 : Posy = 8
            f.TextBox6.Text = "4"
            ' P00 takes the editor form because it also resets that form's controls, as the
            ' GroupBox4 and TextBox6 checks show.
            P00_GrundstGleisanlage(f)
            Assert.Equal(255, GlAnl_GleisSymbol(5, 5))
            Assert.Equal(0, GlAnl_Markiert(5, 5))
            Assert.Equal(0, DiPla_Index)
            ' The values are converted with CInt so that both arrays have the Integer element type
            ' Assert.Equal compares.
            Assert.Equal({255, 255}, {CInt(Blockx_Low), CInt(Blocky_High)})
            Assert.Equal({0, 0}, {CInt(Posx), CInt(Posy)})
            Assert.Equal("[Neu]", f.GroupBox4.Text)
            Assert.Equal("0", f.TextBox6.Text)
        Finally
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Knoten_an_einer_Feldecke_haben_in_allen_Feldern_dieselbe_Nummer()
        ' Alt keeps the original definition arrays for the Finally block. ReDim then replaces them
        ' with empty tables of 201 entries.
        Dim Alt = {Kno_Q, Kno_Z}
        ReDim Kno_Q(200), Kno_Z(200)
        ' wie KnotenDef1.txt: Symbol 02 ist das Diagonalgleis, Ausrichtung 0 SW-NO, 1 NW-SO
        Kno_Q(0) = "020" : Kno_Z(0) = "---002003---"
        Kno_Q(1) = "021" : Kno_Z(1) = "001------004"
        ' Symbol 0 gets four empty slots, so the field set to symbol 0 below must end up with no
        ' node numbers.
        Kno_Q(2) = "000" : Kno_Z(2) = "------------"
        Try
            P57_GleisTabellenGrundstellen()
            ' zwei Diagonalen kreuzen sich in der Ecke NO von Feld 10/10
            GlAnl_GleisSymbol(10, 10) = 2 : GlAnl_Ausrichtung(10, 10) = 0
            GlAnl_GleisSymbol(11, 9) = 2 : GlAnl_Ausrichtung(11, 9) = 0
            GlAnl_GleisSymbol(10, 9) = 2 : GlAnl_Ausrichtung(10, 9) = 1
            GlAnl_GleisSymbol(11, 10) = 2 : GlAnl_Ausrichtung(11, 10) = 1
            GlAnl_GleisSymbol(20, 20) = 0 : GlAnl_Ausrichtung(20, 20) = 0
            P21_KnotenImGleisfeldFeststellen()
            ' Each node string holds four 3-character slots. Slot 2 of 10/10 must equal slot 3 of
            ' 11/9, slot 4 of 10/9 and slot 1 of 11/10, so all four fields share one number at the
            ' corner.
            Dim Kreuzung = Mid(GlAnl_Knoten(10, 10), 4, 3)
            Assert.Matches("^\d\d\d$", Kreuzung)
            Assert.Equal({Kreuzung, Kreuzung, Kreuzung}, {Mid(GlAnl_Knoten(11, 9), 7, 3), Mid(GlAnl_Knoten(10, 9), 10, 3), Mid(GlAnl_Knoten(11, 10), 1, 3)})
            ' die vier Enden sind eigene Knoten; die Nummern laufen lückenlos ab 1
            Dim Alle = {GlAnl_Knoten(10, 10), GlAnl_Knoten(11, 9), GlAnl_Knoten(10, 9), GlAnl_Knoten(11, 10)} _
                .SelectMany(Function(k) {Mid(k, 1, 3), Mid(k, 4, 3), Mid(k, 7, 3), Mid(k, 10, 3)}) _
                .Where(Function(n) n <> "---").Select(Function(n) CInt(n)).Distinct().OrderBy(Function(n) n)
            ' Four open ends plus the one shared crossing make five distinct numbers.
            Assert.Equal({1, 2, 3, 4, 5}, Alle.ToArray())
            Assert.Equal("------------", GlAnl_Knoten(20, 20))   ' gerades Gleis
            Assert.Equal("------------", GlAnl_Knoten(0, 0))     ' leeres Feld
        Finally
            ' Restores the definitions and resets the tables, so later tests see neither the
            ' crossing nor its node numbers.
            Kno_Q = Alt(0) : Kno_Z = Alt(1)
            P57_GleisTabellenGrundstellen()
        End Try
    End Sub

End Class
