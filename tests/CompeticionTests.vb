''' <summary>
''' The competition's file, configuration, points table, days and derived competition. These
''' tests change the current directory, as the program does when it opens a competition.
''' </summary>
<Collection("CarpetaActual")>
Public Class CompeticionTests

    ''' <summary>
    ''' A day whose Final A has run: the pilots finish in the order given, each with its car.
    ''' </summary>
    Friend Shared Function DiaCorrido(ByVal n As Integer, ByVal coche As String, ByVal ParamArray orden As String()) As Kedada
        ' The day of the month is n, so n must be between 1 and 31 or the Date constructor throws;
        ' n also becomes the day's number.
        Dim k As New Kedada(New Date(2024, 1, n), n)
        Dim f As New Carrera(3, "Final A")
        ' Laps fall by one for each place, so no two finishers tie on laps. With the same promedio
        ' for everyone, the order depends on laps alone, and the exact tie that makes
        ' Detalle.CompareTo throw cannot arise.
        Dim v As Double = 40
        For Each p As String In orden
            ' The drivers list and the final each get their own CorreCon object for the same
            ' pilot.
            k.corredores.Add(New CorreCon(p, coche, 0))
            f.detalles.Add(New Detalle(New CorreCon(p, coche, 0), v) With {.promedio = 11})
            v -= 1
        Next
        k.finales.Add(f)
        Return k
    End Function

    <Fact>
    Public Sub SalvarYCargarConservaDiasPilotosYCarreras()
        Using carpeta As New CarpetaActual()
            Dim c As New Competicion("Liga", False)
            c.modofinales = True
            c.getConfig().pilotosPorCarrera = 4
            Dim k As Kedada = c.nuevaKedada(New Date(2024, 3, 2), 1)
            k.corredores.Add(New CorreCon("Rayo", "Mosler", 7))
            Dim pole As New Carrera(1, "Pole A")
            pole.detalles.Add(New Detalle(New CorreCon("Rayo", "Mosler", 7)) With {.tiempo = 11.51})
            k.poles.Add(pole)
            c.dias.Add(DiaCorrido(2, "Ford", "Cometa", "Rayo"))
            c.dias(1).anulada = True
            c.dias(1).finales(0).detalles(1).penalizacion = -1001
            ' The file is saved by absolute path, and the load below is run from a different
            ' current directory.
            Competicion.salvarCompetición(c, Path.Combine(carpeta.ruta, "Liga.comp"))

            Environment.CurrentDirectory = NuevaCarpeta()
            Dim l As Competicion = Competicion.cargarCompetición(Path.Combine(carpeta.ruta, "Liga.comp"))

            ' Loading makes the competition file's folder the current directory again.
            Assert.Equal(carpeta.ruta, Environment.CurrentDirectory)
            Assert.Equal("Liga", l.nombre)
            Assert.True(l.modofinales)
            Assert.Equal(4, l.getConfig().pilotosPorCarrera)
            Assert.Equal(2, l.nKedadas())
            Assert.Equal(New Date(2024, 3, 2), l.dias(0).fecha)
            Assert.Equal(7, l.dias(0).corredores(0).dorsal)
            Assert.Equal(11.51, l.dias(0).poles(0).detalles(0).tiempo)
            Assert.True(l.dias(1).anulada)
            Assert.Equal({"Cometa", "Rayo"}, l.dias(1).finales(0).detalles.Select(Function(d) d.corredor.piloto).ToArray())
            Assert.Equal({40.0, 39.0}, l.dias(1).finales(0).detalles.Select(Function(d) d.vueltas).ToArray())
            Assert.Equal(-1001, l.dias(1).finales(0).detalles(1).penalizacion)
        End Using
    End Sub

    <Fact>
    Public Sub CargarSinConfiguracionLanzaConElNombreDelArchivo()
        Using carpeta As New CarpetaActual()
            Dim archivo = Path.Combine(carpeta.ruta, "Liga.comp")
            Competicion.salvarCompetición(New Competicion("Liga", False), archivo)
            ' The configuration file is removed from the competition's folder, the current
            ' directory, so loading the .comp file fails.
            File.Delete("configCarreraSlot.xml")
            Dim ex = Assert.Throws(Of Exception)(Function() Competicion.cargarCompetición(archivo))
            ' The message names the .comp file first, then the configuration file that could not
            ' be read.
            Assert.StartsWith("No puedo leer el archivo " & archivo, ex.Message)
            Assert.Contains("No puedo leer el archivo configCarreraSlot.xml", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub LaPuntuacionSaltaLineasEnBlancoSinArchivoQuedaVaciaYNoNumeroLanza()
        Using New CarpetaActual()
            Dim c As New Competicion("Liga", False)
            ' With no points file in the folder, the table is empty and no error is raised.
            c.cargarPuntuacion()
            Assert.Empty(c.dameLaPuntuación())
            ' Blank lines are skipped and spaces around a number such as " 18 " are trimmed.
            File.WriteAllText("puntuacion.txt", "25" & vbCrLf & vbCrLf & " 18 " & vbCrLf & "15" & vbCrLf & vbCrLf)
            c.cargarPuntuacion()
            Assert.Equal({25, 18, 15}, c.dameLaPuntuación().ToArray())
            File.WriteAllText("puntuacion.txt", "25" & vbCrLf & "diez" & vbCrLf)
            ' A line that is not a number throws, and the message quotes that line.
            Dim ex = Assert.Throws(Of Exception)(Sub() c.cargarPuntuacion())
            Assert.Contains("diez", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub LasCuentasIncluyenDiasAnuladosYPilotosQueSoloEstanEnCarreras()
        Dim c As New Competicion("Liga", False)
        c.dias.Add(DiaCorrido(1, ".", "Rayo", "Cometa"))
        c.dias.Add(DiaCorrido(2, ".", "Turbo"))
        c.dias(1).anulada = True
        ' Nitro was added straight to the final, never to the day's drivers.
        c.dias(0).finales(0).detalles.Add(New Detalle(New CorreCon("Nitro", "."), 10))
        Assert.Equal(2, c.nKedadas())
        Assert.Equal(1, c.nKedadasAnuladas())
        ' Pilots are listed in the order they first appear, day by day: Nitro, found only in day
        ' 1's final, comes before Turbo from day 2.
        Assert.Equal({"Rayo", "Cometa", "Nitro", "Turbo"}, c.listaPilotos().ToArray())
        Assert.Equal(4, c.nPilotos())
    End Sub

    <Fact>
    Public Sub NuevaKedadaSeAñadeAlFinalYLaUltimaConCorredoresSeSaltaLasVacias()
        Dim c As New Competicion("Liga", False)
        ' An empty competition has no day to return, so this throws.
        Assert.Throws(Of Exception)(Function() c.ultimaKedadaConCorredores())
        c.dias.Add(DiaCorrido(1, ".", "Rayo"))
        ' A new day with no drivers is appended last and is skipped by ultimaKedadaConCorredores.
        Dim k As Kedada = c.nuevaKedada(New Date(2024, 2, 1), 2)
        Assert.Same(k, c.dias.Last())
        Assert.Equal(2, k.nKedada)
        Assert.Same(c.dias(0), c.ultimaKedadaConCorredores())
    End Sub

    <Fact>
    Public Sub ElTotalDeVueltasNoCuentaDiasAnulados()
        Dim c As New Competicion("Liga", False)
        c.dias.Add(DiaCorrido(1, ".", "Rayo", "Cometa"))
        c.dias.Add(DiaCorrido(2, ".", "Cometa", "Rayo"))
        c.dias.Add(DiaCorrido(3, ".", "Rayo"))
        c.dias(2).anulada = True
        ' Rayo finishes 40 on day 1 and 39 on day 2, giving 79; day 3's 40 is not counted because
        ' that day is annulled. A pilot who never raced gets 0.
        Assert.Equal(79.0, c.calculaTotalVueltas("Rayo"))
        Assert.Equal(0.0, c.calculaTotalVueltas("Nadie"))
    End Sub

    <Fact>
    Public Sub GenerarNuevaCompeticionTomaLosPilotosDeLaClasificacionConSuUltimoCoche()
        Dim c As New Competicion("Liga", False)
        c.getConfig().resultadosAQuitar = 0
        c.dias.Add(DiaCorrido(1, "Ford", "Rayo", "Cometa", "Turbo", "Nitro"))
        c.dias.Add(DiaCorrido(2, "Mosler", "Rayo", "Turbo", "Cometa", "Nitro"))
        Dim puntos = c.dameLaPuntuación()
        puntos.AddRange({10, 6, 4, 3})
        ' Standings: Rayo 20, Turbo 10, Cometa 10, Nitro 6.
        Dim nueva As Competicion = c.generarNuevaCompetición("Derivada", 1, 2)
        Assert.Equal("Derivada", nueva.nombre)
        Assert.Single(nueva.dias)
        Assert.Equal({"Cometa", "Turbo"}, nueva.dias(0).corredores.Select(Function(x) x.piloto).OrderBy(Function(x) x).ToArray())
        ' Each driver takes the car from their last day, Mosler, not the Ford of day 1.
        Assert.All(nueva.dias(0).corredores, Sub(x) Assert.Equal("Mosler", x.coche))
    End Sub

    <Fact>
    Public Sub PasarDorsalesTomaElUltimoDorsalDeLaOtraCompeticion()
        Dim otra As New Competicion("Liga", False)
        otra.dias.Add(DiaCorrido(1, ".", "Rayo", "Cometa"))
        otra.dias.Add(DiaCorrido(2, ".", "Rayo"))
        otra.dias(0).corredores(0).dorsal = 7
        otra.dias(1).corredores(0).dorsal = 9
        otra.dias(0).corredores(1).dorsal = 4
        Dim nueva As New Competicion("Derivada", False)
        Dim k As Kedada = nueva.nuevaKedada(Today, 1)
        k.corredores.Add(New CorreCon("Rayo", ".", 0))
        k.corredores.Add(New CorreCon("Cometa", ".", 0))
        k.corredores.Add(New CorreCon("Turbo", ".", 3))
        ' Rayo takes 9, his number on the later day, over 7; Cometa takes 4; Turbo, absent from
        ' the other competition, keeps his own 3.
        nueva.pasarDorsalesDe(otra)
        Assert.Equal({9, 4, 3}, k.corredores.Select(Function(x) x.dorsal).ToArray())
    End Sub

End Class

''' <summary>
''' Metacompetitions made of competitions and metacompetitions saved in their own folders, and the
''' metacompetition window driven through its handlers (a form built but not shown) while its
''' dialogs are answered.
''' </summary>
<Collection("CarpetaActual")>
Public Class MetaCompeticionTests

    ''' <summary>
    ''' Handlers and fields of the window are private instance members, so they are reached through
    ''' reflection with these flags.
    ''' </summary>
    Private Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance

    ''' <summary>A competition of one day (points 10, 5, 1) saved in a new folder; its path.</summary>
    Private Shared Function Comp(ByVal nombre As String, ByVal ParamArray orden As String()) As String
        ' The current directory is left in the new folder, where the points file is written after
        ' the save.
        Environment.CurrentDirectory = NuevaCarpeta()
        Dim c As New Competicion(nombre, False)
        c.dias.Add(CompeticionTests.DiaCorrido(1, ".", orden))
        Competicion.salvarCompetición(c, nombre & ".comp")
        File.WriteAllText("puntuacion.txt", "10" & vbLf & "5" & vbLf & "1")
        Return Path.GetFullPath(nombre & ".comp")
    End Function

    ''' <summary>A metacompetition of the files saved in a new folder; its path.</summary>
    Private Shared Function Meta(ByVal nombre As String, ByVal combinada As Boolean, ByVal ParamArray archivos As String()) As String
        Environment.CurrentDirectory = NuevaCarpeta()
        Dim m As New MetaCompeticion(nombre)
        ' The combined flag is set before the files are added and the metacompetition is saved.
        m.getConfig().metaCompComoCompCombinada = combinada
        For Each a In archivos
            m.añadirCompetición(a)
        Next
        MetaCompeticion.salvarMetaCompetición(m, Path.GetFullPath(nombre & ".metaComp"))
        Return Path.GetFullPath(nombre & ".metaComp")
    End Function

    Private Shared Sub Pulsar(ByVal f As CarreraSlot.fMetaComp, ByVal manejador As String, ByVal args As EventArgs)
        ' Handlers receive Nothing as the sender; an exception thrown inside reaches the test
        ' wrapped in a TargetInvocationException.
        GetType(CarreraSlot.fMetaComp).GetMethod(manejador, Flags).Invoke(f, New Object() {Nothing, args})
    End Sub

    <Fact>
    Public Sub UnaCombinadaJuntoAUnaQueNoLoEsSeResumeEnCadaLlamada()
        Using New CarpetaActual()
            Dim invierno = Comp("Invierno", "Rayo", "Turbo")
            Dim verano = Comp("Verano", "Turbo", "Rayo")
            Dim m As New MetaCompeticion("Historia")
            m.añadirCompetición(Meta("Temporada", True, invierno, verano))
            m.añadirCompetición(Meta("Resumen", False, invierno, verano))
            ' One summary day for Temporada, one for each competition of Resumen.
            Assert.Equal(3, m.prepararParaResultados().Count)
            Assert.Equal(3, m.prepararParaResultados().Count)
        End Using
    End Sub

    <Fact>
    Public Sub GuardarComoSinMetacompeticionNoHaceNada()
        Using f As New CarreraSlot.fMetaComp()
            Pulsar(f, "GuardarcomoToolStripMenuItem_Click", EventArgs.Empty)
            ' The title stays the window's default when no metacompetition is open.
            Assert.Equal("MetaCompetición", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SiYCancelarDondeGuardarNoPierdeLaMetacompeticion()
        Using carpeta As New CarpetaActual(), f As New CarreraSlot.fMetaComp()
            Respondiendo(Sub() Pulsar(f, "NuevaToolStripMenuItem_Click", EventArgs.Empty), DialogResult.OK)
            Dim campo = GetType(CarreraSlot.fMetaComp).GetField("metaComp", Flags)
            Dim m = campo.GetValue(f)
            Dim e As New FormClosingEventArgs(CloseReason.UserClosing, False)
            ' Yes answers the save question and Cancel closes the save dialog without a file, so
            ' the window must refuse to close.
            Respondiendo(Sub() Pulsar(f, "fMetaComp_FormClosing", e), DialogResult.Yes, DialogResult.Cancel)
            Assert.True(e.Cancel)
            ' Nor is a new one asked for ("OK" would name it).
            Respondiendo(Sub() Pulsar(f, "NuevaToolStripMenuItem_Click", EventArgs.Empty), DialogResult.Yes, DialogResult.Cancel, DialogResult.OK)
            Assert.Same(m, campo.GetValue(f))
        End Using
    End Sub

    <Fact>
    Public Sub AbrirUnArchivoQueFallaNoCambiaDondeSeGuarda()
        Using carpeta As New CarpetaActual(), f As New CarreraSlot.fMetaComp()
            Dim copa = Comp("Copa", "Rayo")
            Dim rota = Meta("Rota", True, copa)
            ' Deleting the competition that Rota lists makes loading Rota fail; the OK below
            ' dismisses the error dialog.
            File.Delete(copa)
            Dim antes = File.ReadAllText(rota)
            f.cargarMetaCompeticiónYConfiguración(Meta("Buena", True, Comp("Liga", "Rayo")))
            Respondiendo(Sub() f.cargarMetaCompeticiónYConfiguración(rota), DialogResult.OK)
            ' Saving must still write to Buena's file, so Rota's contents stay as they were
            ' before.
            Pulsar(f, "GuardarToolStripMenuItem_Click", EventArgs.Empty)
            Assert.Equal(antes, File.ReadAllText(rota))
        End Using
    End Sub

End Class
