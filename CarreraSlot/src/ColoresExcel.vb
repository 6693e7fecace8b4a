Imports System.IO
Imports System.Xml.Serialization


''' <summary>
''' Colours of the Excel reports, as Excel colour integers (R + 256*G + 65536*B). 0 means no
''' highlight, so every default is non-zero. Kept in coloresExcel.xml in the current folder.
''' </summary>
Public Class ColoresExcel

    Public Property resaltado As Integer = ToRGB(Color.LightSteelBlue)
    Public Property linea1 As Integer = ToRGB(Color.AliceBlue)
    Public Property linea2 As Integer = ToRGB(Color.WhiteSmoke)
    Public Property victoria As Integer = ToRGB(Color.LightGreen)
    Public Property superPole As Integer = ToRGB(Color.LightSkyBlue)
    Public Property victoriaYSuperPole As Integer = ToRGB(Color.Gold)
    Public Property granChelem As Integer = ToRGB(Color.Orange)
    Public Property peorResultado As Integer = ToRGB(Color.LightCoral)

    Public Shared Function ToRGB(ByVal c As Color) As Integer
        Return CInt(c.R) + CInt(c.G) * 256 + CInt(c.B) * 65536
    End Function

    Public Shared Sub salvarColoresExcel(ByVal colores As ColoresExcel)
        Dim fwrite As StreamWriter = Nothing
        Dim xmls As XmlSerializer = Nothing
        Try
            xmls = New XmlSerializer(GetType(ColoresExcel))
            fwrite = New StreamWriter("coloresExcel.xml")
            xmls.Serialize(fwrite, colores)
        Catch ex As Exception
            Throw New Exception("No puedo salvar el archivo de los colores de Excel. Error original: " & ex.Message)
        Finally
            If fwrite IsNot Nothing Then
                fwrite.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' A folder without coloresExcel.xml (a metacompetition's, or a competition never saved) gets
    ''' the default colours.
    ''' </summary>
    Public Shared Function cargarColoresExcel() As ColoresExcel
        If Not File.Exists("coloresExcel.xml") Then Return New ColoresExcel()
        Dim fread As FileStream = Nothing
        Dim xmls As XmlSerializer = Nothing
        Dim colores As ColoresExcel = Nothing
        Try
            xmls = New XmlSerializer(GetType(ColoresExcel))
            fread = New FileStream("coloresExcel.xml", FileMode.Open)
            colores = xmls.Deserialize(fread)
        Catch ex As Exception
            Throw New Exception("No puedo leer el archivo coloresExcel.xml. Error original: " & ex.Message)
        Finally
            If fread IsNot Nothing Then
                fread.Close()
            End If
        End Try
        Return colores
    End Function

End Class
