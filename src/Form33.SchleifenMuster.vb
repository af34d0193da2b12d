' Stamps track patterns into two parallel grids, SteuStreck_Symbol and SteuStreck_Ausrichtung,
' indexed by column and row, and then numbers the finished layout. Each P44xx and P45xx routine
' writes a fixed group of symbol and orientation codes at offsets from the shared cursor StX, StY,
' so the caller must place the cursor before each call. Where a pattern leaves cells between two
' ends unfilled, it records the pair with P46_SprungTabelleVerwalten, and P47 and P48 look those
' pairs up later. P50 runs the numbering pass: P52 assigns track and signal numbers to every cell
' not marked 255, then P53 numbers the switch cells using those track numbers.
Option Strict Off
Option Explicit On
Partial Public Class Form33
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Fills a two-by-two block with its top-left corner at the cursor. Only the bottom row differs
	''' from P4304_Prio_Ende, which uses symbols 10 and 5 there and also adds a cell two rows down.
	''' </summary>
	Private Sub P4303_Prio_Sync()
		
		SteuStreck_Symbol(StX, StY) = 1
		SteuStreck_Ausrichtung(StX, StY) = 1
		
		SteuStreck_Symbol(StX + 1, StY) = 1
		SteuStreck_Ausrichtung(StX + 1, StY) = 1
		
		SteuStreck_Symbol(StX, StY + 1) = 9
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 10
		SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
		
	End Sub
	
	Private Sub P4304_Prio_Ende()
		
		SteuStreck_Symbol(StX, StY) = 1
		SteuStreck_Ausrichtung(StX, StY) = 1
		
		SteuStreck_Symbol(StX + 1, StY) = 1
		SteuStreck_Ausrichtung(StX + 1, StY) = 1
		
		SteuStreck_Symbol(StX, StY + 1) = 10
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 5
		SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 1
		SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
	End Sub
	
	Private Sub P4401_LinkeBegrenzung()
		
		SteuStreck_Symbol(StX, StY) = 11
		SteuStreck_Ausrichtung(StX, StY) = 0
		
	End Sub
	
	''' <summary>
	''' Puts the right border anz columns to the right of the cursor. If P4403_BasisTeile ran with
	''' the same count, this cell is the last one it filled, so whichever routine runs later sets
	''' the final value.
	''' </summary>
	Private Sub P4402_RechteBegrenzung(ByVal anz As Byte)
		
		SteuStreck_Symbol(StX + anz, StY) = 11 : SteuStreck_Ausrichtung(StX + anz, StY) = 1
		
	End Sub
	
	''' <summary>
	''' Fills columns StX+1 through StX+Anz of the cursor row with symbol 0. The cursor column
	''' itself is left alone, and an Anz of 0 writes nothing.
	''' </summary>
	Private Sub P4403_BasisTeile(ByVal Anz As Byte)
		
		Dim j As Byte
		
		For j = 1 To Anz
			
			SteuStreck_Symbol(StX + j, StY) = 0 : SteuStreck_Ausrichtung(StX + j, StY) = 0
			
		Next j
		
	End Sub
	
	
	Private Sub P4501_StartSchleifenElement()
		
		SteuStreck_Symbol(StX + 1, StY) = 1 : SteuStreck_Ausrichtung(StX + 1, StY) = 1
		
		SteuStreck_Symbol(StX + 3, StY) = 1 : SteuStreck_Ausrichtung(StX + 3, StY) = 0
		
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 9 : SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 2, StY + 1) = 0 : SteuStreck_Ausrichtung(StX + 2, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 3, StY + 1) = 9 : SteuStreck_Ausrichtung(StX + 3, StY + 1) = 1
		
	End Sub
	
	Private Sub P4502_StartSchleifenElement_Ende()
		
		SteuStreck_Symbol(StX + 1, StY) = 1 : SteuStreck_Ausrichtung(StX + 1, StY) = 1
		
		SteuStreck_Symbol(StX + 3, StY) = 1 : SteuStreck_Ausrichtung(StX + 3, StY) = 0
		
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 9 : SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 2, StY + 1) = 0 : SteuStreck_Ausrichtung(StX + 2, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 3, StY + 1) = 5 : SteuStreck_Ausrichtung(StX + 3, StY + 1) = 1
		
	End Sub
	
	''' <summary>
	''' Unlike P4501 and P4502, this writes the cursor row itself and goes five rows down. It also
	''' touches the cursor column at StY+2.
	''' </summary>
	Private Sub P4503_StartSchleifenElement_Ausgang()
		
		
		SteuStreck_Symbol(StX + 1, StY) = 9 : SteuStreck_Ausrichtung(StX + 1, StY) = 0
		
		SteuStreck_Symbol(StX + 2, StY) = 0 : SteuStreck_Ausrichtung(StX + 2, StY) = 0
		
		SteuStreck_Symbol(StX + 3, StY) = 0 : SteuStreck_Ausrichtung(StX + 3, StY) = 0
		
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 1 : SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
		
		SteuStreck_Symbol(StX, StY + 2) = 0 : SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
		SteuStreck_Symbol(StX + 1, StY + 2) = 9 : SteuStreck_Ausrichtung(StX + 1, StY + 2) = 1
		
		SteuStreck_Symbol(StX + 1, StY + 3) = 10 : SteuStreck_Ausrichtung(StX + 1, StY + 3) = 0
		
		SteuStreck_Symbol(StX + 2, StY + 3) = 0 : SteuStreck_Ausrichtung(StX + 2, StY + 3) = 1
		
		SteuStreck_Symbol(StX + 1, StY + 4) = 10 : SteuStreck_Ausrichtung(StX + 1, StY + 4) = 0
		
		SteuStreck_Symbol(StX + 2, StY + 4) = 0 : SteuStreck_Ausrichtung(StX + 2, StY + 4) = 1
		
		SteuStreck_Symbol(StX + 1, StY + 5) = 1 : SteuStreck_Ausrichtung(StX + 1, StY + 5) = 1
		
	End Sub
	
	''' <summary>
	''' v is the horizontal distance to a second pair of cells. That pair, at StX+v+1 and StX+v+2,
	''' is written only when this is not the first target; the vertical run at the cursor column is
	''' always written.
	''' </summary>
	Private Sub P4504_ZielSchleifenStart(ByVal v As Byte, ByVal KzErsteZiel As Boolean)
		
		Dim j As Byte
		
		SteuStreck_Symbol(StX, StY) = 1
		SteuStreck_Ausrichtung(StX, StY) = 1
		
		If KzErsteZiel = False Then
			SteuStreck_Symbol(StX + v + 1, StY) = 1
			SteuStreck_Ausrichtung(StX + v + 1, StY) = 1
			
			SteuStreck_Symbol(StX + v + 2, StY) = 1
			SteuStreck_Ausrichtung(StX + v + 2, StY) = 0
		End If
		
		SteuStreck_Symbol(StX, StY + 1) = 9
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 1
		SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
		SteuStreck_Symbol(StX, StY + 3) = 1
		SteuStreck_Ausrichtung(StX, StY + 3) = 1
		
	End Sub
	
	''' <summary>
	''' Draws two horizontal runs, on rows StY+1 and StY+3, from the cursor column to column StX+v.
	''' When v &gt; 1, only the two end cells of each run get symbol 0, and the jump table links
	''' them. For example, v = 4 writes StX+1 and StX+3, records the pair (StX+1,row) to
	''' (StX+3,row), and leaves StX+2 untouched. When v = 1, the cell StX+1 is first written as 0
	''' and then overwritten by the symbol written at StX+v.
	''' </summary>
	Private Sub P4505_ErsteUndLetzteStartImZiel(ByVal v As Byte, ByVal KzErsteZiel As Boolean, ByVal KzLetzteZiel As Boolean)
		
		Dim j As Byte
		
		Dim uaus As Byte
		
		uaus = 1
		
		
		
		SteuStreck_Symbol(StX, StY + 1) = 7
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 0
		SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
		
		If v > 1 Then
			SteuStreck_Symbol(StX + v - 1, StY + 1) = 0
			SteuStreck_Ausrichtung(StX + v - 1, StY + 1) = 0
			P46_SprungTabelleVerwalten(StX + 1, StY + 1, StX + v - 1, StY + 1)
		End If
		
		' Only the first target gets symbol 3 at the end of the upper run; later targets get 10.
		If KzErsteZiel = True Then
			
			SteuStreck_Symbol(StX + v, StY + 1) = 3
			SteuStreck_Ausrichtung(StX + v, StY + 1) = 1
		Else
			
			SteuStreck_Symbol(StX + v, StY + 1) = 10
			SteuStreck_Ausrichtung(StX + v, StY + 1) = 1
		End If
		
		SteuStreck_Symbol(StX + v + 1, StY + 1) = 1
		SteuStreck_Ausrichtung(StX + v + 1, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 1
		SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
		SteuStreck_Symbol(StX + v, StY + 2) = 1
		SteuStreck_Ausrichtung(StX + v, StY + 2) = 1
		
		SteuStreck_Symbol(StX + v + 1, StY + 2) = 1
		SteuStreck_Ausrichtung(StX + v + 1, StY + 2) = 0
		
		
		SteuStreck_Symbol(StX, StY + 3) = 4
		SteuStreck_Ausrichtung(StX, StY + 3) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 3) = 0
		SteuStreck_Ausrichtung(StX + 1, StY + 3) = 0
		
		If v > 1 Then
			SteuStreck_Symbol(StX + v - 1, StY + 3) = 0
			SteuStreck_Ausrichtung(StX + v - 1, StY + 3) = 0
			P46_SprungTabelleVerwalten(StX + 1, StY + 3, StX + v - 1, StY + 3)
		End If
		
		SteuStreck_Symbol(StX + v, StY + 3) = 6
		SteuStreck_Ausrichtung(StX + v, StY + 3) = 1
		
		' The last target also reaches left of the cursor, to columns StX-1 and StX-2. StX must
		' therefore be at least 2, or the array index goes negative. The left branch cell carries
		' condition marker "F".
		If KzLetzteZiel = True Then
			
			SteuStreck_Symbol(StX - 1, StY + 3) = 9
			SteuStreck_Ausrichtung(StX - 1, StY + 3) = 1
			SteuStreck_BedGrust(StX - 1, StY + 3) = "F"
			
			SteuStreck_Symbol(StX - 2, StY + 3) = 0
			SteuStreck_Ausrichtung(StX - 2, StY + 3) = 1
			
			
			SteuStreck_Symbol(StX + v + 1, StY + 3) = 5
			SteuStreck_Ausrichtung(StX + v + 1, StY + 3) = 1
			
			SteuStreck_Symbol(StX - 1, StY + 4) = 1
			SteuStreck_Ausrichtung(StX - 1, StY + 4) = 1
			
			SteuStreck_Symbol(StX + v, StY + 4) = 1
			SteuStreck_Ausrichtung(StX + v, StY + 4) = 1
			
		Else
			
			SteuStreck_Symbol(StX + v + 1, StY + 3) = 9
			SteuStreck_Ausrichtung(StX + v + 1, StY + 3) = 1
			
		End If
		
	End Sub
	
	''' <summary>
	''' Same cells as P4508_StartImZiel; only row StY+3 differs, with symbol 4 and orientation 0
	''' instead of 8 and 1.
	''' </summary>
	Private Sub P4506_ErsteStartImZiel()
		
		SteuStreck_Symbol(StX, StY + 1) = 7
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 1
		SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
		SteuStreck_Symbol(StX, StY + 3) = 4
		SteuStreck_Ausrichtung(StX, StY + 3) = 0
		
	End Sub
	
	''' <summary>
	''' Matches P4505_ErsteUndLetzteStartImZiel with two differences. Row StY+3 at the cursor uses
	''' symbol 8 with orientation 1 instead of 4 with 0. The last-target branch is placed at the
	''' absolute column a, not at StX-1.
	''' </summary>
	Private Sub P4507_LetzteStartImZiel(ByVal v As Byte, ByVal a As Byte, ByVal KzErsteZiel As Boolean, ByVal KzLetzteZiel As Boolean)
		
		Dim j As Byte
		
		Dim uaus As Byte
		
		uaus = 1
		
		SteuStreck_Symbol(StX, StY + 1) = 7
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 0
		SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
		
		If v > 1 Then
			SteuStreck_Symbol(StX + v - 1, StY + 1) = 0
			SteuStreck_Ausrichtung(StX + v - 1, StY + 1) = 0
			P46_SprungTabelleVerwalten(StX + 1, StY + 1, StX + v - 1, StY + 1)
		End If
		
		If KzErsteZiel = True Then
			
			SteuStreck_Symbol(StX + v, StY + 1) = 3
			SteuStreck_Ausrichtung(StX + v, StY + 1) = 1
		Else
			
			SteuStreck_Symbol(StX + v, StY + 1) = 10
			SteuStreck_Ausrichtung(StX + v, StY + 1) = 1
		End If
		
		SteuStreck_Symbol(StX + v + 1, StY + 1) = 1
		SteuStreck_Ausrichtung(StX + v + 1, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 1
		SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
		SteuStreck_Symbol(StX + v, StY + 2) = 1
		SteuStreck_Ausrichtung(StX + v, StY + 2) = 1
		
		SteuStreck_Symbol(StX + v + 1, StY + 2) = 1
		SteuStreck_Ausrichtung(StX + v + 1, StY + 2) = 0
		
		
		SteuStreck_Symbol(StX, StY + 3) = 8
		SteuStreck_Ausrichtung(StX, StY + 3) = 1
		
		SteuStreck_Symbol(StX + 1, StY + 3) = 0
		SteuStreck_Ausrichtung(StX + 1, StY + 3) = 0
		
		If v > 1 Then
			SteuStreck_Symbol(StX + v - 1, StY + 3) = 0
			SteuStreck_Ausrichtung(StX + v - 1, StY + 3) = 0
			P46_SprungTabelleVerwalten(StX + 1, StY + 3, StX + v - 1, StY + 3)
		End If
		
		SteuStreck_Symbol(StX + v, StY + 3) = 6
		SteuStreck_Ausrichtung(StX + v, StY + 3) = 1
		
		If KzLetzteZiel = True Then
			
			
			SteuStreck_Symbol(a, StY + 3) = 9
			SteuStreck_Ausrichtung(a, StY + 3) = 1
			SteuStreck_BedGrust(a, StY + 3) = "F"
			
			SteuStreck_Symbol(a - 1, StY + 3) = 0
			SteuStreck_Ausrichtung(a - 1, StY + 3) = 1
			
			SteuStreck_Symbol(StX + v + 1, StY + 3) = 5
			SteuStreck_Ausrichtung(StX + v + 1, StY + 3) = 1
			
			SteuStreck_Symbol(a, StY + 4) = 1
			SteuStreck_Ausrichtung(a, StY + 4) = 1
			
			
			SteuStreck_Symbol(StX + v, StY + 4) = 1
			SteuStreck_Ausrichtung(StX + v, StY + 4) = 1
			
		Else
			
			SteuStreck_Symbol(StX + v + 1, StY + 3) = 9
			SteuStreck_Ausrichtung(StX + v + 1, StY + 3) = 1
			
		End If
		
	End Sub
	
	Private Sub P4508_StartImZiel()
		
		SteuStreck_Symbol(StX, StY + 1) = 7
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 1
		SteuStreck_Ausrichtung(StX, StY + 2) = 1
		
		SteuStreck_Symbol(StX, StY + 3) = 8
		SteuStreck_Ausrichtung(StX, StY + 3) = 1
		
	End Sub
	
	Private Sub P4509_GBSZiel()
		
		SteuStreck_Symbol(StX, StY) = 1
		SteuStreck_Ausrichtung(StX, StY) = 1
		
		SteuStreck_Symbol(StX + 1, StY) = 1
		SteuStreck_Ausrichtung(StX + 1, StY) = 0
		
		SteuStreck_Symbol(StX, StY + 1) = 9
		SteuStreck_Ausrichtung(StX, StY + 1) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 5
		SteuStreck_Ausrichtung(StX + 1, StY + 1) = 1
		
	End Sub
	
	''' <summary>
	''' Writes one row above the cursor, so StY must be at least 1. The cell at StX+1 in the cursor
	''' row carries condition marker "A".
	''' </summary>
	Private Sub P4510_WaitAufSignal()
		
		
		SteuStreck_Symbol(StX + 1, StY - 1) = 1
		SteuStreck_Ausrichtung(StX + 1, StY - 1) = 0
		
		SteuStreck_Symbol(StX, StY) = 10
		SteuStreck_Ausrichtung(StX, StY) = 0
		
		SteuStreck_Symbol(StX + 1, StY) = 10
		SteuStreck_Ausrichtung(StX + 1, StY) = 1
		SteuStreck_BedGrust(StX + 1, StY) = "A"
		
		
		SteuStreck_Symbol(StX, StY + 1) = 1
		SteuStreck_Ausrichtung(StX, StY + 1) = 1
		
		SteuStreck_Symbol(StX + 1, StY + 1) = 1
		SteuStreck_Ausrichtung(StX + 1, StY + 1) = 0
		
		SteuStreck_Symbol(StX, StY + 2) = 9
		SteuStreck_Ausrichtung(StX, StY + 2) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 2) = 5
		SteuStreck_Ausrichtung(StX + 1, StY + 2) = 1
		
		SteuStreck_Symbol(StX, StY + 3) = 1
		SteuStreck_Ausrichtung(StX, StY + 3) = 1
		
		
	End Sub
	
	''' <summary>
	''' v shifts the whole pattern down by v rows. KzErsteWeiStra is passed ByRef, so only the first
	''' call with the caller's flag set gets symbol 4 with orientation 0 at the bottom. That call
	''' clears the flag, and every later call gets 8 with orientation 1. The cell at StX+1 on row
	''' StY+1+v is flagged "J" in SteuStreck_OhneNaba.
	''' </summary>
	Private Sub P4511_Signal(ByRef KzErsteWeiStra As Boolean, ByVal v As Byte)
		
		SteuStreck_Symbol(StX, StY + v) = 1
		SteuStreck_Ausrichtung(StX, StY + v) = 1
		
		SteuStreck_Symbol(StX, StY + 1 + v) = 10
		SteuStreck_Ausrichtung(StX, StY + 1 + v) = 0
		
		SteuStreck_Symbol(StX + 1, StY + 1 + v) = 0
		SteuStreck_Ausrichtung(StX + 1, StY + 1 + v) = 1
		SteuStreck_OhneNaba(StX + 1, StY + 1 + v) = "J"
		
		SteuStreck_Symbol(StX, StY + 2 + v) = 1
		SteuStreck_Ausrichtung(StX, StY + 2 + v) = 1
		
		If KzErsteWeiStra = True Then
			SteuStreck_Symbol(StX, StY + 3 + v) = 4
			SteuStreck_Ausrichtung(StX, StY + 3 + v) = 0
			KzErsteWeiStra = False
		Else
			SteuStreck_Symbol(StX, StY + 3 + v) = 8
			SteuStreck_Ausrichtung(StX, StY + 3 + v) = 1
		End If
		SteuStreck_Symbol(StX + 1, StY + 3 + v) = 0
		SteuStreck_Ausrichtung(StX + 1, StY + 3 + v) = 0
		
		' Links cells above the cursor to this pattern's new rows. StY below 5 makes StY-5
		' negative, and converting it to the Byte parameter then throws an OverflowException.
		P46_SprungTabelleVerwalten(StX, StY - 1, StX, StY + v)
		P46_SprungTabelleVerwalten(StX + 1, StY - 5, StX + 1, StY + 1 + v)
		
	End Sub
	
	Private Sub P4512_GBS_Schalt()
		
		SteuStreck_Symbol(StX, StY) = 1
		SteuStreck_Ausrichtung(StX, StY) = 1
		
		SteuStreck_Symbol(StX, StY + 1) = 1
		SteuStreck_Ausrichtung(StX, StY + 1) = 1
		
	End Sub
	
	
	''' <summary>
	''' Appends one exit/entry coordinate pair at SprArbInd and advances the index. When the index
	''' passes SprArbDim, all four arrays grow together by 5 slots, keeping their contents, so the
	''' four arrays stay the same length.
	''' </summary>
	Private Sub P46_SprungTabelleVerwalten(ByVal AusX As Byte, ByVal AusY As Byte, ByVal EinX As Byte, ByVal EinY As Byte)
		
		SprArbAus_X(SprArbInd) = AusX
		SprArbAus_Y(SprArbInd) = AusY
		
		SprArbEin_X(SprArbInd) = EinX
		SprArbEin_Y(SprArbInd) = EinY
		
		SprArbInd = SprArbInd + 1
		
		If SprArbInd > SprArbDim Then
            SprArbDim = SprArbDim + 5
            ReDim Preserve SprArbAus_X(SprArbDim)
            ReDim Preserve SprArbAus_Y(SprArbDim)
            ReDim Preserve SprArbEin_X(SprArbDim)
            ReDim Preserve SprArbEin_Y(SprArbDim)
        End If
		
	End Sub
	
	''' <summary>
	''' Searches the jump table for a pair whose exit cell is (x, y). It takes the track number of
	''' that pair's entry cell and its signal number through LfdSigNrSK, which is indexed by track
	''' number. If several pairs match, the last one wins; if none match, VerbEnd_ID, VerbEnd_Sig
	''' and ErstFolge2 keep their previous values.
	''' </summary>
	Private Sub P47_SprungVerknuepfungAusgang(ByVal x As Byte, ByVal y As Byte)
		
		Dim i As Short
		
		For i = 0 To SprArbInd
			
			If x = SprArbAus_X(i) And y = SprArbAus_Y(i) Then
				VerbEnd_ID = SteuStreck_WSGleisNr(SprArbEin_X(i), SprArbEin_Y(i))
				VerbEnd_Sig = LfdSigNrSK(VerbEnd_ID)
				ErstFolge2 = 1
			End If
		Next i
		
	End Sub
	
	''' <summary>
	''' Mirrors P47_SprungVerknuepfungAusgang. It matches on the entry cell, fetches the exit cell's
	''' track and signal numbers into VerbAnf_ID and VerbAnf_Sig, and sets ErstFolge1 to 2.
	''' </summary>
	Private Sub P48_SprungVerknuepfungEingang(ByVal x As Byte, ByVal y As Byte)
		
		Dim i As Short
		
		For i = 0 To SprArbInd
			
			If x = SprArbEin_X(i) And y = SprArbEin_Y(i) Then
				VerbAnf_ID = SteuStreck_WSGleisNr(SprArbAus_X(i), SprArbAus_Y(i))
				VerbAnf_Sig = LfdSigNrSK(VerbAnf_ID)
				ErstFolge1 = 2
			End If
		Next i
		
	End Sub
	
	
	
	
	Private Sub P50_SteuerBloeckeGenerieren()
		
		Dim Txt1 As String
		
		' Rows run from 0 to SteuStr_Y_High, so the bar maximum equals the row count.
		ProgressBar2.Maximum = SteuStr_Y_High + 1
		ProgressBar2.Value = 0
		ZProgBar = 0
		
		Txt1 = GlAnl_Name & "_STA"
		
		P51_EinzelSteuerBlock()
		
		' On error the version marker below is not written.
		If KzFehler = True Then
			Exit Sub
		End If
		
		' The Mid statement overwrites characters 57 and 58 in place; it never lengthens the
		' string.
		Mid(Anlage_Version, 57, 2) = "01"
		
	End Sub
	
	
	Private Sub P51_EinzelSteuerBlock()
		
		' Resetting both counters here makes every run number tracks and switches from 1. P53 must
		' run after P52 because it reads the track numbers P52 writes.
		SteuStreGlNr = 1
		WeichenNr = 1
		
		P52_SymbolNumerierung()
		P53_WeichenNumerierung()
		
		
        P54_GleisBlock(1, SteuStr_X_High, 1, SteuStr_Y_High)
		
		
	End Sub
	
	Private Sub P52_SymbolNumerierung()
		
		Dim j As Byte
		Dim i As Byte
		Dim sym As Byte
		Dim ZeileEintragen As Boolean
		
		Dim SigAnz As Short
		
		Dim z As Short
		
		
		SigAnz = 1
		
		' Scans row by row, left to right, and skips cells marked 255. Each other cell gets the
		' current track number, and the number then advances by how many tracks that symbol
		' occupies: 1 for 0, 1 and 11; 2 for 2 to 6; 3 for 7 to 10. For example, a row of 1, 9,
		' 255, 4 gives numbers 1, 2 and 5, and ends with the counter at 7. A symbol outside these
		' cases gets the current number without advancing it.
		For j = 0 To SteuStr_Y_High
			For i = 0 To SteuStr_X_High
				sym = SteuStreck_Symbol(i, j)
				
				If sym <> 255 Then
					
					SteuStreck_WSGleisNr(i, j) = SteuStreGlNr
					
					Select Case sym
						
						Case 0, 1, 11
							SigAnz = SigAnz + 1
							SteuStreGlNr = SteuStreGlNr + 1
							
						Case 2, 3, 4, 5, 6
							SigAnz = SigAnz + 2
							SteuStreGlNr = SteuStreGlNr + 2
							
						Case 7, 8, 9, 10
							SigAnz = SigAnz + 3
							SteuStreGlNr = SteuStreGlNr + 3
							
					End Select
				End If
				
			Next i
		Next j
		
		' SigAnz starts at 1 and grows by the same steps as SteuStreGlNr. So the loop below fills
		' exactly one LfdSigNrSK slot per track number, 1 through AnzSteuerGleise.
		AnzSteuerGleise = SteuStreGlNr - 1
		
		
		For z = 1 To SigAnz - 1
			
			' Grows the array by 100 one slot before it would run out, so index z is always valid.
			' Signr is not reset here and continues from its earlier value in steps of 60.
			If z = Dim_LfdSigNrSK - 1 Then
				Dim_LfdSigNrSK = Dim_LfdSigNrSK + 100
				ReDim Preserve LfdSigNrSK(Dim_LfdSigNrSK)
			End If
			LfdSigNrSK(z) = Signr
			Signr = Signr + 60
		Next 
		
	End Sub
	
	Private Sub P53_WeichenNumerierung()
		
		Dim j As Byte
		Dim i As Byte
		Dim sym As Byte
		
		Dim w As Short
		w = 0
		For j = 0 To SteuStr_Y_High
			For i = 0 To SteuStr_X_High
				
				sym = SteuStreck_Symbol(i, j)
				
				' Only symbols 7 to 10 count as switches. These are the same symbols P52 gives
				' three track numbers.
				If sym < 11 And sym > 6 Then
					SteuStreck_WSWeicheNr(i, j) = WeichenNr
					WeichenNr = WeichenNr + 1
					WeiGleisNr(w) = SteuStreck_WSGleisNr(i, j)
					WeiGleisGrust(w) = SteuStreck_BedGrust(i, j)
					' w is not changed anywhere in this loop itself, so any advance of the
					' WeiGleisNr index comes only from this call.
					P3218_WeiGleisNrIndErhoehen(w)
				End If
				
			Next 
		Next 
		
	End Sub
End Class
