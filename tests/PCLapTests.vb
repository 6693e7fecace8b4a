''' <summary>
''' Import of a heat from the PC Lap Counter database and the race analyser, through the windows'
''' own Load and button handlers, on the sample database made from stubs/pclc/pclc.sql (needs a
''' display: run under xvfb-run).
''' </summary>
Public Class PCLapTests

    Private Shared ReadOnly scriptPclc As String = Path.Combine("stubs", "pclc", "pclc.sql")

    Private Shared Function BasePclc() As String
        Return BaseSqlite(scriptPclc, "pclc.mdb")
    End Function

    ''' <summary>The sample database with sql run after its script.</summary>
    Private Shared Function BasePclc(ByVal sql As String) As String
        Dim script = Path.Combine(NuevaCarpeta(), "pclc.sql")
        File.WriteAllText(script, File.ReadAllText(Path.Combine(raiz, scriptPclc)) & sql)
        Return BaseSqlite(script, "pclc.mdb")
    End Function

    Private Shared Function Final1() As Carrera
        Dim c As New Carrera(3, "Final 1")
        For Each p In {"Ana", "Berto", "Carla", "Dani", "Eva", "Fede"}
            c.detalles.Add(New Detalle(New CorreCon(p, ".")))
        Next
        Return c
    End Function

    ''' <summary>The sample database with race 206 added: its classification and lap rows (2 laps
    ''' of each driver, the second flagged suspicious, fuel 98 then 96, no pit stop) and, when resumen, its summary rows, without
    ''' which the analyser's driver grid is empty; and race 207, stopped before its first lap
    ''' (classified, with no lap rows).</summary>
    Private Shared Function BaseConCarrera206(pilotos As IEnumerable(Of String), resumen As Boolean) As String
        Dim sql As New Text.StringBuilder()
        sql.AppendLine("INSERT INTO RaceHistory VALUES (206, 'Entreno', '2026-03-14 13:00:00');")
        sql.AppendLine("INSERT INTO RaceHistory VALUES (207, 'Sin empezar', '2026-03-14 13:30:00');")
        sql.AppendLine("INSERT INTO RaceHistoryClas VALUES (207, 'Ana', 0);")
        For Each p In pilotos
            If resumen Then sql.AppendLine($"INSERT INTO RaceHistorySum VALUES (206, '{p}', 7.5, 7.6, 0);")
            sql.AppendLine($"INSERT INTO RaceHistoryClas VALUES (206, '{p}', 2);")
            sql.AppendLine($"INSERT INTO RaceHistoryLap VALUES (206, '{p}', 1, 1, 7.5, 7.5, 1, 1, 0, 0.0, NULL, 2.0, 98.0);")
            sql.AppendLine($"INSERT INTO RaceHistoryLap VALUES (206, '{p}', 1, 2, 7.6, 15.1, 1, 3, 0, 0.0, NULL, 2.0, 96.0);")
        Next
        Return BasePclc(sql.ToString())
    End Function

    Private Shared Function Carrera(id As Integer) As Carrera
        Dim c = Final1()
        c.IDCarreraDelPCLap = id
        Return c
    End Function

    Private Shared Function Rejilla(f As Form, nombre As String) As DataGridView
        Return CType(f.Controls.Find(nombre, True)(0), DataGridView)
    End Function

    ''' <summary>The table the analyser shows under its driver grid.</summary>
    Private Shared Function Tabla(f As Form) As DataTable
        Return CType(Rejilla(f, "dbgVueltas").DataSource, DataTable)
    End Function

    Private Shared Sub Pulsar(f As Form, boton As String)
        CType(f.Controls.Find(boton, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The chart windows open, in the order they opened, which it closes.</summary>
    Private Shared Function Graficos() As List(Of fGraficos)
        Dim abiertos = Application.OpenForms.OfType(Of fGraficos)().ToList()
        abiertos.ForEach(Sub(g) g.Close())
        Return abiertos
    End Function

    ''' <summary>Answers the next modal dialog (the input box, the race list) as a user would:
    ''' writes texto in its text box and presses OK.</summary>
    Private Shared Sub Responder(texto As String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(fm) fm.Modal)
                               If d Is Nothing Then Return
                               t.Stop()
                               d.Controls.OfType(Of TextBox)().First().Text = texto
                               d.Controls.OfType(Of Button)().First(Function(b) b.Text.ToUpper() = "OK").PerformClick()
                           End Sub
        t.Start()
    End Sub

    <Fact>
    Public Sub ReimportarBuscaDeNuevoAlLiderDeTodasLasVueltas()
        ' Berto led the race imported before (204); in race 205 Ana leads every lap.
        Dim c = Final1()
        c.lideroTodasLasVueltas = "Berto"
        Using f As New fPCLAP(BasePclc(), c)
            f.modoRapido(True)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
        End Using
        Assert.Equal("Ana", c.lideroTodasLasVueltas)
    End Sub

    <Fact>
    Public Sub ImportarEnModoRapidoPasaLosDatosDeLaUltimaCarrera()
        Dim c = Final1()
        Using f As New fPCLAP(BasePclc(), c)
            f.modoRapido(True)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
        End Using

        ' Race 205 of the sample: RaceHistoryClas, RaceHistorySum, and the lap rows of the last
        ' lap (fuel) and of the best lap (race time).
        Dim ana = c.detalles(0), fede = c.detalles(5)
        Assert.Equal({32.0, 6.958, 7.354, 66.36, 115.145}, {ana.vueltas, ana.tiempo, ana.promedio, ana.gasolina, ana.instanteVRC})
        Assert.Equal({27.0, 8.167, 8.689, 84.64, 163.122}, {fede.vueltas, fede.tiempo, fede.promedio, fede.gasolina, fede.instanteVRC})
        Assert.Equal({0, 1}, {ana.penalizacion, fede.penalizacion})
        Assert.Equal("Ana", c.lideroTodasLasVueltas)
        Assert.Equal(205, c.IDCarreraDelPCLap)
    End Sub

    <Fact>
    Public Sub ImportarConCambioDeNombreLeeLaBaseConElNombreDeLaBase()
        Dim c = Final1()
        c.detalles(3).corredor = New CorreCon("Daniel", ".")
        Using f As New fPCLAP(BasePclc(), c, "Daniel", "Dani")
            f.modoRapido(True)
            Assert.Equal(DialogResult.OK, f.ShowDialog())
        End Using

        ' Dani's row of race 205, fuel on his last lap and race time of his best lap included.
        Dim daniel = c.detalles(3)
        Assert.Equal({28.0, 7.651, 77.61, 23.779}, {daniel.vueltas, daniel.tiempo, daniel.gasolina, daniel.instanteVRC})
    End Sub

    <Fact>
    Public Sub EstadisticasDeLaCarreraSonLasDeSusVueltas()
        ' By hand from the sample script: the lap times of race 205 (5th value of its lap rows).
        Dim tiempos = File.ReadAllLines(Path.Combine(raiz, scriptPclc)).
            Where(Function(l) l.StartsWith("INSERT INTO RaceHistoryLap VALUES (205,")).
            Select(Function(l) Double.Parse(l.Split(","c)(4), Globalization.CultureInfo.InvariantCulture)).ToList()
        Dim media = tiempos.Average()
        Dim varianza = tiempos.Sum(Function(t) (t - media) ^ 2) / (tiempos.Count - 1)

        Using f As New fAnalizadorDeCarreras(BasePclc(), Carrera(205), Nothing)
            f.Show()
            Pulsar(f, "bEstadísticas")
            Dim fila = Tabla(f).Rows(0)
            Assert.Equal(32, CInt(fila("MaxVueltas")))
            Assert.Equal(27, CInt(fila("MinVueltas")))
            Assert.Equal(tiempos.Min(), fila("VRC"))
            Assert.Equal(tiempos.Max(), fila("VLC"))
            Assert.Equal(media, CDbl(fila("Promedio")), 9)
            Assert.Equal(Math.Round(varianza, 3), fila("Varianza"))
            Assert.Equal(Math.Round(Math.Sqrt(varianza), 3), fila("DesvEst"))

            ' With no race row current, the grid's first (and only) race is taken.
            Rejilla(f, "dbgCarreras").CurrentCell = Nothing
            Pulsar(f, "bEstadísticas")
            Assert.Equal(32, CInt(Tabla(f).Rows(0)("MaxVueltas")))
            Rejilla(f, "dbgCarreras").CurrentCell = Nothing
            Pulsar(f, "DifTiempos")
            Assert.Equal(32, Tabla(f).Rows.Count)
            Graficos()
        End Using
    End Sub

    <Fact>
    Public Sub LaCarreraSeEncuentraConLaFilaDeResumenRepetida()
        ' Race 205's summary rows twice over, as PC Lap Counter sometimes leaves them.
        Dim ruta = BasePclc("INSERT INTO RaceHistorySum SELECT * FROM RaceHistorySum WHERE RaceID = 205;")
        Dim c As New Carrera(3, "Final 1")
        c.detalles.Add(New Detalle(New CorreCon("Ana", "."), 32) With {.tiempo = 6.958})
        Using f As New fAnalizadorDeCarreras(ruta, c, Nothing)
            Assert.Empty(Respondiendo(Sub() f.Show()))
            Assert.Equal({205}, Rejilla(f, "dbgCarreras").Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(r.Cells("RaceID").Value)))
        End Using
    End Sub

    <Fact>
    Public Sub CarreraDeDiecinuevePilotosSeGraficaEntera()
        Dim pilotos = Enumerable.Range(1, 19).Select(Function(i) "P" & i.ToString("00")).ToArray()
        Using f As New fAnalizadorDeCarreras(BaseConCarrera206(pilotos, True), Carrera(206), Nothing)
            f.setDirectorio(NuevaCarpeta())
            f.Show()
            ' With no current driver row every driver of the grid is charted; Mono makes the first
            ' row current again whenever the data changes, so it is undone before each chart.
            For Each boton In {"bTiemposSinPit", "bSospechosas", "bRápidas", "bRepostajes1", "DifTiempos", "Button1"}
                Rejilla(f, "dbgDetalles").CurrentCell = Nothing
                Pulsar(f, boton)
            Next
            Rejilla(f, "dbgDetalles").CurrentCell = Nothing
            Respondiendo(Sub() Pulsar(f, "bPosiciones"), DialogResult.No)
            Rejilla(f, "dbgDetalles").CurrentCell = Nothing
            f.fuel()
            Rejilla(f, "dbgDetalles").CurrentCell = Nothing
            f.demasiadoRápidas(100)
            Assert.Equal(Enumerable.Repeat(19, 7), Graficos().Select(Function(g) g.dameElChart().Series.Count))
        End Using
    End Sub

    <Fact>
    Public Sub UmbralCanceladoONoNumericoSeVuelveAPreguntar()
        Using f As New fAnalizadorDeCarreras(BasePclc(), Carrera(205), Nothing)
            f.Show()
            Assert.Equal(2, Respondiendo(Sub()
                                             Pulsar(f, "bRegaladas")
                                             Pulsar(f, "bRegaladas")
                                         End Sub).Count)
            Assert.Empty(Graficos())

            Responder("abc")
            Pulsar(f, "bTodo")
            For Each respuesta In {"abc", "7,2"}
                Responder(respuesta)
                Pulsar(f, "bDemasiadoRápidas")
            Next
            ' The second click asked again and charted the current driver's laps under 7,2.
            Assert.Equal({"Final 1 - Vueltas por debajo de 7,2 de Ana"}, Graficos().Select(Function(g) g.Text))
        End Using
    End Sub

    <Fact>
    Public Sub GraficosDeUnaCarreraSinPilotosEnLaRejillaSonDeLosPilotosDeSusVueltas()
        ' Race 206 has no summary rows, so the driver grid is empty, as in a batch call.
        Dim base = BaseConCarrera206({"Ana", "Berto"}, False)
        Using f As New fAnalizadorDeCarreras(base, Carrera(206), Nothing)
            f.setDirectorio(NuevaCarpeta())
            f.Show()
            Assert.Equal(0, Rejilla(f, "dbgDetalles").Rows.Count)
            Assert.Equal("Final 1 - Fuel de Ana, Berto", f.fuel())
            Assert.Equal({"Vuelta", "Ana", "Berto"}, Tabla(f).Columns.Cast(Of DataColumn)().Select(Function(col) col.ColumnName))
            Assert.Equal("Final 1 - Vueltas por debajo de 100 de Ana, Berto", f.demasiadoRápidas(100))
            For Each boton In {"bRepostajes1", "DifTiempos", "Button1", "bTiemposSinPit", "bSospechosas", "bRápidas"}
                Pulsar(f, boton)
            Next
            Respondiendo(Sub() Pulsar(f, "bPosiciones"), DialogResult.No)
            Assert.Equal({"Repostajes", "Diferencia de tiempos", "Tiempos totales", "Tiempos sin repostajes", "Vueltas sospechosas", "Vueltas rapidas", "Posiciones"}.Select(Function(t) "Final 1 - " & t & " de Ana, Berto"),
                         Graficos().Select(Function(g) g.Text))
        End Using
        ' Race 207 has no lap: its charts are empty and name no driver.
        Using f As New fAnalizadorDeCarreras(base, Carrera(207), Nothing)
            f.setDirectorio(NuevaCarpeta())
            f.Show()
            For Each boton In {"bTiemposSinPit", "bSospechosas", "bRápidas", "DifTiempos"}
                Pulsar(f, boton)
            Next
            Respondiendo(Sub() Pulsar(f, "bPosiciones"), DialogResult.No)
            Assert.Equal("Final 1 - Fuel de ", f.fuel())
            Assert.Equal("Final 1 - Vueltas por encima de 10 de ", f.noContadas(10))
            Assert.Equal(Enumerable.Repeat(0, 5), Graficos().Select(Function(g) g.dameElChart().Series.Count))
        End Using
    End Sub

    <Fact>
    Public Sub JuntarCarrerasConUnDesfaseSinCarreraDetrasLoIgnora()
        Using f As New fAnalizadorDeCarreras(BasePclc(), Carrera(205), Nothing)
            f.Show()
            Responder("205" & vbCrLf & "600")
            Pulsar(f, "bJuntarTiempoTotal")
            Assert.Equal({"Ana", "Berto", "Carla", "Dani", "Eva", "Fede", "Vuelta"}, Tabla(f).Columns.Cast(Of DataColumn)().Select(Function(col) col.ColumnName).OrderBy(Function(n) n))
            Graficos()
        End Using
    End Sub

End Class
