Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' One club day. Index 0 of poles, semis and finales is the top group, the one that runs last.
''' </summary>
Public Class Kedada
    Public fecha As Date
    Public nKedada As Integer
    Public anulada As Boolean = False
    Public corredores As New List(Of CorreCon)
    Public poles As New List(Of Carrera)
    Public semis As New List(Of Carrera)
    Public finales As New List(Of Carrera)
    Public lideroTodasLasVueltasDeKedada As String = ""

    Public Sub New()
    End Sub

    Public Sub New(ByVal f As Date, ByVal n As Integer)
        fecha = f
        nKedada = n
    End Sub

#Region "Pilotos"
    Public Function añadirCorreCon(ByVal piloto As String, ByVal coche As String, ByVal dorsal As Integer) As CorreCon
        Throw New NotImplementedException()
    End Function

    Public Sub subeCorreCon(ByVal i As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub bajaCorreCon(ByVal i As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub eliminarPilotoDeLaKedada(ByVal piloto As String)
        Throw New NotImplementedException()
    End Sub

    Public Sub cargarPilotosKedadaAnterior(ByVal kedadaAnterior As Kedada, ByVal porPoles As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub cargarTodosLosPilotosDeLaLista(ByVal lista As List(Of String), ByVal kedadaAnterior As Kedada)
        Throw New NotImplementedException()
    End Sub

    Public Sub añadirCorredorACarrera(ByVal c As Carrera, ByVal piloto As String, ByVal coche As String, ByVal dorsal As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub cambiaPilotoDeSemi(ByVal piloto As String, ByVal origen As Integer, ByVal destino As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub cambiaPilotoDeFinal(ByVal piloto As String, ByVal origen As Integer, ByVal destino As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Function dorsalRepetido(ByVal detalles As List(Of Detalle), ByVal dorsal As Integer) As Boolean
        Throw New NotImplementedException()
    End Function
#End Region

#Region "Preparar carreras"
    Public Sub preparaPoles(ByVal pilotosPorCarrera As Integer, ByVal directo As Boolean, ByVal modofinales As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub preparaSemis(ByVal pilotosPorCarrera As Integer, ByVal directo As Boolean, ByVal ultimosAlParedon As Boolean, ByVal modofinales As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Sub preparaFinales(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal ordenarPorVueltasEnSemi As Boolean)
        Throw New NotImplementedException()
    End Sub

    Public Function polesOrdenadas() As List(Of Detalle)
        Throw New NotImplementedException()
    End Function

    Public Function semisOrdenadas() As List(Of Detalle)
        Throw New NotImplementedException()
    End Function

    Public Sub borrarPoles()
        poles.Clear()
    End Sub

    Public Sub borrarSemis()
        semis.Clear()
    End Sub

    Public Sub borrarFinales()
        finales.Clear()
    End Sub

    Public Sub preparaRondaInicial(ByVal pilotosPorCarrera As Integer, ByVal num As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub pasarRonda(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal comp As Competicion)
        Throw New NotImplementedException()
    End Sub

    Public Sub pasarManga(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal comp As Competicion)
        Throw New NotImplementedException()
    End Sub

    Public Sub pasarMangaResistencia(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal comp As Competicion)
        Throw New NotImplementedException()
    End Sub

    Public Sub calcularResultadosModoBomilcar(ByVal pilotosPorCarrera As Integer)
        Throw New NotImplementedException()
    End Sub

    Public Sub esDeResistencia(ByVal comp As Competicion)
        Throw New NotImplementedException()
    End Sub

    Public Sub cargarFinales(ByVal ruta As String)
        Throw New NotImplementedException()
    End Sub
#End Region

#Region "Puntuación"
    Public Function puntuarFinales(ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer, Optional ByVal puntosPorVRC As Integer = 0) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function puntuarFinalesIndividuales(ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer, Optional ByVal puntosPorVRC As Integer = 0) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function puntuarFinalesConjuntas(ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function puntuarResistencia(ByVal comp As Competicion) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function noPuntuarResumenes() As List(Of Object)
        Throw New NotImplementedException()
    End Function

    <XmlIgnore()>
    Public ReadOnly Property detallePole As Detalle
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property detalleCarrera As Detalle
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    <XmlIgnore()>
    Public ReadOnly Property detalleVRKedada As Detalle
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function granChelem() As String
        Throw New NotImplementedException()
    End Function

    <XmlIgnore()>
    Public ReadOnly Property Ganador As String
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Function calcularTotalVueltas() As List(Of Object)
        Throw New NotImplementedException()
    End Function
#End Region

End Class
