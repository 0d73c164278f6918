''' <summary>
''' The import's rules that need no database: type matching of the .dbf fields, the state of a
''' subject from its grade, the comparison of a DUI record with the kardex, the equivalences and
''' the list of students already checked.
''' </summary>
Public Class ReglasTests

    <Fact>
    Public Sub RegularizaTipo_acepta_solo_los_tipos_que_la_tabla_puede_guardar()
        ' Text and Boolean values fit character columns, including CHAR in capitals, and Decimal
        ' fits decimal. A DateTime fits smalldatetime but not datetime, and mismatched pairs are
        ' rejected.
        Assert.True(MComun.RegularizaTipo("String", "varchar"))
        Assert.True(MComun.RegularizaTipo("Boolean", "CHAR"))
        Assert.True(MComun.RegularizaTipo("Decimal", "decimal"))
        Assert.True(MComun.RegularizaTipo("DateTime", "smalldatetime"))
        Assert.False(MComun.RegularizaTipo("DateTime", "datetime"))
        Assert.False(MComun.RegularizaTipo("Decimal", "varchar"))
        Assert.False(MComun.RegularizaTipo("String", "int"))
    End Sub

    <Fact>
    Public Sub Regresa_Estado_Materia_aprueba_desde_seis_y_da_formato_a_la_calificacion()
        ' The grade is passed ByRef and rewritten: 7.45 comes back as 7.5, and 6 as 6.0, which
        ' still passes, so 6 is the lowest approved grade. 5 fails and becomes 5.0.
        Dim calificacion As String = "7.45"
        Assert.Equal("A"c, MComun.Regresa_Estado_Materia(calificacion, "1"))
        Assert.Equal("7.5", calificacion)

        calificacion = "6"
        Assert.Equal("A"c, MComun.Regresa_Estado_Materia(calificacion, "1"))
        Assert.Equal("6.0", calificacion)

        calificacion = "5"
        Assert.Equal("R"c, MComun.Regresa_Estado_Materia(calificacion, "1"))
        Assert.Equal("5.0", calificacion)

        ' AC counts as approved and NA as failed; SD fails and is rewritten to NA.
        calificacion = "AC"
        Assert.Equal("A"c, MComun.Regresa_Estado_Materia(calificacion, "1"))
        calificacion = "NA"
        Assert.Equal("R"c, MComun.Regresa_Estado_Materia(calificacion, "1"))
        calificacion = "SD"
        Assert.Equal("R"c, MComun.Regresa_Estado_Materia(calificacion, "1"))
        Assert.Equal("NA", calificacion)
    End Sub

    <Fact>
    Public Sub CompararRegistros_solo_deja_sin_modificacion_un_registro_igual_en_todo()
        Dim dui As New RegistroDUI("123456", "5001", "2024-2025", "S1", 1, "A", "01", 1, "1", "8", 1, "0", "A1", #2024-12-10#)
        ' The DUI record is given its career, plan and modality 4, so a kardex record must match
        ' these too to count as equal.
        dui.ActualizaCarreraPlan("ING", "2010", 2020, 1)
        dui.Modalidad = "4"
        Dim igual As New RegistroKardex("123456", "5001", "2024-2025", "S1", 1, "A", "01", 1, 1, "ING", "2010", 2020, "8", 4)
        Dim otraCalificacion As New RegistroKardex("123456", "5001", "2024-2025", "S1", 1, "A", "01", 1, 1, "ING", "2010", 2020, "7", 4)
        Dim otraModalidad As New RegistroKardex("123456", "5001", "2024-2025", "S1", 1, "A", "01", 1, 1, "ING", "2010", 2020, "8", 5)

        ' One equal record among others is enough for SIN_MODIFICACION. A record differing only in
        ' grade or only in modality is not, and an empty kardex also gives INSERTAR.
        Assert.Equal(TIPO_ACTUALIZACION.SIN_MODIFICACION, MComun.CompararRegistros(New List(Of RegistroKardex) From {otraCalificacion, igual}, dui))
        Assert.Equal(TIPO_ACTUALIZACION.INSERTAR, MComun.CompararRegistros(New List(Of RegistroKardex) From {otraCalificacion, otraModalidad}, dui))
        Assert.Equal(TIPO_ACTUALIZACION.INSERTAR, MComun.CompararRegistros(New List(Of RegistroKardex), dui))
    End Sub

    <Fact>
    Public Sub ActualizaClaveMateria_cambia_la_clave_por_su_equivalencia_del_plan()
        Dim equivalencias As New DataTable
        equivalencias.Columns.Add("clave_materia_plan", GetType(Decimal))
        equivalencias.Columns.Add("clave_plan_revalidacion", GetType(Decimal))
        equivalencias.Columns.Add("clave_plan_estudios", GetType(Decimal))
        equivalencias.Columns.Add("clave_materia_revalidacion", GetType(Decimal))
        equivalencias.Columns.Add("clave_carrera", GetType(String))
        ' Subject 100 of plan 2005 is revalidated as 200 in plan 2010.
        equivalencias.Rows.Add(100D, 2010D, 2005D, 200D, "ING")
        ' Within plan 2010, revalidation subject 300 stands for plan subject 400.
        equivalencias.Rows.Add(400D, 2010D, 2010D, 300D, "ING")

        Dim clave As String = "100", modalidad As Short = 0
        ' 100 is found as a plan 2005 subject of ING for a plan 2010 student and becomes its
        ' revalidation 200; the modality, passed ByRef, becomes 5.
        MComun.ActualizaClaveMateria("1", "ING", 2010, equivalencias, clave, modalidad)
        Assert.Equal(("200", 5S), (clave, modalidad))

        clave = "300"
        ' Here the key is found as a revalidation subject and is replaced by its plan subject.
        MComun.ActualizaClaveMateria("1", "ING", 2010, equivalencias, clave, modalidad)
        Assert.Equal(("400", 5S), (clave, modalidad))

        clave = "100"
        ' MED has no rows, so the key stays and the modality is set to 4, even though it came in
        ' as 5.
        MComun.ActualizaClaveMateria("1", "MED", 2010, equivalencias, clave, modalidad)
        Assert.Equal(("100", 4S), (clave, modalidad))
    End Sub

    <Fact>
    Public Sub Alumno_Verificado_solo_es_nuevo_la_primera_vez()
        ' Each key is added the first time and returns False; a repeated key returns True and is
        ' not added again, leaving two entries.
        Dim alumnos As New ArrayList
        Assert.False(MComun.Alumno_Verificado(alumnos, "1"))
        Assert.False(MComun.Alumno_Verificado(alumnos, "2"))
        Assert.True(MComun.Alumno_Verificado(alumnos, "1"))
        Assert.Equal(2, alumnos.Count)
    End Sub

End Class
