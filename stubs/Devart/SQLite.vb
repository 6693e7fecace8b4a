' Stand-in for Devart.Data.SQLite (Devart's commercial SQLite provider), which no registry here
' serves. It offers only the members fUR30 calls and hands each one on to Mono.Data.Sqlite, so the
' UR30 database, a plain SQLite file, is opened and read as it is.
Namespace Devart.Data.SQLite

    Public Class SQLiteConnection
        Friend ReadOnly interna As New Mono.Data.Sqlite.SqliteConnection()

        Public Property ConnectionString As String
            Get
                Return interna.ConnectionString
            End Get
            Set(value As String)
                interna.ConnectionString = value
            End Set
        End Property

        Public Sub Open()
            interna.Open()
        End Sub

        Public Sub Close()
            interna.Close()
        End Sub
    End Class

    Public Class SQLiteCommand
        Friend ReadOnly interna As New Mono.Data.Sqlite.SqliteCommand()
        Private conexión As SQLiteConnection

        Public Property Connection As SQLiteConnection
            Get
                Return conexión
            End Get
            Set(value As SQLiteConnection)
                conexión = value
                interna.Connection = If(value Is Nothing, Nothing, value.interna)
            End Set
        End Property

        Public Property CommandText As String
            Get
                Return interna.CommandText
            End Get
            Set(value As String)
                interna.CommandText = value
            End Set
        End Property
    End Class

    Public Class SQLiteDataAdapter
        Public Property SelectCommand As SQLiteCommand

        ''' <summary>Runs SelectCommand and fills (or creates) the table named tabla; returns the rows added.</summary>
        Public Function Fill(ds As DataSet, tabla As String) As Integer
            Using adaptador As New Mono.Data.Sqlite.SqliteDataAdapter(SelectCommand.interna)
                Return adaptador.Fill(ds, tabla)
            End Using
        End Function
    End Class

End Namespace
