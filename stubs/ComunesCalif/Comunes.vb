' Stand-in for the school's shared grades library (ComunesCalif), which cannot be had here.
' Only the members the import calls: the formatting of a numeric grade as the web shows it.

''' <summary>
''' Grade helpers shared by the school's programs.
''' </summary>
Public Class Comunes

    ''' <summary>
    ''' The kinds of exam whose grades are formatted; only undergraduate ones are used here.
    ''' </summary>
    Public Enum TIPOSEXAMEN_MEDICINA
        DE_PREGRADO = 0
    End Enum

    ''' <summary>
    ''' Formats a numeric grade with one decimal, rounding half away from zero ("8" gives "8.0",
    ''' "7.45" gives "7.5"), in at most four characters. The faculty, the exam kind and the two
    ''' flags change nothing for undergraduate grades.
    ''' </summary>
    Public Function Formatear_Calificacion_WEB(ByVal calificacion As String, ByVal facultad As String, ByVal tipo As TIPOSEXAMEN_MEDICINA,
                                               ByVal redondear As Boolean, ByVal web As Boolean) As String
        Dim valor As Decimal = Math.Round(CDec(calificacion), 1, MidpointRounding.AwayFromZero)
        Dim texto As String = valor.ToString("0.0")
        If texto.Length > 4 Then
            texto = texto.Substring(0, 4)
        End If
        Return texto
    End Function

End Class
