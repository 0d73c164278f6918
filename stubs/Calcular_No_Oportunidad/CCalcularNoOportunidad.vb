' Stand-in for the school's library that works out the attempt number of a subject in the
' kardex (Calcular_No_Oportunidad), which cannot be had here. Only the members the import calls.
Imports System.Data.SqlClient

''' <summary>
''' The attempt (oportunidad) a student is at in a subject, from the student's kardex.
''' </summary>
Public Class CCalcularNoOportunidad

    ''' <summary>
    ''' Periods in the order they happen within a cycle.
    ''' </summary>
    Private Shared ReadOnly PERIODOS() As String = {"S1", "IV", "S2", "VE"}

    Private ReadOnly _claveUnica, _claveMateria, _ciclo, _periodo, _conexion, _carrera As String
    Private ReadOnly _plan As Int16

    ''' <summary>
    ''' Partial exams and generation do not change the count for DUI subjects.
    ''' </summary>
    Public Sub New(ByVal clave_unica As String, ByVal clave_materia As String, ByVal ciclo As String, ByVal periodo As String,
                   ByVal conexion As String, ByVal carrera As String, ByVal plan As Int16, ByVal parcialesxmateria As Int16,
                   ByVal generacion As Int16)
        _claveUnica = clave_unica
        _claveMateria = clave_materia
        _ciclo = ciclo
        _periodo = periodo
        _conexion = conexion
        _carrera = carrera
        _plan = plan
    End Sub

    ''' <summary>
    ''' oportunidad becomes 1 plus the attempts at the subject, in the same career and plan, in
    ''' earlier terms. The exam type is left as given, acreditation exams included. False when the
    ''' subject key is not numeric or the kardex cannot be read.
    ''' </summary>
    Public Function Calcula_Oportunidad_DUI_V2(ByRef cveUnicaComoCadena As String, ByRef oportunidad As Int16, ByVal texto As String,
                                               ByRef claveTipoExamen As Int16, ByVal casoEA As Boolean) As Boolean
        Dim materia As Integer
        If Not Integer.TryParse(_claveMateria, materia) Then
            Return False
        End If
        cveUnicaComoCadena = _claveUnica

        Dim consulta As String = "SELECT COUNT(*) FROM Kardex WHERE clave_unica = @clave_unica AND clave_materia = @clave_materia " &
            "AND cve_carrera = @carrera AND cve_plan_estudios = @plan AND (clave_ciclo_escolar < @ciclo OR (clave_ciclo_escolar = @ciclo " &
            "AND CASE periodo WHEN 'S1' THEN 0 WHEN 'IV' THEN 1 WHEN 'S2' THEN 2 ELSE 3 END < @orden))"
        Try
            Using conexion As New SqlConnection(_conexion)
                Using comando As New SqlCommand(consulta, conexion)
                    comando.Parameters.AddWithValue("@clave_unica", CInt(_claveUnica))
                    comando.Parameters.AddWithValue("@clave_materia", materia)
                    comando.Parameters.AddWithValue("@carrera", _carrera)
                    comando.Parameters.AddWithValue("@plan", CInt(_plan))
                    comando.Parameters.AddWithValue("@ciclo", _ciclo)
                    comando.Parameters.AddWithValue("@orden", Array.IndexOf(PERIODOS, _periodo))
                    conexion.Open()
                    oportunidad = CShort(1 + Convert.ToInt32(comando.ExecuteScalar()))
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

End Class
