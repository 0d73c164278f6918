''' <summary>
''' The library's own SQL through the SQL Server stand-in: what SQL Server answers for the same
''' rows. Message boxes, if any come up, are answered and recorded by a Pantalla.
''' </summary>
Public Class SqlServerTests

    Public Sub New()
        ' xUnit builds a new instance for each test, so every test points MComun's shared
        ' connection at Bd.Conexion, the same database Bd writes to and reads from.
        MComun.sqlconexion = Bd.Conexion
    End Sub

    <Fact>
    Public Sub ObtenerColumnas_Tabla_SQL_da_los_nombres_de_tipo_de_SQL_Server()
        Bd.Ejecutar("CREATE TABLE prueba_columnas (nombre VARCHAR(5) NOT NULL, clave CHAR(2), monto DECIMAL(5,0))")
        Try
            Using p As New Pantalla(Function() New Form())
                ' The table is asked for in a different letter case from the one it was created
                ' with, so the lookup must ignore case.
                Dim columnas As DataTable = MComun.ObtenerColumnas_Tabla_SQL("PRUEBA_Columnas")
                ' Columns come back in declaration order, with nullability as NO or YES; the
                ' decimal column has no length, which is why its string ends in a space.
                Assert.Equal({"nombre varchar NO 5", "clave char YES 2", "monto decimal YES "},
                             columnas.AsEnumerable().Select(Function(r) $"{r("columna")} {r("tipo")} {r("nullable")} {r("longitud")}"))
                Assert.Empty(p.Mensajes)
            End Using
        Finally
            ' Dropping the table in Finally keeps a failed assertion from leaving it behind for
            ' the next run.
            Bd.Ejecutar("DROP TABLE prueba_columnas")
        End Try
    End Sub

    <Fact>
    Public Sub Los_RPE_de_los_grupos_se_depuran_con_CAST_TOP_y_la_subconsulta_y_un_error_llega_como_excepcion()
        Bd.Limpiar()
        Bd.Ejecutar("INSERT INTO Profesores (rpe_profesor, nombre) VALUES (1234, 'Profesora')")
        ' The keys cover one known teacher, one with a space and a letter, an empty one, and one
        ' unknown teacher listed twice.
        For Each rpe As String In {"1234", " T12", "", "9999", "9999"}
            Bd.Ejecutar("INSERT INTO GRUPOS_DUI (cve_gpo, cve_maes, clave_ciclo_escolar, periodo) VALUES ('01', @p0, '2024-2025', 'S1')", rpe)
        Next
        Using p As New Pantalla(Function() New Form())
            ' Only " T12" and the empty key become 0 here; 1234 and both 9999 rows are left as
            ' they were.
            Assert.True(MComun.Actualiza_RPES_que_NO_Validos_TE())
            Assert.Equal({"0", "0", "1234", "9999", "9999"}, Bd.Consultar("SELECT cve_maes FROM GRUPOS_DUI ORDER BY 1").AsEnumerable().Select(Function(r) r(0).ToString()))
            ' 9999 is on two groups but comes back once, typed as Decimal.
            Assert.Equal({9999D}, MComun.Consulta_RPES_que_NO_Existen_TE().AsEnumerable().Select(Function(r) r.Field(Of Decimal)("cve_maes")))
            ' This update sets the two 9999 rows to 0, leaving 1234 as the only key still present
            ' in Profesores.
            Assert.True(MComun.Actualiza_RPES_que_NO_Encontrados_TE())
            Assert.Equal({"0", "0", "0", "0", "1234"}, Bd.Consultar("SELECT cve_maes FROM GRUPOS_DUI ORDER BY 1").AsEnumerable().Select(Function(r) r(0).ToString()))
            ' With no unknown keys left, the query returns Nothing rather than an empty table.
            Assert.Null(MComun.Consulta_RPES_que_NO_Existen_TE())

            Dim ciclo As String = "", periodo As String = ""
            Assert.True(MComun.Regresa_Ciclo_Periodo_TE(ciclo, periodo))
            ' All five groups share one cycle and period, and the call writes them into its ByRef
            ' arguments.
            Assert.Equal(("2024-2025", "S1"), (ciclo, periodo))

            ' A teacher key that is no number cannot be cast: the update fails, and the next call works.
            Bd.Ejecutar("INSERT INTO GRUPOS_DUI (cve_gpo, cve_maes) VALUES ('02', 'X1')")
            ' The failed cast comes back as False, and no message box appears.
            Assert.False(MComun.Actualiza_RPES_que_NO_Encontrados_TE())
            ' GRUPOS_DUI now holds six rows, five from before plus 'X1', and the connection still
            ' answers after the failure.
            Assert.True(MComun.Verificar_Archivos_Copiados_TE(6))
            Assert.Empty(p.Mensajes)
        End Using
    End Sub

    <Fact>
    Public Sub SqlBulkCopy_guarda_los_grupos_por_nombre_y_el_kardex_DUI_por_posicion()
        Bd.Limpiar()
        Using p As New Pantalla(Function() New Form())
            Dim grupos As New DataTable
            For Each campo In Dbf.CAMPOS_GRUPOS
                ' Fields of type N become Decimal columns and every other field a String column,
                ' named as in Dbf.CAMPOS_GRUPOS.
                grupos.Columns.Add(campo.Nombre, If(campo.Tipo = "N"c, GetType(Decimal), GetType(String)))
            Next
            grupos.Rows.Add("01", "01", "24-25", "S1", "A1 B2", "07:0009:00 10:0012:00", 5001D, 30D, "1", "1234", 25D, "N", "N", "")
            grupos.Rows.Add("02", "02", "24-25", "S1", "C3", "08:0010:00", 5002D, 20D, "1", "T", 10D, "N", "N", "")
            Dim copiar As Long = 0
            ' copiar is passed ByRef and then handed to Verificar_Archivos_Copiados_TE.
            Assert.True(MComun.Copiar_DT_SQL_GRUPOS(grupos, copiar))
            Assert.True(MComun.Verificar_Archivos_Copiados_TE(copiar))
            ' The unmapped id is left to the database.
            Assert.Equal({"01 5001 A1 B2 True", "02 5002 C3 True"}, Bd.Consultar("SELECT cve_gpo, cve_mat, cve_salon, id > 0 FROM GRUPOS_DUI ORDER BY id").
                         AsEnumerable().Select(Function(r) $"{r(0)} {r(1)} {r(2)} {CBool(r(3))}"))

            ' As Importar_DUI_Service builds it: every column of Kardex_DUI as text, the unset ones DBNull.
            Dim kardex As New DataTable
            ' The columns are taken from the table's own list, so their order matches Kardex_DUI,
            ' which the copy by position relies on.
            For Each columna As DataRow In MComun.ObtenerColumnas_Tabla_SQL("Kardex_DUI").Rows
                kardex.Columns.Add(columna("columna").ToString(), GetType(String))
            Next
            Dim fila As DataRow = kardex.NewRow()
            For Each valor In {("cve_unica", "123456"), ("cve_mat", "5001"), ("cve_gpo", "01"), ("cic_esc", "24-25"), ("per_imp", "S1"), ("calif_fin", "8.5"),
                               ("tipo_exam", "OR"), ("edo_mat", "A"), ("fecha_acta", "2024-12-10"), ("num_acta", "AC1"), ("oportunid", "1"), ("rpe_sinod", "1234")}
                fila(valor.Item1) = valor.Item2
            Next
            kardex.Rows.Add(fila)
            Assert.True(MComun.Copiar_DT_SQL(kardex, copiar))
            Dim guardada As DataRow = Bd.Consultar("SELECT cve_unica, cve_mat, calif_fin, fecha_acta, cve_salon, clave_ciclo_escolar FROM Kardex_DUI").Rows(0)
            ' The text values arrive converted by column type ("123456" as 123456, "2024-12-10" as
            ' a date), calif_fin stays "8.5", and the two columns never set are DBNull.
            Assert.Equal(Of Object)({123456, 5001, "8.5", #2024-12-10#, DBNull.Value, DBNull.Value}, guardada.ItemArray)
            Assert.Empty(p.Mensajes)
        End Using
    End Sub

End Class
