' Links the node numbers stored in track symbols to each node's exit positions, and checks whether
' a node is referenced elsewhere. P22B_KnotenNummerFeststellen reads the number and stop code for
' one quadrant, and P22C_KnotenAusgaengeVerwalten records the exit cell on that node's entry.
' P22D_PruefenObKnotenInGBSbenutzt and P22E_PruefenObKnotenInDienstplanBenutzt search the
' switch-path and duty-plan tables for a node.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System
Partial Public Class Form33
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Any x above 2 is handled as quadrant D. On a function mismatch, KnotenNr and KnotenStop keep
	''' their incoming values.
	''' </summary>
	Private Sub P22B_KnotenNummerFeststellen(ByVal x As Byte, ByVal Funktion As Char, ByVal Symbol_Knoten As String, ByRef KnotenStop As Char, ByVal k As Byte, ByRef KnotenNr As Short)
		'getrennten Weg feststellen
		Select Case x
			Case 0
				If Kno_QAFu(k) = Funktion Then
					' Each quadrant owns three characters, so x = 2 reads characters 7 to 9,
					' converted implicitly to Short.
					KnotenNr = Mid(Symbol_Knoten, 1 + x * 3, 3)
					KnotenStop = Kno_QALs(k)
				End If
			Case 1
				If Kno_QBFu(k) = Funktion Then
					KnotenNr = Mid(Symbol_Knoten, 1 + x * 3, 3)
					KnotenStop = Kno_QBLs(k)
				End If
			Case 2
				If Kno_QCFu(k) = Funktion Then
					KnotenNr = Mid(Symbol_Knoten, 1 + x * 3, 3)
					KnotenStop = Kno_QCLs(k)
				End If
			Case Else
				If Kno_QDFu(k) = Funktion Then
					KnotenNr = Mid(Symbol_Knoten, 1 + x * 3, 3)
					KnotenStop = Kno_QDLs(k)
				End If
		End Select
		
	End Sub
	
	Private Sub P22C_KnotenAusgaengeVerwalten(ByVal KnotenNr As Short, ByVal PosX As Byte, ByVal PosY As Byte, ByVal KnotenStop As Char)
		
		'höchste Knotennummer verwalten
		If KnotenNr > KnotenAnzGes Then
			KnotenAnzGes = KnotenNr
		End If
		
		'Index in Feld einstellen
		Call P3204_Index_Kno_IndEinstellen(KnotenNr)
		
		'Ausgang feststellen
		Select Case KnotenStop
			Case "A"c
				Kno_LoeQA_PosX(Kno_Ind) = (PosX - 1)
				Kno_LoeQA_PosY(Kno_Ind) = (PosY - 1)
				
			Case "B"c
				Kno_LoeQB_PosX(Kno_Ind) = (PosX + 1)
				Kno_LoeQB_PosY(Kno_Ind) = (PosY - 1)
				
			Case "C"c
				Kno_LoeQC_PosX(Kno_Ind) = (PosX - 1)
				Kno_LoeQC_PosY(Kno_Ind) = (PosY + 1)
				
			Case Else
				Kno_LoeQD_PosX(Kno_Ind) = (PosX + 1)
				Kno_LoeQD_PosY(Kno_Ind) = (PosY + 1)
		End Select
		
	End Sub
	
	Private Sub P22D_PruefenObKnotenInGBSbenutzt(ByVal k As Short, ByRef KzKnotenBenutzt As Boolean)
		
		'entsprechender Knoten ist bereits als Haltepunkt definiert
		KzKnotenBenutzt = False
		' A nonzero k counts as True, so node 0 is never reported as used.
		If k Then
			For i As Short = 0 To GBS_AnzWeiStra
				For j As Byte = 0 To GBS_WeiStra_Knoten_Dim
					If GBS_WeiStra_Knoten(i, j) = k Then
						KzKnotenBenutzt = True
						Exit Sub
					End If
				Next j
			Next i
		End If
		
	End Sub
	
	Private Sub P22E_PruefenObKnotenInDienstplanBenutzt(ByVal k As Short, ByRef KzKnotenBenutzt As Boolean)
		
		'entsprechender Knoten ist bereits als Haltepunkt definiert
		Dim Zeile, j, m As Byte
		
		KzKnotenBenutzt = False
		For Zeile = 0 To (DiPla_Index - 1)
			For j = 0 To 7
				' A value of 255 ends the target-track list of this row. Unlike P22D, k = 0 is
				' searched as well.
				If DiPla_ZielGleise(Zeile, j) = 255 Then
					Exit For
				End If
				For m = 0 To DiPla_DimKnoten
					If DiPla_KonfliktKnoten(Zeile, j, m) = k Then
						KzKnotenBenutzt = True
						Exit Sub
					End If
				Next m
				For m = 0 To DiPla_DimKnoWeg1
					If DiPla_KonfliktKnoWeg1(Zeile, j, m) = k Then
						KzKnotenBenutzt = True
						Exit Sub
					End If
				Next m
				For m = 0 To DiPla_DimKnoWeg2
					If DiPla_KonfliktKnoWeg2(Zeile, j, m) = k Then
						KzKnotenBenutzt = True
						Exit Sub
					End If
				Next m
			Next j
		Next Zeile
		
	End Sub
End Class
