Public Class DetalleTests

    <Fact>
    Public Sub MasVueltasYLuegoMenorPromedioVanPrimero()
        Dim a As New Detalle(New CorreCon("Ana", "."), 30) With {.promedio = 5.4}
        Dim b As New Detalle(New CorreCon("Bea", "."), 30) With {.promedio = 5.2}
        Dim c As New Detalle(New CorreCon("Cris", "."), 29) With {.promedio = 4.0}
        Dim l As New List(Of Detalle) From {c, a, b}
        l.Sort()
        Assert.Equal({"Bea", "Ana", "Cris"}, l.Select(Function(d) d.corredor.piloto).ToArray())
    End Sub

    <Fact>
    Public Sub EmpateExactoEntrePilotosDistintosLanzaYConsigoMismoNo()
        Dim a As New Detalle(New CorreCon("Ana", "."), 30) With {.promedio = 5.0}
        Dim b As New Detalle(New CorreCon("Bea", "."), 30) With {.promedio = 5.0}
        Assert.Throws(Of Exception)(Function() a.CompareTo(b))
        Assert.Equal(0, a.CompareTo(a.clone()))
    End Sub

End Class

Public Class CorreConTests

    <Fact>
    Public Sub DorsalSoloSiEsPositivo()
        Assert.Equal("X (7)", New CorreCon("X", ".", 7).pilotoyDorsal())
        Assert.Equal("X", New CorreCon("X", ".").pilotoyDorsal())
    End Sub

End Class

Public Class ConfiguracionTests

    <Fact>
    Public Sub SalvarYCargarEnLaCarpetaActual()
        Dim anterior = Environment.CurrentDirectory
        Dim carpeta = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Try
            Environment.CurrentDirectory = carpeta
            Dim c As New Configuracion With {.pilotosPorCarrera = 4, .resultadosAQuitar = 1, .rutaPCLAP = "pclc.mdb"}
            Configuracion.salvarConfiguracion(c)
            Dim l = Configuracion.cargarConfiguracion()
            Assert.Equal(4, l.pilotosPorCarrera)
            Assert.Equal(1, l.resultadosAQuitar)
            Assert.Equal("pclc.mdb", l.rutaPCLAP)
        Finally
            Environment.CurrentDirectory = anterior
        End Try
    End Sub

    <Fact>
    Public Sub CargarSinArchivoLanzaConMensajePropio()
        Dim anterior = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
            Dim ex = Assert.Throws(Of Exception)(Function() Configuracion.cargarConfiguracion())
            Assert.StartsWith("No puedo leer el archivo configCarreraSlot.xml", ex.Message)
        Finally
            Environment.CurrentDirectory = anterior
        End Try
    End Sub

End Class

Public Class RutaRelativaTests

    <Fact>
    Public Sub SubeUnaCarpetaYBajaALaOtra()
        Assert.Equal(".\..\c", MetaCompeticion.calculoRutaRelativa("C:\a\b\", "C:\a\c"))
    End Sub

    <Fact>
    Public Sub UnaMetacompeticionGuardadaEncuentraSusCompeticionesAlAbrirla()
        Dim anterior = Environment.CurrentDirectory
        Dim carpeta = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Try
            Dim comp = Path.Combine(carpeta, "liga.comp")
            File.WriteAllText(comp, "")
            Dim meta = Path.Combine(Directory.CreateDirectory(Path.Combine(carpeta, "meta")).FullName, "t.metaComp")
            Dim m As New MetaCompeticion("T")
            m.añadirCompetición(comp)
            Environment.CurrentDirectory = Path.GetDirectoryName(meta)
            MetaCompeticion.salvarMetaCompetición(m, meta)
            Dim cargada = MetaCompeticion.cargarMetaCompetición(meta)
            Assert.Equal(comp, cargada.competiciones.Single())
        Finally
            Environment.CurrentDirectory = anterior
        End Try
    End Sub

    <Fact>
    Public Sub MismaCarpetaQuedaEnElPunto()
        Assert.Equal(".\comp", MetaCompeticion.calculoRutaRelativa("C:\a\", "C:\a\comp"))
    End Sub

End Class
