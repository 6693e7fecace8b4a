Imports System.IO

Public Class fGenWeb
    Private competición As clCarreraSlot.logica.Competicion ' Competición dónde se harán los gráficos y web
    Private k As Integer ' Día de donde se harán los gráficos y la web
    Private p As Integer ' Carrera de donde se harán los gráficos y la web
    ''' <summary>
    ''' Starts at 3 to match the text box's default.
    ''' </summary>
    Private tipoGenerador As Integer = 3
    Private SHtmlCabecera As String
    Private SHtmlContenido As String
    Private SHtmlPieContenido As String
    Private SHtmlPieHoja As String

    Public Sub New(ByVal comp As clCarreraSlot.logica.Competicion, ByVal k As Integer, ByVal p As Integer)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        competición = comp
        Me.k = k
        Me.p = p
    End Sub

    Private Sub bSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bSalir.Click
        Me.Close()
    End Sub

    ' Coloco las carreras en orden inverso para que aparezcan en primer lugar las más recientes
    Private Sub bGenerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bGenerar.Click
        Dim salida As StreamWriter = Nothing
        Dim carpetaAnterior As String = Nothing
        Dim dirCreado As DirectoryInfo
        Try
            lbGen.Items.Clear()
            ' Templates are read relative to the current directory, so they must load before the
            ' switch into the race folder. With any other generator type they are never loaded.
            If tipoGenerador = 3 Then cargaHtml()

            ' The writer is opened before the working directory changes, so the page lands beside
            ' the race folder and its relative links of the form "folder/name.png" resolve.
            salida = New StreamWriter(competición.dias(k).nKedada & ".html")

            ' Set only once the writer exists, so Finally restores the directory only if it was
            ' actually changed.
            carpetaAnterior = Directory.GetCurrentDirectory() ' Guardo dónde estoy ahora
            dirCreado = Directory.CreateDirectory(competición.dias(k).nKedada)
            ' cambio al nuevo directorio
            Directory.SetCurrentDirectory(dirCreado.FullName)
            ' IIf evaluates both branches. Heats and endurance use "manga" numbered k+1, e.g. day
            ' index 2 gives "manga 3"; otherwise the day's nKedada is used.
            salida.WriteLine(HtmlCabecera(competición.nombre & " - Gr&aacute;ficos de la " & IIf(competición.modofinales Or competición.modoResitenciaDiscont, "manga ", "kedada ") & IIf(competición.modofinales Or competición.modoResitenciaDiscont, k + 1, competición.dias(k).nKedada))) ' Si es resistencia sigo poniendo kedada
            ' Walked backwards so the most recent races appear first. Semis go before finals, so
            ' finals end up last.
            For i As Integer = competición.dias(k).semis.Count - 1 To 0 Step -1
                vuelcaImagen(salida, competición.dias(k).nKedada, competición.dias(k).semis(i), dirCreado)
            Next
            For i As Integer = competición.dias(k).finales.Count - 1 To 0 Step -1 ' las grandes finales las colocaré en último lugar
                vuelcaImagen(salida, competición.dias(k).nKedada, competición.dias(k).finales(i), dirCreado)
            Next
            salida.WriteLine(HtmlPie())
            ' Both lines go in at index 0, so "Generación terminada." ends up above the dashes at
            ' the top of the list.
            lbGen.Items.Insert(0, "---------------------")
            lbGen.Items.Insert(0, "Generación terminada.")
        Catch ex As Exception
            ' Any failure, including bad numbers in the time boxes or a missing template, stops
            ' the whole generation with a single message box.
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If carpetaAnterior IsNot Nothing Then
                Directory.SetCurrentDirectory(carpetaAnterior)
            End If
            If salida IsNot Nothing Then
                salida.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Hace tres cosas genera en el fichero html la referencia a la imagen, genera los gráficos en formato png y rellena la lista del formulario
    ''' </summary>
    ''' <param name="salida">Fichero en el que escribo las cosas</param>
    ''' <param name="numKedada">Carpeta en la que se encuentran los gráficos.</param>
    ''' <param name="carrera"></param>
    ''' <param name="dirCreado"></param>
    ''' <remarks></remarks>
    Private Sub vuelcaImagen(ByVal salida As StreamWriter, _
                             ByVal numKedada As String, ByVal carrera As clCarreraSlot.logica.Carrera, _
                             ByVal dirCreado As DirectoryInfo)
        Dim línea As String
        ' Types 1 and 2 open a spoiler block here that stays open while the charts are written.
        ' The closing after salvarGráficos must stay in step with it.
        If tipoGenerador = 1 Or tipoGenerador = 2 Then
            línea = "<div class=""spoiler"">" & vbCrLf
            línea = línea & "   <input type=""checkbox"" onclick=""showSpoiler(this);"" /> <b>" & carrera.nombre & "</b>" & vbCrLf
            línea = línea & "      <img src=""" & numKedada & "/" & numKedada & " - " & carrera.nombre & ".png"" width='653' align=""top"" /> "
            línea = línea & "   <div class=""inner"" style=""display:none;"">"
            salida.WriteLine(línea)
        ElseIf tipoGenerador = 3 Then
            ' The content template must contain CAPTURAPCLAP. Without it, Replace leaves the text
            ' unchanged and no race image is added.
            línea = Replace(SHtmlContenido, "CAPTURAPCLAP", "<p> <b>" & carrera.nombre & "</b> <br><img src=""" & numKedada & "/" & numKedada & " - " & carrera.nombre & ".png"" width='653' /> ")
            salida.WriteLine(línea)
        End If
        salvarGráficos(carrera, dirCreado.FullName, numKedada, salida)
        If tipoGenerador = 1 Or tipoGenerador = 2 Then
            línea = "</div></div>" & vbCrLf
            salida.WriteLine(línea)
        ElseIf tipoGenerador = 3 Then
            línea = SHtmlPieContenido
            salida.WriteLine(línea)
        End If
    End Sub
    ''' <summary>
    ''' Leería los archivos donde se colocan los diferentes cachos que componen la HTML
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cargaHtml()
        SHtmlCabecera = leerArchivo("HtmlCabecera.txt")
        SHtmlContenido = leerArchivo("HtmlContenido.txt")
        SHtmlPieContenido = leerArchivo("HtmlPieContenido.txt")
        SHtmlPieHoja = leerArchivo("HtmlPieHoja.txt")
    End Sub


    Private Function leerArchivo(ByVal archivo As String) As String
        Dim texto As String = ""
        Try
            Using sr As New StreamReader(archivo)
                Dim línea As String = sr.ReadLine()
                ' Read lines from the file until the end of 
                ' the file is reached.
                While Not línea Is Nothing
                    ' Every line, including the last, gets CRLF, so any line endings come out as
                    ' CRLF. An empty file returns "".
                    texto += línea & vbCrLf
                    línea = sr.ReadLine()
                End While
                sr.Close()
            End Using
        Catch e As Exception
            ' Any read error is reported only by file name.
            Throw New Exception("Problemas al leer el archivo: " & archivo)
        End Try
        Return texto
    End Function
    ''' <summary>
    ''' Coloca en archivos distintos imágenes de un mismo gráfico, imposible, muy bueno, etc
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="directorio"></param>
    ''' <param name="carpetaRelativa"></param>
    ''' <param name="salida"></param>
    ''' <remarks></remarks>
    Private Sub salvarGráficos(ByVal c As clCarreraSlot.logica.Carrera, _
                     ByVal directorio As String, ByVal carpetaRelativa As String, ByVal salida As StreamWriter)
        Dim frm As fAnalizadorDeCarreras
        Dim nombreArchivo As String = Nothing
        ' The working directory is now the day's folder; a relative database path (as "Localizar"
        ' stores it) is taken from the folder above, the working directory it was made for.
        Dim rutaPCLAP As String = Path.Combine(Path.GetDirectoryName(directorio), competición.getConfig().rutaPCLAP)
        If My.Computer.FileSystem.FileExists(rutaPCLAP) Then
            frm = New fAnalizadorDeCarreras(rutaPCLAP, c, Nothing)
            ' Closed (and so disposed) on an error too, or each failed race keeps a hidden form.
            Try
                frm.setDirectorio(directorio)
                ' The form is never shown, so its Load handler is called directly to prepare the data
                ' before the charts are produced.
                frm.fAnalizadorDeCarreras_Load(Nothing, Nothing)
                ' A grid of a form never shown has no current row on Windows, so each chart takes every
                ' driver of the race; Mono makes the first row current again whenever the data set
                ' changes, so it is undone before each chart.
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.posiciones()
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                ' The same check runs with two thresholds, giving two separate charts. CDbl uses the
                ' current culture, so the default "12,5" needs a comma decimal separator.
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.demasiadoRápidas(CDbl(tbImposible.Text))
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.demasiadoRápidas(CDbl(tbMuyBueno.Text))
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.vueltasRápidas()
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.noContadas(CDbl(tbMuyLento.Text))
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.tiemposSinPit()
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.tiemposConPit()
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.fuel()
                salida.WriteLine(HtmlGráfico(carpetaRelativa, nombreArchivo))
                ' This returns the base name of the XML file. The grid's div id and its XML path are
                ' both built from it.
                frm.dbgDetalles.CurrentCell = Nothing
                nombreArchivo = frm.datosCarreraXml(CDbl(tbImposible.Text))
                salida.WriteLine(HtmlDatos(carpetaRelativa, nombreArchivo))
            Finally
                frm.Close()
            End Try
            ' Lets the form repaint the list between races.
            Application.DoEvents()
        Else
            ' Any race without the configured file aborts the whole page.
            Throw New Exception("No encuentro el archivo pclc.mdb")
        End If
    End Sub

    Private Function HtmlGráfico(ByVal carpetaRelativa As String, ByVal nombre As String) As String
        Dim línea As String = Nothing
        ' Every chart name also goes into the form's list as a side effect.
        lbGen.Items.Add(nombre)
        If tipoGenerador = 1 Then
            línea = "<p> <b>" & nombre & "</b> <br>"
            línea = línea & "<img src=""" & carpetaRelativa & "/" & nombre & ".png"" height=""264"" /> "
        ElseIf tipoGenerador = 2 Then
            línea = "<div class=""spoiler"">" & vbCrLf
            línea = línea & "   <input type=""checkbox"" onclick=""showSpoiler(this);"" /> <b>" & nombre & "</b>" & vbCrLf
            línea = línea & "   <div class=""inner"" style=""display:none;""><img src=""" & carpetaRelativa & "/" & nombre & ".png"" width='653'/></div>" & vbCrLf
            línea = línea & "</div>" & vbCrLf
        ElseIf tipoGenerador = 3 Then
            línea = "<p> <b>" & nombre & "</b> <br><img src=""" & carpetaRelativa & "/" & nombre & ".png"" width='653' /> "
        Else
            ' Any other type writes only the bare file path.
            línea = carpetaRelativa & "/" & nombre & ".png" & vbCrLf
        End If
        Return línea
    End Function
    ''' <summary>
    ''' Nombre del fichero XML donde se encuentran los datos en crudo que podremos consultar con la tabla dinámica
    ''' </summary>
    ''' <param name="carpetaRelativa"></param>
    ''' <param name="nombre"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HtmlDatos(ByVal carpetaRelativa As String, ByVal nombre As String) As String
        Dim línea As String = Nothing
        lbGen.Items.Add(nombre)
        If tipoGenerador = 1 Or tipoGenerador = 2 Then
            línea = ""
        ElseIf tipoGenerador = 3 Then
            línea = "<br/><b>" & nombre & " - Datos</b></br>" & vbCrLf
            ' The name becomes an HTML id, so two races giving the same name would clash on the
            ' page. mygrid is reassigned for every race.
            línea = línea & "<div id=""" & nombre & """ style=""width:617px;height:300px""></div><script>" & vbCrLf
            línea = línea & "   mygrid = new dhtmlXGridObject('" & nombre & "');" & vbCrLf
            ' This path is relative to the page, two folders up.
            línea = línea & "   mygrid.setImagePath('../../codebase/imgs/');" & vbCrLf
            ' The header has eight columns, matching the widths, alignments and sort types below.
            línea = línea & "   mygrid.setHeader('Tiempo,Piloto,Vuelta,LapTime,FuelUsed,FuelLeft,Posicion,PitStopNo');" & vbCrLf
            línea = línea & "   mygrid.setInitWidths('80,100,70,70,70,70,70,70');" & vbCrLf
            línea = línea & "   mygrid.setColAlign('right,left,right,right,right,right,right,right');" & vbCrLf
            línea = línea & "   mygrid.setSkin('light');" & vbCrLf
            línea = línea & "   mygrid.setColSorting('int,str,int,int,int,int,int,int');" & vbCrLf
            ' Filters go on Piloto (select), LapTime and Posicion (numeric).
            línea = línea & "   mygrid.attachHeader(',#select_filter,,#numeric_filter,,,#numeric_filter');" & vbCrLf
            línea = línea & "   mygrid.init();" & vbCrLf
            línea = línea & "   mygrid.loadXML(""" & carpetaRelativa & "/" & nombre & ".xml"");</script>" & vbCrLf
        Else
            línea = carpetaRelativa & "/" & nombre & ".xml" & vbCrLf
        End If
        Return línea
    End Function
    ''' <summary>
    ''' Cabecera del archivo HTML Incluye los divs que permiten que se muestre una imagen cuando se pincha
    ''' </summary>
    ''' <param name="titulo">Titulo de la Web</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HtmlCabecera(ByVal titulo As String) As String
        Dim línea As String
        If tipoGenerador = 1 Or tipoGenerador = 2 Then
            línea = "<html><head><title>" & titulo & "</title> " & vbCrLf
            línea = línea & "   <style type=""text/css"">body,input { font-family:""Trebuchet ms"",arial;font-size:0.9em; " & _
                "   color:#333; " & _
                "   }" & _
                ".spoiler " & _
                "   { " & _
                "   border:1px solid #ddd; " & _
                "   padding:3px; " & _
                "   }" & _
                ".spoiler .inner " & _
                "   { " & _
                "   border:1px solid #eee; " & _
                "   padding:3px;margin:3px; " & _
                "   }  </style>" & vbCrLf
            línea = línea & "   <script type=""text/javascript"">function showSpoiler(obj) {  " & _
                "var inner = obj.parentNode.getElementsByTagName(""div"")[0];    " & _
                "if (inner.style.display == ""none"") " & _
                "inner.style.display = """"; " & _
                "else  " & _
                "inner.style.display = ""none""; " & _
                "   } " & _
                "</script>" & vbCrLf
            línea = línea & "</head> <body> <h1> " & titulo & "</h1>" & vbCrLf
        ElseIf tipoGenerador = 3 Then
            ' The header template must contain TITULO for the title to appear.
            línea = Replace(SHtmlCabecera, "TITULO", titulo)
        Else
            línea = titulo & vbCrLf
        End If
        Return línea
    End Function
    Private Function HtmlPie() As String
        Dim línea As String = ""
        If tipoGenerador = 1 Or tipoGenerador = 2 Then
            línea = "</body></html>"
        ElseIf tipoGenerador = 3 Then
            línea = SHtmlPieHoja
        Else
            línea = ""
        End If
        Return línea
    End Function
    ''' <summary>
    ''' Elige entre tres tipos de generadores de web que hay hasta ahora.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbGenerador_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbGenerador.TextChanged
        ' Only exact "1", "2" or "3" are accepted. Otherwise tipoGenerador keeps its last valid
        ' value while the error is shown.
        If tbGenerador.Text = "1" Or tbGenerador.Text = "2" Or tbGenerador.Text = "3" Then
            tipoGenerador = CInt(tbGenerador.Text)
            ErrorProvider1.SetError(tbGenerador, "")
        Else
            ErrorProvider1.SetError(tbGenerador, "Sólo puede tener valores 1, 2 ó 3")
        End If
    End Sub
End Class
