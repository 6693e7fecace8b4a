' Keeps an ordered list of competition files (".comp") and nested metacompetition files, as paths
' in competiciones and as FileInfo objects in competicionesFI, and turns them into Competicion
' objects for results and standings. Only the public fields competiciones and nombre go into the
' XML file, since XmlSerializer writes public members; the configuration is saved separately
' through Configuracion. Saving writes paths relative to the metacompetition's folder. Loading
' sets the current directory to that folder so those paths resolve, then stores them as full paths
' again. A nested metacompetition is taken either as its single combined competition or reduced to
' one summary day per inner competition. soloResumen is set at the start of prepararParaResultados
' and listaDeCompeticiones, extends that reduction to every nested metacompetition, and is
' reported by mostrarResumen.
Imports System.Xml.Serialization
Imports System.IO

Public Class MetaCompeticion

    ''' <summary>
    ''' Index-aligned with competicionesFI: each method that adds, removes or moves an entry does
    ''' the same to both lists, so index i names the same file in each.
    ''' </summary>
    Public competiciones As List(Of String)

    Private competicionesFI As New List(Of FileInfo)
    Public nombre As String
    Private config As Configuracion
    ''' <summary>
    ''' Set on save and on load; calcularRutasRelativasParaLasCompeticiones uses it as the base
    ''' folder for relative paths.
    ''' </summary>
    Private rutaMetaComp As String
    Private soloResumen As Boolean = False

    ''' <summary>
    ''' Parameterless constructor used by XmlSerializer; competiciones and config stay Nothing until
    ''' deserialization and cargarMetaCompetición fill them, while competicionesFI already holds an
    ''' empty list from its field initializer.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal n As String)
        nombre = n
        competiciones = New List(Of String)
        competicionesFI = New List(Of FileInfo)
        config = New Configuracion
    End Sub

    ''' <summary>
    ''' The file must exist; otherwise nothing is added. The path and its FileInfo go to the end of
    ''' both lists together.
    ''' </summary>
    Public Sub añadirCompetición(ByVal archivo As String)
        If Not My.Computer.FileSystem.FileExists(archivo) Then
            Throw New Exception("No existe la MetaCompetición.")
        End If
        competiciones.Add(archivo)
        competicionesFI.Add(My.Computer.FileSystem.GetFileInfo(archivo))
    End Sub


    Public Function listaNombres() As List(Of String)
        Dim a As New List(Of String)
        For Each cFI As FileInfo In Me.competicionesFI
            ' Cuts the name at the last ".comp", or else at the last ".metaComp": "liga.comp"
            ' gives "liga", "temporada.metaComp" gives "temporada".
            Dim pos As Integer = cFI.Name.LastIndexOf(".comp")
            If pos = -1 Then
                pos = cFI.Name.LastIndexOf(".metaComp")
            End If
            a.Add(cFI.Name.Substring(0, pos))
        Next
        Return a
    End Function

    ''' <summary>
    ''' Same name rule as listaNombres, for the entry at index i only.
    ''' </summary>
    Public Function nombreComp(ByVal i As Integer) As String
        Dim n As String = competicionesFI(i).Name
        Dim pos As Integer = n.LastIndexOf(".comp")
        If pos = -1 Then
            pos = n.LastIndexOf(".metaComp")
        End If
        Return n.Substring(0, pos)
    End Function

    Public Sub borrarComp(ByVal i As Integer)
        competiciones.RemoveAt(i)
        competicionesFI.RemoveAt(i)
    End Sub

    Public Function prepararParaResultados() As List(Of Object)
        ' prepararParaResultados() devuelve una lista ordenada por número de kedada. Cada elemento es un array con tres objetos: una kedada, el número de orden de la competición y la competición.

        Dim listaComp As New List(Of Object)
        ' Starts at 1 and grows once per list entry, so each row carries the 1-based position of
        ' the entry it came from, which is also the day number given to summary days.
        Dim nOrden As Integer = 1
        Dim e As System.Collections.Generic.IEnumerable(Of Object)
        soloResumen = hayMetaCompNoCombinada()
        For Each compTxt In competiciones
            ' Loading a metacompetition changes the current directory, so it is saved here and
            ' restored at the end of each pass.
            Dim dir As String = My.Computer.FileSystem.CurrentDirectory

            Dim comp As Competicion = Nothing
            ' A path with ".comp" after its first character is loaded as a competition; every
            ' other path is loaded as a metacompetition.
            If compTxt.LastIndexOf(".comp") > 0 Then
                comp = Competicion.cargarCompetición(compTxt)
            Else
                Dim metaComp = MetaCompeticion.cargarMetaCompetición(compTxt)
                'metacompeticion --> una competicion
                If Not metaComp.getConfig().metaCompComoCompCombinada Then
                    ' soloResumen was set before the loop, so the combined metacompetitions of the
                    ' list are also reduced to summaries, wherever they stand in it.
                    soloResumen = True
                    ' Summary: one Kedada per inner competition, dated by that competition's last
                    ' day, holding one final Carrera with a Detalle per pilot row, where fila(0)
                    ' is the pilot and fila(1) the list of points.
                    comp = New Competicion(metaComp.nombre, True)
                    For Each c As Competicion In metaComp.listaDeCompeticiones
                        Dim diaESP As New Kedada(c.dias.Last.fecha, nOrden)
                        comp.dias.Add(diaESP)
                        Dim carr As New Carrera(3, c.nombre)
                        diaESP.finales.Add(carr)
                        For Each fila In c.listaAcumuladoDePuntosMenosPeores(c.dameLaPuntuación(), c.getConfig().puntosPorPole, c.getConfig().resultadosAQuitar)
                            Dim correCon As CorreCon = diaESP.añadirCorreCon(fila(0), ".", 0)
                            Dim det As New Detalle(correCon, c.calculaTotalVueltas(fila(0)))
                            ' For fila(1) = {12, 30, 0}, promedio becomes 30.
                            det.promedio = ultimoNoCero(fila(1))
                            carr.detalles.Add(det)
                        Next
                    Next
                Else
                    If soloResumen Then
                        comp = New Competicion(metaComp.nombre, True)
                        ' With its combined flag set, the metacompetition's listaDeCompeticiones
                        ' returns a one-element list holding the merged competition, so Item(0) is
                        ' that competition.
                        Dim c As Competicion = metaComp.listaDeCompeticiones.Item(0)

                        Dim diaESP As New Kedada(c.dias.Last.fecha, nOrden)
                        comp.dias.Add(diaESP)
                        Dim carr As New Carrera(3, c.nombre)
                        diaESP.finales.Add(carr)
                        For Each fila In c.listaAcumuladoDePuntosMenosPeores(c.dameLaPuntuación(), c.getConfig().puntosPorPole, c.getConfig().resultadosAQuitar)
                            Dim correCon As CorreCon = diaESP.añadirCorreCon(fila(0), ".", 0)
                            Dim det As New Detalle(correCon, c.calculaTotalVueltas(fila(0)))
                            det.promedio = ultimoNoCero(fila(1))
                            carr.detalles.Add(det)
                        Next
                    Else
                        'metacompeticion --> una sola competición
                        comp = metaComp.listaDeCompeticiones.Item(0)
                    End If
                End If
            End If
            ' A competition in endurance mode adds only its first day, after esDeResistencia and
            ' after copying granChelem into it; otherwise every day is added with the same
            ' position and competition.
            If comp.modoResitenciaDiscont Then
                comp.dias.Item(0).esDeResistencia(comp)
                comp.dias.Item(0).lideroTodasLasVueltasDeKedada = comp.granChelem
                listaComp.Add({comp.dias.Item(0), nOrden, comp})
            Else
                For Each kedada In comp.dias
                    listaComp.Add({kedada, nOrden, comp})
                Next
            End If
            nOrden += 1
            My.Computer.FileSystem.CurrentDirectory = dir
        Next

        ' Rows are sorted by the nKedada of their Kedada, read late-bound; LINQ ordering is
        ' stable, so rows with equal numbers keep their list order.
        e = From lista In listaComp
            Order By lista(0).nKedada
            Select lista

        Return e.ToList()
    End Function

    ''' <summary>
    ''' True when the list holds a metacompetition that is not combined; then every
    ''' metacompetition of the list is reduced to summaries.
    ''' </summary>
    Private Function hayMetaCompNoCombinada() As Boolean
        For Each compTxt As String In competiciones
            Dim dir As String = My.Computer.FileSystem.CurrentDirectory
            ' The result starts as False and is only ever set to True. Each metacompetition is
            ' loaded just to read its configuration, and the loop still visits every entry after a
            ' match.
            If compTxt.LastIndexOf(".comp") <= 0 AndAlso Not MetaCompeticion.cargarMetaCompetición(compTxt).getConfig().metaCompComoCompCombinada Then hayMetaCompNoCombinada = True
            My.Computer.FileSystem.CurrentDirectory = dir
        Next
    End Function

    ''' <summary>
    ''' Scans from the end and returns the last positive value: {10, 25, 0} gives 25. An empty list,
    ''' or one with no positive value, gives 0.
    ''' </summary>
    Private Function ultimoNoCero(ByVal lP As List(Of Integer)) As Integer
        For i As Integer = lP.Count - 1 To 0 Step -1
            If lP.Item(i) > 0 Then
                Return lP.Item(i)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Builds the same competitions and summaries as prepararParaResultados, but returns
    ''' Competicion objects instead of per-day rows.
    ''' </summary>
    Public Function listaDeCompeticiones() As List(Of Competicion)
        ' devuelve una lista de competiciones. 

        Dim listaComp As New List(Of Competicion)
        Dim nOrden As Integer = 1
        soloResumen = hayMetaCompNoCombinada()
        For Each compTxt As String In competiciones
            Dim dir As String = My.Computer.FileSystem.CurrentDirectory
            Dim comp As Competicion

            If compTxt.LastIndexOf(".comp") > 0 Then

                comp = Competicion.cargarCompetición(compTxt)
                listaComp.Add(comp)
            Else
                Dim metaComp = MetaCompeticion.cargarMetaCompetición(compTxt)
                If Not metaComp.getConfig().metaCompComoCompCombinada Then
                    soloResumen = True
                    comp = New Competicion(metaComp.nombre, True)
                    For Each c As Competicion In metaComp.listaDeCompeticiones
                        Dim diaESP As New Kedada(c.dias.Last.fecha, nOrden)
                        comp.dias.Add(diaESP)
                        Dim carr As New Carrera(3, c.nombre)
                        diaESP.finales.Add(carr)
                        For Each fila In c.listaAcumuladoDePuntosMenosPeores(c.dameLaPuntuación(), c.getConfig().puntosPorPole, c.getConfig().resultadosAQuitar)
                            Dim correCon As CorreCon = diaESP.añadirCorreCon(fila(0), ".", 0)
                            Dim det As New Detalle(correCon, c.calculaTotalVueltas(fila(0)))
                            det.promedio = ultimoNoCero(fila(1))
                            carr.detalles.Add(det)
                        Next
                    Next
                    listaComp.Add(comp)
                Else
                    If soloResumen Then
                        comp = New Competicion(metaComp.nombre, True)
                        Dim c As Competicion = metaComp.listaDeCompeticiones.Item(0)

                        Dim diaESP As New Kedada(c.dias.Last.fecha, nOrden)
                        comp.dias.Add(diaESP)
                        Dim carr As New Carrera(3, c.nombre)
                        diaESP.finales.Add(carr)
                        For Each fila In c.listaAcumuladoDePuntosMenosPeores(c.dameLaPuntuación(), c.getConfig().puntosPorPole, c.getConfig().resultadosAQuitar)
                            Dim correCon As CorreCon = diaESP.añadirCorreCon(fila(0), ".", 0)
                            Dim det As New Detalle(correCon, c.calculaTotalVueltas(fila(0)))
                            det.promedio = ultimoNoCero(fila(1))
                            carr.detalles.Add(det)
                        Next
                        listaComp.Add(comp)
                    Else
                        comp = metaComp.listaDeCompeticiones.Item(0)
                        listaComp.Add(comp)
                    End If
                End If
            End If

            nOrden += 1
            My.Computer.FileSystem.CurrentDirectory = dir
        Next

        ' When this metacompetition's own configuration is combined, the days of all the listed
        ' competitions are merged into one new competition named nombre with this configuration,
        ' and the caller gets a one-element list; an endurance competition contributes only its
        ' first day.
        If config.metaCompComoCompCombinada Then
            Dim l As New List(Of Competicion)
            Dim comp As New Competicion(nombre, False)
            comp.setConfig(getConfig())
            ' Points are loaded after setConfig, so they come from this metacompetition's
            ' configuration.
            comp.cargarPuntuacion()

            For Each c As Competicion In listaComp
                If c.modoResitenciaDiscont Then
                    c.dias.Item(0).esDeResistencia(c)
                    c.dias.Item(0).lideroTodasLasVueltasDeKedada = c.granChelem
                    comp.dias.Add(c.dias.Item(0))
                Else
                    For Each dia In c.dias
                        comp.dias.Add(dia)
                    Next
                End If

            Next
            l.Add(comp)
            Return (l)
        Else
            Return (listaComp)
        End If

    End Function

    ''' <summary>
    ''' Builds no summaries. A nested metacompetition must be combined, or an exception stops the
    ''' whole call; the list keeps the order of competiciones.
    ''' </summary>
    Public Function listaDeCompeticionesIndependientes() As List(Of Competicion)
        ' devuelve una lista de competiciones. 

        Dim listaComp As New List(Of Competicion)
        Dim nOrden As Integer = 1
        For Each compTxt As String In competiciones
            Dim dir As String = My.Computer.FileSystem.CurrentDirectory
            Dim comp As Competicion

            If compTxt.LastIndexOf(".comp") > 0 Then

                comp = Competicion.cargarCompetición(compTxt)
            Else
                Dim metaComp = MetaCompeticion.cargarMetaCompetición(compTxt)
                If Not metaComp.getConfig().metaCompComoCompCombinada Then

                    Throw New Exception("La metacompetición " + metaComp.nombre + " debe ser combinada.")
                Else
                    comp = metaComp.listaDeCompeticiones.Item(0)
                End If
            End If
            listaComp.Add(comp)
            My.Computer.FileSystem.CurrentDirectory = dir
        Next
        Return (listaComp)
    End Function



    ''' <summary>
    ''' Moves entry i one place up in both lists: with three entries, i = 2 moves to index 1. Index
    ''' 0 or an index past the end leaves the lists unchanged.
    ''' </summary>
    Public Sub subirCompetición(ByVal i As Integer)
        If i <= competiciones.Count - 1 And i > 0 Then
            Dim temp As String = competiciones.Item(i)
            competiciones.RemoveAt(i)
            competiciones.Insert(i - 1, temp)
            Dim tempFI As FileInfo = competicionesFI.Item(i)
            competicionesFI.RemoveAt(i)
            competicionesFI.Insert(i - 1, tempFI)
        End If
    End Sub

    ''' <summary>
    ''' Moves entry i one place down in both lists; the last index or a negative one leaves them
    ''' unchanged.
    ''' </summary>
    Public Sub bajarCompetición(ByVal i As Integer)
        If i < competiciones.Count - 1 And i >= 0 Then
            Dim temp As String = competiciones.Item(i)
            competiciones.RemoveAt(i)
            competiciones.Insert(i + 1, temp)
            Dim tempFI As FileInfo = competicionesFI.Item(i)
            competicionesFI.RemoveAt(i)
            competicionesFI.Insert(i + 1, tempFI)
        End If
    End Sub


#Region "persistencia"

    ''' <summary>
    ''' Any failure is rethrown with the original message appended; the writer is closed in Finally
    ''' whether or not serialization succeeded.
    ''' </summary>
    Public Shared Sub salvarMetaCompetición(ByVal metaComp As MetaCompeticion, ByVal archivo As String)
        Dim serializer As XmlSerializer = Nothing
        Dim write As StreamWriter = Nothing

        Try
            metaComp.rutaMetaComp = archivo
            serializer = New XmlSerializer(GetType(MetaCompeticion))
            write = New StreamWriter(archivo)
            ' Runs after rutaMetaComp is set and before Serialize, so the file stores paths
            ' relative to its own folder. competiciones is then made absolute again, as after
            ' loading, so it still resolves wherever the current directory goes.
            metaComp.calcularRutasRelativasParaLasCompeticiones()
            serializer.Serialize(write, metaComp)
            metaComp.competiciones = metaComp.competicionesFI.ConvertAll(Function(fi) fi.FullName)

            ' The configuration is private, so it is not in the XML, and it is saved on its own
            ' after the file is written.
            Configuracion.salvarConfiguracion(metaComp.getConfig())
        Catch ex As Exception
            Throw New Exception("No puedo salvar el archivo de la metaCompetición. Error original: " & ex.Message)
        Finally
            If write IsNot Nothing Then
                write.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds competiciones from competicionesFI in the same order: with the file in "C:\a\b" and
    ''' a competition "C:\a\c\x.comp", the entry becomes ".\..\c\x.comp".
    ''' </summary>
    Private Sub calcularRutasRelativasParaLasCompeticiones()
        Dim fi As New FileInfo(rutaMetaComp)
        ' The trailing backslash lets the common-prefix scan count the last folder of the
        ' metacompetition path. The scan only knows backslashes, so other separators become one.
        Dim rutaMeta As String = fi.DirectoryName.Replace("/", "\") & "\"
        competiciones.Clear()
        For Each fi In competicionesFI
            competiciones.Add(calculoRutaRelativa(rutaMeta, fi.DirectoryName.Replace("/", "\")) & "\" & fi.Name)
        Next
    End Sub


    ''' <summary>
    ''' Builds a path from folder origen to folder destino. With origen "C:\a\b\" and destino
    ''' "C:\a\c", the shared prefix ends at the backslash at index 4, the "b\" left in origen adds
    ''' "..\", and the result is ".\..\c".
    ''' </summary>
    Public Shared Function calculoRutaRelativa(ByVal origen As String, ByVal destino As String) As String
        Dim salida As String = ""

        Dim i As Integer = 0
        Dim ultimaBarraComun As Integer = 0

        ' Walks the shared prefix character by character, case-sensitively, remembering the last
        ' backslash both paths have in common.
        While i < origen.Length And i < destino.Length
            If origen.ElementAt(i) <> destino.ElementAt(i) Then
                Exit While
            End If
            If origen.ElementAt(i) = "\" Then
                ultimaBarraComun = i
            End If
            i += 1
        End While

        ' Each backslash left in origen past the shared prefix is one folder to climb out of.
        While i < origen.Length

            If origen.ElementAt(i) = "\" Then
                salida &= "..\"
            End If
            i += 1
        End While

        ' The tail of destino after the last shared backslash is appended, so with origen "C:\a\"
        ' and destino "C:\a\b\c" the result is ".\b\c".
        salida = ".\" & salida & destino.Substring(ultimaBarraComun + 1, destino.Length - ultimaBarraComun - 1)
        Return salida
    End Function

    ''' <summary>
    ''' After a successful return, the current directory is left at the file's folder; the methods
    ''' of this class that call it save and restore the directory around the call.
    ''' </summary>
    Public Shared Function cargarMetaCompetición(ByVal archivo As String) As MetaCompeticion
        Dim mComp As New MetaCompeticion()
        Dim fsGC As FileStream = Nothing

        Try
            Dim xml As New XmlSerializer(GetType(MetaCompeticion))
            fsGC = New FileStream(archivo, FileMode.Open, FileAccess.Read)
            mComp = DirectCast(xml.Deserialize(fsGC), MetaCompeticion)
            Dim fi As FileInfo = My.Computer.FileSystem.GetFileInfo(archivo)
            ' Must come before regenerarFI, because the stored relative paths are checked and
            ' resolved against the current directory.
            My.Computer.FileSystem.CurrentDirectory = fi.DirectoryName
            mComp.rutaMetaComp = archivo
            mComp.regenerarFI()
            mComp.cargarConfiguracion()
        Catch ex As Exception
            Throw New Exception("No puedo leer el archivo " & archivo & ". Error original: " & ex.Message)
        Finally
            If fsGC IsNot Nothing Then
                fsGC.Close()
            End If
        End Try
        Return mComp
    End Function

    ''' <summary>
    ''' Throws at the first entry whose file is missing. Otherwise competicionesFI gets one FileInfo
    ''' per entry and competiciones is replaced by the full paths, in the same order.
    ''' </summary>
    Private Sub regenerarFI()
        Dim rutasCompletas As New List(Of String)
        For Each c As String In competiciones
            If Not My.Computer.FileSystem.FileExists(c) Then
                Throw New Exception("No existe la competición: " & c)
            End If
            competicionesFI.Add(My.Computer.FileSystem.GetFileInfo(c))
            rutasCompletas.Add(My.Computer.FileSystem.GetFileInfo(c).FullName)
        Next
        competiciones = rutasCompletas
    End Sub

