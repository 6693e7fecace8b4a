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
    ''' True for the summary competitions MetaCompeticion builds, whose cars are all ".". Their
    ''' days already hold the points in promedio.
    ''' </summary>
    Public Property sinCoches As Boolean = False

    ' Neither is saved in the .comp file: both are read from files beside it.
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

    ''' <summary>
    ''' Reads puntuacion.txt in the current directory: one integer per line, the points of the 1st
    ''' place first. Blank lines are skipped and a missing file gives an empty table.
    ''' </summary>
    Public Sub cargarPuntuacion()
        Dim lista As New List(Of Integer)
        If File.Exists("puntuacion.txt") Then
            For Each linea As String In File.ReadAllLines("puntuacion.txt")
                Dim valor As Integer
                If linea.Trim() <> "" Then
                    If Not Integer.TryParse(linea.Trim(), valor) Then
                        Throw New Exception("El archivo puntuacion.txt tiene una línea que no es un número: " & linea)
                    End If
                    lista.Add(valor)
                End If
            Next
        End If
        puntuación = lista
    End Sub

    Public Function dameLaPuntuación() As List(Of Integer)
        Return puntuación
    End Function
#End Region

#Region "cuentas"
    ''' <summary>
    ''' Annulled kedadas are counted too.
    ''' </summary>
    Public Function nKedadas() As Integer
        Return dias.Count
    End Function

    Public Function nKedadasAnuladas() As Integer
        Dim n As Integer = 0
        For Each k As Kedada In dias
            If k.anulada Then
                n += 1
            End If
        Next
        Return n
    End Function

    Public Function nPilotos() As Integer
        Return listaPilotos().Count
    End Function

    ''' <summary>
    ''' Every pilot in order of first appearance: per kedada its corredores and then the pilots of
    ''' its poles, semis and finales, so pilots added straight to a heat are found too.
    ''' </summary>
    Public Function listaPilotos() As List(Of String)
        Dim lista As New List(Of String)
        For Each k As Kedada In dias
            For Each cc As CorreCon In k.corredores
                añadirPiloto(lista, cc.piloto)
            Next
            For Each c As Carrera In k.poles.Concat(k.semis).Concat(k.finales)
                For Each d As Detalle In c.detalles
                    añadirPiloto(lista, d.corredor.piloto)
                Next
            Next
        Next
        Return lista
    End Function

    Public Function listaPilotosSemis() As List(Of String)
        Dim lista As New List(Of String)
        For Each k As Kedada In dias
            For Each c As Carrera In k.semis
                For Each d As Detalle In c.detalles
                    añadirPiloto(lista, d.corredor.piloto)
                Next
            Next
        Next
        Return lista
    End Function

    Private Sub añadirPiloto(ByVal lista As List(Of String), ByVal piloto As String)
        ' NOPILOTO marks an empty lane.
        If piloto = "NOPILOTO" Then Exit Sub
        For Each p As String In lista
            If p.CompareTo(piloto) = 0 Then Exit Sub
        Next
        lista.Add(piloto)
    End Sub

    ''' <summary>
    ''' The year of the first kedada, or "" when there is none.
    ''' </summary>
    Public Function temporada() As String
        If dias.Count = 0 Then Return ""
        Return dias(0).fecha.Year.ToString
    End Function

    ''' <summary>
    ''' Discontinuous endurance only: the pilot who led the accumulated laps after every manga, or
    ''' "" when nobody did.
    ''' </summary>
    Public Function granChelem() As String
        If Not modoResitenciaDiscont Or dias.Count = 0 Then Return ""
        Dim líder As String = ""
        For i As Integer = 1 To dias.Count
            Dim l As List(Of Object) = listaDetallePorCantidadVueltasResistencia(i)
            If l.Count = 0 Then Return ""
            Dim primero As String = l(0)(0).corredor.piloto
            If i > 1 And primero.CompareTo(líder) <> 0 Then Return ""
            líder = primero
        Next
        Return líder
    End Function
#End Region

#Region "kedadas"
    Public Function nuevaKedada(ByVal fecha As Date, ByVal nKedada As Integer) As Kedada
        Dim k As New Kedada(fecha, nKedada)
        dias.Add(k)
        Return k
    End Function

    Public Function ultimaKedadaConCorredores() As Kedada
        For i As Integer = dias.Count - 1 To 0 Step -1
            If dias(i).corredores.Count > 0 Then
                Return dias(i)
            End If
        Next
        Throw New Exception("La competición no tiene ninguna kedada con pilotos.")
    End Function

    ''' <summary>
    ''' Laps of the pilot in the races of every kedada that is not annulled.
    ''' </summary>
    Public Function calculaTotalVueltas(ByVal piloto As String) As Double
        Dim total As Double = 0
        For Each k As Kedada In dias
            If Not k.anulada Then
                total += vueltasEn(k, piloto)
            End If
        Next
        Return total
    End Function

    Private Function vueltasEn(ByVal k As Kedada, ByVal piloto As String) As Double
        For Each fila In k.calcularTotalVueltas(Me)
            Dim p As String = fila(0)
            If p.CompareTo(piloto) = 0 Then
                Return fila(1)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' A new competition with one kedada holding the pilots of the standings from place
    ''' pilotosATotales + 1 on, pilotosAFinal of them, each with his latest car and no dorsal.
    ''' </summary>
    Public Function generarNuevaCompetición(ByVal nombre As String, ByVal pilotosATotales As Integer, ByVal pilotosAFinal As Integer) As Competicion
        Dim clasificación As New List(Of String)
        If modoResitenciaDiscont Then
            For Each fila In listaDetallePorCantidadVueltasResistencia(nKedadas())
                clasificación.Add(fila(0).corredor.piloto)
            Next
        Else
            For Each fila In listaAcumuladoDePuntosMenosPeores(dameLaPuntuación(), getConfig().puntosPorPole, getConfig().resultadosAQuitar)
                clasificación.Add(fila(0))
            Next
        End If
        Dim nueva As New Competicion(nombre, False)
        Dim k As Kedada = nueva.nuevaKedada(Today, 1)
        For Each piloto As String In clasificación.Skip(pilotosATotales).Take(pilotosAFinal)
            Dim cc As CorreCon = últimoCorreCon(piloto)
            k.corredores.Add(New CorreCon(piloto, If(cc Is Nothing, ".", cc.coche), 0))
        Next
        Return nueva
    End Function

    ''' <summary>
    ''' The pilot's CorreCon in the latest kedada where he appears, or Nothing.
    ''' </summary>
    Private Function últimoCorreCon(ByVal piloto As String) As CorreCon
        For i As Integer = dias.Count - 1 To 0 Step -1
            For Each cc As CorreCon In correConsDe(dias(i))
                If cc.piloto.CompareTo(piloto) = 0 Then
                    Return cc
                End If
            Next
        Next
        Return Nothing
    End Function

    Private Function correConsDe(ByVal k As Kedada) As List(Of CorreCon)
        Dim lista As New List(Of CorreCon)(k.corredores)
        For Each c As Carrera In k.poles.Concat(k.semis).Concat(k.finales)
            For Each d As Detalle In c.detalles
                lista.Add(d.corredor)
            Next
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Gives every CorreCon of this competition the latest dorsal (above 0) the same pilot had in
    ''' otra. Pilots without one keep theirs.
    ''' </summary>
    Public Sub pasarDorsalesDe(ByVal otra As Competicion)
        For Each k As Kedada In dias
            For Each cc As CorreCon In correConsDe(k)
                Dim dorsal As Integer = otra.últimoDorsal(cc.piloto)
                If dorsal > 0 Then
                    cc.dorsal = dorsal
                End If
            Next
        Next
    End Sub

    Private Function últimoDorsal(ByVal piloto As String) As Integer
        For i As Integer = dias.Count - 1 To 0 Step -1
            For Each cc As CorreCon In correConsDe(dias(i))
                If cc.piloto.CompareTo(piloto) = 0 And cc.dorsal > 0 Then
                    Return cc.dorsal
                End If
            Next
        Next
        Return 0
    End Function
#End Region

#Region "persistencia"
    ''' <summary>
    ''' Writes the competition to archivo and configCarreraSlot.xml to the current directory.
    ''' </summary>
    Public Shared Sub salvarCompetición(ByVal comp As Competicion, ByVal archivo As String)
        Dim serializer As XmlSerializer = Nothing
        Dim write As StreamWriter = Nothing

        Try
            serializer = New XmlSerializer(GetType(Competicion))
            write = New StreamWriter(archivo)
            serializer.Serialize(write, comp)
            If comp.getConfig() IsNot Nothing Then
                Configuracion.salvarConfiguracion(comp.getConfig())
            End If
        Catch ex As Exception
            Throw New Exception("No puedo salvar el archivo de la competición. Error original: " & ex.Message)
        Finally
            If write IsNot Nothing Then
                write.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads archivo, makes its folder the current directory and loads the configuration and
    ''' puntuacion.txt found there.
    ''' </summary>
    Public Shared Function cargarCompetición(ByVal archivo As String) As Competicion
        Dim comp As Competicion = Nothing
        Dim fsGC As FileStream = Nothing

        Try
            Dim xml As New XmlSerializer(GetType(Competicion))
            fsGC = New FileStream(archivo, FileMode.Open, FileAccess.Read)
            comp = DirectCast(xml.Deserialize(fsGC), Competicion)
            Dim fi As FileInfo = My.Computer.FileSystem.GetFileInfo(archivo)
            My.Computer.FileSystem.CurrentDirectory = fi.DirectoryName
            comp.config = Configuracion.cargarConfiguracion()
            comp.cargarPuntuacion()
        Catch ex As Exception
            Throw New Exception("No puedo leer el archivo " & archivo & ". Error original: " & ex.Message)
        Finally
            If fsGC IsNot Nothing Then
                fsGC.Close()
            End If
        End Try
        Return comp
    End Function
