Imports System.Data.SqlClient

''' <summary>
''' The database the tests write their data into, reached as the library reaches it: through
''' SqlClient and the SQL Server stand-in started by scripts/sqlserver.sh.
''' </summary>
Friend Module Bd

    Public ReadOnly Property Conexion As String =
        "Data Source=127.0.0.1," & If(Environment.GetEnvironmentVariable("SQLSERVER_PORT"), "1433") &
        ";Initial Catalog=rpes;User ID=rpes;Password=rpes"

    ''' <summary>Runs a statement whose values @p0, @p1... are the given ones.</summary>
    Public Sub Ejecutar(ByVal sql As String, ParamArray valores() As Object)
        Consultar(sql, valores)
    End Sub

    ''' <summary>The rows of a query whose values @p0, @p1... are the given ones.</summary>
    Public Function Consultar(ByVal sql As String, ParamArray valores() As Object) As DataTable
        Dim tabla As New DataTable
        Using conexionBd As New SqlConnection(Conexion)
            Using comando As New SqlCommand(sql, conexionBd)
                For i As Integer = 0 To valores.Length - 1
                    comando.Parameters.AddWithValue("@p" & i, valores(i))
                Next
                conexionBd.Open()
                Using lector As SqlDataReader = comando.ExecuteReader()
                    tabla.Load(lector)
                End Using
            End Using
        End Using
        Return tabla
    End Function

    ''' <summary>Empties every table but the seed rows the program needs.</summary>
    Public Sub Limpiar()
        For Each tabla As String In {"Ciclos_escolares", "Alumnos", "Carreras", "Alumnos_Carreras", "Revalidaciones_Materias",
                                     "Materias", "Kardex", "Kardex_DUI", "GRUPOS_DUI", "ProfesoresMateriasHorario", "Salones", "dui_kardex"}
            Ejecutar("DELETE FROM " & tabla)
        Next
        Ejecutar("DELETE FROM Profesores WHERE rpe_profesor <> 0")
    End Sub

End Module
