' Stand-in for the school's library that works out school cycles and periods
' (Calcular_Ciclo_Periodo), which cannot be had here. Only the members the selection window
' calls. The school year starts in August: S1 runs August-January, S2 February-July.

''' <summary>
''' A school cycle ("YYYY-YYYY") and one of its periods ("S1", "S2").
''' </summary>
Public Class CicloEscolar

    Public Property Ciclo As String = ""
    Public Property Periodo As String = ""

End Class

''' <summary>
''' The term that holds a date and the one before it.
''' </summary>
Public Class CiclosEscolaresResult

    Public Property CicloEscolarActual As CicloEscolar
    Public Property CicloEscolarAnterior As CicloEscolar

End Class

''' <summary>
''' Entry point of the cycle calculations.
''' </summary>
Public Class CiclosEscolaresFacade

    Private Const MES_INICIO_CICLO As Integer = 8

    ''' <summary>
    ''' The connection is kept for the calculations that read the cycles table; the ones below need
    ''' only the calendar.
    ''' </summary>
    Public Sub New(ByVal conexion As String)
    End Sub

    ''' <summary>
    ''' meses is the length of a period in months (6 for semesters). Only semesters are counted, so
    ''' soloSemestres changes nothing here.
    ''' </summary>
    Public Function GetCicloEscolarActualYAnterior(ByVal meses As Integer, ByVal fecha As Date, ByVal soloSemestres As Boolean) As CiclosEscolaresResult
        Dim anioInicio As Integer = If(fecha.Month >= MES_INICIO_CICLO, fecha.Year, fecha.Year - 1)
        Dim numeroPeriodo As Integer = ((fecha.Month - MES_INICIO_CICLO + 12) Mod 12) \ meses + 1

        Dim resultado As New CiclosEscolaresResult
        resultado.CicloEscolarActual = NuevoCiclo(anioInicio, numeroPeriodo)
        If numeroPeriodo = 1 Then
            resultado.CicloEscolarAnterior = NuevoCiclo(anioInicio - 1, 2)
        Else
            resultado.CicloEscolarAnterior = NuevoCiclo(anioInicio, numeroPeriodo - 1)
        End If
        Return resultado
    End Function

    Private Function NuevoCiclo(ByVal anioInicio As Integer, ByVal numeroPeriodo As Integer) As CicloEscolar
        Return New CicloEscolar With {.Ciclo = anioInicio & "-" & (anioInicio + 1), .Periodo = "S" & numeroPeriodo}
    End Function

End Class
