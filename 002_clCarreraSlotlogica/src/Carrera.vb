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

    Public Sub New()
    End Sub

    Public Sub New(ByVal t As Integer, ByVal n As String)
        tipo = t
        nombre = n
    End Sub

    ''' <summary>
    ''' True once some driver has a time or laps.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property yaCorrida As Boolean
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function cambiaTiempoEnCarrera(ByVal piloto As String, ByVal tiempo As Double) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function cambiaVueltasEnCarrera(ByVal piloto As String, ByVal vueltas As Double) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function cambiaPromedioEnCarrera(ByVal piloto As String, ByVal promedio As Double) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function cambiaPenalizaciónEnCarrera(ByVal piloto As String, ByVal penalizacion As Integer) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function cambiaGasolinaEnCarrera(ByVal piloto As String, ByVal gasolina As Double) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function cambiaInstanteVRCEnCarrera(ByVal piloto As String, ByVal instante As Double) As Boolean
        Throw New NotImplementedException()
    End Function

    Public Function buscarVueltasEnCarrera(ByVal piloto As String) As Double
        Throw New NotImplementedException()
    End Function

    Public Function buscarPromedioEnCarrera(ByVal piloto As String) As Double
        Throw New NotImplementedException()
    End Function

    Public Sub rellenarAleatorio()
        Throw New NotImplementedException()
    End Sub

End Class
