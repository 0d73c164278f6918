' Stand-in for the Visual FoxPro OLE DB provider behind System.Data.OleDb: Mono's System.Data
' carries the OleDb types, but they only throw NotImplementedException. This file is compiled
' into the library itself (see src/ImportacionDUI.vbproj), where Visual Basic prefers its types
' to the referenced ones. Only the members the groups import calls: a connection whose Data
' Source names a .dbf file, and an adapter that reads a table (a path up to its first dot, which
' picks <name>.dbf) into a DataTable, decoding text with the connection's CODEPAGE.
Imports System.Data.Common
Imports System.IO
Imports System.Text

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' A connection to the folder of .dbf files named by the connection string's Data Source.
    ''' </summary>
    Public Class OleDbConnection

        Private ReadOnly _origen As String
        Private ReadOnly _codePage As Integer = 1252

        Public Sub New(ByVal connectionString As String)
            Dim cadena As New DbConnectionStringBuilder()
            cadena.ConnectionString = connectionString
            _origen = CStr(cadena("Data Source"))
            If cadena.ContainsKey("CODEPAGE") Then
                _codePage = CInt(cadena("CODEPAGE"))
            End If
        End Sub

        Public ReadOnly Property State As ConnectionState = ConnectionState.Closed

        Public Sub Open()
            _State = ConnectionState.Open
        End Sub

        Public Sub Close()
            _State = ConnectionState.Closed
        End Sub

        ''' <summary>
        ''' The .dbf file of a table: the name itself when it is a full path, else the name in the
        ''' Data Source's folder.
        ''' </summary>
        Friend Function ArchivoTabla(ByVal tabla As String) As String
            Return Path.Combine(Path.GetDirectoryName(_origen), tabla & ".dbf")
        End Function

        Friend ReadOnly Property Codificacion As Encoding
            Get
                Return Encoding.GetEncoding(_codePage)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The command an adapter runs: with TableDirect, its text is a table name.
    ''' </summary>
    Public Class OleDbCommand

        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OleDbConnection

    End Class

    ''' <summary>
    ''' Reads a .dbf table into a DataTable: C fields as String (trailing blanks removed), N and F
    ''' as Decimal, D as DateTime, L as Boolean, blanks as DBNull; deleted records are skipped.
    ''' </summary>
    Public Class OleDbDataAdapter

        Public Property SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand With {.CommandText = selectCommandText, .Connection = selectConnection}
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim conexion As OleDbConnection = SelectCommand.Connection
            If conexion.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The connection is not open.")
            End If
            Dim datos() As Byte = File.ReadAllBytes(conexion.ArchivoTabla(SelectCommand.CommandText))
            Dim registros As Integer = BitConverter.ToInt32(datos, 4)
            Dim largoEncabezado As Integer = BitConverter.ToUInt16(datos, 8)
            Dim largoRegistro As Integer = BitConverter.ToUInt16(datos, 10)

            ' Field descriptors: 32 bytes each from byte 32 until the 0x0D terminator.
            Dim tipos As New List(Of Char), largos As New List(Of Integer)
            Dim posicion As Integer = 32
            While datos(posicion) <> &HD
                Dim nombre As String = Encoding.ASCII.GetString(datos, posicion, 11).TrimEnd(Chr(0), " "c)
                Dim tipo As Char = Chr(datos(posicion + 11))
                tipos.Add(tipo)
                largos.Add(datos(posicion + 16))
                dataTable.Columns.Add(nombre, TipoColumna(tipo))
                posicion += 32
            End While

            Dim leidos As Integer = 0
            For r As Integer = 0 To registros - 1
                Dim inicio As Integer = largoEncabezado + r * largoRegistro
                If datos(inicio) = AscW("*"c) Then
                    Continue For
                End If
                Dim fila As DataRow = dataTable.NewRow()
                Dim campo As Integer = inicio + 1
                For c As Integer = 0 To tipos.Count - 1
                    fila(c) = Valor(tipos(c), conexion.Codificacion.GetString(datos, campo, largos(c)))
                    campo += largos(c)
                Next
                dataTable.Rows.Add(fila)
                leidos += 1
            Next
            dataTable.AcceptChanges()
            Return leidos
        End Function

        Private Shared Function TipoColumna(ByVal tipo As Char) As Type
            Select Case tipo
                Case "N"c, "F"c
                    Return GetType(Decimal)
                Case "D"c
                    Return GetType(DateTime)
                Case "L"c
                    Return GetType(Boolean)
                Case Else
                    Return GetType(String)
            End Select
        End Function

        Private Shared Function Valor(ByVal tipo As Char, ByVal texto As String) As Object
            Dim limpio As String = texto.Trim()
            Select Case tipo
                Case "N"c, "F"c
                    If limpio = "" Then Return DBNull.Value
                    Return Decimal.Parse(limpio, Globalization.CultureInfo.InvariantCulture)
                Case "D"c
                    If limpio = "" Then Return DBNull.Value
                    Return DateTime.ParseExact(limpio, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
                Case "L"c
                    Select Case limpio.ToUpper()
                        Case "T", "Y"
                            Return True
                        Case "F", "N"
                            Return False
                        Case Else
                            Return DBNull.Value
                    End Select
                Case Else
                    Return texto.TrimEnd()
            End Select
        End Function

    End Class

End Namespace
