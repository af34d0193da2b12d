Option Strict Off
Option Explicit On

Partial Public Class PlanEx_Main

    '################################################################
    ' Dialoge zur Dienstplanzeile (Aufruf aus Form8_DienstPlan)
    '################################################################

    ''' <summary>
    ''' Liefert bei jedem Zugriff ein neues Fenster zum Ändern der Dienstplanzeile DiPla_Index.
    ''' </summary>
    Public Shared ReadOnly Property FormAendDiePlaZeile() As Global.PLX261.FormAendDiePlaZeile
        Get
            Return New Global.PLX261.FormAendDiePlaZeile
        End Get
    End Property

    ''' <summary>
    ''' Liefert bei jedem Zugriff ein neues Fenster zum Verschieben einer Dienstplanzeile.
    ''' </summary>
    Public Shared ReadOnly Property FormMoveDiePlaZeile() As Global.PLX261.FormMoveDiePlaZeile
        Get
            Return New Global.PLX261.FormMoveDiePlaZeile
        End Get
    End Property

    ''' <summary>
    ''' Liefert bei jedem Zugriff ein neues Fenster mit der Analyse des Dienstplans.
    ''' </summary>
    Public Shared ReadOnly Property FormDiPlaAnalyse() As Global.PLX261.FormDiPlaAnalyse
        Get
            Return New Global.PLX261.FormDiPlaAnalyse
        End Get
    End Property

End Class
