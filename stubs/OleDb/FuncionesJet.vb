' Part of the stand-in for System.Data.OleDb with the Jet provider (Mono has no OleDb, and there is
' no Jet engine here): what Jet SQL accepts and SQLite doesn't. StDev and Var are registered as
' SQLite aggregates and Round as Jet rounds (half to even); the statement text is rewritten before
' SQLite sees it.
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Module FuncionesJet
        Private _registradas As Boolean

        Friend Sub Registrar()
            If _registradas Then Return
            SqliteFunction.RegisterFunction(GetType(DesviacionJet))
            SqliteFunction.RegisterFunction(GetType(VarianzaJet))
            SqliteFunction.RegisterFunction(GetType(RedondeoJet))
            _registradas = True
        End Sub

        ''' <summary>
        ''' Outside string literals: the ? and @name placeholders become @p0, @p1… in order of
        ''' appearance (Jet binds both by position), and the &amp; concatenation becomes ||
        ''' (in SQLite &amp; is a bitwise and). marcas returns the number of placeholders.
        ''' </summary>
        Friend Function TraducirSql(sql As String, ByRef marcas As Integer) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            marcas = 0
            While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c OrElse ch = "["c Then
                    ' A literal or a bracketed name is copied as it is up to its closing mark (a
                    ' doubled quote closes and reopens the literal, which copies the same).
                    Dim fin As Integer = sql.IndexOf(If(ch = "["c, "]"c, "'"c), i + 1)
                    If fin < 0 Then fin = sql.Length - 1
                    sb.Append(sql, i, fin - i + 1)
                    i = fin + 1
                ElseIf ch = "?"c OrElse ch = "@"c Then
                    Dim fin As Integer = i + 1
                    If ch = "@"c Then
                        While fin < sql.Length AndAlso (Char.IsLetterOrDigit(sql(fin)) OrElse sql(fin) = "_"c)
                            fin += 1
                        End While
                    End If
                    sb.Append("@p").Append(marcas)
                    marcas += 1
                    i = fin
                ElseIf ch = "&"c Then
                    sb.Append("||")
                    i += 1
                Else
                    sb.Append(ch)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The non-null values of a group, for the sample statistics.
        ''' </summary>
        Friend Class Acumulado
            Public valores As New List(Of Double)

            ''' <summary>
            ''' Sample variance (divided by n - 1) as Jet's Var and StDev use; DBNull below two
            ''' values, as Jet returns Null.
            ''' </summary>
            Public Function Varianza() As Object
                Dim n As Integer = valores.Count
                If n < 2 Then Return DBNull.Value
                Dim media As Double = valores.Sum() / n
                Return valores.Sum(Function(x) (x - media) * (x - media)) / (n - 1)
            End Function
        End Class

        Friend Sub Acumular(args() As Object, ByRef contexto As Object)
            If contexto Is Nothing Then contexto = New Acumulado()
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return
            DirectCast(contexto, Acumulado).valores.Add(Convert.ToDouble(args(0), Globalization.CultureInfo.InvariantCulture))
        End Sub
    End Module

    <SqliteFunction(Name:="StDev", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class DesviacionJet
        Inherits SqliteFunction

        Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
            FuncionesJet.Acumular(args, contextData)
        End Sub

        Public Overrides Function Final(contextData As Object) As Object
            If contextData Is Nothing Then Return DBNull.Value
            Dim v As Object = DirectCast(contextData, FuncionesJet.Acumulado).Varianza()
            If IsDBNull(v) Then Return v
            Return Math.Sqrt(CDbl(v))
        End Function
    End Class

    <SqliteFunction(Name:="Var", Arguments:=1, FuncType:=FunctionType.Aggregate)>
    Friend Class VarianzaJet
        Inherits SqliteFunction

        Public Overrides Sub [Step](args() As Object, stepNumber As Integer, ByRef contextData As Object)
            FuncionesJet.Acumular(args, contextData)
        End Sub

        Public Overrides Function Final(contextData As Object) As Object
            If contextData Is Nothing Then Return DBNull.Value
            Return DirectCast(contextData, FuncionesJet.Acumulado).Varianza()
        End Function
    End Class

    ''' <summary>
    ''' Round(x[, decimales]) in place of SQLite's, which rounds halves away from zero.
    ''' </summary>
    <SqliteFunction(Name:="Round", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class RedondeoJet
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            If args(0) Is Nothing OrElse IsDBNull(args(0)) Then Return DBNull.Value
            Dim decimales As Integer = If(args.Length > 1, Convert.ToInt32(args(1)), 0)
            Return Math.Round(Convert.ToDouble(args(0), Globalization.CultureInfo.InvariantCulture), decimales, MidpointRounding.ToEven)
        End Function
    End Class

End Namespace
