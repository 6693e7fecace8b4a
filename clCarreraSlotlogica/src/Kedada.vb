Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' One club day. Index 0 of poles, semis and finales is the top group, the one that runs last.
''' Heats are named "Pole A", "Semi A", "Final A"… by index. Every heat row holds its own copy of
''' the driver's CorreCon, so a dorsal changed for one heat stays in that heat.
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

    ' Not saved. Set by esDeResistencia: this day then stands for the whole endurance
    ' competition.
    Private compResistencia As Competicion = Nothing
    ' Not saved. Set by noPuntuarResumenes: a summary day, whose promedio holds points.
    Private esResumen As Boolean = False

    Private Const NOPILOTO As String = "NOPILOTO"

    Public Sub New()
    End Sub

    Public Sub New(ByVal f As Date, ByVal n As Integer)
        fecha = f
        nKedada = n
    End Sub

#Region "Ayudas"
    Private Shared Function letra(ByVal i As Integer) As String
        Return Chr(Asc("A") + i)
    End Function

    Private Shared Function esPiloto(ByVal d As Detalle) As Boolean
        Return d.corredor.piloto.CompareTo(NOPILOTO) <> 0
    End Function

    Private Shared Function nuevoDetalle(ByVal c As CorreCon) As Detalle
        Return New Detalle(New CorreCon(c.piloto, c.coche, c.dorsal))
    End Function

    ''' <summary>
    ''' A copy of the row with its data and its own CorreCon.
    ''' </summary>
    Private Shared Function copiaDetalle(ByVal d As Detalle) As Detalle
        Dim n As Detalle = d.clone()
        n.corredor = New CorreCon(d.corredor.piloto, d.corredor.coche, d.corredor.dorsal)
        Return n
    End Function

    Private Function buscarCorreCon(ByVal piloto As String) As CorreCon
        For Each c As CorreCon In corredores
            If c.piloto.CompareTo(piloto) = 0 Then
                Return c
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function detallesDe(ByVal carreras As List(Of Carrera)) As List(Of Detalle)
        Dim l As New List(Of Detalle)
        For Each c As Carrera In carreras
            For Each d As Detalle In c.detalles
                If esPiloto(d) Then
                    l.Add(d)
                End If
            Next
        Next
        Return l
    End Function

    ''' <summary>
    ''' More laps first, then the lower average (Detalle.CompareTo, which throws on a full tie).
    ''' Rows with no laps and no average have not run: they go last, in their given order.
    ''' </summary>
    Private Shared Function ordenarPorVueltas(ByVal lista As IEnumerable(Of Detalle)) As List(Of Detalle)
        Dim corridos As New List(Of Detalle)
        Dim sinCorrer As New List(Of Detalle)
        For Each d As Detalle In lista
            If d.vueltas > 0 Or d.promedio > 0 Then
                corridos.Add(d)
            Else
                sinCorrer.Add(d)
            End If
        Next
        corridos.Sort()
        corridos.AddRange(sinCorrer)
        Return corridos
    End Function

    ''' <summary>
    ''' The lower average first; rows without an average follow, ranked by laps.
    ''' </summary>
    Private Shared Function ordenarPorPromedio(ByVal lista As IEnumerable(Of Detalle)) As List(Of Detalle)
        Dim conPromedio As New List(Of Detalle)
        Dim resto As New List(Of Detalle)
        For Each d As Detalle In lista
            If d.promedio > 0 Then
                conPromedio.Add(d)
            Else
                resto.Add(d)
            End If
        Next
        conPromedio.Sort(Function(a As Detalle, b As Detalle)
                             Dim r As Integer = a.promedio.CompareTo(b.promedio)
                             If r = 0 Then r = a.CompareTo(b)
                             Return r
                         End Function)
        conPromedio.AddRange(ordenarPorVueltas(resto))
        Return conPromedio
    End Function

    Private Shared Function ordenar(ByVal lista As IEnumerable(Of Detalle), ByVal porVueltas As Boolean) As List(Of Detalle)
        If porVueltas Then
            Return ordenarPorVueltas(lista)
        End If
        Return ordenarPorPromedio(lista)
    End Function

    ''' <summary>
    ''' Sizes of ceil(n / pilotosPorCarrera) groups that differ by one at most. The bigger groups
    ''' come first, or last when restoAlFinal.
    ''' </summary>
    Private Shared Function tamaños(ByVal n As Integer, ByVal pilotosPorCarrera As Integer, ByVal restoAlFinal As Boolean) As List(Of Integer)
        Dim l As New List(Of Integer)
        If n = 0 Then Return l
        Dim k As Integer = CInt(Math.Ceiling(n / pilotosPorCarrera))
        Dim resto As Integer = n Mod k
        For i As Integer = 0 To k - 1
            If (Not restoAlFinal And i < resto) Or (restoAlFinal And i >= k - resto) Then
                l.Add(n \ k + 1)
            Else
                l.Add(n \ k)
            End If
        Next
        Return l
    End Function

    ''' <summary>
    ''' Cuts the ranking into consecutive blocks of the given sizes: the first block is heat A.
    ''' </summary>
    Private Shared Function cortarEnCarreras(ByVal ranking As List(Of Detalle), ByVal t As List(Of Integer), ByVal tipo As Integer, ByVal prefijo As String) As List(Of Carrera)
        Dim l As New List(Of Carrera)
        Dim j As Integer = 0
        For i As Integer = 0 To t.Count - 1
            Dim c As New Carrera(tipo, prefijo & letra(i))
            For n As Integer = 1 To t(i)
                c.detalles.Add(ranking(j))
                j += 1
            Next
            l.Add(c)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Deals the drivers in turn into k heats: 1st to A, 2nd to B… When the last round has
    ''' fewer drivers than heats and alFinal is set, they go to the last heats instead of the
    ''' first ones.
    ''' </summary>
    Private Shared Function repartirAlternando(ByVal lista As List(Of CorreCon), ByVal k As Integer, ByVal alFinal As Boolean, ByVal tipo As Integer, ByVal prefijo As String) As List(Of Carrera)
        Dim l As New List(Of Carrera)
        For i As Integer = 0 To k - 1
            l.Add(New Carrera(tipo, prefijo & letra(i)))
        Next
        Dim vueltasCompletas As Integer = lista.Count \ k
        Dim resto As Integer = lista.Count Mod k
        For j As Integer = 0 To lista.Count - 1
            Dim i As Integer = j Mod k
            If alFinal And j \ k = vueltasCompletas Then
                i = k - resto + i
            End If
            l(i).detalles.Add(nuevoDetalle(lista(j)))
        Next
        Return l
    End Function

    Private Shared Function puntosDePosicion(ByVal puntuacion As List(Of Integer), ByVal pos As Integer) As Integer
        If puntuacion Is Nothing OrElse pos > puntuacion.Count Then
            Return 0
        End If
        Return puntuacion(pos - 1)
    End Function
