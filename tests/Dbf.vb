Imports System.IO
Imports System.Text

''' <summary>
''' Writes the .dbf files of English groups the tests import, in dBase III form: a header, one
''' 32-byte descriptor a field, and fixed-width records.
''' </summary>
Friend Module Dbf

    ''' <summary>The fields of the DUI's groups file: name, type (C or N) and length.</summary>
    Public ReadOnly CAMPOS_GRUPOS() As (Nombre As String, Tipo As Char, Largo As Byte) = {
        ("gpo_ant", "C"c, 3), ("cve_gpo", "C"c, 3), ("cic_esc", "C"c, 5), ("per_imp", "C"c, 2), ("cve_salon", "C"c, 60),
        ("horario", "C"c, 120), ("cve_mat", "N"c, 5), ("capacidad", "N"c, 3), ("cve_ent", "C"c, 4), ("cve_maes", "C"c, 6),
        ("inscritos", "N"c, 3), ("proceso", "C"c, 1), ("modif", "C"c, 1), ("sal_ant", "C"c, 10)}

    ''' <summary>
    ''' A groups file in a folder of its own (the import takes the path up to its first dot as the
    ''' table name), with one record a group: group, cycle "YY-YY", period, rooms, hours, subject,
    ''' teacher.
    ''' </summary>
    Public Function Grupos(ByVal nombre As String, ParamArray registros() As (Grupo As String, Ciclo As String, Periodo As String, Salones As String,
                                                                       Horario As String, Materia As Integer, Rpe As String)) As String
        Dim filas = registros.Select(Function(g) New Object() {g.Grupo, g.Grupo, g.Ciclo, g.Periodo, g.Salones, g.Horario, g.Materia, 30, "1", g.Rpe, 25, "N", "N", ""})
        Return Escribir(nombre, CAMPOS_GRUPOS, filas.ToList())
    End Function

    ''' <summary>Writes the file and returns its path.</summary>
    Public Function Escribir(ByVal nombre As String, ByVal campos() As (Nombre As String, Tipo As Char, Largo As Byte), ByVal filas As List(Of Object())) As String
        Dim carpeta As String = Path.Combine(Path.GetTempPath(), "pruebas_dbf_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(carpeta)
        Dim ruta As String = Path.Combine(carpeta, nombre & ".dbf")
        Dim largoRegistro As Integer = 1 + campos.Sum(Function(c) CInt(c.Largo))
        Using escritor As New BinaryWriter(File.Create(ruta))
            escritor.Write(CByte(3))
            escritor.Write({CByte(124), CByte(12), CByte(15)})
            escritor.Write(filas.Count)
            escritor.Write(CShort(32 + 32 * campos.Length + 1))
            escritor.Write(CShort(largoRegistro))
            escritor.Write(New Byte(19) {})
            For Each campo In campos
                Dim descriptor(31) As Byte
                Encoding.ASCII.GetBytes(campo.Nombre).CopyTo(descriptor, 0)
                descriptor(11) = CByte(AscW(campo.Tipo))
                descriptor(16) = campo.Largo
                escritor.Write(descriptor)
            Next
            escritor.Write(CByte(&HD))
            For Each fila As Object() In filas
                escritor.Write(CByte(AscW(" "c)))
                For i As Integer = 0 To campos.Length - 1
                    Dim texto As String = CStr(fila(i))
                    texto = If(campos(i).Tipo = "N"c, texto.PadLeft(campos(i).Largo), texto.PadRight(campos(i).Largo))
                    escritor.Write(Encoding.GetEncoding(1252).GetBytes(texto))
                Next
            Next
            escritor.Write(CByte(&H1A))
        End Using
        Return ruta
    End Function

End Module