#End Region

#Region "resultados por kedada"
    ''' <summary>
    ''' The scoring rows {Detalle, puntos, posición} of kedada i with the scorer of the mode, or
    ''' Nothing when the day gives no result (annulled, not run yet, or an endurance day after the
    ''' first, which stands for the whole competition).
    ''' </summary>
    Private Function filasDeKedada(ByVal i As Integer, ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer) As List(Of Object)
        Dim k As Kedada = dias(i)
        If k.anulada Then Return Nothing
        If modoCampeonato Then Return k.puntuarFinalesConjuntas(puntuación, puntosPorPole)
        If modofinales Then Return k.puntuarFinalesIndividuales(puntuación, puntosPorPole, puntosPorVRC)
        If modoResitenciaDiscont Then
            If i = 0 Then Return k.puntuarResistencia(Me)
            Return Nothing
        End If
        If sinCoches Then Return k.noPuntuarResumenes()
        If k.detalleCarrera Is Nothing Then Return Nothing
        Return k.puntuarFinales(puntuación, puntosPorPole, puntosPorVRC)
    End Function

    ''' <summary>
    ''' Points and positions of every pilot of listaPilotos() in kedadas 0..n-1. A pilot missing
    ''' from the rows of a day that was scored has 0 points and position 0, and that still counts
    ''' as a result (it can be dropped); conResultado is False only for days with no result.
    ''' </summary>
    Private Sub resultados(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer, ByVal n As Integer,
                           ByRef pilotos As List(Of String), ByRef puntos As Integer(,), ByRef posiciones As Integer(,), ByRef conResultado As Boolean(,))
        pilotos = listaPilotos()
        ReDim puntos(pilotos.Count - 1, n - 1)
        ReDim posiciones(pilotos.Count - 1, n - 1)
        ReDim conResultado(pilotos.Count - 1, n - 1)
        For i As Integer = 0 To Math.Min(n, dias.Count) - 1
            Dim filas As List(Of Object) = filasDeKedada(i, puntuación, puntosPorPole, puntosPorVRC)
            If filas IsNot Nothing Then
                For p As Integer = 0 To pilotos.Count - 1
                    conResultado(p, i) = True
                    For Each fila In filas
                        Dim d As Detalle = fila(0)
                        If d.corredor.piloto.CompareTo(pilotos(p)) = 0 Then
                            puntos(p, i) = fila(1)
                            posiciones(p, i) = fila(2)
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' The results of pilot p among kedadas 0..m-1 that the worst-results rule drops: the r lowest
    ''' results of 0 or more (the earliest on a tie), and only once m reaches
    ''' kedadasAntesDeAplicarPeores when conUmbral is set. Days with no result are never dropped.
    ''' </summary>
    Private Function descartados(ByVal puntos As Integer(,), ByVal conResultado As Boolean(,), ByVal p As Integer, ByVal m As Integer, ByVal r As Integer, ByVal conUmbral As Boolean) As Boolean()
        Dim quitar(m - 1) As Boolean
        If conUmbral And m < getConfig().kedadasAntesDeAplicarPeores Then Return quitar
        For j As Integer = 1 To r
            Dim peor As Integer = 99999
            Dim columnaPeor As Integer = -1
            For i As Integer = 0 To m - 1
                If conResultado(p, i) And Not quitar(i) Then
                    If peor > puntos(p, i) And puntos(p, i) >= 0 Then
                        peor = puntos(p, i)
                        columnaPeor = i
                    End If
                End If
            Next
            If columnaPeor >= 0 Then
                quitar(columnaPeor) = True
            End If
        Next
        Return quitar
    End Function

    ''' <summary>
    ''' The rows ordered by their key, highest first; equal keys keep their order.
    ''' </summary>
    Private Shared Function ordenar(Of T)(ByVal filas As List(Of Object), ByVal claves As List(Of T)) As List(Of Object)
        Return Enumerable.Range(0, filas.Count).OrderByDescending(Function(j) claves(j)).Select(Function(j) filas(j)).ToList()
    End Function

    Private Shared Function totalFila(ByVal puntos As Integer(,), ByVal p As Integer, ByVal n As Integer) As Integer
        Dim total As Integer = 0
        For i As Integer = 0 To n - 1
            total += puntos(p, i)
        Next
        Return total
    End Function
