' Stand-in for System.Data.OleDb.OleDbConnection with the Jet provider, used because Mono has no
' OleDb (every call throws) and there is no Jet engine here. The PC Lap Counter database is an
' SQLite file with the same tables and columns; this class opens it through Mono.Data.Sqlite.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Private _cadena As String = ""
        Private _ruta As String = ""
        Friend Interna As SqliteConnection
        Friend ReadOnly Lectores As New List(Of OleDbDataReader)

        Public Sub New()
            FuncionesJet.Registrar()
        End Sub

        Public Property ConnectionString As String
            Get
                Return _cadena
            End Get
            Set(value As String)
                _cadena = value
                _ruta = ""
                For Each parte As String In value.Split(";"c)
                    Dim igual As Integer = parte.IndexOf("="c)
                    If igual > 0 AndAlso String.Compare(parte.Substring(0, igual).Trim(), "Data Source", True) = 0 Then
                        _ruta = parte.Substring(igual + 1).Trim().Trim(""""c)
                    End If
                Next
                ' Jet paths use backslashes; the SQLite library opens the file itself, out of
                ' reach of MONO_IOMAP.
                If Path.DirectorySeparatorChar = "/"c Then _ruta = _ruta.Replace("\", "/")
                Interna = New SqliteConnection("Data Source=" & _ruta & ";Version=3;FailIfMissing=True")
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                If Interna Is Nothing Then Return ConnectionState.Closed
                Return Interna.State
            End Get
        End Property

        Public Sub Open()
            If Interna Is Nothing Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            If Interna.State <> ConnectionState.Closed Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            ' Jet refuses a missing file; SQLite would create an empty one.
            If Not File.Exists(_ruta) Then Throw New FileNotFoundException("Could not find file '" & Path.GetFullPath(_ruta) & "'.", _ruta)
            Interna.Open()
        End Sub

        ''' <summary>
        ''' Like OleDb, closing also closes readers left open on this connection.
        ''' </summary>
        Public Sub Close()
            For Each lector As OleDbDataReader In Lectores.ToArray()
                lector.Close()
            Next
            If Interna IsNot Nothing Then Interna.Close()
        End Sub
    End Class

End Namespace
