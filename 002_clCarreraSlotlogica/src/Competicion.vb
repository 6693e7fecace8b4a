Imports System.IO
Imports System.Xml.Serialization


Public Class Competicion

    Public nombre As String
    Public dias As New List(Of Kedada)
    Public modofinales As Boolean = False
    Public modoCampeonato As Boolean = False
    Public modoResitenciaDiscont As Boolean = False
    Public modoBomilcar As Boolean = False

    ''' <summary>
    ''' True for the summary competitions MetaCompeticion builds, whose cars are all ".".
    ''' </summary>
    Public Property sinCoches As Boolean = False

    Private config As Configuracion
    Private puntuación As New List(Of Integer)

    ''' <summary>
    ''' Parameterless constructor required by XmlSerializer. config is set afterwards by the caller
    ''' or by cargarCompetición.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal n As String, ByVal sinC As Boolean)
        nombre = n
        sinCoches = sinC
        config = New Configuracion
    End Sub

#Region "configuración"
    Public Function getConfig() As Configuracion
        Return config
    End Function

    Public Sub setConfig(ByVal conf As Configuracion)
        config = conf
    End Sub

    Public Sub cargarPuntuacion()
        Throw New NotImplementedException()
    End Sub

    Public Function dameLaPuntuación() As List(Of Integer)
        Return puntuación
    End Function
#End Region

#Region "cuentas"
    Public Function nKedadas() As Integer
        Return dias.Count
    End Function

    Public Function nKedadasAnuladas() As Integer
        Throw New NotImplementedException()
    End Function

    Public Function nPilotos() As Integer
        Return listaPilotos().Count
    End Function

    Public Function listaPilotos() As List(Of String)
        Throw New NotImplementedException()
    End Function

    Public Function listaPilotosSemis() As List(Of String)
        Throw New NotImplementedException()
    End Function

    Public Function temporada() As String
        Throw New NotImplementedException()
    End Function

    Public Function granChelem() As String
        Throw New NotImplementedException()
    End Function
#End Region

#Region "kedadas"
    Public Function nuevaKedada(ByVal fecha As Date, ByVal nKedada As Integer) As Kedada
        Throw New NotImplementedException()
    End Function

    Public Function ultimaKedadaConCorredores() As Kedada
        Throw New NotImplementedException()
    End Function

    Public Function calculaTotalVueltas(ByVal piloto As String) As Double
        Throw New NotImplementedException()
    End Function

    Public Function generarNuevaCompetición(ByVal nombre As String, ByVal pilotosATotales As Integer, ByVal pilotosAFinal As Integer) As Competicion
        Throw New NotImplementedException()
    End Function

    Public Sub pasarDorsalesDe(ByVal otra As Competicion)
        Throw New NotImplementedException()
    End Sub
#End Region

#Region "persistencia"
    Public Shared Sub salvarCompetición(ByVal comp As Competicion, ByVal archivo As String)
        Throw New NotImplementedException()
    End Sub

    Public Shared Function cargarCompetición(ByVal archivo As String) As Competicion
        Throw New NotImplementedException()
    End Function
#End Region

#Region "listas de puntos"
    Public Function listaDePuntos(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal n As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaDePuntosMenosPeores(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal resultadosAQuitar As Integer, ByVal n As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaDePosiciones(ByVal n As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaAcumuladoDePuntos(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaAcumuladoDePuntosMenosPeores(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal resultadosAQuitar As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaAcumuladoDePuntosMenosPeoresVersion2(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal resultadosAQuitar As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaAcumuladoDePuntosMenosPeoresVersion2(ByVal c As Competicion) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaPosicionesAPartirDeAcumuladoDePuntos(ByVal acum As List(Of Object)) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaVictorias() As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaPoles() As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaVRKedadas() As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaPilotosPole() As List(Of Detalle)
        Throw New NotImplementedException()
    End Function

    Public Function listaVRCarrera() As List(Of Detalle)
        Throw New NotImplementedException()
    End Function

    Public Function listaVueltasRápidasPoles() As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaPalmarés(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer, ByVal lPalmarés As List(Of Object)) As List(Of Object)
        Throw New NotImplementedException()
    End Function

    Public Function listaDetallePorCantidadVueltasResistencia(ByVal m As Integer) As List(Of Object)
        Throw New NotImplementedException()
    End Function
#End Region

End Class
