Imports System.Xml.Serialization

''' <summary>
''' One heat of a day: a pole, a semi or a final. The order of detalles is the lane order.
''' </summary>
Public Class Carrera
    ''' <summary>1 = pole, 2 = semi, 3 = final.</summary>
    Public tipo As Integer
    Public nombre As String
    Public detalles As New List(Of Detalle)
    Public IDCarreraDelPCLap As Integer = 0
    Public lideroTodasLasVueltas As String = ""

    ' Shared, so it is not saved, and one generator serves every heat.
    Private Shared azar As New Random()

    Public Sub New()
    End Sub

    Public Sub New(ByVal t As Integer, ByVal n As String)
        tipo = t
        nombre = n
    End Sub

    ''' <summary>
    ''' True once some driver (not the NOPILOTO placeholder) has a time or laps.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property yaCorrida As Boolean
        Get
            For Each d As Detalle In detalles
                If d.corredor.piloto.CompareTo("NOPILOTO") <> 0 And (d.tiempo > 0 Or d.vueltas > 0) Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The driver's row in this heat, or Nothing.
    ''' </summary>
    Private Function buscar(ByVal piloto As String) As Detalle
        For Each d As Detalle In detalles
            If d.corredor.piloto.CompareTo(piloto) = 0 Then
                Return d
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sets the driver's best lap. False, and nothing changes, when the driver is not in the heat.
    ''' </summary>
    Public Function cambiaTiempoEnCarrera(ByVal piloto As String, ByVal tiempo As Double) As Boolean
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return False
        d.tiempo = tiempo
        Return True
    End Function

    Public Function cambiaVueltasEnCarrera(ByVal piloto As String, ByVal vueltas As Double) As Boolean
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return False
        d.vueltas = vueltas
        Return True
    End Function

    Public Function cambiaPromedioEnCarrera(ByVal piloto As String, ByVal promedio As Double) As Boolean
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return False
        d.promedio = promedio
        Return True
    End Function

    Public Function cambiaPenalizaciónEnCarrera(ByVal piloto As String, ByVal penalizacion As Integer) As Boolean
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return False
        d.penalizacion = penalizacion
        Return True
    End Function

    Public Function cambiaGasolinaEnCarrera(ByVal piloto As String, ByVal gasolina As Double) As Boolean
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return False
        d.gasolina = gasolina
        Return True
    End Function

    ''' <summary>
    ''' Sets the race time at which the driver did his best lap.
    ''' </summary>
    Public Function cambiaInstanteVRCEnCarrera(ByVal piloto As String, ByVal instante As Double) As Boolean
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return False
        d.instanteVRC = instante
        Return True
    End Function

    ''' <summary>
    ''' The driver's laps, 0 when he is not in the heat.
    ''' </summary>
    Public Function buscarVueltasEnCarrera(ByVal piloto As String) As Double
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return 0
        Return d.vueltas
    End Function

    Public Function buscarPromedioEnCarrera(ByVal piloto As String) As Double
        Dim d As Detalle = buscar(piloto)
        If d Is Nothing Then Return 0
        Return d.promedio
    End Function

    ''' <summary>
    ''' Test data: random laps (35 to 50, two decimals), best lap and average for every driver.
    ''' Two drivers never get the same laps, because Detalle.CompareTo throws on a full tie.
    ''' </summary>
    Public Sub rellenarAleatorio()
        Dim usadas As New List(Of Double)
        For Each d As Detalle In detalles
            If d.corredor.piloto.CompareTo("NOPILOTO") <> 0 Then
                Dim v As Double
                Do
                    v = Math.Round(35 + azar.NextDouble() * 15, 2)
                Loop While usadas.Contains(v)
                usadas.Add(v)
                d.vueltas = v
                d.tiempo = Math.Round(9.5 + azar.NextDouble() * 3, 3)
                d.promedio = Math.Round(d.tiempo + 0.3 + azar.NextDouble() * 1.5, 3)
                d.instanteVRC = Math.Round(azar.NextDouble() * 300, 3)
            End If
        Next
    End Sub

End Class
