' Holds program settings (points, drivers per race, flags and external file paths) and persists
' them as XML in configCarreraSlot.xml, a relative path resolved against the current working
' directory. salvarConfiguracion writes an instance's public fields through XmlSerializer, and
' cargarConfiguracion reads them back; both wrap any failure in a new Exception carrying the
' original message.
Imports System.IO
Imports System.Xml.Serialization


Public Class Configuracion

    ''' <summary>
    ''' Field initializers act as defaults, so an element missing from the XML leaves its field at
    ''' the value set here after deserialization.
    ''' </summary>
    Public puntosPorPole As Integer = 1
    Public puntosPorVRC As Integer = 0
    Public pilotosPorCarrera As Integer = 8
    Public pasarPorVueltas As Boolean = False
    Public ordenarFinalesPorVueltasEnSemi = False
    Public kedadasAntesDeAplicarPeores As Integer = 2
    Public resultadosAQuitar As Integer = 2
    Public rutaPiloteIniPCLAP As String = "" 'Acabado en /backup/
    Public rutaCarIniPCLAP As String = ""    'Acabado en /backup/
    Public ultimosAlParedonSemis As Boolean = True
    Public IGUBoloko As Boolean = False
    Public metaCompComoCompCombinada As Boolean = True
    Public rutaPCLAP As String = ""
    Public rutaMAARDS As String = ""
    Public rutaUR30 As String = ""
    Public rutaExportPCLAP As String = ""
    Public promedioPCLAP As Boolean = True



    Public Shared Sub salvarConfiguracion(ByVal conf As Configuracion)
        Dim fwrite As StreamWriter = Nothing
        Dim xmls As XmlSerializer = Nothing
        Try
            xmls = New XmlSerializer(GetType(Configuracion))
            ' The writer replaces any existing file, and Finally closes it even when Serialize
            ' throws, so the file handle is released.
            fwrite = New StreamWriter("configCarreraSlot.xml")
            xmls.Serialize(fwrite, conf)
        Catch ex As Exception
            Throw New Exception("No puedo salvar el archivo de la configuración. Error original: " & ex.Message)
        Finally
            If fwrite IsNot Nothing Then
                fwrite.Close()
            End If
        End Try
    End Sub

    Public Shared Function cargarConfiguracion() As Configuracion
        Dim fread As FileStream = Nothing
        Dim xmls As XmlSerializer = Nothing
        Dim Conf As Configuracion = Nothing
        Try
            xmls = New XmlSerializer(GetType(Configuracion))
            fread = New FileStream("configCarreraSlot.xml", FileMode.Open, FileAccess.Read)
            Conf = xmls.Deserialize(fread)
        Catch ex As Exception
            Throw New Exception("No puedo leer el archivo configCarreraSlot.xml. Error original: " & ex.Message)
        Finally
            If fread IsNot Nothing Then
                fread.Close()
            End If

        End Try
        ' A missing or unreadable file surfaces as the wrapped exception rather than as a Nothing
        ' result.
        Return Conf
    End Function

End Class
