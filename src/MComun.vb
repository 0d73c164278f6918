' Imports data from an external academic system into SQL Server and checks it along the way, for
' both per-student kardex records and group schedule records. Rows are bulk-copied into the
' Kardex_DUI or GRUPOS_DUI staging tables, and the copied count is checked against the source.
' Professor keys in the staged groups are zeroed when they are invalid or unknown. Stored
' procedures then move the staged rows on, most of them reporting a status code in the first cell
' of their first result set. Between those steps, helpers compare table schemas with imported
' field types, turn grades into a pass or fail state, remap subject keys through a revalidation
' table and decide whether an imported record needs inserting. Every database routine opens and
' disposes its own connection from the shared sqlconexion string, and failures mostly end in a
' MessageBox or a ByRef error string plus Nothing, False or an INSERCION value rather than a
' rethrown exception.
Imports Importacion_DUI.Enumeradores
Imports System.Data.SqlTypes
Imports InformacionDUI
''' <summary>
''' Members are Public and live in a module, so forms and other classes call them without an
''' instance; the only state kept between calls is sqlconexion.
''' </summary>
Module MComun

    ''' <summary>
    ''' Connection string used by every database call below. It starts empty, so it must be assigned
    ''' before the first call; otherwise each Open throws and the method ends up in its own Catch
    ''' path.
    ''' </summary>
    Public sqlconexion As String = ""


    ''' <summary>
    ''' Runs Verificar_Ciclos_Existentes and joins the first column of every returned row into one
    ''' text, one value per line. An empty string means nothing to report, and it is also what comes
    ''' back after an exception, because the Catch only shows the dialog and then falls through to
    ''' the Return.
    ''' </summary>
    Public Function Verificar_Ciclos_Existentes_BD() As String
        Dim DT As New DataTable
        Dim error_ciclos As String = ""
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Verificar_Ciclos_Existentes", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using
            End Using

            If Not DT Is Nothing Then
                If DT.Rows.Count > 0 Then
                    ' A first cell of "-1" marks the whole result as nothing to report, so any
                    ' further rows are then ignored. Otherwise rows "A" and "B" produce "A" &
                    ' vbCrLf & "B".
                    If DT.Rows(0)(0) <> "-1" Then
                        For i = 0 To DT.Rows.Count - 1
                            ' The separator is added only once error_ciclos already holds text, so
                            ' the result never starts with a newline.
                            error_ciclos &= If(error_ciclos = "", "", vbCrLf) & DT.Rows(i)(0).ToString
                        Next
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return error_ciclos

    End Function

    ''' <summary>
    ''' Reads column metadata for the named table from information_schema.columns, matching the name
    ''' case-insensitively by applying UPPER to both sides and keeping the table's column order.
    ''' Each row holds columna, tipo, nullable ("YES" or "NO") and longitud, which is the character
    ''' length and NULL for non-character types. Returns Nothing when no column matches, as for an
    ''' unknown table, or after an error, so callers test for Nothing before reading rows. Only the
    ''' name is matched, so same-named tables in different schemas all contribute rows.
    ''' </summary>
    Public Function ObtenerColumnas_Tabla_SQL(tabla As String) As DataTable
        Dim DT As New DataTable
        Dim consulta As String
        consulta = "SELECT c.column_name AS columna,
                                        c.data_type AS tipo,
                                        c.is_nullable AS nullable,
                                        c.character_maximum_length AS longitud
                                 FROM information_schema.columns c
                                 WHERE UPPER(c.table_name) = UPPER(@tabla)
                                 ORDER BY c.ordinal_position;"

        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand(consulta, sqlCon)
                    sqlCmd.CommandType = System.Data.CommandType.Text

                    'parametro tabla
                    sqlCmd.Parameters.AddWithValue("@tabla", tabla)

                    Dim sqlDA As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    sqlDA.Fill(DT)

                    If Not DT Is Nothing Then
                        If DT.Rows.Count > 0 Then
                            ' Returning from inside the Using blocks still disposes the command
                            ' and the connection.
                            Return DT
                        End If
                    End If
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one Campos per column of DT, passing the column name and the .NET type name of its
    ''' values (such as "String", "Decimal" or "DateTime"), with zero for the last two arguments.
    ''' Those type names are the tipoDBF values RegularizaTipo recognises. A table that has columns
    ''' but no rows gives an empty list, the same as Nothing does.
    ''' </summary>
    Public Function ConstruirlCamposDBF(DT As DataTable) As ArrayList
        Dim lCampos As New ArrayList
        If Not DT Is Nothing Then
            If DT.Rows.Count > 0 Then
                For i As Short = 0 To DT.Columns.Count - 1
                    lCampos.Add(New Campos(DT.Columns(i).ColumnName.ToString, DT.Columns(i).DataType.Name, 0, 0))
                Next
            End If
        End If
        Return lCampos
    End Function

    ''' <summary>
    ''' Tells whether a .NET column type from an imported table may go into a SQL Server column
    ''' type, comparing both names case-insensitively. Only three pairings pass: String or Boolean
    ''' into char or varchar, Decimal into decimal, and DateTime into smalldatetime. Any other pair
    ''' is False, so "Int32" with "int" and "DateTime" with "datetime" both fail. Example:
    ''' ("Boolean", "VARCHAR") lowers to "boolean" and "varchar" and returns True at the first
    ''' branch.
    ''' </summary>
    Public Function RegularizaTipo(tipoDBF As String, tipoSQL As String) As Boolean
        If (tipoDBF.ToLower = "string" OrElse tipoDBF.ToLower = "boolean") AndAlso (tipoSQL.ToLower = "char" OrElse tipoSQL.ToLower = "varchar") Then
            Return True
        ElseIf tipoDBF.ToLower = "decimal" AndAlso tipoSQL.ToLower = "decimal" Then
            Return True
        ElseIf tipoDBF.ToLower = "datetime" AndAlso tipoSQL.ToLower = "smalldatetime" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows one error dialog that lists each field in lCampos according to its Falto code: 1 for a
    ''' missing column, 2 for a different data type, 3 for a shorter length. The header is added
    ''' with the first field whatever its code, so any non-empty list opens the dialog and an empty
    ''' list shows nothing. Example: two fields with codes 1 and 3 give the header, a blank line, a
    ''' "Columna: ... no existe" line and a "Longitud: ... es menor" line.
    ''' </summary>
    Public Sub MuestraCamposFaltantes(lCampos As ArrayList)
        Dim error_msg As String = ""
        Dim campito As Campos
        Dim textito As String = ""

        'recorremos la lista de campos
        For i As Short = 0 To lCampos.Count - 1
            'recuperamos el campo 
            campito = DirectCast(lCampos.Item(i), Campos)
            'qué error se presentó
            If campito.Falto = 1 Then
                textito = "Columna: " + campito.Nombre + " no existe"
            ElseIf campito.Falto = 2 Then
                textito = "Tipo de Dato: " + campito.Tipo + " es diferente"
            ElseIf campito.Falto = 3 Then
                ' Code 3 reports the field's own Longitud value, converted with CStr.
                textito = "Longitud: " + CStr(campito.Longitud) + " es menor"
            End If
            'vamos generando un texto de los errores por campo que se encontraron
            If error_msg = "" Then
                ' The first entry carries the header and a blank line; each later entry appends
                ' one line.
                error_msg = "Verificar los siguientes datos de la tabla.- " & vbCrLf & vbCrLf & textito & vbCrLf
            Else
                error_msg = error_msg & textito & vbCrLf
            End If
        Next


        'verificamos si error_msg contiene algún error
        'entonces se debió de haber llenado
        If error_msg <> "" Then
            MessageBox.Show(error_msg, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Keeps a running list of keys already handled and tells whether clave_unica was seen before.
    ''' An unseen key is appended and False is returned; a key already present returns True and
    ''' leaves the list unchanged. Example: on an empty list "123" returns False and is stored, and
    ''' a second call with "123" returns True. The search is linear, so each call costs one
    ''' comparison per stored key.
    ''' </summary>
    Public Function Alumno_Verificado(ByRef lalumnos As ArrayList, clave_unica As String) As Boolean
        'si no hay alumnos se agrega a la lista
        If lalumnos.Count = 0 Then
            ' An empty list needs no search, so the key is stored straight away.
            lalumnos.Add(clave_unica)
        Else
            For i As Integer = 0 To lalumnos.Count - 1
                'verificamos si el alumno se encuentra en la lista
                If lalumnos.Item(i) = clave_unica Then
                    'regresamos que ya exite
                    Return True
                End If

            Next
            'si no se encuentra lo agregamos a la lista
            lalumnos.Add(clave_unica)

        End If
        'regresamos como que NO existe
        Return False
    End Function

    ''' <summary>
    ''' Runs Actualizar_KARDEX_DUI and then, only when its first cell is 1,
    ''' Valida_Informacion_Tabla_DUI; True needs both to succeed. A result with no rows shows the
    ''' "NO habia datos" dialog. Any other code, or a failed validation, shows the update-error
    ''' dialog, so a failed validation produces two dialogs: its own and this one.
    ''' </summary>
    Public Function Ejecuta_Importacion_Kardex_BD() As Boolean
        Dim DT As New DataTable
        Try

            Dim resultado As Short
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Actualizar_KARDEX_DUI", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using
            End Using

            If DT Is Nothing OrElse DT.Rows.Count = 0 Then
                MessageBox.Show("Ocurrió un error. NO habia datos en KARDEX DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                ' A first cell that cannot be converted to Short throws here and lands in the
                ' Catch.
                resultado = CShort(DT.Rows(0)(0))
                ' AndAlso short-circuits, so the validation procedure only runs after the update
                ' has reported 1.
                If resultado = 1 AndAlso Valida_Informacion_Tabla_DUI() Then
                    Return True
                Else
                    MessageBox.Show("Ocurrió un error. Al Actualizar KARDEX DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error." + ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs Valida_Informacion_Kardex_DUI and returns True only when its first cell converts to 1.
    ''' An empty result or any other value shows a dialog and returns False, and an exception shows
    ''' its full text.
    ''' </summary>
    Public Function Valida_Informacion_Tabla_DUI() As Boolean
        Dim DT As New DataTable
        Try
            Dim resultadoexiste As Short
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Valida_Informacion_Kardex_DUI", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using
            End Using
            If DT Is Nothing OrElse DT.Rows.Count = 0 Then
                MessageBox.Show("Ocurrió un error. NO habia datos en KARDEX DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            Else
                resultadoexiste = CShort(DT.Rows(0)(0))
                If resultadoexiste = 1 Then
                    Return True
                Else
                    MessageBox.Show("Ocurrió un error. Al Verificar el estado de las materias en KARDEX DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error." + ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Runs Actualiza_DUI_RPES_que_NO_Validos and returns True only when ExecuteNonQuery counts at
    ''' least one affected row. Zero rows and exceptions both give False, with no dialog. If the
    ''' procedure runs with SET NOCOUNT ON, ExecuteNonQuery returns -1 and this also gives False.
    ''' </summary>
    Public Function Actualiza_RPES_que_NO_Validos_BD() As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Actualiza_DUI_RPES_que_NO_Validos", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCon.Open()

                    Dim affectedRows As Integer = sqlCmd.ExecuteNonQuery()
                    Return affectedRows > 0
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Runs Consulta_RPES_que_NO_Existen for one student key and returns its rows. It returns
    ''' Nothing when there are no rows, when the first cell is -1, or after an error, which is shown
    ''' in a dialog.
    ''' </summary>
    Public Function Consulta_RPES_que_NO_Existen_BD(claveUnica As String) As DataTable
        Dim DT As New DataTable
        Try

            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Consulta_RPES_que_NO_Existen", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    ' An empty key is sent as 0. Any other key stays a string until the command
                    ' runs and converts it to Int, so a non-numeric key throws during Fill and
                    ' ends in the Catch.
                    sqlCmd.Parameters.Add("@claveUnica", SqlDbType.Int, 7).Value = IIf(claveUnica = "", 0, claveUnica)

                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using
            End Using

            If Not DT Is Nothing Then
                If DT.Rows.Count > 0 Then
                    ' -1 in the first cell is the procedure's marker for nothing found.
                    If DT.Rows(0).Item(0) <> -1 Then
                        Return DT
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Ocurrió un error. Al realizar la consulta KARDEX DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like Actualiza_RPES_que_NO_Validos_BD for Actualiza_RPES_que_NO_Encontrados, except
    ''' that zero affected rows also shows a dialog. Exceptions still return False silently.
    ''' </summary>
    Public Function Actualiza_RPES_que_NO_Encontrados_BD() As Boolean
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Actualiza_RPES_que_NO_Encontrados", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCon.Open()

                    Dim affectedRows As Integer = sqlCmd.ExecuteNonQuery()
                    If affectedRows > 0 Then
                        Return True
                    Else
                        MessageBox.Show("Ocurrió un error. NO se actualizaron datos en KARDEX DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If

                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Remaps a subject key through the revalidation table DTMateriasRev for one career and plan,
    ''' returning the new key in claveMateria and the modality in modalidad. rowReval matches a row
    ''' whose clave_materia_plan is the key, whose revalidation plan is plan and whose study plan
    ''' differs, and yields clave_materia_revalidacion. rowValida matches a row whose
    ''' clave_materia_revalidacion is the key and differs from clave_materia_plan, with plan as
    ''' study plan, and yields clave_materia_plan. A non-numeric key throws in the Double
    ''' comparison, uncaught.
    ''' </summary>
    Public Sub ActualizaClaveMateria(claveUnica As String, carrera As String, plan As Short,
                                     DTMateriasRev As DataTable, ByRef claveMateria As String, ByRef modalidad As Short)
        Dim rowValida, rowReval As DataRow
        ' The lambdas need a local copy because a ByRef parameter cannot be used inside a lambda
        ' expression in Visual Basic; both lookups therefore search for the original key.
        Dim claveBuscada As String = claveMateria

        'verificar materia es revalidada 
        rowReval = DTMateriasRev.AsEnumerable().FirstOrDefault(Function(r) _
                                                Convert.ToDouble(r.Field(Of Decimal)("clave_materia_plan")) = claveBuscada _
                                                AndAlso r.Field(Of Decimal)("clave_plan_revalidacion") = plan _
                                                AndAlso r.Field(Of Decimal)("clave_plan_estudios") <> plan _
                                                AndAlso r.Field(Of String)("clave_carrera") = carrera)

        'actualiza clave de materia en el kardex si es diferente
        rowValida = DTMateriasRev.AsEnumerable().FirstOrDefault(Function(r) _
                                                Convert.ToDouble(r.Field(Of Decimal)("clave_materia_revalidacion")) = claveBuscada _
                                                AndAlso Convert.ToDouble(r.Field(Of Decimal)("clave_materia_plan")) <> claveBuscada _
                                                AndAlso r.Field(Of Decimal)("clave_plan_estudios") = plan _
                                                AndAlso r.Field(Of String)("clave_carrera") = carrera)

        ' Without a match modalidad is 4. Example: key "1234" and plan 2010 with a row holding
        ' clave_materia_plan 1234, clave_plan_revalidacion 2010, clave_plan_estudios 2005 and the
        ' same carrera set claveMateria to that row's clave_materia_revalidacion and modalidad to
        ' 5.
        modalidad = 4
        If Not rowReval Is Nothing Then
            modalidad = 5
            claveMateria = rowReval.Item("clave_materia_revalidacion")
        End If

        ' rowValida is applied last, so when both lookups match, its clave_materia_plan is the key
        ' that remains.
        If Not rowValida Is Nothing Then
            modalidad = 5
            claveMateria = rowValida.Item("clave_materia_plan")
        End If

    End Sub

    ''' <summary>
    ''' Turns a grade into a subject state, "A" or "R", and may rewrite the grade itself through the
    ''' ByRef calificacion. A numeric grade passes at 6 or more and is then reformatted. "AC" gives
    ''' "A" and "NA" gives "R", and both keep their text. Any other text, including an empty string,
    ''' gives "R" and is rewritten to "NA". Examples: "7" gives "A", "5.9" gives "R", and "XY" gives
    ''' "R" with calificacion becoming "NA". CDbl follows the current culture, so the value read
    ''' from "7.5" depends on the machine's decimal separator.
    ''' </summary>
    Public Function Regresa_Estado_Materia(ByRef calificacion As String, strFacultad As String) As Char

        ' Starts as a fail, so an unrecognised text grade stays "R".
        Dim estado_materia As Char = "R"
        If Not Calificacion_Numerica_Estado_Materia(calificacion, estado_materia) Then
            If calificacion = "AC" Then
                estado_materia = "A"
            ElseIf calificacion = "NA" Then
                estado_materia = "R"
            Else
                calificacion = "NA"
            End If
        Else
            'Se actualiza la calificacion del kardex
            'Leer lineamientos del reglamento de alumno, Art. 203.- Para aprobar una materia el estien-
            'te deberrá obtener una calificación mínima de 6 (seis). Ya sea en un examen final, ordinario, 
            'extrardinario o a titulo de suficiencia.
            Dim objComun As New ComunesCalif.Comunes

            ' The state has already been decided from the raw value. The grade written back is
            ' whatever Formatear_Calificacion_WEB returns for strFacultad with the pregrade exam
            ' type.
            calificacion = objComun.Formatear_Calificacion_WEB(calificacion, strFacultad, ComunesCalif.Comunes.TIPOSEXAMEN_MEDICINA.DE_PREGRADO, True, True)


        End If

        Return estado_materia
    End Function

    ''' <summary>
    ''' Uses whether CDbl can parse calificacion as the test for a numeric grade. A failed parse
    ''' throws, the empty Catch swallows it, and False is returned with estado_materia untouched. A
    ''' successful parse sets the state and returns True.
    ''' </summary>
    Private Function Calificacion_Numerica_Estado_Materia(calificacion As String, ByRef estado_materia As Char) As Boolean
        Try
            Dim NUM As Double
            NUM = CDbl(calificacion)
            ' The bound is inclusive: 6 gives "A" and 5.99 gives "R".
            If CDbl(calificacion) >= 6 Then
                estado_materia = "A"
            Else
                estado_materia = "R"
            End If
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Decides whether an imported record must be inserted by looking for an existing kardex record
    ''' equal to it on all eleven compared fields. A full match gives SIN_MODIFICACION. A Nothing or
    ''' empty list, or a difference in even one field such as the final grade, gives INSERTAR. These
    ''' are the only two values returned.
    ''' </summary>
    Public Function CompararRegistros(registrosKardex As List(Of RegistroKardex),
                                       materiaKardexDUI As RegistroDUI) As Enumeradores.TIPO_ACTUALIZACION
        Dim resultado As TIPO_ACTUALIZACION = TIPO_ACTUALIZACION.INSERTAR
        If registrosKardex Is Nothing OrElse registrosKardex.Count = 0 Then
            Return resultado
        End If

        For Each materiaKardex As RegistroKardex In registrosKardex
            'comparacion de materia con el mismo ciclo y periodo, cambios en los datos?
            If materiaKardex.ClaveUnica = materiaKardexDUI.ClaveUnica AndAlso _
                materiaKardex.Ciclo = materiaKardexDUI.Ciclo AndAlso _
                materiaKardex.Periodo = materiaKardexDUI.Periodo AndAlso _
                materiaKardex.ClaveMateria = materiaKardexDUI.ClaveMateria AndAlso _
                materiaKardex.ClaveGrupo = materiaKardexDUI.ClaveGrupo AndAlso _
                materiaKardex.CalificacionFinal = materiaKardexDUI.CalificacionFinal AndAlso _
                materiaKardex.Carrera = materiaKardexDUI.Carrera AndAlso _
                materiaKardex.Generacion = materiaKardexDUI.Generacion AndAlso _
                materiaKardex.Plan = materiaKardexDUI.Plan AndAlso _
                materiaKardex.TipoExamen = materiaKardexDUI.TipoExamen AndAlso _
                materiaKardex.Modalidad = materiaKardexDUI.Modalidad Then

                resultado = TIPO_ACTUALIZACION.SIN_MODIFICACION
                ' One matching record is enough, so the search stops at the first.
                Exit For

            End If
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Runs Consulta_Datos_Cambio_Carrera_Plan for one student and returns the rows it gives. The
    ''' table returned is never Nothing: after an error, which is shown in a dialog, it comes back
    ''' empty or holding whatever Fill had loaded, so callers check Rows.Count.
    ''' </summary>
    Public Function RetornaCicloCambioCarreraPlan(clave_unica As String) As DataTable
        Dim dt As New DataTable
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCommand As New SqlClient.SqlCommand("Consulta_Datos_Cambio_Carrera_Plan", sqlCon)
                    sqlCommand.CommandType = CommandType.StoredProcedure
                    ' clave_unica is a string that is converted to Int when the command runs, so
                    ' non-numeric text throws and is caught below.
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_unica", SqlDbType.Int, 7)).Value = clave_unica

                    sqlCon.Open()
                    Using da As New SqlClient.SqlDataAdapter(sqlCommand)
                        da.Fill(dt)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return dt

    End Function

    ''' <summary>
    ''' Deletes the kardex entries identified by the student key together with the subject, cycle,
    ''' period, career, exam type and plan taken from rKardex, through
    ''' Eliminar_Materias_Kardex_x_Clave_Unica. Success leaves errror as it was, so a caller must
    ''' clear it before the call to tell success from a failure; on failure it receives the
    ''' exception message.
    ''' </summary>
    Public Sub EliminarMateriaKardex(claveUnica As String, rKardex As RegistroKardex, ByRef errror As String)

        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCommand As New SqlClient.SqlCommand("Eliminar_Materias_Kardex_x_Clave_Unica", sqlCon)
                    sqlCommand.CommandType = CommandType.StoredProcedure
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_unica", SqlDbType.Int, 7)).Value = claveUnica
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_materia", SqlDbType.Int, 5)).Value = rKardex.ClaveMateria
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_ciclo_escolar", SqlDbType.VarChar, 9)).Value = rKardex.Ciclo
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@periodo", SqlDbType.Char, 2)).Value = rKardex.Periodo
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_carrera", SqlDbType.VarChar, 3)).Value = rKardex.Carrera
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_tipo_examen", SqlDbType.Int, 2)).Value = rKardex.TipoExamen
                    sqlCommand.Parameters.Add(New SqlClient.SqlParameter("@clave_plan_estudios", SqlDbType.Int, 4)).Value = rKardex.Plan

                    sqlCon.Open()

                    Dim affectedRows As Integer = Convert.ToInt32(sqlCommand.ExecuteScalar())

                End Using
            End Using
        Catch ex As Exception
            errror = ex.Message
        End Try


    End Sub

    ''' <summary>
    ''' True only when the exam type is "EA" and the opportunity is "0", both after trimming. A
    ''' Nothing argument makes Trim throw, and the Catch turns that into False. Examples: (" EA ",
    ''' "0") gives True, while ("EA", "1") gives False.
    ''' </summary>
    Public Function Valida_Caso_Examen_Acreditacion(tipo_exam As String, oportunid As String) As Boolean
        Try
            Return tipo_exam.Trim = "EA" AndAlso oportunid.Trim = "0"
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends one imported record to Inserta_kardex_para_dui3 with 22 parameters. They combine
    ''' fields of materiaKardexDUI with values the caller supplies: grade, state, opportunity,
    ''' attendance, the target career and plan, and the EA flag. The first cell of the result
    ''' decides the outcome: 1 gives BIEN, -1 gives MAL, and any other value, an empty result or an
    ''' exception gives EXTRAMAL. [error] is written only when an exception occurs, and then with
    ''' the full exception text.
    ''' </summary>
    Public Function Inserta_Kardex_BD(materiaKardexDUI As RegistroDUI, modifico As String, no_oportunidad As Short,
                                      ByRef [error] As String, numero_asistencias As Short,
                                      calificacion As String, edo_materia As String,
                                      clave_unica As String, carreraPlan As CarreraPlan,
                                      caso_EA As Boolean) As Enumeradores.INSERCION
        Dim DT As New DataTable
        Dim objcomun As New ComunesCalif.Comunes
        Try
            'ACTUALIZANDO EL KARDEX
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Inserta_kardex_para_dui3", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    ' The student key is a string here and is converted to Int when the command
                    ' runs.
                    sqlCmd.Parameters.Add("@clave_unica", SqlDbType.Int).Value = clave_unica
                    sqlCmd.Parameters.Add("@ciclo", SqlDbType.Char, 9).Value = materiaKardexDUI.Ciclo
                    sqlCmd.Parameters.Add("@periodo", SqlDbType.Char, 2).Value = materiaKardexDUI.Periodo
                    sqlCmd.Parameters.Add("@clave_grupo", SqlDbType.Char, 3).Value = materiaKardexDUI.ClaveGrupo
                    sqlCmd.Parameters.Add("@clave_materia", SqlDbType.Int).Value = materiaKardexDUI.ClaveMateria
                    sqlCmd.Parameters.Add("@tipo_examen", SqlDbType.Int, 2).Value = materiaKardexDUI.TipoExamen
                    sqlCmd.Parameters.Add("@num_asistencias", SqlDbType.Int, 3).Value = numero_asistencias
                    ' The grade is trimmed, so spaces around the imported value do not take room
                    ' in the 4-character parameter.
                    sqlCmd.Parameters.Add("@calif", SqlDbType.Char, 4).Value = calificacion.Trim
                    sqlCmd.Parameters.Add("@edo_materia", SqlDbType.Char, 1).Value = edo_materia
                    sqlCmd.Parameters.Add("@rpe_profesor", SqlDbType.Int, 5).Value = materiaKardexDUI.RPE

                    sqlCmd.Parameters.Add("@numero_acta", SqlDbType.Char, 6).Value = materiaKardexDUI.NumActa

                    sqlCmd.Parameters.Add("@fecha_acta", SqlDbType.SmallDateTime).Value = materiaKardexDUI.FechaActa
                    sqlCmd.Parameters.Add("@num_oportunidad", SqlDbType.Int, 2).Value = no_oportunidad
                    sqlCmd.Parameters.Add("@modifico", SqlDbType.Char, 50).Value = modifico.Trim
                    ' Sends today's date with no time part, as a short date string that the
                    ' provider converts to SmallDateTime.
                    sqlCmd.Parameters.Add("@fecha_modificacion", SqlDbType.SmallDateTime).Value = DateTime.Today.ToShortDateString
                    sqlCmd.Parameters.Add("@tipo_modalidad", SqlDbType.Int, 2).Value = materiaKardexDUI.Modalidad
                    sqlCmd.Parameters.Add("@carrera", SqlDbType.Char, 3).Value = carreraPlan.Carrera
                    sqlCmd.Parameters.Add("@plan", SqlDbType.Int, 4).Value = carreraPlan.Plan
                    sqlCmd.Parameters.Add("@activo", SqlDbType.Int, 1).Value = carreraPlan.Activo
                    sqlCmd.Parameters.Add("@generacion", SqlDbType.Int, 4).Value = carreraPlan.Generacion
                    ' The Boolean is sent as bit 1 or 0.
                    sqlCmd.Parameters.Add("@caso_EA", SqlDbType.Bit).Value = IIf(caso_EA = True, 1, 0)
                    sqlCmd.Parameters.Add("@id_modalidad_sd", SqlDbType.Int, 2).Value = materiaKardexDUI.ModalidadSD
                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using
            End Using
            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                ' 1 and -1 are the only status codes recognised; every other value falls through
                ' to EXTRAMAL at the end.
                If DT.Rows(0)(0) = 1 Then
                    Return INSERCION.BIEN
                ElseIf DT.Rows(0)(0) = -1 Then
                    Return INSERCION.MAL
                End If
            End If

        Catch ex As Exception
            [error] = ex.ToString
        End Try
        Return INSERCION.EXTRAMAL
    End Function

    ''' <summary>
    ''' Runs Elimina_Datos_Kardex_DUI2 for one student, cycle and career, replacing empty arguments
    ''' before sending them: an empty key becomes 0, an empty cycle "XXXX-XXXX" and an empty career
    ''' 0. A first cell of 1 or 0 counts as success. -1 and -2 write fixed messages to [error], and
    ''' an exception writes its message. Any other value or an empty result returns False with
    ''' [error] unchanged.
    ''' </summary>
    Public Function Elimina_Datos_Kardex_DUI_BD(clave_unica As String, clave_ciclo_escolar As String,
                                                carrera As String, ByRef [error] As String) As Boolean
        Dim DT As New DataTable


        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Elimina_Datos_Kardex_DUI2", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.Parameters.Add("@cveUnica", SqlDbType.Int, 7).Value = IIf(clave_unica = "", 0, clave_unica)
                    sqlCmd.Parameters.Add("@claveCicloEscolar", SqlDbType.Char, 9).Value = IIf(clave_ciclo_escolar = "", "XXXX-XXXX", clave_ciclo_escolar)
                    sqlCmd.Parameters.Add("@carrera", SqlDbType.Char, 3).Value = IIf(carrera = "", 0, carrera)

                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using

            End Using

            If Not DT Is Nothing Then
                If DT.Rows.Count > 0 Then
                    ' Both 1 and 0 count as success.
                    If DT.Rows(0)(0) = 1 OrElse DT.Rows(0)(0) = 0 Then
                        Return True
                    ElseIf DT.Rows(0)(0) = -1 Then
                        [error] = "Ocurrió un error al actualizar datos 1"
                    ElseIf DT.Rows(0)(0) = -2 Then
                        [error] = "Ocurrió un error al actualizar datos 2"
                    End If
                End If
            End If
        Catch ex As Exception
            [error] = ex.Message
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs Consulta_Alumnos_Kardex_DUI for one career and returns its rows. When no rows come
    ''' back, or an error occurs, it shows a dialog and returns Nothing.
    ''' </summary>
    Public Function Consulta_Alumnos_Kardex_DUI_BD(carrera As String) As DataTable
        Dim DT As New DataTable
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Consulta_Alumnos_Kardex_DUI", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.Parameters.Add("@clave_carrera", SqlDbType.VarChar, 3).Value = carrera
                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using
            End Using

            ' DT is created above and never set to Nothing, so only the row count needs checking.
            If DT.Rows.Count > 0 Then
                Return DT
            Else
                MessageBox.Show("Ocurrió un error. Sin Alumnos...", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads parcialesxmateria from the facultad table and returns the first row's value. Without
    ''' an ORDER BY, the server chooses which row comes first when the table holds several. 0 comes
    ''' back both when there are no rows and after an error, including a NULL value whose conversion
    ''' to Short throws into the Catch; a stored 0 therefore looks the same as a failure.
    ''' </summary>
    Public Function ConsultaParcialesxMateria_TE() As Short
        Dim DT As New DataTable
        Dim consulta As String = " SELECT parcialesxmateria FROM  facultad "
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand(consulta, sqlCon)
                    sqlCmd.CommandType = CommandType.Text
                    Dim da As New SqlClient.SqlDataAdapter(sqlCmd)
                    sqlCon.Open()
                    da.Fill(DT)
                End Using

            End Using

            If Not DT Is Nothing AndAlso DT.Rows.Count > 0 Then
                ' The cell is converted implicitly to the Short return type.
                Return DT.Rows(0)(0)
            Else
                MessageBox.Show("Ocurrió un error. NO hay Parciales", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' Runs one of two cleanup procedures chosen by objTipo: POR_SEMESTRE uses
    ''' Elimina_Ingles_Kardex_x_Ciclo with cycle and period, and INDIVIDUAL uses
    ''' Elimina_Ingles_Kardex_x_claveunica3 with the student key. A DataSet comes back only when the
    ''' second result set has rows; every other outcome returns Nothing, mostly with a reason in
    ''' [error]. In the first result set, -2 means the delete failed and -1 that there was no data.
    ''' Any other TIPO leaves the command text empty, so Fill throws and the message goes to
    ''' [error].
    ''' </summary>
    Public Function Eliminar_Ingles_Kardex_Por_BD(cve_unica As String, ciclo As String, periodo As String, objTipo As Enumeradores.TIPO, ByRef [error] As String) As DataSet
        Dim ds As New DataSet
        Dim procedimiento As String = ""
        Select Case objTipo
            Case TIPO.POR_SEMESTRE
                procedimiento = "Elimina_Ingles_Kardex_x_Ciclo"
            Case TIPO.INDIVIDUAL
                procedimiento = "Elimina_Ingles_Kardex_x_claveunica3"
        End Select
        ds = Nothing
        Dim DS2 As New DataSet

        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlcmd As New SqlClient.SqlCommand(procedimiento, sqlCon)
                    sqlcmd.CommandType = CommandType.StoredProcedure
                    ' CommandTimeout is in seconds, so the procedure may run for close to three
                    ' hours.
                    sqlcmd.CommandTimeout = 10000

                    If objTipo = TIPO.POR_SEMESTRE Then
                        sqlcmd.Parameters.Add("@ciclo", SqlDbType.Char, 9).Value = ciclo
                        sqlcmd.Parameters.Add("@periodo", SqlDbType.Char, 2).Value = periodo
                    ElseIf objTipo = TIPO.INDIVIDUAL Then
                        ' The student key is sent as a string and converted to Int when the
                        ' command runs.
                        sqlcmd.Parameters.Add("@clave_unica", SqlDbType.Int).Value = cve_unica
                    End If

                    Dim dA As New SqlClient.SqlDataAdapter(sqlcmd)
                    sqlCon.Open()
                    dA.Fill(DS2)
                End Using
            End Using



            ' DS2 is never Nothing here, so zero tables means the procedure returned no result set
            ' at all.
            If DS2 Is Nothing OrElse DS2.Tables.Count = 0 Then
                [error] = "Error: NO había datos en KARDEX DUI"
                Return Nothing
            Else
                Dim DT_Resultado As DataTable = DS2.Tables(0)

                If Not DT_Resultado Is Nothing Then
                    If DT_Resultado.Rows.Count > 0 Then
                        Dim resultado As Integer = CInt(DT_Resultado.Rows(0).Item(0))
                        If resultado = -2 Then
                            [error] = "Error: NO se pudieron eliminar datos de KARDEX DUI"
                            Return Nothing
                        ElseIf resultado = -1 Then
                            [error] = "Error: NO había datos en KARDEX DUI"
                            Return Nothing
                        End If
                    End If
                End If

                'Si hay una materia actualizable se regresa el resultado con la tabla 1
                If DS2.Tables.Count > 1 Then
                    If DS2.Tables(1).Rows.Count > 0 Then
                        ' An empty Decimal column "activo" is added to the second table before it
                        ' is returned, holding DBNull in every row.
                        DS2.Tables(1).Columns.Add("activo", GetType(Decimal))
                        Return DS2
                    End If
                End If

                ' With seven or more result sets, a 1 in the first cell of the seventh sets "Sin
                ' carrera activa" when the sixth set has rows and "NO había datos" when it is
                ' empty. Otherwise an empty first set gives "Sin carrera activa" and any other
                ' case "Sin registros válidos para actualizar". With fewer sets the message is "NO
                ' había datos".
                If DS2.Tables.Count > 6 Then
                    If DS2.Tables(6).Rows(0).Item(0) = 1 Then
                        If DS2.Tables(5).Rows.Count > 0 Then
                            [error] = ("Error: Sin carrera activa")
                        Else
                            [error] = ("Error: NO había datos en KARDEX DUI")
                        End If
                    Else

                        If DS2.Tables(0).Rows.Count = 0 Then
                            [error] = ("Error: Sin carrera activa")
                        ElseIf DS2.Tables(1).Rows.Count >= 0 Then
                            [error] = ("Error: Sin registros válidos para actualizar")
                        End If
                    End If
                Else
                    [error] = "Error: NO había datos en KARDEX DUI"
                End If

            End If

        Catch ex As Exception
            [error] = ex.Message
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Bulk-copies every row of dt into Kardex_DUI. No column mappings are set, so SqlBulkCopy
    ''' pairs columns by position, and dt's column order must follow the table's. Nothing or an
    ''' empty table returns False and leaves copiar untouched; a failed copy shows its message and
    ''' returns False.
    ''' </summary>
    Public Function Copiar_DT_SQL(dt As DataTable, ByRef copiar As Int64) As Boolean

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return False
        End If

        ' copiar receives the row count before the copy starts, so it holds the intended count
        ' even when the copy then fails.
        copiar = dt.Rows.Count
        Try

            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)

                sqlCon.Open()

                Using bCopy As New SqlClient.SqlBulkCopy(sqlCon)
                    bCopy.DestinationTableName = "Kardex_DUI"
                    ' Bulk copy timeout in seconds.
                    bCopy.BulkCopyTimeout = 10000

                    bCopy.WriteToServer(dt)

                End Using
            End Using
            dt = Nothing
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Appends one row per column of Kardex_DUI to DT_Campos, holding the column name and whether
    ''' it accepts NULL. DT_Campos must already have two columns that accept those values in that
    ''' order. Rows are appended, never cleared, so a second call lists every column again. On error
    ''' a dialog is shown, and rows added before the failure remain.
    ''' </summary>
    Public Sub VerificarCamposNulos(ByRef DT_Campos As DataTable)
        ' The table name is compared with plain =, without the UPPER used in
        ' ObtenerColumnas_Tabla_SQL, so case handling follows the database collation.
        Dim consulta As String = "
        SELECT COLUMN_NAME, IS_NULLABLE
        FROM INFORMATION_SCHEMA.COLUMNS
        WHERE TABLE_NAME = 'Kardex_DUI'"


        Using sqlcon As New SqlClient.SqlConnection(sqlconexion)
            Dim sqlcommand As New SqlClient.SqlCommand(consulta, sqlcon)

            Try
                sqlcon.Open()

                Dim reader As SqlClient.SqlDataReader = sqlcommand.ExecuteReader()

                ' Leer e imprimir la información de las columnas
                ' y sus propiedades de nulos o no
                ' guardando en un dt
                Console.WriteLine("Campos y su configuración de nulos:")
                Dim permitevacio As Boolean
                While reader.Read()
                    ' If yields 1 or 0, which is converted to True or False for the Boolean.
                    permitevacio = If(reader("IS_NULLABLE").ToString() = "YES", 1, 0)
                    ' Agregar la columna al DataTable
                    DT_Campos.Rows.Add(reader("COLUMN_NAME").ToString(), permitevacio)
                End While

                reader.Close()

            Catch ex As Exception
                MessageBox.Show("No se pudo verificar la integridad de los datos", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Runs Elimina_Ingles_ProfesoresMateriasHorario2 for a cycle and period and returns its whole
    ''' DataSet, first result set included, when the first cell is anything other than -2 or -1. -2
    ''' and -1 each show their own dialog, as do an empty result and an exception, and all of these
    ''' return Nothing.
    ''' </summary>
    Public Function Eliminar_Ingles_ProfesoresMateriasHorario_BD(ciclo As String, periodo As String) As DataSet
        Dim ds As New DataSet
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Elimina_Ingles_ProfesoresMateriasHorario2", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure

                    sqlCmd.Parameters.Add("@ciclo", SqlDbType.Char, 9).Value = ciclo
                    sqlCmd.Parameters.Add("@periodo", SqlDbType.Char, 2).Value = periodo

                    Using dA As New SqlClient.SqlDataAdapter(sqlCmd)
                        sqlCon.Open()
                        dA.Fill(ds)
                    End Using
                End Using
            End Using

            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim resultado As Integer = Convert.ToInt32(ds.Tables(0).Rows(0).Item(0))
                If resultado = -2 Then
                    MessageBox.Show("Ocurrió un error. Al eliminar Datos de GRUPOS", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ElseIf resultado = -1 Then
                    MessageBox.Show("Ocurrió un error. NO se encontraron datos en GRUPOS", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else

                    Return ds
                End If

            Else
                MessageBox.Show("Ocurrió un error. NO se encontraron datos en GRUPOS", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error. Favor de volver a intentar la IMPORTACIÓN", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Lists the distinct professor keys in GRUPOS_DUI with no match in Profesores. cve_maes is
    ''' cast to NUMERIC(5,0) for the output and the join, so RPE_PROFESOR is NULL in every returned
    ''' row. Returns Nothing when every key matches or after an error. One cve_maes value that
    ''' cannot be cast makes the whole query fail; Actualiza_RPES_que_NO_Validos_TE zeroes values
    ''' that contain a T and blank values beforehand.
    ''' </summary>
    Public Function Consulta_RPES_que_NO_Existen_TE() As DataTable
        Dim consultaRPE As String = "SELECT DISTINCT CAST(k.cve_maes AS NUMERIC(5,0)) AS cve_maes, p.RPE_PROFESOR FROM GRUPOS_DUI k LEFT JOIN Profesores p ON CAST(k.cve_maes AS NUMERIC(5,0)) = p.rpe_profesor WHERE rpe_profesor IS NULL"

        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlDataAdapter(consultaRPE, sqlCon)
                    sqlCmd.SelectCommand.CommandType = CommandType.Text
                    Dim dt As New DataTable
                    sqlCon.Open()
                    sqlCmd.Fill(dt)

                    'regresar resultado si existen datos
                    If dt.Rows.Count > 0 Then
                        Return dt
                    End If
                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al realizar la consulta", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the text "Consulta_GRUPOS_DUI". As the first statement of a batch, SQL Server executes
    ''' a bare procedure name without EXEC. Both of its first two result sets must have rows: the
    ''' first cell of the second becomes clave_carrera_materia and the first table is returned.
    ''' Otherwise a dialog is shown, Nothing is returned and clave_carrera_materia keeps its value.
    ''' </summary>
    Public Function Consulta_GRUPOS_DUI_BD(ByRef clave_carrera_materia As String) As DataTable

        Dim consulta_grupos As String = "Consulta_GRUPOS_DUI"

        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlComandoGPOS As New SqlClient.SqlDataAdapter(consulta_grupos, sqlCon)
                    sqlComandoGPOS.SelectCommand.CommandType = CommandType.Text

                    Dim dsGrupos As New DataSet

                    sqlCon.Open()
                    sqlComandoGPOS.Fill(dsGrupos)

                    'verifica si existe el resultset y hay información para continuar
                    If dsGrupos.Tables.Count >= 2 AndAlso
                            dsGrupos.Tables(0).Rows.Count > 0 AndAlso
                            dsGrupos.Tables(1).Rows.Count > 0 Then

                        clave_carrera_materia = dsGrupos.Tables(1).Rows(0)(0).ToString
                        Return dsGrupos.Tables(0)
                    Else
                        MessageBox.Show("Ocurrió un error. NO se encontraron datos de Materias", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error al realizar la consulta", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Sets cve_maes to 0 in GRUPOS_DUI where the trimmed value contains a T, is empty or is NULL.
    ''' It returns True whether or not any row changed, and False only when the statement throws,
    ''' with no dialog.
    ''' </summary>
    Public Function Actualiza_RPES_que_NO_Validos_TE() As Boolean
        Dim actualia_rpes_NO_validos As String = "UPDATE GRUPOS_DUI SET cve_maes = 0 WHERE RTRIM(LTRIM(cve_maes)) LIKE '%T%' OR RTRIM(LTRIM(cve_maes)) = '' OR RTRIM(LTRIM(cve_maes)) IS NULL"
        Try

            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand(actualia_rpes_NO_validos, sqlCon)
                    sqlCon.Open()

                    Dim affectedRows As Integer = sqlCmd.ExecuteNonQuery()
                    If (affectedRows > 0) Then
                        Return True
                    End If
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sets cve_maes to 0 in GRUPOS_DUI for keys with no professor in Profesores, using the lookup
    ''' from Consulta_RPES_que_NO_Existen_TE as a subquery. The trimmed text is compared with the
    ''' NUMERIC list through an implicit conversion. When no rows are updated, it shows a dialog and
    ''' returns False; an exception also returns False, silently.
    ''' </summary>
    Public Function Actualiza_RPES_que_NO_Encontrados_TE() As Boolean

        Dim actualizarRPEBD As String = "UPDATE GRUPOS_DUI SET cve_maes = 0 WHERE RTRIM(LTRIM(cve_maes)) IN (     SELECT DISTINCT CAST(k.cve_maes AS NUMERIC(5,0)) AS cve_maes     FROM GRUPOS_DUI k     LEFT JOIN Profesores p ON CAST(k.cve_maes AS NUMERIC(5,0)) = p.rpe_profesor     WHERE rpe_profesor IS NULL )"
        Try

            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand(actualizarRPEBD, sqlCon)
                    sqlCmd.CommandType = CommandType.Text
                    sqlCon.Open()

                    Dim affectedRows As Integer = sqlCmd.ExecuteNonQuery()

                    If affectedRows > 0 Then
                        Return True
                    Else
                        MessageBox.Show("Ocurrió un error. NO se encontraron datos en KARDEX", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies the cycle and period of one staged row in GRUPOS_DUI into the ByRef arguments. TOP 1
    ''' without ORDER BY returns an arbitrary row, so the result stands for the whole import only
    ''' when all staged rows share one cycle and period. No rows or an error show a dialog, return
    ''' False and leave both arguments unchanged.
    ''' </summary>
    Public Function Regresa_Ciclo_Periodo_TE(ByRef clave_ciclo_escolar As String, ByRef periodo As String) As Boolean

        Dim consultaCPDui As String = "SELECT TOP 1 clave_ciclo_escolar, periodo FROM GRUPOS_DUI"

        Try

            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlDataAdapter(consultaCPDui, sqlCon)
                    sqlCmd.SelectCommand.CommandType = CommandType.Text

                    Dim DT As New DataTable

                    sqlCon.Open()
                    sqlCmd.Fill(DT)

                    If DT.Rows.Count > 0 Then
                        'regresa el ciclo y periodo en referencias
                        clave_ciclo_escolar = DT.Rows(0)("clave_ciclo_escolar").ToString
                        periodo = DT.Rows(0)("periodo").ToString
                        Return True
                    Else
                        MessageBox.Show("Ocurrió un error. NO se encontraron datos en GRUPOS DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If

                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error. Favor de volver a intentar la IMPORTACIÓN", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Inserts one group's schedule and teacher through Inserta_ProfesoresMateriasHorario2 for the
    ''' given cycle and period. Besides the fields of gpos it sends fixed values: status 1, package
    ''' "00", motive 3011, the same RPE as substitute, the same capacity twice, room name "DUI-"
    ''' plus the room key, and location "DUI". 1 gives BIEN and -1 gives MAL; any other value, no
    ''' rows or an exception gives EXTRAMAL. errore is set True on every outcome except BIEN and
    ''' never reset, so across several calls it stays True after the first failure.
    ''' </summary>
    Public Function Insertar_GruposMateriasHorario_BD(gpos As Grupos,
                                                      ciclo As String,
                                                      periodo As String,
                                                      ByRef errore As Boolean,
                                                      clave_carrera_materia As String,
                                                      firma As Boolean) As Enumeradores.INSERCION
        Try

            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Inserta_ProfesoresMateriasHorario2", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    sqlCmd.Parameters.Add("@rpe_profesor", SqlDbType.Int).Value = gpos.Rpe
                    sqlCmd.Parameters.Add("@clave_materia", SqlDbType.Int).Value = gpos.Materia
                    sqlCmd.Parameters.Add("@clave_grupo", SqlDbType.Char, 3).Value = gpos.Grupo
                    sqlCmd.Parameters.Add("@clave_ciclo_escolar", SqlDbType.Char, 9).Value = ciclo
                    sqlCmd.Parameters.Add("@periodo", SqlDbType.Char, 2).Value = periodo
                    sqlCmd.Parameters.Add("@clave_salon", SqlDbType.VarChar, 5).Value = gpos.Salon
                    sqlCmd.Parameters.Add("@dias", SqlDbType.VarChar, 7).Value = gpos.Dia
                    ' The "HH:MM" text is sent as a decimal with the colon turned into a point, so
                    ' "07:30" becomes 7.30, with the minutes as hundredths rather than as a
                    ' fraction of an hour (7.5).
                    sqlCmd.Parameters.Add("@hora_inicio", SqlDbType.Decimal).Value = gpos.HoraI.Replace(":", ".")
                    sqlCmd.Parameters.Add("@hora_final", SqlDbType.Decimal).Value = gpos.HoraF.Replace(":", ".")
                    sqlCmd.Parameters.Add("@clave_materia_estatus", SqlDbType.Int).Value = 1
                    sqlCmd.Parameters.Add("@clave_carrera_materia", SqlDbType.VarChar, 3).Value = clave_carrera_materia
                    sqlCmd.Parameters.Add("@capacidad", SqlDbType.Int).Value = gpos.Capacidad
                    sqlCmd.Parameters.Add("@clave_paquete", SqlDbType.VarChar, 3).Value = "00"
                    sqlCmd.Parameters.Add("@capacidad_intermedia", SqlDbType.Int).Value = gpos.Capacidad
                    sqlCmd.Parameters.Add("@id_motivo_disponibilidad", SqlDbType.Int).Value = 3011
                    sqlCmd.Parameters.Add("@rpe_profesor_sustituye", SqlDbType.Int).Value = gpos.Rpe
                    sqlCmd.Parameters.Add("@nombre_salon", SqlDbType.VarChar, 50).Value = "DUI-" + gpos.Salon
                    sqlCmd.Parameters.Add("@ubicacion", SqlDbType.VarChar, 50).Value = "DUI"
                    ' The Boolean signature flag goes as integer 1 or 0.
                    sqlCmd.Parameters.Add("@firma", SqlDbType.Int).Value = If(firma, 1, 0)

                    sqlCon.Open()

                    Dim ds As New DataTable
                    Using dA As New SqlClient.SqlDataAdapter(sqlCmd)
                        dA.Fill(ds)
                    End Using

                    If ds.Rows.Count > 0 Then
                        Dim resultado As Object = ds.Rows(0)(0)

                        ' The Object result is compared with the integer cases; values other than
                        ' 1 and -1 fall out of the Select to EXTRAMAL below.
                        Select Case resultado
                            Case 1
                                Return INSERCION.BIEN
                            Case -1
                                'Ocurrió un error al insertar el GRUPO
                                errore = True
                                Return INSERCION.MAL
                        End Select
                    End If


                End Using
            End Using

        Catch ex As Exception
            errore = True
            Return INSERCION.EXTRAMAL
        End Try
        'NO se pudo conectar al SERVIDOR
        errore = True

        Return INSERCION.EXTRAMAL
    End Function

    ''' <summary>
    ''' Runs Elimina_Datos_Grupos_DUI and returns True when its first cell is 1 or 0. -1 and -2 show
    ''' their own dialogs, an exception shows its text, and every other outcome returns False
    ''' without a message.
    ''' </summary>
    Public Function Elimina_Datos_Grupos_DUI_BD() As Boolean

        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Elimina_Datos_Grupos_DUI", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure

                    Dim ds As New DataTable
                    Using dA As New SqlClient.SqlDataAdapter(sqlCmd)
                        sqlCon.Open()
                        dA.Fill(ds)
                    End Using

                    If ds.Rows.Count > 0 Then
                        Dim resultado As Object = ds.Rows(0)(0)

                        ' Select Case True runs the first Case whose expression is True, checked
                        ' in order.
                        Select Case True
                            Case resultado = 1 OrElse resultado = 0
                                Return True
                            Case resultado = -1
                                MessageBox.Show("Ocurrió un error al actualizar datos 1", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Case resultado = -2
                                MessageBox.Show("Ocurrió un error al actualizar datos 2", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Select

                    End If


                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error" & vbCrLf & ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Compares the expected row count copiar with COUNT(*) of Grupos_DUI after a bulk copy. The
    ''' count covers the whole table, so rows left from an earlier import count too. Example: with
    ''' copiar 120 and 125 rows in the table, the dialog shows both numbers and False is returned.
    ''' </summary>
    Public Function Verificar_Archivos_Copiados_TE(copiar As Int64) As Boolean
        Dim copiados As Int64 = 0
        Dim consultaGPOs As String = "SELECT COUNT(*) FROM Grupos_DUI"

        'verificar los archivos copiados a la BD
        Try
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlComando As New SqlClient.SqlCommand(consultaGPOs, sqlCon)
                    sqlComando.CommandType = CommandType.Text

                    sqlCon.Open()
                    ' ExecuteScalar gives the single COUNT(*) value, converted to Int64 to match
                    ' copiar.
                    copiados = Convert.ToInt64(sqlComando.ExecuteScalar())
                End Using
            End Using

            If Not copiar = copiados Then
                MessageBox.Show("NO coinciden los registros a Copiar" & vbCrLf & vbCrLf & "A copiar : " & copiar & "  Copiados: " & copiados.ToString)
                Return False
            End If

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Runs Actualizar_GRUPOS_DUI and returns True only when its first cell is 1. -1 gets an
    ''' update-error dialog, and any other value or an empty result gets the "NO había datos"
    ''' dialog. An exception shows its text, and every failure returns False.
    ''' </summary>
    Public Function Ejecuta_Importacion_Grupos_BD() As Boolean
        Try
            'ACTUALIZANDO EL Grupos
            Using sqlCon As New SqlClient.SqlConnection(sqlconexion)
                Using sqlCmd As New SqlClient.SqlCommand("Actualizar_GRUPOS_DUI", sqlCon)
                    sqlCmd.CommandType = CommandType.StoredProcedure
                    ' Timeout in seconds, close to three hours, as for the other long-running
                    ' import steps.
                    sqlCmd.CommandTimeout = 10000

                    Dim dt As New DataTable
                    Using sqlComandoDA As New SqlClient.SqlDataAdapter(sqlCmd)
                        sqlCon.Open()

                        sqlComandoDA.Fill(dt)
                    End Using

                    If dt.Rows.Count > 0 Then
                        Dim resultado As Object = dt.Rows(0)(0)

                        Select Case True
                            Case resultado = 1
                                Return True
                            Case resultado = -1
                                MessageBox.Show("Ocurrió un error al actualizar GRUPOS DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Case Else
                                MessageBox.Show("Ocurrió un error. NO había datos en GRUPOS DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Select
                    Else
                        MessageBox.Show("Ocurrió un error. NO había datos en GRUPOS DUI", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                End Using
            End Using

        Catch ex As Exception
            MessageBox.Show("Ocurrió un error." & vbCrLf & ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Bulk-copies dt into GRUPOS_DUI through explicit same-name mappings for twelve columns, so dt
    ''' must contain each of those names, and columns outside the list are not copied. As in
    ''' Copiar_DT_SQL, copiar receives the row count before the copy, giving a count that
    ''' Verificar_Archivos_Copiados_TE can compare with the table. Nothing or an empty table returns
    ''' False with copiar untouched; a failed copy shows the exception and returns False.
    ''' </summary>
    Public Function Copiar_DT_SQL_GRUPOS(dt As DataTable, ByRef copiar As Int64) As Boolean
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            copiar = dt.Rows.Count
            Try

                Using sqlCon As New SqlClient.SqlConnection(sqlconexion)

                    sqlCon.Open()

                    Using bCopy As New SqlClient.SqlBulkCopy(sqlCon)
                        bCopy.DestinationTableName = "GRUPOS_DUI"
                        bCopy.BulkCopyTimeout = 10000

                        ' Mapping by name rather than by position means dt's column order does not
                        ' matter here, unlike in Copiar_DT_SQL.
                        bCopy.ColumnMappings.Add("cve_gpo", "cve_gpo")
                        bCopy.ColumnMappings.Add("cic_esc", "cic_esc")
                        bCopy.ColumnMappings.Add("per_imp", "per_imp")
                        bCopy.ColumnMappings.Add("cve_salon", "cve_salon")
                        bCopy.ColumnMappings.Add("horario", "horario")
                        bCopy.ColumnMappings.Add("cve_mat", "cve_mat")
                        bCopy.ColumnMappings.Add("capacidad", "capacidad")
                        bCopy.ColumnMappings.Add("cve_ent", "cve_ent")
                        bCopy.ColumnMappings.Add("cve_maes", "cve_maes")
                        bCopy.ColumnMappings.Add("inscritos", "inscritos")
                        bCopy.ColumnMappings.Add("proceso", "proceso")
                        bCopy.ColumnMappings.Add("modif", "modif")

                        bCopy.WriteToServer(dt)

                        bCopy.Close()
                    End Using

                    sqlCon.Close()

                End Using

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            dt = Nothing
        Else
            Return False
        End If
        Return True
    End Function

End Module
