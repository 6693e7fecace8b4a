Imports System.Reflection
Imports CarreraSlot

''' <summary>
''' Drives the main window's own rules through its handlers, on a form that is built but not
''' shown. Handlers are Private, so they are called by reflection. Runs under Xvfb.
''' </summary>
Public Class MainWindowTests

    ''' <summary>
    ''' Private instance members only: the form's fields, handlers and controls are all reached
    ''' through these flags, and controls are looked up as non-public instance properties.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>
    ''' Builds the form without showing it. The competition is assigned before
    ''' actualizarDatosPantalla is invoked, so the grids and combos that the tests read are filled
    ''' from c before any handler runs. Passing Nothing leaves the form without a competition, as in
    ''' the test of Salvar with nothing loaded.
    ''' </summary>
    Private Shared Function Ventana(ByVal c As Competicion) As fCarreraSlot
        Dim f As New fCarreraSlot()
        f.competición = c
        ' Form1_Load sets this for the title; the form is not shown here.
        GetType(fCarreraSlot).GetField("rutaEjecutable", Flags).SetValue(f, GetType(fCarreraSlot).Assembly.Location)
        GetType(fCarreraSlot).GetMethod("actualizarDatosPantalla", Flags).Invoke(f, Nothing)
        Return f
    End Function

    ''' <summary>
    ''' Reads the control by name and casts it to T. A misspelt name makes GetProperty return
    ''' Nothing, so the call fails with a NullReferenceException rather than a clear message.
    ''' </summary>
    Private Shared Function Control(Of T)(ByVal f As Form, ByVal nombre As String) As T
        Return CType(f.GetType().GetProperty(nombre, Flags).GetValue(f, Nothing), T)
    End Function

    ''' <summary>
    ''' Calls the handler with the same (sender, e) pair the event would pass. sender is Nothing
    ''' unless origen is given. An exception thrown inside the handler arrives wrapped in a
    ''' TargetInvocationException.
    ''' </summary>
    Private Shared Sub Pulsar(ByVal f As Form, ByVal manejador As String, ByVal args As EventArgs, Optional ByVal origen As Object = Nothing)
        f.GetType().GetMethod(manejador, Flags).Invoke(f, New Object() {origen, args})
    End Sub

    ''' <summary>A competition with one day of six drivers.</summary>
    Private Shared Function Competición() As Competicion
        ' Six drivers at three a race make two races a round: two poles after Preparar Poles, and
        ' Final A and Final B in the first manga.
        Dim c As New Competicion("COPA", False)
        c.getConfig().pilotosPorCarrera = 3
        Dim k As New Kedada(New Date(2024, 3, 2), 1)
        For Each p As String In {"Rayo", "Cometa", "Turbo", "Nitro", "Pistón", "Bujía"}
            k.corredores.Add(New CorreCon(p, "Mosler", 0))
        Next
        c.dias.Add(k)
        Return c
    End Function

    ''' <summary>Poles prepared and timed, so the day is ready for semis.</summary>
    Private Shared Sub PolesCorridas(ByVal k As Kedada)
        ' Times rise by 0.1 per detail across all poles in order (about 11.1, 11.2, …), so no two
        ' drivers tie and the pole classification is fixed.
        Dim t As Double = 11.0
        k.preparaPoles(3, True, False)
        For Each p As Carrera In k.poles
            For Each d As Detalle In p.detalles
                t += 0.1
                d.tiempo = t
            Next
        Next
    End Sub

    Private Shared Sub SemisCorridas(ByVal k As Kedada)
        ' Laps rise by one per detail across all semis (31, 32, …) while best time and average are
        ' equal for everyone, so only the laps tell the drivers apart.
        Dim v As Double = 30
        For Each s As Carrera In k.semis
            For Each d As Detalle In s.detalles
                v += 1
                d.vueltas = v
                d.tiempo = 10.5
                d.promedio = 11.0
            Next
        Next
    End Sub

    ''' <summary>Poles and semis run, finals prepared (three drivers a race).</summary>
    Private Shared Sub FinalesPreparadas(ByVal k As Kedada)
        ' The steps must run in this order: semis are prepared from timed poles, and finals from
        ' semis that have results.
        PolesCorridas(k)
        k.preparaSemis(3, False, True, False)
        SemisCorridas(k)
        k.preparaFinales(3, True, False)
    End Sub

    <Fact>
    Public Sub PrepararSemisEnModoNormalPreparaLasSemisYLasMuestra()
        Dim c As Competicion = Competición()
        PolesCorridas(c.dias(0))
        Dim f As fCarreraSlot = Ventana(c)

        ' With no mode flag set, this button prepares semis. The asserts check that the combo
        ' lists every semi and that gSemis shows the first semi's rows in detalles order.
        Pulsar(f, "bPrepararSemis_Click", EventArgs.Empty)

        Assert.NotEmpty(c.dias(0).semis)
        Assert.Equal(c.dias(0).semis.Count, Control(Of ComboBox)(f, "cbSemis").Items.Count)
        Assert.Equal(c.dias(0).semis(0).detalles.Count, Control(Of DataGridView)(f, "gSemis").Rows.Count)
        Assert.Equal(c.dias(0).semis(0).detalles(0).corredor.pilotoyDorsal(), Control(Of DataGridView)(f, "gSemis").Rows(0).Cells(0).Value)
    End Sub

    <Fact>
    Public Sub PrepararFinalesEnModoNormalPreparaLasFinales()
        Dim c As Competicion = Competición()
        PolesCorridas(c.dias(0))
        c.dias(0).preparaSemis(3, False, True, False)
        SemisCorridas(c.dias(0))
        Dim f As fCarreraSlot = Ventana(c)

        ' The finals come from semis already run. The last assert shows that in normal mode this
        ' button adds no new day, unlike Pasar de Manga.
        Pulsar(f, "bPrepararFinales_Click", EventArgs.Empty)

        Assert.NotEmpty(c.dias(0).finales)
        Assert.Equal(c.dias(0).finales.Count, Control(Of ComboBox)(f, "cbFinales").Items.Count)
        Assert.Equal(1, c.dias.Count)
    End Sub

    ''' <summary>Preparar Manga Inicial, laps typed into every final of the manga (the best driver
    ''' of each final last), then Pasar de Manga.</summary>
    Private Shared Function PrimeraMangaYPasarDeManga(ByVal c As Competicion) As fCarreraSlot
        ' With modofinales or modoResitenciaDiscont set, the semis button skips semis and puts the
        ' first manga straight into finales.
        Dim f As fCarreraSlot = Ventana(c)
        Pulsar(f, "bPrepararSemis_Click", EventArgs.Empty)
        Assert.Empty(c.dias(0).semis)
        Assert.Equal({"Final A", "Final B"}, c.dias(0).finales.Select(Function(x) x.nombre).ToArray())
        Dim cb As ComboBox = Control(Of ComboBox)(f, "cbFinales")
        Dim g As DataGridView = Control(Of DataGridView)(f, "gFinales")
        Dim v As Integer = 20
        ' Laps are typed from 21 upward in row order: Final A gets 21, 22, 23 and Final B gets 24,
        ' 25, 26. The loop relies on each combo selection reloading gFinales with that final's
        ' rows.
        For i As Integer = 0 To cb.Items.Count - 1
            cb.SelectedIndex = i
            For Each fila As DataGridViewRow In g.Rows
                v += 1
                fila.Cells(1).Value = CStr(v)
                ' The finals grid shares the semis' CellEndEdit handler. g is passed as sender
                ' because the edit happened in gFinales, not gSemis.
                Pulsar(f, "gSemis_CellEndEdit", New DataGridViewCellEventArgs(1, fila.Index), g)
            Next
        Next
        ' Pressed a second time in these modes, the finals button passes to the next manga, which
        ' adds the second day checked by the callers.
        Pulsar(f, "bPrepararFinales_Click", EventArgs.Empty)
        Return f
    End Function

    <Fact>
    Public Sub ModoFinalesPrimeraMangaEnFinalesYPasarDeManga()
        Dim c As Competicion = Competición()
        c.modofinales = True

        PrimeraMangaYPasarDeManga(c)

        ' Rayo, Turbo, Pistón in Final A with 21-23 laps; Cometa, Nitro, Bujía in B with 24-26.
        Assert.Equal(2, c.dias.Count)
        ' Each new final lists the drivers of one old final by laps, most first. Final B's 26, 25,
        ' 24 become the new first final, and Final A's 23, 22, 21 the second.
        Assert.Equal({"Bujía", "Nitro", "Cometa"}, c.dias(1).finales(0).detalles.Select(Function(d) d.corredor.piloto).ToArray())
        Assert.Equal({"Pistón", "Turbo", "Rayo"}, c.dias(1).finales(1).detalles.Select(Function(d) d.corredor.piloto).ToArray())
    End Sub

    <Fact>
    Public Sub ModoResistenciaPrimeraMangaEnFinalesYPasarDeMangaConLaTablaGeneral()
        Dim c As Competicion = Competición()
        c.modoResitenciaDiscont = True

        Dim f As fCarreraSlot = PrimeraMangaYPasarDeManga(c)

        Assert.Equal(2, c.dias.Count)
        ' In resistencia mode the new manga also opens with Bujía, the driver with the most laps
        ' (26).
        Assert.Equal("Bujía", c.dias(1).finales(0).detalles(0).corredor.piloto)
        ' Selecting the first day fills gTodasPoles with the general table. Column 1 holds the
        ' driver, ordered from 26 laps down to 21.
        Control(Of ListBox)(f, "lbKedadas").SelectedIndex = 0
        Dim tabla As DataGridView = Control(Of DataGridView)(f, "gTodasPoles")
        Assert.Equal({"Bujía", "Nitro", "Cometa", "Pistón", "Turbo", "Rayo"}, tabla.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
    End Sub

    <Fact>
    Public Sub BorrarUnaFilaDePilotosLoQuitaDeLaKedada()
        Dim c As Competicion = Competición()
        Dim f As fCarreraSlot = Ventana(c)
        Dim g As DataGridView = Control(Of DataGridView)(f, "gCorreCon")

        ' Row 1 is Cometa. The Delete key removes the selected driver from the day, keeps the
        ' others in order so Turbo moves to index 1, and reloads the grid to five rows.
        g.Rows(1).Selected = True
        Pulsar(f, "gCorreCon_KeyDown", New KeyEventArgs(Keys.Delete))

        Assert.Equal(5, c.dias(0).corredores.Count)
        Assert.DoesNotContain(c.dias(0).corredores, Function(cc) cc.piloto = "Cometa")
        Assert.Equal("Turbo", c.dias(0).corredores(1).piloto)
        Assert.Equal(5, g.Rows.Count)
    End Sub

    <Fact>
    Public Sub ElNúmeroEscritoEnLaCajaPasaAlaKedada()
        Dim c As Competicion = Competición()
        Dim f As fCarreraSlot = Ventana(c)

        ' Setting Text raises the box's change handler at once, so the number reaches nKedada
        ' without calling any handler by hand.
        Control(Of TextBox)(f, "tbKedada").Text = "7"

        Assert.Equal(7, c.dias(0).nKedada)
    End Sub

    <Fact>
    Public Sub AñadirPilotoConDorsalSeparadoPorComa()
        Dim c As Competicion = Competición()
        Dim f As fCarreraSlot = Ventana(c)
        ' The text before the comma is taken as the driver and the number after it as the dorsal.
        ' The new driver is appended last, giving seven rows.
        Control(Of ComboBox)(f, "cbPiloto").Text = "Chasis,8"
        Control(Of ComboBox)(f, "cbCoche").Text = "Megane"

        Pulsar(f, "bAñadirCorreCon_Click", EventArgs.Empty)

        Dim nuevo As CorreCon = c.dias(0).corredores.Last()
        Assert.Equal("Chasis", nuevo.piloto)
        Assert.Equal(8, nuevo.dorsal)
        Assert.Equal("Megane", nuevo.coche)
        Assert.Equal(7, Control(Of DataGridView)(f, "gCorreCon").Rows.Count)
    End Sub

    <Fact>
    Public Sub AñadirPilotoSinCocheLeDaElCochePunto()
        Dim c As Competicion = Competición()
        Dim f As fCarreraSlot = Ventana(c)
        ' cbCoche is left empty, and the handler stores "." as the car.
        Control(Of ComboBox)(f, "cbPiloto").Text = "Carlos"

        Pulsar(f, "bAñadirCorreCon_Click", EventArgs.Empty)

        Assert.Equal(".", c.dias(0).corredores.Last().coche)
    End Sub

    <Fact>
    Public Sub ElCocheSeEscribeEnLaRejillaDePilotos()
        Dim c As Competicion = Competición()
        Dim f As fCarreraSlot = Ventana(c)
        Dim g As DataGridView = Control(Of DataGridView)(f, "gCorreCon")

        ' The edit goes through the grid's own BeginEdit/EndEdit path, not a handler call. Column
        ' 1 is the car and row 2 is Turbo. The True assert guards that the cell really entered
        ' edit mode.
        g.CurrentCell = g.Rows(2).Cells(1)
        Assert.True(g.BeginEdit(True))
        g.EditingControl.Text = "Megane"
        g.EndEdit()

        Assert.Equal("Megane", c.dias(0).corredores(2).coche)
    End Sub

    <Fact>
    Public Sub AnularEsUnInterruptor()
        Dim c As Competicion = Competición()
        Dim f As fCarreraSlot = Ventana(c)

        Dim anular As ToolStripMenuItem = Control(Of ToolStripMenuItem)(f, "AnularKedadaToolStripMenuItem")
        ' Each click flips anulada and the item's caption, and a second click undoes the first.
        anular.PerformClick()
        Assert.True(c.dias(0).anulada)
        Assert.Equal("&Quitar anulación", anular.Text)

        anular.PerformClick()
        Assert.False(c.dias(0).anulada)
    End Sub

    <Fact>
    Public Sub EditarElTiempoDeUnaPole()
        Dim c As Competicion = Competición()
        PolesCorridas(c.dias(0))
        Dim f As fCarreraSlot = Ventana(c)
        Dim g As DataGridView = Control(Of DataGridView)(f, "gPoles")
        ' The driver is read from the grid row because the grid order need not match detalles; the
        ' detail is then found by that name.
        Dim piloto As String = CStr(g.Rows(1).Cells(0).Value)

        g.Rows(1).Cells(1).Value = "9.75"
        Pulsar(f, "gPoles_CellEndEdit", New DataGridViewCellEventArgs(1, 1))

        Assert.Equal(9.75, c.dias(0).poles(0).detalles.First(Function(d) d.corredor.piloto = piloto).tiempo)
    End Sub

    <Fact>
    Public Sub EditarLasVueltasDeUnaFinalMantieneElTiempoTotal()
        Dim c As Competicion = Competición()
        FinalesPreparadas(c.dias(0))
        ' With 20 laps and an average of 5.0 the total time is 100. After the edit to 25 laps the
        ' total is kept, so the average becomes 100 / 25 = 4.0.
        Dim d As Detalle = c.dias(0).finales(0).detalles(0)
        d.corredor.dorsal = 5
        d.vueltas = 20
        d.promedio = 5.0
        Dim f As fCarreraSlot = Ventana(c)
        Dim g As DataGridView = Control(Of DataGridView)(f, "gFinales")
        ' Sorted by laps, the driver with 20 laps goes last, so the row no longer matches the
        ' detalles index.
        g.Sort(g.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
        Dim fila As DataGridViewRow = g.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = d.corredor.pilotoyDorsal())

        ' This guards that the sort really moved the row, so the test proves that the handler
        ' finds the detail by the row's content, not by its index.
        Assert.NotEqual(0, fila.Index)
        fila.Cells(1).Value = "25"
        Pulsar(f, "gSemis_CellEndEdit", New DataGridViewCellEventArgs(1, fila.Index), g)

        Assert.Equal(25.0, d.vueltas)
        Assert.Equal(4.0, d.promedio)
        ' Column 3 shows the average. Format uses the current culture, as the form's own display
        ' does.
        Assert.Equal(Format(4.0, "00.000"), fila.Cells(3).Value)
    End Sub

    <Fact>
    Public Sub SinCompeticiónSalvarNoRompeYLocalizarMAARDSOUR30Avisa()
        ' With no competition, Salvar must return without throwing, and each Localizar item is
        ' expected to show exactly one dialog titled ERROR.
        Dim f As fCarreraSlot = Ventana(Nothing)

        Control(Of ToolStripMenuItem)(f, "SalvarToolStripMenuItem").PerformClick()
        Dim títulos = Respondiendo(Sub()
                                       Control(Of ToolStripMenuItem)(f, "LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem").PerformClick()
                                       Control(Of ToolStripMenuItem)(f, "LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem").PerformClick()
                                   End Sub)

        Assert.Equal({"ERROR", "ERROR"}, títulos)
    End Sub

    ''' <summary>A competition never saved: Yes to saving, then the location dialog cancelled.</summary>
    <Fact>
    Public Sub SalvarConLaUbicaciónCanceladaNiCierraNiDiceSalvada()
        Dim f As fCarreraSlot = Ventana(Competición())
        ' Cancel starts as False. The answers are Yes to saving and then Cancel to the location
        ' dialog, and the form must set Cancel so that it stays open.
        Dim cierre As New FormClosingEventArgs(CloseReason.UserClosing, False)

        Respondiendo(Sub() Pulsar(f, "Form1_FormClosing", cierre), DialogResult.Yes, DialogResult.Cancel)
        ' Saving from the menu with the location cancelled must not report the competition as
        ' saved in the status bar.
        Respondiendo(Sub() Control(Of ToolStripMenuItem)(f, "SalvarToolStripMenuItem").PerformClick(), DialogResult.Cancel)

        Assert.True(cierre.Cancel)
        Assert.DoesNotContain("salvada", Control(Of ToolStripStatusLabel)(f, "status").Text)
    End Sub

    ''' <summary>After an earlier import left "Datos importados", the MAARDS window of the first
    ''' final is cancelled.</summary>
    <Fact>
    Public Sub ImportarUnaFinalDelMAARDSCanceladaNoDaLosDatosPorImportados()
        Dim c As Competicion = Competición()
        FinalesPreparadas(c.dias(0))
        ' The path points at the sample MAARDS file so the import reaches its window, which is
        ' then cancelled. The status must be cleared, not left as "Datos importados".
        c.getConfig().rutaMAARDS = Path.Combine(raiz, "tests", "data", "maards.txt")
        Dim f As fCarreraSlot = Ventana(c)
        Control(Of ToolStripStatusLabel)(f, "status").Text = "Datos importados"

        Respondiendo(Sub() Pulsar(f, "bImportarFinales_Click", EventArgs.Empty), DialogResult.Cancel)

        Assert.Equal("", Control(Of ToolStripStatusLabel)(f, "status").Text)
    End Sub

    <Fact>
    Public Sub ElAnalizadorSinLaBaseDeDatosAvisa()
        Dim c As Competicion = Competición()
        ' The file is named in a fresh empty folder, so the database does not exist and the
        ' analyser must show one ERROR dialog.
        c.getConfig().rutaPCLAP = Path.Combine(NuevaCarpeta(), "pclc.mdb")
        Dim f As fCarreraSlot = Ventana(c)

        Dim títulos = Respondiendo(Sub() Control(Of ToolStripMenuItem)(f, "AnalizadorDeCarrerasToolStripMenuItem").PerformClick())

        Assert.Equal({"ERROR"}, títulos)
    End Sub

    ''' <summary>Two poles run and three semis prepared (two drivers a race): undo in SimpleIGU
    ''' removes the semis.</summary>
    <Fact>
    Public Sub SimpleIGUDeshaceLasSemisCuandoNoHayTantasComoPoles()
        Dim c As Competicion = Competición()
        PolesCorridas(c.dias(0))
        ' At two drivers a race, six drivers give three semis against two poles. bAnterior then
        ' offers to undo the semis step.
        c.dias(0).preparaSemis(2, False, True, False)
        Assert.Equal(3, c.dias(0).semis.Count)
        Dim s As New SimpleIGU(Ventana(c), 0)

        Assert.Equal("Preparar Semifinales", Control(Of Button)(s, "bAnterior").Text)
        Pulsar(s, "bAnterior_Click", EventArgs.Empty)
        Assert.Empty(c.dias(0).semis)
    End Sub

    ''' <summary>A day with drivers and no poles: the wizard opens, prepares the poles and undoes
    ''' them.</summary>
    <Fact>
    Public Sub SimpleIGUSinPolesLasPreparaYLasDeshace()
        Dim c As Competicion = Competición()
        Dim s As New SimpleIGU(Ventana(c), 0)

        ' Yes answers the single "Preparar Poles" confirmation, and at three drivers a race there
        ' are two poles.
        Assert.Equal({"Preparar Poles"}, Respondiendo(Sub() Pulsar(s, "bSiguiente_Click", EventArgs.Empty), DialogResult.Yes))
        Assert.Equal(2, c.dias(0).poles.Count)
        Assert.Equal("Preparar Poles", Control(Of Button)(s, "bAnterior").Text)
        Pulsar(s, "bAnterior_Click", EventArgs.Empty)
        Assert.Empty(c.dias(0).poles)
        Assert.Equal("Preparar Poles", Control(Of Button)(s, "bSiguiente").Text)
    End Sub

    ''' <summary>Poles prepared: a penalty typed in the wizard's grid, which the grid holds as an
    ''' Integer after the edit (the column was filled with one), is taken for that driver.</summary>
    <Fact>
    Public Sub SimpleIGUTomaLaPenalizaciónEscritaEnLaTabla()
        Dim c As Competicion = Competición()
        ' The poles are prepared but not timed. The penalty typed in row 0 of the wizard's grid
        ' lands on the first driver of poles(1), and no dialog is shown.
        c.dias(0).preparaPoles(3, True, False)
        Dim s As New SimpleIGU(Ventana(c), 0)
        Dim tabla As DataGridView = Control(Of DataGridView)(s, "gCarrera")
        tabla.Rows(0).Cells(4).Value = -1001

        Assert.Empty(Respondiendo(Sub() Pulsar(s, "gCarrera_CellEndEdit", New DataGridViewCellEventArgs(4, 0))))
        Assert.Equal(-1001, c.dias(0).poles(1).detalles(0).penalizacion)
    End Sub

    ''' <summary>Started as the user starts it: the window's update check must give up, not end the
    ''' program, where the server's name does not resolve (this machine has no entry for it).</summary>
    <Fact>
    Public Sub SinNombreDelServidorDeVersionesElProgramaSigueAbierto()
        ' Starts the built program under mono in a fresh empty folder. The assembly path is quoted
        ' so a path with spaces stays one argument.
        Dim inicio As New ProcessStartInfo("mono", """" & GetType(fCarreraSlot).Assembly.Location & """") With {.UseShellExecute = False, .WorkingDirectory = NuevaCarpeta()}
        Using p As Process = Process.Start(inicio)
            Dim terminado As Boolean = p.WaitForExit(8000)
            ' The test passes only if the program is still running after 8000 ms. It is killed
            ' before the assert so it never outlives the test.
            If Not terminado Then p.Kill()
            Assert.False(terminado)
        End Using
    End Sub

End Class