#End Region

#Region "Pilotos"
    ''' <summary>
    ''' Adds a driver to the day and returns it. A name already in the day throws.
    ''' </summary>
    Public Function añadirCorreCon(ByVal piloto As String, ByVal coche As String, ByVal dorsal As Integer) As CorreCon
        If buscarCorreCon(piloto) IsNot Nothing Then
            Throw New Exception("El piloto " & piloto & " ya está en la kedada.")
        End If
        Dim c As New CorreCon(piloto, coche, dorsal)
        corredores.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' Swaps driver i with the one above. Out of range or at the top: nothing happens.
    ''' </summary>
    Public Sub subeCorreCon(ByVal i As Integer)
        If i > 0 And i < corredores.Count Then
            Dim c As CorreCon = corredores(i)
            corredores(i) = corredores(i - 1)
            corredores(i - 1) = c
        End If
    End Sub

    Public Sub bajaCorreCon(ByVal i As Integer)
        If i >= 0 And i < corredores.Count - 1 Then
            Dim c As CorreCon = corredores(i)
            corredores(i) = corredores(i + 1)
            corredores(i + 1) = c
        End If
    End Sub

    ''' <summary>
    ''' Removes the driver from the day and from every heat of it.
    ''' </summary>
    Public Sub eliminarPilotoDeLaKedada(ByVal piloto As String)
        corredores.RemoveAll(Function(c) c.piloto.CompareTo(piloto) = 0)
        For Each l As List(Of Carrera) In {poles, semis, finales}
            For Each c As Carrera In l
                c.detalles.RemoveAll(Function(d) d.corredor.piloto.CompareTo(piloto) = 0)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Copies the drivers of another day (car and dorsal included). With porPoles they come in the
    ''' order of that day's pole times, and drivers without a time follow in their list order.
    ''' </summary>
    Public Sub cargarPilotosKedadaAnterior(ByVal kedadaAnterior As Kedada, ByVal porPoles As Boolean)
        Dim orden As New List(Of CorreCon)
        If porPoles Then
            For Each d As Detalle In kedadaAnterior.polesOrdenadas()
                If d.tiempo > 0 Then
                    Dim c As CorreCon = kedadaAnterior.buscarCorreCon(d.corredor.piloto)
                    orden.Add(IIf(c Is Nothing, d.corredor, c))
                End If
            Next
        End If
        orden.AddRange(kedadaAnterior.corredores)
        For Each c As CorreCon In orden
            If buscarCorreCon(c.piloto) Is Nothing Then
                corredores.Add(New CorreCon(c.piloto, c.coche, c.dorsal))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds every name of the list, skipping blank lines and names already in the day. A driver
    ''' of kedadaAnterior (may be Nothing) keeps his car and dorsal; the rest get "." and 0.
    ''' </summary>
    Public Sub cargarTodosLosPilotosDeLaLista(ByVal lista As List(Of String), ByVal kedadaAnterior As Kedada)
        For Each piloto As String In lista
            If piloto.Trim() = "" Then Continue For
            If buscarCorreCon(piloto) IsNot Nothing Then Continue For
            Dim anterior As CorreCon = Nothing
            If kedadaAnterior IsNot Nothing Then
                anterior = kedadaAnterior.buscarCorreCon(piloto)
            End If
            If anterior Is Nothing Then
                corredores.Add(New CorreCon(piloto, ".", 0))
            Else
                corredores.Add(New CorreCon(piloto, anterior.coche, anterior.dorsal))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts a driver into a heat (and into the day if he is new). The dorsal, when not 0, is the
    ''' one for this heat. A driver already in the heat throws.
    ''' </summary>
    Public Sub añadirCorredorACarrera(ByVal c As Carrera, ByVal piloto As String, ByVal coche As String, ByVal dorsal As Integer)
        For Each d As Detalle In c.detalles
            If d.corredor.piloto.CompareTo(piloto) = 0 Then
                Throw New Exception("El piloto " & piloto & " ya está en la " & c.nombre & ".")
            End If
        Next
        Dim cc As CorreCon = buscarCorreCon(piloto)
        If cc Is Nothing Then
            cc = añadirCorreCon(piloto, coche, dorsal)
        End If
        c.detalles.Add(New Detalle(New CorreCon(piloto, cc.coche, IIf(dorsal <> 0, dorsal, cc.dorsal))))
    End Sub

    Private Shared Sub cambiaPiloto(ByVal l As List(Of Carrera), ByVal piloto As String, ByVal origen As Integer, ByVal destino As Integer)
        Dim d As Detalle = l(origen).detalles.Find(Function(x) x.corredor.piloto.CompareTo(piloto) = 0)
        If d Is Nothing Then
            Throw New Exception("No encuentro al piloto " & piloto & " en la " & l(origen).nombre & ".")
        End If
        l(origen).detalles.Remove(d)
        l(destino).detalles.Add(d)
    End Sub

    ''' <summary>
    ''' Moves the driver's row, data included, to the end of another semi.
    ''' </summary>
    Public Sub cambiaPilotoDeSemi(ByVal piloto As String, ByVal origen As Integer, ByVal destino As Integer)
        cambiaPiloto(semis, piloto, origen, destino)
    End Sub

    Public Sub cambiaPilotoDeFinal(ByVal piloto As String, ByVal origen As Integer, ByVal destino As Integer)
        cambiaPiloto(finales, piloto, origen, destino)
    End Sub

    ''' <summary>
    ''' True when some row already has this dorsal. Dorsal 0 means none and is never repeated.
    ''' </summary>
    Public Function dorsalRepetido(ByVal detalles As List(Of Detalle), ByVal dorsal As Integer) As Boolean
        If dorsal = 0 Then Return False
        Return detalles.Exists(Function(d) d.corredor.dorsal = dorsal)
    End Function
#End Region

#Region "Preparar carreras"
    ''' <summary>
    ''' As many poles as needed so that nobody runs with more than pilotosPorCarrera and all run in
    ''' groups of equal size (one more at most). Directo: the list in blocks (first drivers in Pole
    ''' A); otherwise alternating (1st to A, 2nd to B…). The caller already forces directo in
    ''' finals mode.
    ''' </summary>
    Public Sub preparaPoles(ByVal pilotosPorCarrera As Integer, ByVal directo As Boolean, ByVal modofinales As Boolean)
        If corredores.Count = 0 Then
            Throw New Exception("No hay corredores en la kedada.")
        End If
        poles.Clear()
        If directo Then
            Dim lista As New List(Of Detalle)
            For Each c As CorreCon In corredores
                lista.Add(nuevoDetalle(c))
            Next
            poles.AddRange(cortarEnCarreras(lista, tamaños(lista.Count, pilotosPorCarrera, False), 1, "Pole "))
        Else
            Dim k As Integer = tamaños(corredores.Count, pilotosPorCarrera, False).Count
            poles.AddRange(repartirAlternando(corredores, k, False, 1, "Pole "))
        End If
    End Sub

    ''' <summary>
    ''' Semis from the pole ranking (without poles, from the driver list). Alternating deals the
    ''' ranking in turn (1st to Semi A, 2nd to Semi B…), directo in blocks. With
    ''' ultimosAlParedon ("Beneficios del Poleman") the drivers left over go to the last semis,
    ''' not to the first ones, so the poleman's semi is not the crowded one. With modofinales (finals
    ''' and endurance modes, "Preparar Manga Inicial") they are dealt into the finals instead: the
    ''' day's first manga.
    ''' </summary>
    Public Sub preparaSemis(ByVal pilotosPorCarrera As Integer, ByVal directo As Boolean, ByVal ultimosAlParedon As Boolean, ByVal modofinales As Boolean)
        Dim orden As New List(Of CorreCon)
        For Each d As Detalle In polesOrdenadas()
            Dim c As CorreCon = buscarCorreCon(d.corredor.piloto)
            orden.Add(IIf(c Is Nothing, d.corredor, c))
        Next
        For Each c As CorreCon In corredores
            If Not orden.Exists(Function(x) x.piloto.CompareTo(c.piloto) = 0) Then
                orden.Add(c)
            End If
        Next
        If orden.Count = 0 Then
            Throw New Exception("No hay corredores en la kedada.")
        End If
        Dim destino As List(Of Carrera) = IIf(modofinales, finales, semis)
        Dim tipo As Integer = IIf(modofinales, 3, 2)
        Dim prefijo As String = IIf(modofinales, "Final ", "Semi ")
        destino.Clear()
        Dim t As List(Of Integer) = tamaños(orden.Count, pilotosPorCarrera, ultimosAlParedon)
        If directo Then
            Dim lista As New List(Of Detalle)
            For Each c As CorreCon In orden
                lista.Add(nuevoDetalle(c))
            Next
            destino.AddRange(cortarEnCarreras(lista, t, tipo, prefijo))
        Else
            destino.AddRange(repartirAlternando(orden, t.Count, ultimosAlParedon, tipo, prefijo))
        End If
    End Sub

    ''' <summary>
    ''' All semi drivers ranked together, by laps (pasarPorVueltas) or by average, and cut into
    ''' finals of equal size: the best go to Final A. Inside a final the lanes follow the laps done
    ''' in the semis (ordenarPorVueltasEnSemi) or the pole times.
    ''' </summary>
    Public Sub preparaFinales(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal ordenarPorVueltasEnSemi As Boolean)
        Dim ranking As List(Of Detalle) = ordenar(detallesDe(semis), pasarPorVueltas)
        If ranking.Count = 0 Then
            Throw New Exception("No hay pilotos en las semis.")
        End If
        Dim ordenPole As List(Of Detalle) = polesOrdenadas()
        finales.Clear()
        For Each c As Carrera In cortarEnCarreras(ranking, tamaños(ranking.Count, pilotosPorCarrera, False), 3, "Final ")
            Dim orden As IEnumerable(Of Detalle)
            If ordenarPorVueltasEnSemi Then
                orden = c.detalles.OrderByDescending(Function(d) d.vueltas)
            Else
                orden = c.detalles.OrderBy(Function(d) posicionEnPole(ordenPole, d.corredor.piloto))
            End If
            Dim f As New Carrera(3, c.nombre)
            For Each d As Detalle In orden
                f.detalles.Add(nuevoDetalle(d.corredor))
            Next
            finales.Add(f)
        Next
    End Sub

    ''' <summary>
    ''' Place in the pole ranking; a driver without a pole time goes after all who have one.
    ''' </summary>
    Private Shared Function posicionEnPole(ByVal ordenPole As List(Of Detalle), ByVal piloto As String) As Integer
        Dim i As Integer = ordenPole.FindIndex(Function(d) d.tiempo > 0 And d.corredor.piloto.CompareTo(piloto) = 0)
        If i < 0 Then Return Integer.MaxValue
        Return i
    End Function

    ''' <summary>
    ''' Every pole row, fastest first (ties by the instant of the lap); rows without a time last.
    ''' </summary>
    Public Function polesOrdenadas() As List(Of Detalle)
        Return detallesDe(poles).OrderBy(Function(d) d.tiempo <= 0).ThenBy(Function(d) d.tiempo).ThenBy(Function(d) d.instanteVRC).ToList()
    End Function

    ''' <summary>
    ''' Every semi row, most laps first, then the lower average. Never throws. A day without semis
    ''' (a manga, whose heats are finals) ranks its finals.
    ''' </summary>
    Public Function semisOrdenadas() As List(Of Detalle)
        Return detallesDe(IIf(semis.Count > 0, semis, finales)).OrderByDescending(Function(d) d.vueltas).ThenBy(Function(d) d.promedio <= 0).ThenBy(Function(d) d.promedio).ToList()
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

    ''' <summary>
    ''' Championship: the first round, num races (in semis) with the drivers dealt in turn.
    ''' </summary>
    Public Sub preparaRondaInicial(ByVal pilotosPorCarrera As Integer, ByVal num As Integer)
        If corredores.Count = 0 Then
            Throw New Exception("No hay corredores en la kedada.")
        End If
        If corredores.Count > num * pilotosPorCarrera Then
            Throw New Exception("Hay " & corredores.Count & " pilotos y en " & num & " carreras sólo caben " & num * pilotosPorCarrera & ".")
        End If
        semis.Clear()
        semis.AddRange(repartirAlternando(corredores, Math.Min(num, corredores.Count), False, 2, "Semi "))
    End Sub

    ''' <summary>
    ''' Championship, "Pasar de Ronda": the races of this round are ranked together. With one race
    ''' left, that ranking becomes this day's final and the championship ends. Otherwise the
    ''' better half goes on to a new round (next number, half as many races) and the rest are kept,
    ''' ranked, in the final of a day numbered negative, placed between the two rounds.
    ''' </summary>
    Public Sub pasarRonda(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal comp As Competicion)
        If semis.Count = 0 Then
            Throw New Exception("No hay carreras en esta ronda.")
        End If
        If finales.Count > 0 Then
            Throw New Exception("Esta ronda ya está pasada.")
        End If
        Dim ranking As List(Of Detalle) = ordenar(detallesDe(semis), pasarPorVueltas)
        If semis.Count = 1 Then
            Dim f As New Carrera(3, "Final A")
            For Each d As Detalle In ranking
                f.detalles.Add(copiaDetalle(d))
            Next
            finales.Add(f)
            Return
        End If

        Dim nCarreras As Integer = semis.Count \ 2
        Dim pasan As Integer = Math.Min(ranking.Count \ 2, nCarreras * pilotosPorCarrera)

        Dim eliminados As New Kedada(fecha, -Math.Abs(nKedada))
        Dim fe As New Carrera(3, "Final A")
        For Each d As Detalle In ranking.Skip(pasan)
            eliminados.corredores.Add(New CorreCon(d.corredor.piloto, d.corredor.coche, d.corredor.dorsal))
            fe.detalles.Add(copiaDetalle(d))
        Next
        eliminados.finales.Add(fe)

        Dim siguiente As New Kedada(fecha, Math.Abs(nKedada) + 1)
        For Each d As Detalle In ranking.Take(pasan)
            siguiente.corredores.Add(New CorreCon(d.corredor.piloto, d.corredor.coche, d.corredor.dorsal))
        Next
        siguiente.semis.AddRange(repartirAlternando(siguiente.corredores, Math.Min(nCarreras, pasan), False, 2, "Semi "))

        Dim i As Integer = comp.dias.IndexOf(Me)
        comp.dias.Insert(i + 1, eliminados)
        comp.dias.Insert(i + 2, siguiente)
    End Sub

    ''' <summary>
    ''' Finals mode, "Pasar de Manga": a new manga (next number, same drivers) whose finals are
    ''' formed from this manga's results, ranked together by laps or by average: the best go to
    ''' Final A.
    ''' </summary>
    Public Sub pasarManga(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal comp As Competicion)
        If finales.Count = 0 Then
            Throw New Exception("No hay finales en esta manga.")
        End If
        nuevaManga(ordenar(detallesDe(finales), pasarPorVueltas), pilotosPorCarrera, comp)
    End Sub

    ''' <summary>
    ''' Discontinuous endurance, "Pasar de Manga": like pasarManga, but the drivers are ranked by the
    ''' laps they have done in every manga so far (annulled ones left out).
    ''' </summary>
    Public Sub pasarMangaResistencia(ByVal pilotosPorCarrera As Integer, ByVal pasarPorVueltas As Boolean, ByVal comp As Competicion)
        If finales.Count = 0 Then
            Throw New Exception("No hay finales en esta manga.")
        End If
        Dim hasta As Integer = comp.dias.IndexOf(Me)
        Dim ranking As List(Of Detalle) = totalesDeVueltas(comp.dias.Take(hasta + 1))
        nuevaManga(ranking, pilotosPorCarrera, comp)
    End Sub

    Private Sub nuevaManga(ByVal ranking As List(Of Detalle), ByVal pilotosPorCarrera As Integer, ByVal comp As Competicion)
        Dim siguiente As New Kedada(fecha, Math.Abs(nKedada) + 1)
        For Each c As CorreCon In corredores
            siguiente.corredores.Add(New CorreCon(c.piloto, c.coche, c.dorsal))
        Next
        Dim lista As New List(Of Detalle)
        For Each d As Detalle In ranking
            lista.Add(nuevoDetalle(d.corredor))
            If siguiente.buscarCorreCon(d.corredor.piloto) Is Nothing Then
                siguiente.corredores.Add(New CorreCon(d.corredor.piloto, d.corredor.coche, d.corredor.dorsal))
            End If
        Next
        siguiente.finales.AddRange(cortarEnCarreras(lista, tamaños(lista.Count, pilotosPorCarrera, False), 3, "Final "))
        comp.dias.Add(siguiente)
    End Sub

    ''' <summary>
    ''' One row per driver, new Detalle whose vueltas is his total over the days given, most laps
    ''' first (equal totals keep the order of first appearance). Annulled days count only when
    ''' conAnuladas; the finals only when conFinales.
    ''' </summary>
    Private Shared Function totalesDeVueltas(ByVal dias As IEnumerable(Of Kedada), Optional ByVal conAnuladas As Boolean = False, Optional ByVal conFinales As Boolean = True) As List(Of Detalle)
        Dim totales As New List(Of Detalle)
        For Each k As Kedada In dias
            If k.anulada And Not conAnuladas Then Continue For
            For Each d As Detalle In detallesDe(k.semis).Concat(detallesDe(k.finales).Where(Function(x) conFinales))
                Dim t As Detalle = totales.Find(Function(x) x.corredor.piloto.CompareTo(d.corredor.piloto) = 0)
                If t Is Nothing Then
                    t = New Detalle(New CorreCon(d.corredor.piloto, d.corredor.coche, d.corredor.dorsal))
                    totales.Add(t)
                End If
                t.vueltas += d.vueltas
            Next
        Next
        Return totales.OrderByDescending(Function(x) x.vueltas).ToList()
    End Function

    ''' <summary>
    ''' Bomilcar's way, "Calcular Resultados": every semi driver ranked together and cut into
    ''' finals, each row keeping its semi data, so the finals come out already run and scoring them
    ''' gives the overall order.
    ''' </summary>
    Public Sub calcularResultadosModoBomilcar(ByVal pilotosPorCarrera As Integer)
        Dim ranking As List(Of Detalle) = ordenarPorVueltas(detallesDe(semis))
        If ranking.Count = 0 Then
            Throw New Exception("No hay pilotos en las carreras.")
        End If
        Dim lista As New List(Of Detalle)
        For Each d As Detalle In ranking
            lista.Add(copiaDetalle(d))
        Next
        finales.Clear()
        finales.AddRange(cortarEnCarreras(lista, tamaños(lista.Count, pilotosPorCarrera, False), 3, "Final "))
    End Sub

    ''' <summary>
    ''' Makes this day stand for the whole endurance competition: the winner is the leader on laps
    ''' over every day, the fastest race lap is the best of every day, and the grand chelem is the
    ''' one stored in lideroTodasLasVueltasDeKedada.
    ''' </summary>
    Public Sub esDeResistencia(ByVal comp As Competicion)
        compResistencia = comp
    End Sub

    ''' <summary>
    ''' Finals mode: loads the finals from a race file as fExportPCLAP writes it (a header line,
    ''' then per driver: heat, lane, driver, team, car, end lap, fuel, fuel max, tab-separated).
    ''' One final per heat number, the lowest being Final A; drivers in lane order, an empty lane
    ''' kept as NOPILOTO. Every driver is added to the day too.
    ''' </summary>
    Public Sub cargarFinales(ByVal ruta As String)
        Dim filas As New List(Of String())
        Using sr As New StreamReader(ruta)
            Dim linea As String = sr.ReadLine()
            linea = sr.ReadLine()
            While linea IsNot Nothing
                If linea.Trim() <> "" Then
                    Dim v() As String = linea.Split(ControlChars.Tab)
                    If v.Length < 3 Then
                        Throw New Exception("Línea incorrecta en el archivo de carreras: " & linea)
                    End If
                    filas.Add(v)
                End If
                linea = sr.ReadLine()
            End While
        End Using
        If filas.Count = 0 Then
            Throw New Exception("No hay pilotos en el archivo de carreras.")
        End If

        finales.Clear()
        Dim i As Integer = 0
        For Each grupo In filas.GroupBy(Function(v) CInt(v(0))).OrderBy(Function(g) g.Key)
            Dim f As New Carrera(3, "Final " & letra(i))
            Dim carril As Integer = 1
            For Each v As String() In grupo.OrderBy(Function(x) CInt(x(1)))
                While carril < CInt(v(1))
                    f.detalles.Add(New Detalle(New CorreCon(NOPILOTO, ".", 0)))
                    carril += 1
                End While
                Dim coche As String = "."
                If v.Length > 4 AndAlso v(4).Trim() <> "" Then coche = v(4).Trim()
                Dim piloto As String = v(2).Trim()
                Dim cc As CorreCon = buscarCorreCon(piloto)
                If cc Is Nothing Then
                    cc = añadirCorreCon(piloto, coche, 0)
                End If
                Dim d As Detalle = nuevoDetalle(cc)
                Dim gasolina As Double
                If v.Length > 6 AndAlso Double.TryParse(v(6), gasolina) Then d.gasolina = gasolina
                f.detalles.Add(d)
                carril += 1
            Next
            finales.Add(f)
            i += 1
        Next
    End Sub
#End Region

#Region "Puntuación"
    ''' <summary>
    ''' The order of one heat after penalties: -100X drops X places, -8888 (abandono) goes after
    ''' those who finished, -9999 (último) goes last. -8889 (malaleche) is not classified and
    ''' comes back in noClasificados.
    ''' </summary>
    Private Shared Function clasificar(ByVal detalles As IEnumerable(Of Detalle), ByVal noClasificados As List(Of Detalle)) As List(Of Detalle)
        Dim acaban As New List(Of Detalle)
        Dim abandonos As New List(Of Detalle)
        Dim ultimos As New List(Of Detalle)
        For Each d As Detalle In ordenarPorVueltas(detalles.Where(Function(x) esPiloto(x)))
            Select Case d.penalizacion
                Case -8889
                    noClasificados.Add(d)
                Case -8888
                    abandonos.Add(d)
                Case -9999
                    ultimos.Add(d)
                Case Else
                    acaban.Add(d)
            End Select
        Next
        For Each d As Detalle In acaban.Where(Function(x) x.penalizacion < -1000 And x.penalizacion > -1999).ToList()
            Dim i As Integer = acaban.IndexOf(d)
            acaban.RemoveAt(i)
            acaban.Insert(Math.Min(i - (d.penalizacion + 1000), acaban.Count), d)
        Next
        acaban.AddRange(abandonos)
        acaban.AddRange(ultimos)
        Return acaban
    End Function

    Private Function bonus(ByVal d As Detalle, ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer) As Integer
        Dim b As Integer = 0
        Dim dp As Detalle = detallePole
        If dp IsNot Nothing AndAlso dp.corredor.piloto.CompareTo(d.corredor.piloto) = 0 Then b += puntosPorPole
        Dim dv As Detalle = detalleVRKedada
        If dv IsNot Nothing AndAlso dv.corredor.piloto.CompareTo(d.corredor.piloto) = 0 Then b += puntosPorVRC
        Return b
    End Function

    ''' <summary>
    ''' Rows {Detalle, puntos, posición} for the classified drivers from position desde on, then
    ''' rows {Detalle, 0, 8889} for those not classified.
    ''' </summary>
    Private Function filas(ByVal l As List(Of Object), ByVal clasificados As List(Of Detalle), ByVal desde As Integer,
                           ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer) As Integer
        Dim pos As Integer = desde
        For Each d As Detalle In clasificados
            l.Add(New Object() {d, puntosDePosicion(puntuacion, pos) + bonus(d, puntosPorPole, puntosPorVRC), pos})
            pos += 1
        Next
        Return pos
    End Function

    Private Shared Sub filasNoClasificados(ByVal l As List(Of Object), ByVal noClasificados As List(Of Detalle))
        For Each d As Detalle In noClasificados
            l.Add(New Object() {d, 0, 8889})
        Next
    End Sub

    ''' <summary>
    ''' Normal mode. The finals, Final A first, each ranked after its penalties, with positions
    ''' running on from one final to the next. Points from the table by position (0 past its end)
    ''' plus the pole and fastest-race-lap bonuses. Empty until Final A has run.
    ''' </summary>
    Public Function puntuarFinales(ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer) As List(Of Object)
        Dim l As New List(Of Object)
        If finales.Count = 0 OrElse Not finales(0).yaCorrida Then Return l
        Dim noClasificados As New List(Of Detalle)
        Dim pos As Integer = 1
        For Each f As Carrera In finales
            pos = filas(l, clasificar(f.detalles, noClasificados), pos, puntuacion, puntosPorPole, puntosPorVRC)
        Next
        filasNoClasificados(l, noClasificados)
        Return l
    End Function

    ''' <summary>
    ''' Finals mode: every final that has run is ranked on its own, positions from 1 in each.
    ''' </summary>
    Public Function puntuarFinalesIndividuales(ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer, ByVal puntosPorVRC As Integer) As List(Of Object)
        Dim l As New List(Of Object)
        For Each f As Carrera In finales
            If f.yaCorrida Then
                Dim noClasificados As New List(Of Detalle)
                filas(l, clasificar(f.detalles, noClasificados), 1, puntuacion, puntosPorPole, puntosPorVRC)
                filasNoClasificados(l, noClasificados)
            End If
        Next
        Return l
    End Function

    ''' <summary>
    ''' Championship: all the drivers of the finals ranked together, positions 1 to N.
    ''' </summary>
    Public Function puntuarFinalesConjuntas(ByVal puntuacion As List(Of Integer), ByVal puntosPorPole As Integer) As List(Of Object)
        Dim l As New List(Of Object)
        Dim noClasificados As New List(Of Detalle)
        filas(l, clasificar(detallesDe(finales), noClasificados), 1, puntuacion, puntosPorPole, 0)
        filasNoClasificados(l, noClasificados)
        Return l
    End Function

    ''' <summary>
    ''' Discontinuous endurance: drivers ranked by their laps over every day of comp, points from
    ''' comp's table plus its pole and fastest-lap bonuses. Row item 0 is a new Detalle whose
    ''' vueltas is the total. This day then stands for comp (esDeResistencia).
    ''' </summary>
    Public Function puntuarResistencia(ByVal comp As Competicion) As List(Of Object)
        esDeResistencia(comp)
        Dim l As New List(Of Object)
        filas(l, totalesDeVueltas(comp.dias), 1, comp.dameLaPuntuación(), comp.getConfig().puntosPorPole, comp.getConfig().puntosPorVRC)
        Return l
    End Function

    ''' <summary>
    ''' Summary days of a metacompetition hold each driver's points in promedio: rows
    ''' {Detalle, puntos, posición} of finales(0), most points first. The day's winner is then
    ''' the points leader.
    ''' </summary>
    Public Function noPuntuarResumenes() As List(Of Object)
        esResumen = True
        Dim l As New List(Of Object)
        If finales.Count = 0 Then Return l
        Dim pos As Integer = 1
        For Each d As Detalle In finales(0).detalles.OrderByDescending(Function(x) x.promedio)
            l.Add(New Object() {d, CInt(d.promedio), pos})
            pos += 1
        Next
        Return l
    End Function

    ''' <summary>
    ''' The fastest pole time, Nothing when there is none.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property detallePole As Detalle
        Get
            Dim l As List(Of Detalle) = polesOrdenadas()
            If l.Count = 0 OrElse l(0).tiempo <= 0 Then Return Nothing
            Return l(0)
        End Get
    End Property

    ''' <summary>
    ''' The day's winner: first of Final A after penalties, Nothing until it has run. On a summary
    ''' day the points leader; on the endurance day the leader on laps over the competition.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property detalleCarrera As Detalle
        Get
            If compResistencia IsNot Nothing Then
                Dim t As List(Of Detalle) = totalesDeVueltas(compResistencia.dias)
                If t.Count = 0 Then Return Nothing
                Return t(0)
            End If
            If finales.Count = 0 Then Return Nothing
            If esResumen Then
                Return finales(0).detalles.OrderByDescending(Function(x) x.promedio).FirstOrDefault()
            End If
            If Not finales(0).yaCorrida Then Return Nothing
            Dim l As List(Of Detalle) = clasificar(finales(0).detalles, New List(Of Detalle))
            If l.Count = 0 Then Return Nothing
            Return l(0)
        End Get
    End Property

    ''' <summary>
    ''' The fastest race lap of the day (semis and finals), ties by the instant of the lap. On the
    ''' endurance day, the fastest over the competition.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property detalleVRKedada As Detalle
        Get
            Dim dias As IEnumerable(Of Kedada) = {Me}
            If compResistencia IsNot Nothing Then
                dias = compResistencia.dias.Where(Function(k) Not k.anulada)
            End If
            Dim l As New List(Of Detalle)
            For Each k As Kedada In dias
                l.AddRange(detallesDe(k.semis))
                l.AddRange(detallesDe(k.finales))
            Next
            Return l.Where(Function(d) d.tiempo > 0).OrderBy(Function(d) d.tiempo).ThenBy(Function(d) d.instanteVRC).FirstOrDefault()
        End Get
    End Property

    ''' <summary>
    ''' The driver with pole, victory and fastest race lap who also led every lap (of the day, or
    ''' else of Final A); "" when nobody did. On the endurance day, lideroTodasLasVueltasDeKedada.
    ''' </summary>
    Public Function granChelem() As String
        If compResistencia IsNot Nothing Then
            Return lideroTodasLasVueltasDeKedada
        End If
        Dim dc As Detalle = detalleCarrera
        Dim dp As Detalle = detallePole
        Dim dv As Detalle = detalleVRKedada
        If dc Is Nothing Or dp Is Nothing Or dv Is Nothing Then Return ""
        Dim piloto As String = dc.corredor.piloto
        Dim lider As String = lideroTodasLasVueltasDeKedada
        If String.IsNullOrEmpty(lider) Then lider = finales(0).lideroTodasLasVueltas
        If dp.corredor.piloto.CompareTo(piloto) = 0 And dv.corredor.piloto.CompareTo(piloto) = 0 And
            String.Compare(lider, piloto) = 0 Then
            Return piloto
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The winner's name, "" when there is none.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property Ganador As String
        Get
            Dim d As Detalle = detalleCarrera
            If d Is Nothing Then Return ""
            Return d.corredor.piloto
        End Get
    End Property

    ''' <summary>
    ''' Rows {piloto, vueltas} with each driver's laps in the day's races: the semis, and the finals
    ''' but in championship and Bomilcar mode, whose finals rank the races (pasarRonda,
    ''' calcularResultadosModoBomilcar) and are not raced.
    ''' </summary>
    Public Function calcularTotalVueltas(ByVal comp As Competicion) As List(Of Object)
        Dim l As New List(Of Object)
        For Each d As Detalle In totalesDeVueltas({Me}, True, Not (comp.modoCampeonato Or comp.modoBomilcar))
            l.Add(New Object() {d.corredor.piloto, d.vueltas})
        Next
        Return l
    End Function
#End Region

End Class
