''' <summary>
''' Pairs a driver, a car and an optional number; pilotoyDorsal appends the number in parentheses
''' only when positive, e.g. 7 gives "name (7)".
''' </summary>
Public Class CorreCon
    Public piloto As String
    Public coche As String
    Public dorsal As Integer

    Public Sub New(p As String, c As String, Optional d As Integer = 0)
        piloto = p
        coche = c
        dorsal = d
    End Sub

    Public Sub New()
        'Nada
    End Sub


    Public Function pilotoyDorsal() As String
        Return piloto & IIf(dorsal > 0, " (" & dorsal.ToString & ")", "")
    End Function


End Class
