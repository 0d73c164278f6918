' Stand-in for the English department's (DUI) web service client (InformacionDUI), which cannot
' be reached here. It reads the DUI's records from its own table, dui_kardex (dui_kardex.sql beside
' this file), through the connection the caller hands it; tests and tries fill that table.
Imports System.Data.SqlClient

''' <summary>
''' One subject of a student's kardex as the DUI reports it. Every value is text, as the service
''' sends it; the date goes as yyyy-MM-dd.
''' </summary>
Public Class Registro

    Public Property Cve_mat As String
    Public Property Cve_gpo As String
    Public Property Cic_esc As String
    Public Property Per_imp As String
    Public Property Calif_fin As String
    Public Property Tipo_exam As String
    Public Property Cve_salon As String
    Public Property Edo_mat As String
    Public Property Fecha_acta As String
    Public Property Num_acta As String
    Public Property Oportunid As String
    Public Property Rpe_sinod As String

End Class

''' <summary>
''' The service's client.
''' </summary>
Public Class ClassDUI

    ''' <summary>
    ''' The DUI's records of one student (clave_unica not empty) or of all, of one cycle ("YY-YY",
    ''' not empty) or of all, one key a student: "clave_unica,name". Returns Nothing and sets error
    ''' when there are none or the query fails. The service keeps no faculty in its records and the
    ''' stand-in has no test server, so facultad and pruebaDUI change nothing.
    ''' </summary>
    Public Function Kardex(ByVal facultad As String, ByVal ciclo As String, ByVal clave_unica As String, ByVal pruebaDUI As Boolean,
                           ByRef [error] As String, ByVal conexion As SqlConnection) As Dictionary(Of String, List(Of Registro))
        Dim consulta As String = "SELECT cve_unica, nombre, cve_mat, cve_gpo, cic_esc, per_imp, calif_fin, tipo_exam, cve_salon, edo_mat, " &
                                 "fecha_acta, num_acta, oportunid, rpe_sinod FROM dui_kardex WHERE 1 = 1"
        Dim tablas As New Dictionary(Of String, List(Of Registro))
        Try
            Using conexion
                Using comando As New SqlCommand("", conexion)
                    If clave_unica <> "" Then
                        consulta &= " AND cve_unica = @cve_unica"
                        comando.Parameters.AddWithValue("@cve_unica", CInt(clave_unica))
                    End If
                    If ciclo <> "" Then
                        consulta &= " AND cic_esc = @cic_esc"
                        comando.Parameters.AddWithValue("@cic_esc", ciclo)
                    End If
                    comando.CommandText = consulta & " ORDER BY cve_unica, id"
                    conexion.Open()
                    Using lector As SqlDataReader = comando.ExecuteReader()
                        While lector.Read()
                            Dim clave As String = lector("cve_unica").ToString() & "," & lector("nombre").ToString()
                            If Not tablas.ContainsKey(clave) Then
                                tablas.Add(clave, New List(Of Registro))
                            End If
                            tablas(clave).Add(New Registro With {
                                .Cve_mat = Texto(lector("cve_mat")), .Cve_gpo = Texto(lector("cve_gpo")),
                                .Cic_esc = Texto(lector("cic_esc")), .Per_imp = Texto(lector("per_imp")),
                                .Calif_fin = Texto(lector("calif_fin")), .Tipo_exam = Texto(lector("tipo_exam")),
                                .Cve_salon = Texto(lector("cve_salon")), .Edo_mat = Texto(lector("edo_mat")),
                                .Fecha_acta = If(IsDBNull(lector("fecha_acta")), Nothing, CDate(lector("fecha_acta")).ToString("yyyy-MM-dd")),
                                .Num_acta = Texto(lector("num_acta")), .Oportunid = Texto(lector("oportunid")),
                                .Rpe_sinod = Texto(lector("rpe_sinod"))})
                        End While
                    End Using
                End Using
            End Using
        Catch ex As Exception
            [error] = ex.Message
            Return Nothing
        End Try

        If tablas.Count = 0 Then
            [error] = "Sin calificaciones registradas en el DUI"
            Return Nothing
        End If
        Return tablas
    End Function

    Private Function Texto(ByVal valor As Object) As String
        Return If(IsDBNull(valor), Nothing, valor.ToString())
    End Function

End Class