#End Region

#Region "listas de puntos"
    ''' <summary>
    ''' {piloto, List(Of Integer)} with the points of each kedada 0..n-1 (0 for no result), ordered
    ''' by the total.
    ''' </summary>
    Public Function listaDePuntos(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal n As Integer) As List(Of Object)
        Return listaDePuntosMenosPeores(puntuación, puntosPorPole, 0, n)
    End Function

    ''' <summary>
    ''' Like listaDePuntos, with the results the worst-results rule drops in kedadas 0..n-1 set to
    ''' -777.
    ''' </summary>
    Public Function listaDePuntosMenosPeores(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal resultadosAQuitar As Integer, ByVal n As Integer) As List(Of Object)
        Dim pilotos As List(Of String) = Nothing, puntos As Integer(,) = Nothing, posiciones As Integer(,) = Nothing, conResultado As Boolean(,) = Nothing
        resultados(puntuación, puntosPorPole, getConfig().puntosPorVRC, n, pilotos, puntos, posiciones, conResultado)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For p As Integer = 0 To pilotos.Count - 1
            Dim quitar As Boolean() = descartados(puntos, conResultado, p, n, resultadosAQuitar, True)
            Dim l As New List(Of Integer)
            Dim total As Integer = 0
            For i As Integer = 0 To n - 1
                If quitar(i) Then
                    l.Add(-777)
                Else
                    l.Add(puntos(p, i))
                    total += puntos(p, i)
                End If
            Next
            filas.Add({pilotos(p), l})
            claves.Add(total)
        Next
        Return ordenar(filas, claves)
    End Function

    ''' <summary>
    ''' {piloto, positions in kedadas 0..n-1 (0 = none), days with a position, sum of positions,
    ''' text with how many times the pilot finished 1st, 2nd... one base-36 digit each}, ordered by
    ''' the total points.
    ''' </summary>
    Public Function listaDePosiciones(ByVal n As Integer) As List(Of Object)
        Dim pilotos As List(Of String) = Nothing, puntos As Integer(,) = Nothing, posiciones As Integer(,) = Nothing, conResultado As Boolean(,) = Nothing
        resultados(dameLaPuntuación(), getConfig().puntosPorPole, getConfig().puntosPorVRC, n, pilotos, puntos, posiciones, conResultado)
        ' Every text has the same length, at least pilotosPorCarrera, so Excel can sort them.
        Dim largo As Integer = getConfig().pilotosPorCarrera
        For Each pos As Integer In posiciones
            If pos < 8889 And pos > largo Then largo = pos
        Next
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For p As Integer = 0 To pilotos.Count - 1
            Dim l As New List(Of Integer)
            Dim veces(largo) As Integer
            Dim participaciones As Integer = 0
            Dim suma As Integer = 0
            For i As Integer = 0 To n - 1
                Dim pos As Integer = posiciones(p, i)
                l.Add(pos)
                If pos > 0 And pos < 8889 Then
                    veces(pos) += 1
                    participaciones += 1
                    suma += pos
                End If
            Next
            Dim texto As String = ""
            For pos As Integer = 1 To largo
                texto &= "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ".Chars(Math.Min(veces(pos), 35))
            Next
            filas.Add({pilotos(p), l, participaciones, suma, texto})
            claves.Add(totalFila(puntos, p, n))
        Next
        Return ordenar(filas, claves)
    End Function

    ''' <summary>
    ''' {piloto, List(Of Integer)} with the points summed up to each kedada, ordered by the last
    ''' sum.
    ''' </summary>
    Public Function listaAcumuladoDePuntos(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer) As List(Of Object)
        Return listaAcumuladoDePuntosMenosPeores(puntuación, puntosPorPole, 0)
    End Function

    ''' <summary>
    ''' Like listaAcumuladoDePuntos, but each sum up to kedada i leaves out the results the
    ''' worst-results rule drops among kedadas 0..i. The last sum is the official total.
    ''' </summary>
    Public Function listaAcumuladoDePuntosMenosPeores(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal resultadosAQuitar As Integer) As List(Of Object)
        Dim n As Integer = nKedadas()
        Dim pilotos As List(Of String) = Nothing, puntos As Integer(,) = Nothing, posiciones As Integer(,) = Nothing, conResultado As Boolean(,) = Nothing
        resultados(puntuación, puntosPorPole, getConfig().puntosPorVRC, n, pilotos, puntos, posiciones, conResultado)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For p As Integer = 0 To pilotos.Count - 1
            Dim l As New List(Of Integer)
            Dim suma As Integer = 0
            For i As Integer = 0 To n - 1
                Dim quitar As Boolean() = descartados(puntos, conResultado, p, i + 1, resultadosAQuitar, True)
                suma = 0
                For j As Integer = 0 To i
                    If Not quitar(j) Then suma += puntos(p, j)
                Next
                l.Add(suma)
            Next
            filas.Add({pilotos(p), l})
            claves.Add(suma)
        Next
        Return ordenar(filas, claves)
    End Function

    ''' <summary>
    ''' The running sum of the results left after removing the resultadosAQuitar worst (with no
    ''' minimum of kedadas; days with no result go next, latest first). The list has
    ''' nKedadas - resultadosAQuitar items, or one when that is not positive, and its last item is
    ''' the total the rows are ordered by.
    ''' </summary>
    Public Function listaAcumuladoDePuntosMenosPeoresVersion2(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal resultadosAQuitar As Integer) As List(Of Object)
        Dim n As Integer = nKedadas()
        Dim pilotos As List(Of String) = Nothing, puntos As Integer(,) = Nothing, posiciones As Integer(,) = Nothing, conResultado As Boolean(,) = Nothing
        resultados(puntuación, puntosPorPole, getConfig().puntosPorVRC, n, pilotos, puntos, posiciones, conResultado)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For p As Integer = 0 To pilotos.Count - 1
            Dim quitar As Boolean() = descartados(puntos, conResultado, p, n, resultadosAQuitar, False)
            Dim faltan As Integer = resultadosAQuitar - quitar.Count(Function(q) q)
            For i As Integer = n - 1 To 0 Step -1
                If faltan > 0 And Not conResultado(p, i) Then
                    quitar(i) = True
                    faltan -= 1
                End If
            Next
            Dim l As New List(Of Integer)
            Dim suma As Integer = 0
            For i As Integer = 0 To n - 1
                If Not quitar(i) Then
                    suma += puntos(p, i)
                    l.Add(suma)
                End If
            Next
            If l.Count = 0 Then l.Add(suma)
            filas.Add({pilotos(p), l})
            claves.Add(suma)
        Next
        Return ordenar(filas, claves)
    End Function

    ''' <summary>
    ''' For the summary competitions MetaCompeticion builds: the running sum of the points kept in
    ''' promedio of each pilot in the first final of every kedada of c, with nothing dropped.
    ''' </summary>
    Public Function listaAcumuladoDePuntosMenosPeoresVersion2(ByVal c As Competicion) As List(Of Object)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For Each piloto As String In c.listaPilotos()
            Dim l As New List(Of Integer)
            Dim suma As Integer = 0
            For Each k As Kedada In c.dias
                If Not k.anulada And k.finales.Count > 0 Then
                    For Each d As Detalle In k.finales(0).detalles
                        If d.corredor.piloto.CompareTo(piloto) = 0 Then
                            suma += CInt(d.promedio)
                            Exit For
                        End If
                    Next
                End If
                l.Add(suma)
            Next
            filas.Add({piloto, l})
            claves.Add(suma)
        Next
        Return ordenar(filas, claves)
    End Function

    ''' <summary>
    ''' For each row of acum and each column, 1 + the number of rows with a higher value there, so
    ''' equal values share the place. The rows keep the order of acum.
    ''' </summary>
    Public Function listaPosicionesAPartirDeAcumuladoDePuntos(ByVal acum As List(Of Object)) As List(Of Object)
        Dim filas As New List(Of Object)
        For Each fila In acum
            Dim l As New List(Of Integer)
            For j As Integer = 0 To fila(1).Count - 1
                Dim pos As Integer = 1
                For Each otra In acum
                    If j < otra(1).Count AndAlso otra(1)(j) > fila(1)(j) Then
                        pos += 1
                    End If
                Next
                l.Add(pos)
            Next
            filas.Add({fila(0), l})
        Next
        Return filas
    End Function
#End Region

#Region "victorias, poles y vueltas rápidas"
    ''' <summary>
    ''' {piloto, times} for every pilot who holds the Detalle that elegir gives for some kedada
    ''' that is not annulled, most first.
    ''' </summary>
    Private Function contarPorKedada(ByVal elegir As Func(Of Kedada, Detalle)) As List(Of Object)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For Each k As Kedada In dias
            If Not k.anulada Then
                Dim d As Detalle = elegir(k)
                If d IsNot Nothing Then
                    Dim i As Integer = filas.FindIndex(Function(f) d.corredor.piloto.CompareTo(f(0)) = 0)
                    If i < 0 Then
                        filas.Add({d.corredor.piloto, 1})
                        claves.Add(1)
                    Else
                        filas(i)(1) += 1
                        claves(i) += 1
                    End If
                End If
            End If
        Next
        Return ordenar(filas, claves)
    End Function

    Public Function listaVictorias() As List(Of Object)
        Return contarPorKedada(Function(k) k.detalleCarrera)
    End Function

    Public Function listaPoles() As List(Of Object)
        Return contarPorKedada(Function(k) k.detallePole)
    End Function

    Public Function listaVRKedadas() As List(Of Object)
        Return contarPorKedada(Function(k) k.detalleVRKedada)
    End Function

    ''' <summary>
    ''' The Detalle with the best time above 0 of each pilot among the given heats of the kedadas
    ''' that are not annulled, fastest first. Pilots with no time are left out.
    ''' </summary>
    Private Function mejoresTiempos(ByVal carreras As Func(Of Kedada, IEnumerable(Of Carrera))) As List(Of Detalle)
        Dim mejores As New List(Of Detalle)
        For Each k As Kedada In dias
            If Not k.anulada Then
                For Each c As Carrera In carreras(k)
                    For Each d As Detalle In c.detalles
                        If d.tiempo > 0 Then
                            Dim i As Integer = mejores.FindIndex(Function(m) m.corredor.piloto.CompareTo(d.corredor.piloto) = 0)
                            If i < 0 Then
                                mejores.Add(d)
                            ElseIf d.tiempo < mejores(i).tiempo Then
                                mejores(i) = d
                            End If
                        End If
                    Next
                Next
            End If
        Next
        Return mejores.OrderBy(Function(d) d.tiempo).ToList()
    End Function

    Public Function listaPilotosPole() As List(Of Detalle)
        Return mejoresTiempos(Function(k) k.poles)
    End Function

    Public Function listaVRCarrera() As List(Of Detalle)
        Return mejoresTiempos(Function(k) k.semis.Concat(k.finales))
    End Function

    ''' <summary>
    ''' {piloto, List(Of Double)} with the pilot's best pole time in each kedada (0 when none or
    ''' annulled), ordered by the total points.
    ''' </summary>
    Public Function listaVueltasRápidasPoles() As List(Of Object)
        Dim n As Integer = nKedadas()
        Dim pilotos As List(Of String) = Nothing, puntos As Integer(,) = Nothing, posiciones As Integer(,) = Nothing, conResultado As Boolean(,) = Nothing
        resultados(dameLaPuntuación(), getConfig().puntosPorPole, getConfig().puntosPorVRC, n, pilotos, puntos, posiciones, conResultado)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Integer)
        For p As Integer = 0 To pilotos.Count - 1
            Dim l As New List(Of Double)
            For Each k As Kedada In dias
                Dim mejor As Double = 0
                If Not k.anulada Then
                    For Each c As Carrera In k.poles
                        For Each d As Detalle In c.detalles
                            If d.corredor.piloto.CompareTo(pilotos(p)) = 0 And d.tiempo > 0 And (mejor = 0 Or d.tiempo < mejor) Then
                                mejor = d.tiempo
                            End If
                        Next
                    Next
                End If
                l.Add(mejor)
            Next
            filas.Add({pilotos(p), l})
            claves.Add(totalFila(puntos, p, n))
        Next
        Return ordenar(filas, claves)
    End Function

    ''' <summary>
    ''' Adds to lPalmarés, per pilot {piloto, {poles, 1st, 2nd, 3rd}}, what he won in each kedada
    ''' of this competition that is not annulled. Entries already in the list are added to.
    ''' </summary>
    Public Function listaPalmarés(ByVal puntuación As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer, ByVal lPalmarés As List(Of Object)) As List(Of Object)
        For i As Integer = 0 To dias.Count - 1
            If Not dias(i).anulada Then
                Dim pole As Detalle = dias(i).detallePole
                If pole IsNot Nothing Then
                    sumarAlPalmarés(lPalmarés, pole.corredor.piloto, 0)
                End If
                Dim filas As List(Of Object) = filasDeKedada(i, puntuación, puntosPorPole, puntosPorVRC)
                If filas IsNot Nothing Then
                    For Each fila In filas
                        Dim pos As Integer = fila(2)
                        If pos >= 1 And pos <= 3 Then
                            sumarAlPalmarés(lPalmarés, fila(0).corredor.piloto, pos)
                        End If
                    Next
                End If
            End If
        Next
        Return lPalmarés
    End Function

    Private Sub sumarAlPalmarés(ByVal lPalmarés As List(Of Object), ByVal piloto As String, ByVal casilla As Integer)
        For Each entrada In lPalmarés
            If piloto.CompareTo(entrada(0)) = 0 Then
                entrada(1)(casilla) += 1
                Exit Sub
            End If
        Next
        Dim cuenta As Integer() = {0, 0, 0, 0}
        cuenta(casilla) = 1
        lPalmarés.Add({piloto, cuenta})
    End Sub

    ''' <summary>
    ''' {Detalle, vueltas} per pilot: the laps of his races in the kedadas 0..m-1 that are not
    ''' annulled, most first. The Detalle holds the pilot's latest CorreCon and those laps.
    ''' </summary>
    Public Function listaDetallePorCantidadVueltasResistencia(ByVal m As Integer) As List(Of Object)
        Dim filas As New List(Of Object)
        Dim claves As New List(Of Double)
        For Each piloto As String In listaPilotos()
            Dim vueltas As Double = 0
            For i As Integer = 0 To Math.Min(m, dias.Count) - 1
                If Not dias(i).anulada Then
                    vueltas += vueltasEn(dias(i), piloto)
                End If
            Next
            filas.Add({New Detalle(últimoCorreCon(piloto), vueltas), vueltas})
            claves.Add(vueltas)
        Next
        Return ordenar(filas, claves)
    End Function
#End Region

End Class
