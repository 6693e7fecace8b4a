' Stand-in for System.Data.OleDb.OleDbCommand, its parameters and OleDbType, used because Mono has
' no OleDb and there is no Jet engine here. Statements written for Jet are translated (see
' FuncionesJet) and run by SQLite through Mono.Data.Sqlite; parameters bind by position as in OleDb.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        [Double] = 5
        [Char] = 129
    End Enum

    Public Class OleDbParameter
        Friend ParameterName As String
        Public Property Value As Object
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly _lista As New List(Of OleDbParameter)

        Public Function Add(nombre As String, tipo As OleDbType) As OleDbParameter
            Return Add(nombre, tipo, 0)
        End Function

        ''' <summary>
        ''' The type and size are not kept: SQLite takes each value with its own type.
        ''' </summary>
        Public Function Add(nombre As String, tipo As OleDbType, tamaño As Integer) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = nombre}
            _lista.Add(p)
            Return p
        End Function

        Public Function AddWithValue(nombre As String, valor As Object) As OleDbParameter
            Dim p As New OleDbParameter With {.ParameterName = nombre, .Value = valor}
            _lista.Add(p)
            Return p
        End Function

        Public Sub Clear()
            _lista.Clear()
        End Sub

        Default Public ReadOnly Property Item(nombre As String) As OleDbParameter
            Get
                For Each p As OleDbParameter In _lista
                    If String.Compare(p.ParameterName, nombre, True) = 0 Then Return p
                Next
                Throw New IndexOutOfRangeException("An OleDbParameter with ParameterName '" & nombre & "' is not contained by this OleDbParameterCollection.")
            End Get
        End Property

        Friend ReadOnly Property Lista As List(Of OleDbParameter)
            Get
                Return _lista
            End Get
        End Property
    End Class

    Public Class OleDbCommand
        Private ReadOnly _parametros As New OleDbParameterCollection()

        Public Property Connection As OleDbConnection
        Public Property CommandText As String = ""

        Public ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return _parametros
            End Get
        End Property

        ''' <summary>
        ''' Jet prepares on the server side; SQLite prepares on each run, so nothing to do.
        ''' </summary>
        Public Sub Prepare()
        End Sub

        Public Function ExecuteScalar() As Object
            Using cmd As SqliteCommand = CrearComandoSqlite()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim cmd As SqliteCommand = CrearComandoSqlite()
            Dim lector As New OleDbDataReader(cmd, cmd.ExecuteReader(), Connection)
            Connection.Lectores.Add(lector)
            Return lector
        End Function

        ''' <summary>
        ''' The SQLite command for this text: placeholders become @p0, @p1… in the order they appear,
        ''' each taking the parameter at the same position in the collection, whatever its name.
        ''' </summary>
        Friend Function CrearComandoSqlite() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Interna Is Nothing Then Throw New InvalidOperationException("Connection property has not been initialized.")
            Dim marcas As Integer
            Dim cmd As New SqliteCommand(FuncionesJet.TraducirSql(CommandText, marcas), Connection.Interna)
            If marcas > _parametros.Lista.Count Then Throw New InvalidOperationException("No value given for one or more required parameters.")
            For i As Integer = 0 To marcas - 1
                Dim valor As Object = _parametros.Lista(i).Value
                cmd.Parameters.Add(New SqliteParameter("@p" & i, If(valor, DBNull.Value)))
            Next
            Return cmd
        End Function
    End Class

End Namespace
