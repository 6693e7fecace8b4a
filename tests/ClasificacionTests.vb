''' <summary>
''' The standings lists of a competition and of a metacompetition, on worked days with known
''' answers. Points table 10, 5, 1; no poles and no lap times, so there are no bonuses.
''' </summary>
<Collection("CarpetaActual")>
Public Class ClasificacionTests

    ''' <summary>
    ''' Every day built here uses the car "." and gets one Final A in which the names finish in the
    ''' order given, with 40 laps for the first, 39 for the second and so on; Dia(1, "Rayo",
    ''' "Turbo") gives Rayo 40 and Turbo 39.
    ''' </summary>
    Private Shared Function Dia(ByVal n As Integer, ByVal ParamArray orden As String()) As Kedada
        Return CompeticionTests.DiaCorrido(n, ".", orden)
    End Function

    ''' <summary>
    ''' Element 0 of each row is the pilot's name; First throws if the pilot has no row, so a
    ''' missing pilot fails the test here instead of at the comparison.
    ''' </summary>
    Private Shared Function Fila(ByVal l As List(Of Object), ByVal piloto As String) As Object
        Return l.First(Function(f) CStr(f(0)) = piloto)
    End Function

    ''' <summary>
    ''' Element 1 must be a List(Of Integer) for this cast; the palmarés rows hold an Integer()
    ''' instead, so that test casts them itself.
    ''' </summary>
    Private Shared Function Valores(ByVal l As List(Of Object), ByVal piloto As String) As Integer()
        Return CType(Fila(l, piloto)(1), List(Of Integer)).ToArray()
    End Function

    ''' <summary>
    ''' The names are kept in the list's own order, so comparing them against an array also checks
    ''' the ranking.
    ''' </summary>
    Private Shared Function Nombres(ByVal l As List(Of Object)) As String()
        Return l.Select(Function(f) CStr(f(0))).ToArray()
    End Function

    ''' <summary>
    ''' Four days, the second annulled; the worst result is dropped once three days are reached.
    ''' Rayo 10, -, 10, 5; Turbo 5, -, 1, 10; Cometa 1, -, 5, 1; Nitro only in the last day's drivers.
    ''' </summary>
    Private Shared Function CuatroDias() As Competicion
        Dim c As New Competicion("Liga", False)
        c.getConfig().kedadasAntesDeAplicarPeores = 3
        c.getConfig().resultadosAQuitar = 1
        c.dameLaPuntuación().AddRange({10, 5, 1})
        c.dias.Add(Dia(1, "Rayo", "Turbo", "Cometa"))
        c.dias.Add(Dia(2, "Turbo", "Rayo", "Cometa"))
        ' Index 1 is the second day, the one annulled.
        c.dias(1).anulada = True
        c.dias.Add(Dia(3, "Rayo", "Cometa", "Turbo"))
        c.dias.Add(Dia(4, "Turbo", "Rayo", "Cometa"))
        ' Nitro joins day 4's drivers but not its final, so he is listed everywhere yet scores
        ' nothing.
        c.dias(3).corredores.Add(New CorreCon("Nitro", ".", 0))
        Return c
    End Function

    <Fact>
    Public Sub ElPeorSeQuitaSoloDesdeKedadasAntesDeAplicarPeoresYSinContarAnuladas()
        Dim c = CuatroDias()
        ' Traced from the expected values: at day 3 Rayo has 10 and 10 and one 10 is dropped,
        ' giving 10, while the annulled day's empty result is never the one dropped; at day 4
        ' Rayo's 10, 10, 5 lose the 5, giving 20, and Turbo's 5, 1, 10 lose the 1, giving 15.
        Dim l = c.listaAcumuladoDePuntosMenosPeores(c.dameLaPuntuación(), 0, 1)
        Assert.Equal({"Rayo", "Turbo", "Cometa", "Nitro"}, Nombres(l))
        Assert.Equal({10, 10, 10, 20}, Valores(l, "Rayo"))
        Assert.Equal({5, 5, 5, 15}, Valores(l, "Turbo"))
        Assert.Equal({1, 1, 5, 6}, Valores(l, "Cometa"))
        Assert.IsType(Of List(Of Integer))(l(0)(1))
    End Sub

    <Fact>
    Public Sub LosResultadosDescartadosSeMarcanConMenos777()
        Dim c = CuatroDias()
        ' The last argument sets how many days each row covers: four values here and two in the
        ' last call. The annulled day shows 0, and the dropped day is shown as -777 in place of
        ' its points.
        Assert.Equal({10, 0, 10, -777}, Valores(c.listaDePuntosMenosPeores(c.dameLaPuntuación(), 0, 1, 4), "Rayo"))
        ' A pilot missing from a scored day has a 0 there, and that is the result dropped.
        Assert.Equal({-777, 0, 0, 0}, Valores(c.listaDePuntosMenosPeores(c.dameLaPuntuación(), 0, 1, 4), "Nitro"))
        ' Two days are fewer than kedadasAntesDeAplicarPeores: nothing is dropped.
        Assert.Equal({10, 0}, Valores(c.listaDePuntosMenosPeores(c.dameLaPuntuación(), 0, 1, 2), "Rayo"))
    End Sub

    <Fact>
    Public Sub LaVersion2QuitaLosPeoresSinMinimoYAcumulaLoQueQueda()
        Dim c = CuatroDias()
        ' Raising the minimum to 99 shows that Version2 ignores it. Its rows have one value per
        ' day not annulled, and the worst is dropped from the second scored day on: for Turbo, 5,
        ' then 5 + 1 less 1 = 5, then 5 + 1 + 10 less 1 = 15.
        c.getConfig().kedadasAntesDeAplicarPeores = 99
        Dim l = c.listaAcumuladoDePuntosMenosPeoresVersion2(c.dameLaPuntuación(), 0, 1)
        Assert.Equal({10, 10, 20}, Valores(l, "Rayo"))
        Assert.Equal({5, 5, 15}, Valores(l, "Turbo"))
        Assert.Equal("Rayo", CStr(l(0)(0)))
    End Sub

    <Fact>
    Public Sub CadaTablaTieneExactamenteLosPilotosDeLaCompeticion()
        Dim c = CuatroDias()
        Dim p = c.dameLaPuntuación()
        Dim esperados = c.listaPilotos().OrderBy(Function(x) x).ToArray()
        ' Both sides are sorted because each list has its own order. Nitro, who appears only in
        ' day 4's drivers, must still have a row in every list.
        For Each l In {c.listaDePuntos(p, 0, 4), c.listaDePosiciones(4), c.listaAcumuladoDePuntos(p, 0),
                       c.listaAcumuladoDePuntosMenosPeores(p, 0, 1), c.listaAcumuladoDePuntosMenosPeoresVersion2(p, 0, 1),
                       c.listaDePuntosMenosPeores(p, 0, 1, 4), c.listaVueltasRápidasPoles()}
            Assert.Equal(esperados, Nombres(l).OrderBy(Function(x) x).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub UnDiaSinCorrerNoDaResultadoNiSeDescarta()
        Dim c As New Competicion("Liga", False)
        ' With a minimum of 1 the drop may already apply on the first day.
        c.getConfig().kedadasAntesDeAplicarPeores = 1
        c.dameLaPuntuación().AddRange({10, 5, 1})
        c.dias.Add(Dia(1, "Rayo", "Turbo"))
        c.dias.Add(Dia(2, "Turbo", "Rayo"))
        ' Every final detail of day 2 is set to zero laps, so that day counts as not run.
        For Each d In c.dias(1).finales(0).detalles
            d.vueltas = 0
        Next
        Dim l = c.listaDePuntosMenosPeores(c.dameLaPuntuación(), 0, 1, 2)
        ' Turbo's 5 points from day 1 are dropped; day 2 gives 0 and is not a candidate for
        ' dropping. Only day 1 yields a victory.
        Assert.Equal({-777, 0}, Valores(l, "Turbo"))
        Assert.Equal(1, c.listaVictorias().Count)
    End Sub

    <Fact>
    Public Sub LasPosicionesPorAcumuladoCompartenPuestoEnEmpate()
        Dim c As New Competicion("Liga", False)
        Dim acum As New List(Of Object) From {
            New Object() {"Rayo", New List(Of Integer) From {10, 20}},
            New Object() {"Turbo", New List(Of Integer) From {10, 15}},
            New Object() {"Cometa", New List(Of Integer) From {5, 15}}}
        ' Places are computed per day from the totals, and tied totals share a place with the next
        ' place skipped: day 1 totals 10, 10, 5 give 1, 1, 3, and day 2 totals 20, 15, 15 give 1,
        ' 2, 2.
        Dim l = c.listaPosicionesAPartirDeAcumuladoDePuntos(acum)
        Assert.Equal({1, 1}, Valores(l, "Rayo"))
        Assert.Equal({1, 2}, Valores(l, "Turbo"))
        Assert.Equal({3, 2}, Valores(l, "Cometa"))
    End Sub

    <Fact>
    Public Sub EnModoFinalesCadaFinalSeClasificaAparte()
        Dim c As New Competicion("Liga", False)
        c.modofinales = True
        c.getConfig().pilotosPorCarrera = 3
        c.dameLaPuntuación().AddRange({10, 5, 1})
        Dim k As Kedada = Dia(1, "Rayo", "Turbo")
        Dim b As New Carrera(3, "Final B")
        b.detalles.Add(New Detalle(New CorreCon("Cometa", "."), 30))
        k.finales.Add(b)
        c.dias.Add(k)
        ' Cometa, alone in Final B, ranks 1st there and earns the winner's 10 points, even though
        ' Rayo won Final A.
        Dim l = c.listaDePosiciones(1)
        Assert.Equal({1}, Valores(l, "Rayo"))
        Assert.Equal({1}, Valores(l, "Cometa"))
        Assert.Equal({2}, Valores(l, "Turbo"))
        ' One digit per place: Rayo was 1st once.
        Assert.Equal("100", CStr(Fila(l, "Rayo")(4)))
        Assert.Equal({10}, Valores(c.listaDePuntos(c.dameLaPuntuación(), 0, 1), "Cometa"))
    End Sub

    <Fact>
    Public Sub EnResistenciaPuntuaElPrimerDiaPorLasVueltasDeTodos()
        Dim c As New Competicion("Liga", False)
        c.modoResitenciaDiscont = True
        c.dameLaPuntuación().AddRange({10, 5, 1})
        c.dias.Add(Dia(1, "Rayo", "Turbo"))
        c.dias.Add(Dia(2, "Turbo", "Rayo"))
        ' Detail 0 of day 2 is Turbo, whose 40 laps become 45.
        c.dias(1).finales(0).detalles(0).vueltas = 45
        ' Laps: Turbo 39 + 45, Rayo 40 + 39.
        Dim l = c.listaAcumuladoDePuntos(c.dameLaPuntuación(), 0)
        Assert.Equal({10, 10}, Valores(l, "Turbo"))
        Assert.Equal({5, 5}, Valores(l, "Rayo"))
        Assert.Equal("Turbo", CStr(c.listaDetallePorCantidadVueltasResistencia(2)(0)(0).corredor.piloto))
        Assert.Equal("", c.granChelem())
    End Sub

    <Fact>
    Public Sub ElPalmaresSumaPodiosYPolesAlaListaDada()
        Dim c As New Competicion("Liga", False)
        c.dias.Add(Dia(1, "Rayo", "Turbo", "Cometa", "Nitro"))
        c.dias.Add(Dia(2, "Turbo", "Rayo", "Cometa"))
        Dim pole As New Carrera(1, "Pole A")
        pole.detalles.Add(New Detalle(New CorreCon("Nitro", ".")) With {.tiempo = 11.2})
        c.dias(1).poles.Add(pole)
        Dim palm As New List(Of Object) From {New Object() {"Rayo", New Integer() {1, 2, 0, 0}}}
        ' The counts for each pilot are added in place to the list passed in, and pilots not yet
        ' in it get new rows. The expected numbers match a layout of poles, wins, seconds and
        ' thirds: Rayo starts at 1, 2, 0, 0 and adds a win (day 2) and a second (day 1); Cometa
        ' was third twice; Nitro, fourth on day 1, counts only his pole.
        c.listaPalmarés(New List(Of Integer) From {10, 5, 1}, 1, 0, palm)
        Assert.Equal({1, 3, 1, 0}, CType(Fila(palm, "Rayo")(1), Integer()))
        Assert.Equal({0, 0, 0, 2}, CType(Fila(palm, "Cometa")(1), Integer()))
        Assert.Equal({1, 0, 0, 0}, CType(Fila(palm, "Nitro")(1), Integer()))
    End Sub

    ''' <summary>
    ''' Saves a competition of one day in its own folder with its points table, and returns the
    ''' path of the .comp file.
    ''' </summary>
    Private Shared Function Guardada(ByVal nombre As String, ByVal puntos As String, ByVal ParamArray orden As String()) As String
        Dim carpeta = NuevaCarpeta()
        ' The current directory stays in the new folder after this returns; the caller's
        ' CarpetaActual puts the first one back on Dispose.
        Environment.CurrentDirectory = carpeta
        Dim c As New Competicion(nombre, False)
        c.dias.Add(Dia(1, orden))
        Competicion.salvarCompetición(c, nombre & ".comp")
        ' The points table is a file named relative to the current directory, so each competition
        ' keeps its own table next to its .comp file.
        File.WriteAllText("puntuacion.txt", puntos)
        Return Path.Combine(carpeta, nombre & ".comp")
    End Function

    <Fact>
    Public Sub UnaMetacompeticionCombinadaJuntaLosDiasYPuntuaConSuTabla()
        Using New CarpetaActual()
            Dim c1 = Guardada("Invierno", "10" & vbLf & "5" & vbLf & "1", "Rayo", "Turbo", "Cometa")
            Dim c2 = Guardada("Verano", "3" & vbLf & "2", "Turbo", "Cometa", "Rayo")
            Environment.CurrentDirectory = NuevaCarpeta()
            ' The combined metacompetition scores its joined days with this 4, 2, 1 table from its
            ' own folder, not with the competitions' tables.
            File.WriteAllText("puntuacion.txt", "4" & vbLf & "2" & vbLf & "1")
            Dim m As New MetaCompeticion("Temporada")
            ' Nothing is dropped, so the totals are plain sums.
            m.getConfig().resultadosAQuitar = 0
            m.añadirCompetición(c1)
            m.añadirCompetición(c2)
            Dim lc = m.listaDeCompeticiones()
            Assert.Single(lc)
            Dim c = lc(0)
            Assert.Equal(2, c.nKedadas())
            Dim l = c.listaAcumuladoDePuntosMenosPeores(c.dameLaPuntuación(), 0, 0)
            ' Rayo 4 + 1, Turbo 2 + 4, Cometa 1 + 2.
            Assert.Equal({"Turbo", "Rayo", "Cometa"}, Nombres(l))
            Assert.Equal({4, 5}, Valores(l, "Rayo"))
        End Using
    End Sub

    <Fact>
    Public Sub UnaMetacompeticionResumenSumaLosTotalesDeCadaCompeticion()
        Using New CarpetaActual()
            Dim c1 = Guardada("Invierno", "10" & vbLf & "5" & vbLf & "1", "Rayo", "Turbo", "Cometa")
            Dim c2 = Guardada("Verano", "3" & vbLf & "2", "Turbo", "Cometa", "Rayo")
            ' A metacompetition not combined, kept in a file as another metacompetition lists it.
            Environment.CurrentDirectory = NuevaCarpeta()
            Dim interna As New MetaCompeticion("Temporada")
            interna.añadirCompetición(c1)
            interna.añadirCompetición(c2)
            interna.getConfig().metaCompComoCompCombinada = False
            ' The configuration is saved into the same folder as the hand-serialized file, where
            ' opening the metacompetition looks for it.
            Configuracion.salvarConfiguracion(interna.getConfig())
            Using w As New StreamWriter("Temporada.metaComp")
                Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(MetaCompeticion))
                xs.Serialize(w, interna)
            End Using
            Dim externa As New MetaCompeticion("Historia")
            externa.getConfig().metaCompComoCompCombinada = False
            externa.añadirCompetición(Path.Combine(Environment.CurrentDirectory, "Temporada.metaComp"))

            Dim c = externa.listaDeCompeticiones().Single()
            Assert.True(c.sinCoches())
            Assert.Equal(2, c.nKedadas())
            ' Invierno: Rayo 10, Turbo 5, Cometa 1. Verano: Turbo 3, Cometa 2, Rayo 0.
            Dim l = c.listaAcumuladoDePuntosMenosPeoresVersion2(c)
            Assert.Equal({"Rayo", "Turbo", "Cometa"}, Nombres(l))
            Assert.Equal({5, 8}, Valores(l, "Turbo"))
            Assert.Equal({10, 10}, Valores(c.listaAcumuladoDePuntos(c.dameLaPuntuación(), 0), "Rayo"))
        End Using
    End Sub

End Class
