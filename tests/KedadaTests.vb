''' <summary>
''' Drivers and heats of a day (Kedada and Carrera): preparing poles, semis and finals with each
''' option, the steps of the other modes, loading finals, and the edits of a heat.
''' </summary>
Public Class KedadaTests

    ''' <summary>
    ''' Every day built here has the same date and number 23, which is why pasarManga's next day is
    ''' 24. Drivers get car "." and no dorsal argument, and later asserts read that dorsal as 0.
    ''' </summary>
    Private Shared Function Dia(ParamArray nombres As String()) As Kedada
        Dim k As New Kedada(#10/10/2010#, 23)
        For Each n In nombres
            k.corredores.Add(New CorreCon(n, "."))
        Next
        Return k
    End Function

    Private Shared Function Pilotos(c As Carrera) As String()
        Return c.detalles.Select(Function(d) d.corredor.piloto).ToArray()
    End Function

    ''' <summary>The day's laps per driver as "name laps", from calcularTotalVueltas.</summary>
    Private Shared Function Vueltas(k As Kedada, comp As Competicion) As String()
        ' Takes the first two items of each row, name and laps, and joins them with a space. A
        ' Double of 50 becomes "50", so the expected strings carry no decimals.
        Return k.calcularTotalVueltas(comp).Select(Function(f) CStr(f(0) & " " & f(1))).ToArray()
    End Function

    Private Shared Function Heat(nombre As String, ParamArray filas As Object()) As Carrera
        ' filas: pairs of driver name and laps.
        Dim c As New Carrera(3, nombre)
        ' Reads filas two at a time, so an odd count throws on filas(i + 1). Name and laps are
        ' passed as Object and rely on implicit conversion into CorreCon and Detalle.
        For i = 0 To filas.Length - 1 Step 2
            c.detalles.Add(New Detalle(New CorreCon(filas(i), "."), filas(i + 1)))
        Next
        Return c
    End Function

    ''' <summary>The day of probarClases (fCarreraSlot.Competicion.vb) up to the semis run, with 3 per heat.</summary>
    Private Shared Function DiaDeProbarClases() As Kedada
        Dim k = Dia("Rayo", "Cometa", "Turbo", "Nitro", "Pistón", "Bujía")
        k.preparaPoles(3, True, False)
        ' The pole ranking by time is Rayo 11.51, Turbo 11.98, Pistón 12.06, Bujía 12.22, Nitro
        ' 12.37, Cometa 12.42. Blocks of 3 put the first three listed in Pole A and the other
        ' three in Pole B.
        k.poles(0).detalles(0).tiempo = 11.51
        k.poles(0).detalles(1).tiempo = 12.42
        k.poles(0).detalles(2).tiempo = 11.98
        k.poles(1).detalles(0).tiempo = 12.37
        k.poles(1).detalles(1).tiempo = 12.06
        k.poles(1).detalles(2).tiempo = 12.22
        k.preparaSemis(3, False, False, False)
        ' Semi laps overall are Nitro 45.9, Bujía 42.35, Pistón 42.15, Cometa 40.8, Rayo 40.05,
        ' Turbo 39.55. The decimals keep any two drivers from tying.
        k.semis(0).detalles(0).vueltas = 40.05
        k.semis(0).detalles(1).vueltas = 42.15
        k.semis(0).detalles(2).vueltas = 45.9
        k.semis(1).detalles(0).vueltas = 39.55
        k.semis(1).detalles(1).vueltas = 42.35
        k.semis(1).detalles(2).vueltas = 40.8
        Return k
    End Function

    <Fact>
    Public Sub ElDiaDeProbarClasesDaDosPolesDosSemisYDosFinales()
        Dim k = DiaDeProbarClases()
        Assert.Equal({"Pole A", "Pole B"}, k.poles.Select(Function(c) c.nombre).ToArray())
        Assert.Equal({"Rayo", "Cometa", "Turbo"}, Pilotos(k.poles(0)))
        Assert.Equal({"Nitro", "Pistón", "Bujía"}, Pilotos(k.poles(1)))
        ' The fastest pole time, Rayo's 11.51, gives the day's pole detail.
        Assert.Equal("Rayo", k.detallePole.corredor.piloto)
        ' Semis dealt in turn from the pole ranking: Rayo, Turbo, Pistón, Bujía, Nitro, Cometa.
        Assert.Equal({"Rayo", "Pistón", "Nitro"}, Pilotos(k.semis(0)))
        Assert.Equal({"Turbo", "Bujía", "Cometa"}, Pilotos(k.semis(1)))

        ' The top three by laps, Nitro, Bujía and Pistón, form Final A, laned Pistón 12.06, Bujía
        ' 12.22, Nitro 12.37. Final B takes Cometa, Rayo and Turbo, laned Rayo 11.51, Turbo 11.98,
        ' Cometa 12.42.
        k.preparaFinales(3, False, False)
        ' No averages, so laps decide; inside each final the lanes follow the pole times.
        Assert.Equal({"Final A", "Final B"}, k.finales.Select(Function(c) c.nombre).ToArray())
        Assert.Equal({"Pistón", "Bujía", "Nitro"}, Pilotos(k.finales(0)))
        Assert.Equal({"Rayo", "Turbo", "Cometa"}, Pilotos(k.finales(1)))
        ' Freshly prepared finals start as not yet run.
        Assert.False(k.finales(0).yaCorrida)
    End Sub

    <Fact>
    Public Sub OrdenarFinalesPorVueltasEnSemiCambiaLosCarriles()
        Dim k = DiaDeProbarClases()
        ' With the third argument True, each final is laned by semi laps instead: Nitro 45.9,
        ' Bujía 42.35, Pistón 42.15, then Cometa 40.8, Rayo 40.05, Turbo 39.55.
        k.preparaFinales(3, False, True)
        Assert.Equal({"Nitro", "Bujía", "Pistón"}, Pilotos(k.finales(0)))
        Assert.Equal({"Cometa", "Rayo", "Turbo"}, Pilotos(k.finales(1)))
    End Sub

    <Fact>
    Public Sub PolesEnBloquesOAlternadasConGruposIguales()
        Dim k = Dia("A", "B", "C", "D", "E", "F", "G")
        ' In blocks, seven drivers in heats of at most 3 make groups of 3, 2 and 2 rather than 3,
        ' 3 and 1, filled in list order.
        k.preparaPoles(3, True, False)
        Assert.Equal({"A", "B", "C"}, Pilotos(k.poles(0)))
        Assert.Equal({"D", "E"}, Pilotos(k.poles(1)))
        Assert.Equal({"F", "G"}, Pilotos(k.poles(2)))
        k.borrarPoles()
        ' Alternated, the drivers are dealt one per heat in turn: A to the first, B to the second,
        ' C to the third, then D back to the first.
        k.preparaPoles(3, False, False)
        Assert.Equal({"A", "D", "G"}, Pilotos(k.poles(0)))
        Assert.Equal({"B", "E"}, Pilotos(k.poles(1)))
        Assert.Equal({"C", "F"}, Pilotos(k.poles(2)))
    End Sub

    <Fact>
    Public Sub BeneficiosDelPolemanLlevanLosQueSobranALasUltimasSemis()
        Dim k = Dia("A", "B", "C", "D", "E", "F", "G")
        ' A heat size of 8 fits all seven drivers into one pole, and times 10 to 16 rank them A to
        ' G.
        k.preparaPoles(8, True, False)
        For i = 0 To 6
            k.poles(0).detalles(i).tiempo = 10 + i
        Next
        ' Without the third option, the seven are dealt in ranking order into three semis, so the
        ' spare driver G lands in Semi A with A and D.
        k.preparaSemis(3, False, False, False)
        Assert.Equal({"A", "D", "G"}, Pilotos(k.semis(0)))
        ' With it, the first semis get two drivers each and the spare, G, goes to the last one
        ' with C and F.
        k.preparaSemis(3, False, True, False)
        Assert.Equal({"A", "D"}, Pilotos(k.semis(0)))
        Assert.Equal({"B", "E"}, Pilotos(k.semis(1)))
        Assert.Equal({"C", "F", "G"}, Pilotos(k.semis(2)))
    End Sub

    <Fact>
    Public Sub LaRepescaPasaPorVueltasOPorPromedio()
        ' Without poles the semis come from the driver list: Semi A = P1, P3 and Semi B = P2, P4.
        Dim k = Dia("P1", "P2", "P3", "P4")
        k.preparaSemis(2, False, False, False)
        ' Each pair is laps and average. With the second argument True, laps rank the drivers,
        ' putting P1 30 and P2 29 in Final A. With False, averages rank them, lowest first: P2 5.0
        ' and P3 5.5 in Final A, P1 6.0 and P4 7.0 in Final B, even though P1 did the most laps.
        Dim datos = New Dictionary(Of String, Double()) From {
            {"P1", {30, 6.0}}, {"P2", {29, 5.0}}, {"P3", {28, 5.5}}, {"P4", {27, 7.0}}}
        For Each d In k.semis.SelectMany(Function(c) c.detalles)
            d.vueltas = datos(d.corredor.piloto)(0)
            d.promedio = datos(d.corredor.piloto)(1)
        Next
        k.preparaFinales(2, True, False)
        Assert.Equal({"P1", "P2"}, Pilotos(k.finales(0)))
        k.preparaFinales(2, False, False)
        Assert.Equal({"P2", "P3"}, Pilotos(k.finales(0)))
        Assert.Equal({"P1", "P4"}, Pilotos(k.finales(1)))
    End Sub

    <Fact>
    Public Sub CampeonatoRondaInicialYPasarDeRondaHastaLaFinal()
        Dim comp As New Competicion("Copa", False) With {.modoCampeonato = True}
        Dim k = Dia("A", "B", "C", "D", "E", "F")
        k.nKedada = 1
        comp.dias.Add(k)
        ' With 2 as the first argument the six drivers are refused with an exception. With 3 they
        ' are dealt in turn, giving A, C and E in the first heat.
        Assert.Throws(Of Exception)(Sub() k.preparaRondaInicial(2, 2))
        k.preparaRondaInicial(3, 2)
        Assert.Equal({"A", "C", "E"}, Pilotos(k.semis(0)))
        Dim laps = New Dictionary(Of String, Double) From {{"A", 50}, {"B", 49}, {"C", 48}, {"D", 47}, {"E", 46}, {"F", 45}}
        For Each d In k.semis.SelectMany(Function(c) c.detalles)
            d.vueltas = laps(d.corredor.piloto)
        Next

        ' Laps rank A 50 down to F 45, so the cut falls between C 48 and D 47. The day numbered -1
        ' is inserted in comp.dias before the new day 2.
        k.pasarRonda(3, True, comp)
        ' The eliminated stay ranked in the final of a day numbered negative; the best half go on.
        Assert.Equal({1, -1, 2}, comp.dias.Select(Function(x) x.nKedada).ToArray())
        Assert.Equal({"D", "E", "F"}, Pilotos(comp.dias(1).finales(0)))
        Dim ronda2 = comp.dias(2)
        Assert.Equal({"A", "B", "C"}, Pilotos(ronda2.semis(0)))

        ronda2.semis(0).detalles(0).vueltas = 51
        ronda2.semis(0).detalles(1).vueltas = 50
        ronda2.semis(0).detalles(2).vueltas = 52
        ' With three drivers left in heats of 3, no new day is added. The semi's laps, C 52, A 51,
        ' B 50, become the order of the final.
        ronda2.pasarRonda(3, True, comp)
        Assert.Equal(3, comp.dias.Count)
        Assert.Equal({"C", "A", "B"}, Pilotos(ronda2.finales(0)))
        ' Each race's laps count once, in its round; the finals only rank them.
        Assert.Equal({"A 50", "B 49", "C 48", "D 47", "E 46", "F 45"}, Vueltas(k, comp))
        Assert.Empty(Vueltas(comp.dias(1), comp))
        Assert.Equal({"C 52", "A 51", "B 50"}, Vueltas(ronda2, comp))
        ' A's total is 50 laps in round 1 plus 51 in round 2; the day numbered -1 adds nothing.
        Assert.Equal(101.0, comp.calculaTotalVueltas("A"))
    End Sub

    <Fact>
    Public Sub PasarDeMangaFormaLasFinalesConLosResultados()
        Dim comp As New Competicion("Finales", False)
        Dim k = Dia("A", "B", "C", "D")
        k.finales.Add(Heat("Final A", "A", 30.0, "B", 31.0))
        k.finales.Add(Heat("Final B", "C", 35.0, "D", 29.0))
        comp.dias.Add(k)
        ' Laps across both finals rank C 35, B 31, A 30, D 29. Heats of 2 give the new day C, B
        ' and A, D, numbered 23 + 1 and carrying all four drivers.
        k.pasarManga(2, True, comp)
        Dim m2 = comp.dias(1)
        Assert.Equal(24, m2.nKedada)
        Assert.Equal(4, m2.corredores.Count)
        Assert.Equal({"C", "B"}, Pilotos(m2.finales(0)))
        Assert.Equal({"A", "D"}, Pilotos(m2.finales(1)))
        Assert.False(m2.finales(0).yaCorrida)
    End Sub

    <Fact>
    Public Sub PasarDeMangaEnResistenciaOrdenaPorVueltasAcumuladas()
        Dim comp As New Competicion("Resistencia", False)
        Dim k = Dia("A", "B", "C")
        k.finales.Add(Heat("Final A", "A", 30.0, "B", 31.0, "C", 28.0))
        comp.dias.Add(k)
        ' After one manga, B 31, A 30 and C 28 fill heats of 2: B and A together, then C alone.
        k.pasarMangaResistencia(2, True, comp)
        Dim m2 = comp.dias(1)
        Assert.Equal({"B", "A"}, Pilotos(m2.finales(0)))
        Assert.Equal({"C"}, Pilotos(m2.finales(1)))
        m2.finales(0).cambiaVueltasEnCarrera("B", 28)
        m2.finales(0).cambiaVueltasEnCarrera("A", 22)
        m2.finales(1).cambiaVueltasEnCarrera("C", 30)
        ' Totals B 59, C 58, A 52 (this manga alone would give C, B, A).
        m2.pasarMangaResistencia(2, True, comp)
        Assert.Equal({"B", "C"}, Pilotos(comp.dias(2).finales(0)))
        Assert.Equal({"A"}, Pilotos(comp.dias(2).finales(1)))
    End Sub

    <Fact>
    Public Sub BomilcarCalculaLasFinalesYaCorridasConElOrdenGeneral()
        Dim k = Dia("P1", "P2", "P3", "P4")
        k.preparaSemis(2, False, False, False)
        Dim laps = New Dictionary(Of String, Double) From {{"P1", 30}, {"P2", 31}, {"P3", 33}, {"P4", 29}}
        For Each d In k.semis.SelectMany(Function(c) c.detalles)
            d.vueltas = laps(d.corredor.piloto)
        Next
        ' The semis are dealt as in the repesca test, P1 and P3, then P2 and P4. The finals are
        ' filled by overall laps without being raced: P3 33 and P2 31 in Final A, P1 30 and P4 29
        ' in Final B.
        k.calcularResultadosModoBomilcar(2)
        Assert.Equal({"P3", "P2"}, Pilotos(k.finales(0)))
        Assert.Equal({"P1", "P4"}, Pilotos(k.finales(1)))
        ' Points 10, 8, 6, 4 with the other two arguments at 0. Each returned row holds the
        ' Detalle at index 0, and the rows are ranked by the final positions, so P3 wins.
        Dim filas = k.puntuarFinales(New List(Of Integer) From {10, 8, 6, 4}, 0, 0)
        Assert.Equal({"P3", "P2", "P1", "P4"}, filas.Select(Function(f) CType(f(0), Detalle).corredor.piloto).ToArray())
        Assert.Equal("P3", k.Ganador)
        ' In a Bomilcar competition the day's laps come out as the semi laps, one entry per
        ' driver, ranked by laps.
        Assert.Equal({"P3 33", "P2 31", "P1 30", "P4 29"}, Vueltas(k, New Competicion("Bomilcar", False) With {.modoBomilcar = True}))
    End Sub

    <Fact>
    Public Sub CargarFinalesLeeElArchivoDeCarrerasDelPCLap()
        Dim ruta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        File.WriteAllLines(ruta, {
            "Segment" & vbTab & "Piste" & vbTab & "Pilote" & vbTab & "Team" & vbTab & "car" & vbTab & "endlap" & vbTab & "fuel" & vbTab & "fuelmax",
            "2" & vbTab & "1" & vbTab & "Dani" & vbTab & "(none)" & vbTab & "Mosler" & vbTab & "0" & vbTab & "100" & vbTab & "100",
            "1" & vbTab & "2" & vbTab & "Ana" & vbTab & "(none)" & vbTab & "Megane" & vbTab & "0" & vbTab & "100" & vbTab & "100",
            "1" & vbTab & "1" & vbTab & "Bea" & vbTab & "(none)" & vbTab & "." & vbTab & "0" & vbTab & "100" & vbTab & "100",
            "2" & vbTab & "3" & vbTab & "Cris" & vbTab & "(none)" & vbTab & "FordGT" & vbTab & "0" & vbTab & "100" & vbTab & "100"})
        Dim k As New Kedada(#10/10/2010#, 1)
        ' Segment is the heat and Piste the lane. Heat 1 lists Ana in lane 2 before Bea in lane 1,
        ' yet the final comes out in lane order. Drivers join the day's list heat by heat in lane
        ' order, NOPILOTO is left out, and the car column becomes the driver's car.
        k.cargarFinales(ruta)
        Assert.Equal({"Bea", "Ana"}, Pilotos(k.finales(0)))
        ' Lane 2 of heat 2 is empty.
        Assert.Equal({"Dani", "NOPILOTO", "Cris"}, Pilotos(k.finales(1)))
        Assert.Equal({"Bea", "Ana", "Dani", "Cris"}, k.corredores.Select(Function(c) c.piloto).ToArray())
        Assert.Equal("Megane", k.corredores(1).coche)
    End Sub

    <Fact>
    Public Sub LasEdicionesDeUnaCarreraConUnNombreQueNoEstaDevuelvenFalse()
        Dim c = Heat("Final A", "Ana", 30.0)
        Assert.False(c.cambiaTiempoEnCarrera("Nadie", 9.5))
        Assert.False(c.cambiaVueltasEnCarrera("Nadie", 1))
        Assert.False(c.cambiaPromedioEnCarrera("Nadie", 1))
        Assert.False(c.cambiaPenalizaciónEnCarrera("Nadie", -9999))
        Assert.False(c.cambiaGasolinaEnCarrera("Nadie", 1))
        Assert.False(c.cambiaInstanteVRCEnCarrera("Nadie", 1))
        ' With an unknown name, every edit returns False and every lookup returns 0.0. A known
        ' name returns True, and the value is stored as given.
        Assert.Equal(0.0, c.buscarVueltasEnCarrera("Nadie"))
        Assert.Equal(0.0, c.buscarPromedioEnCarrera("Nadie"))
        Assert.True(c.cambiaPenalizaciónEnCarrera("Ana", -1002))
        Assert.Equal(-1002, c.detalles(0).penalizacion)
        Assert.Equal(30.0, c.buscarVueltasEnCarrera("Ana"))
    End Sub

    <Fact>
    Public Sub RellenarAleatorioDaUnaCarreraCorridaSinEmpates()
        Dim c As New Carrera(2, "Semi A")
        For i = 1 To 8
            c.detalles.Add(New Detalle(New CorreCon("P" & i, ".")))
        Next
        c.rellenarAleatorio()
        Assert.True(c.yaCorrida)
        Dim l = c.detalles.ToList()
        ' Sort throws unless Detalle instances can be compared, so sorting the filled heat also
        ' checks that its details rank against each other. After that, every lap count, average
        ' and time must be above zero.
        l.Sort()
        Assert.True(l.All(Function(d) d.vueltas > 0 And d.promedio > 0 And d.tiempo > 0))
    End Sub

    <Fact>
    Public Sub AñadirOrdenarYEliminarPilotos()
        Dim k = Dia("A", "B", "C")
        ' A name already on the day's list throws rather than adding a second A.
        Assert.Throws(Of Exception)(Function() k.añadirCorreCon("A", ".", 0))
        ' Starting from A, B, C: moving C up gives A, C, B, and moving A down gives C, A, B.
        ' Moving the first driver up and the last driver down then change nothing and throw
        ' nothing.
        k.subeCorreCon(2)
        k.bajaCorreCon(0)
        k.subeCorreCon(0)
        k.bajaCorreCon(2)
        Assert.Equal({"C", "A", "B"}, k.corredores.Select(Function(c) c.piloto).ToArray())
        k.preparaPoles(3, True, False)
        ' Removing a driver takes them off the day's list and out of the pole already prepared.
        k.eliminarPilotoDeLaKedada("A")
        Assert.Equal({"C", "B"}, k.corredores.Select(Function(c) c.piloto).ToArray())
        Assert.Equal({"C", "B"}, Pilotos(k.poles(0)))
    End Sub

    <Fact>
    Public Sub CargarPilotosDeLaKedadaAnteriorPorTiemposDePole()
        Dim ant = Dia("A", "B", "C", "D")
        ant.corredores(0).coche = "Mosler"
        ant.corredores(0).dorsal = 5
        ' One pole holds all four drivers, and C is given no time.
        ant.preparaPoles(8, True, False)
        ant.poles(0).cambiaTiempoEnCarrera("A", 12)
        ant.poles(0).cambiaTiempoEnCarrera("B", 11)
        ant.poles(0).cambiaTiempoEnCarrera("D", 13)
        Dim k As New Kedada(#10/17/2010#, 24)
        ' True orders the new list by pole time, B 11, A 12, D 13, with C, who has no time, last.
        ' Car and dorsal are copied into new CorreCon objects. False keeps the previous day's list
        ' order.
        k.cargarPilotosKedadaAnterior(ant, True)
        Assert.Equal({"B", "A", "D", "C"}, k.corredores.Select(Function(c) c.piloto).ToArray())
        Assert.Equal("Mosler", k.corredores(1).coche)
        Assert.Equal(5, k.corredores(1).dorsal)
        Assert.NotSame(ant.corredores(0), k.corredores(1))
        Dim k2 As New Kedada(#10/17/2010#, 24)
        k2.cargarPilotosKedadaAnterior(ant, False)
        Assert.Equal({"A", "B", "C", "D"}, k2.corredores.Select(Function(c) c.piloto).ToArray())
    End Sub

    <Fact>
    Public Sub CargarTodaLaListaSaltaBlancosYRepetidos()
        Dim ant = Dia("B")
        ant.corredores(0).coche = "Mosler"
        ant.corredores(0).dorsal = 7
        Dim k As New Kedada(#10/17/2010#, 24)
        ' Empty names, blank names and the second A are skipped. A name found on the previous day
        ' brings its car and dorsal; any other name gets car ".".
        k.cargarTodosLosPilotosDeLaLista(New List(Of String) From {"A", "", "B", "A", "  "}, ant)
        Assert.Equal({"A", "B"}, k.corredores.Select(Function(c) c.piloto).ToArray())
        Assert.Equal(".", k.corredores(0).coche)
        Assert.Equal("Mosler", k.corredores(1).coche)
        Assert.Equal(7, k.corredores(1).dorsal)
    End Sub

    <Fact>
    Public Sub InsertarMoverYCambiarDorsalEnUnaCarrera()
        Dim k = DiaDeProbarClases()
        ' Adding a driver to a heat also appends them to the day's list. Dorsal 9 is then reported
        ' as repeated but dorsal 0 is not, and adding a second Nuevo throws.
        k.añadirCorredorACarrera(k.semis(1), "Nuevo", ".", 9)
        Assert.Equal("Nuevo", k.corredores.Last().piloto)
        Assert.True(k.dorsalRepetido(k.semis(1).detalles, 9))
        Assert.False(k.dorsalRepetido(k.semis(1).detalles, 0))
        Assert.Throws(Of Exception)(Sub() k.añadirCorredorACarrera(k.semis(1), "Nuevo", ".", 0))
        ' Moving Nuevo from semi 1 to semi 0 appends him at the end of semi 0 and takes him out of
        ' semi 1, so moving him again from semi 1 throws.
        k.cambiaPilotoDeSemi("Nuevo", 1, 0)
        Assert.Equal({"Rayo", "Pistón", "Nitro", "Nuevo"}, Pilotos(k.semis(0)))
        Assert.Equal(3, k.semis(1).detalles.Count)
        Assert.Throws(Of Exception)(Sub() k.cambiaPilotoDeSemi("Nuevo", 1, 0))
        ' A dorsal changed for one heat stays in that heat.
        k.semis(0).detalles(0).corredor.dorsal = 4
        Assert.Equal(0, k.corredores(0).dorsal)
        Assert.Equal(0, k.poles(0).detalles(0).corredor.dorsal)
    End Sub

End Class
