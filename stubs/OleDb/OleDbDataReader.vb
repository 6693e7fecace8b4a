' Stand-in for System.Data.OleDb.OleDbDataReader and OleDbDataAdapter, used because Mono has no
' OleDb and there is no Jet engine here. They hand on to Mono.Data.Sqlite's reader and adapter.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbDataReader
        Private ReadOnly _comando As SqliteCommand
        Private ReadOnly _lector As SqliteDataReader
        Private ReadOnly _conexión As OleDbConnection

        Friend Sub New(comando As SqliteCommand, lector As SqliteDataReader, conexión As OleDbConnection)
            _comando = comando
            _lector = lector
            _conexión = conexión
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return _lector.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return _lector.Read()
        End Function

        Public Function GetValue(i As Integer) As Object
            Return _lector.GetValue(i)
        End Function

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return _lector.GetValue(i)
            End Get
        End Property

        Public Sub Close()
            If Not _lector.IsClosed Then _lector.Close()
            _comando.Dispose()
            _conexión.Lectores.Remove(Me)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        ''' <summary>
        ''' As DbDataAdapter.Fill: opens a closed connection and closes it again, leaves an open one
        ''' open; creates the table, or appends to it adding any missing columns.
        ''' </summary>
        Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
            Using cmd As SqliteCommand = SelectCommand.CrearComandoSqlite()
                Using adaptador As New SqliteDataAdapter(cmd)
                    Return adaptador.Fill(dataSet, srcTable)
                End Using
            End Using
        End Function
    End Class

End Namespace
