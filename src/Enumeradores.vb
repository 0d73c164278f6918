''' <summary>
''' Members map to ACTUALIZAR (0) below.
''' </summary>
Module Enumeradores
#Region "Campos"
    ''' <summary>
    ''' Enumera si la instrucción de inserción pudo realizarse
    ''' </summary>
    Public Enum INSERCION
        ''' <summary>
        ''' Starts at 1, so an unassigned variable (0) matches no result.
        ''' </summary>
        BIEN = 1
        MAL = 2
        EXTRAMAL = 3
    End Enum

    ''' <summary>
    ''' Enumera las tablas que intervienen en la importación
    ''' </summary>
    Public Enum TABLAS
        DATOS_ALUMNO = 0
        KARDEX_DUI = 1
        CARRERAS_ALUMNO = 2
        DATOS_PLAN = 3
        REVALIDACIONES_MAT = 4
        KARDEX = 5
    End Enum

    ''' <summary>
    ''' Enumera los estados que puede tomar la ventana protestatica IMPORTACION.frmEvento
    ''' </summary>
    ''' <remarks>Tiene como base el tipo de importación que se va a hacer.</remarks>
    Public Enum TIPO
        ''' <summary>
        ''' No member is 0: an unassigned TIPO reads 0, not SIN_ELEGIR, so set it explicitly.
        ''' </summary>
        SIN_ELEGIR = -1 'En caso que no se haya elegido ningún tipo de importación
        TODOS = 1 'Para seleccionar todos los datos de un alumno o a varios
        INDIVIDUAL = 2 'Para actualizar solamente un dato
        POR_SEMESTRE = 3 'Actualización por semestre
        POR_CARRERA = 4 'Para actualizar las carreras del alumno
    End Enum

    ''' <summary>
    ''' Enumera el tipo de actualización que se aplica a un registro
    ''' </summary>
    Public Enum TIPO_ACTUALIZACION
        ''' <summary>
        ''' Being 0, ACTUALIZAR is what an unassigned value means, not SIN_MODIFICACION.
        ''' </summary>
        ACTUALIZAR = 0
        INSERTAR = 1
        SIN_MODIFICACION = 2
    End Enum
#End Region
End Module
