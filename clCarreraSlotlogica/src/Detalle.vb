''' <summary>
''' Holds one entrant's race result, with gasolina defaulting to 100. Sorting orders by vueltas
''' descending, then promedio ascending; equal vueltas and promedio for different drivers throw, so
''' a sort never silently ties them. clone makes a shallow copy, so the copy shares the same
''' CorreCon.
''' </summary>
Public Class Detalle
    Implements IComparable(Of Detalle)
    Public tiempo As Double
    Public promedio As Double
    Public vueltas As Double
    Public penalizacion As Integer
    Public corredor As CorreCon
    Public gasolina As Double = 100.0
    Public instanteVRC As Double = 999999.99

    Public Sub New(ByVal c As CorreCon, Optional ByVal v As Double = 0.0)
        corredor = c
        vueltas = v
    End Sub

    Public Sub New()
    End Sub

    Public Function clone() As Detalle
        Return MemberwiseClone()
    End Function

    Public Function CompareTo(ByVal o As Detalle) As Integer Implements IComparable(Of Detalle).CompareTo
        Dim ret As Integer
        ret = vueltas.CompareTo(o.vueltas) * -1
        If ret = 0 Then
            ret = promedio.CompareTo(o.promedio)
            If ret = 0 And corredor.piloto.CompareTo(o.corredor.piloto) <> 0 Then
                Throw New Exception("Dos pilotos lo han hecho exactamente igual por vueltas y promedio (" & o.corredor.piloto & " y " & corredor.piloto & ")")
            End If
        End If
        Return ret
    End Function

End Class