#End Region

#Region "configuración"
    ''' <summary>
    ''' The configuration becomes whatever Configuracion.cargarConfiguracion returns; the new object
    ''' created first is replaced at once.
    ''' </summary>
    Private Sub cargarConfiguracion()

        config = New Configuracion
        config = Configuracion.cargarConfiguracion()
    End Sub

    Public Function getConfig() As Configuracion
        Return config
    End Function

    Public Sub setConfig(ByVal conf As Configuracion)
        config = conf
    End Sub


#End Region

#Region "listas acumuladas de puntos"
    ''' <summary>
    ''' Sums each pilot's final points over the independent competitions, so it throws when a nested
    ''' metacompetition is not combined.
    ''' </summary>
    Public Function listaAcumuladoDePuntos() As List(Of Object)
        Dim acumulado As New List(Of Object)
        Dim lCompeticion As List(Of Competicion) = listaDeCompeticionesIndependientes()
        For Each c As Competicion In lCompeticion
            Dim listaAcumCompeticion As List(Of Object) = c.listaAcumuladoDePuntosMenosPeoresVersion2(c.dameLaPuntuación(), c.getConfig().puntosPorPole, c.getConfig().resultadosAQuitar)
            For Each item In listaAcumCompeticion
                Dim piloto As String = item(0)
                ' The last element of the pilot's points list is taken as that competition's
                ' points.
                Dim puntos As Integer = item(1).item(item(1).count - 1)
                añadirPuntosAlPiloto(acumulado, piloto, puntos)
            Next
        Next
        ' Sorted by total, highest first: 40 in one competition plus 25 in another gives a row of
        ' 65.
        Dim e = From lista In acumulado
                Order By lista(1) Descending
                Select lista
        Return (e.ToList())
    End Function


    ''' <summary>
    ''' Sums, per pilot, the promedio of every Detalle in the first final of each day of the given
    ''' competitions, which is where the summary days built above keep each pilot's points.
    ''' </summary>
    Public Function listaAcumuladoDePuntos(ByVal lC As List(Of Competicion)) As List(Of Object)
        Dim acumulado As New List(Of Object)

        For Each comp In lC
            For Each kedada In comp.dias
                ' Only the first final of each day is read.
                For Each detalle In kedada.finales.Item(0).detalles

                    Dim piloto As String = detalle.corredor.piloto
                    Dim puntos As Integer = detalle.promedio
                    añadirPuntosAlPiloto(acumulado, piloto, puntos)

                Next
            Next
        Next
        Dim e = From lista In acumulado
                Order By lista(1) Descending
                Select lista
        Return (e.ToList())
    End Function

    ''' <summary>
    ''' Rows are two-element Object arrays {pilot, points}. A pilot already present has the points
    ''' added in place to the existing row, found with a linear search using String.CompareTo; a new
    ''' pilot is appended: adding 10 to {"P", 30} gives {"P", 40}.
    ''' </summary>
    Private Sub añadirPuntosAlPiloto(ByVal lP As List(Of Object), ByVal piloto As String, ByVal puntos As Integer)
        For Each c In lP
            If piloto.CompareTo(c(0)) = 0 Then
                c(1) += puntos
                Exit Sub
            End If
        Next
        lP.Add({piloto, puntos})
    End Sub
#End Region

    ''' <summary>
    ''' True after prepararParaResultados or listaDeCompeticiones, when that call's list held a
    ''' non-combined metacompetition.
    ''' </summary>
    Public Function mostrarResumen() As Boolean
        Return soloResumen
    End Function
End Class
