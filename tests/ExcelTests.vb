Imports System.Threading
Imports CarreraSlot

''' <summary>
''' Their own collection, run alone: the reports work in the current directory and their cells are
''' read from the Excel stand-in's printout on standard output.
''' </summary>
<CollectionDefinition("Excel", DisableParallelization:=True)>
Public Class ExcelColeccion
End Class

''' <summary>
''' The Excel reports run on a competition the test saves and loads back (points table 10, 8, 6, 5;
''' a pole is worth 1; the worst result is dropped from 2 kedadas on). The cells are the lines
''' "Hoja!A1&lt;TAB&gt;valor" the stand-in prints when the report hands the workbook to the user.
''' </summary>
<Collection("Excel")>
Public Class ExcelTests
    Implements IDisposable

    Private ReadOnly actual As New CarpetaActual()
    Private ReadOnly carpeta As String = actual.ruta

    Public Sub Dispose() Implements IDisposable.Dispose
        actual.Dispose()
    End Sub

    ''' <summary>One day: poles in the order given (fastest first), the final in finishing order
    ''' (30, 29, 28… laps), Dani always with the fastest race lap.</summary>
    Private Shared Function Dia(ByVal n As Integer, ByVal poles As String(), ByVal final As String()) As Kedada
        Dim k As New Kedada(New Date(2024, 1, 1).AddDays(7 * Math.Abs(n)), n)
        For Each p In {"Ana", "Bea", "Cris", "Dani"}
            If final.Contains(p) Then k.corredores.Add(New CorreCon(p, ".", 0))
        Next
        If poles IsNot Nothing Then
            Dim pole As New Carrera(1, "POLE 1")
            For i = 0 To poles.Length - 1
                pole.detalles.Add(New Detalle(New CorreCon(poles(i), ".", 0)) With {.tiempo = 11 + i * 0.1})
            Next
            k.poles.Add(pole)
        End If
        Dim f As New Carrera(3, "FINAL A")
        For i = 0 To final.Length - 1
            f.detalles.Add(New Detalle(New CorreCon(final(i), ".", 0), 30 - i) With {
                           .promedio = 10 + i * 0.1, .tiempo = If(final(i) = "Dani", 9.0, 9.5 + i * 0.1)})
        Next
        k.finales.Add(f)
        Return k
    End Function

    ''' <summary>Saves c with the points table in its own folder and loads it back, as the program opens it.</summary>
    Private Function Guardada(ByVal c As Competicion, Optional ByVal sub_ As String = "") As Competicion
        Dim dir = Directory.CreateDirectory(Path.Combine(carpeta, sub_)).FullName
        Environment.CurrentDirectory = dir
        File.WriteAllLines("puntuacion.txt", {"10", "8", "6", "5"})
        Competicion.salvarCompetición(c, c.nombre & ".comp")
        Return Competicion.cargarCompetición(Path.Combine(dir, c.nombre & ".comp"))
    End Function

    ''' <summary>
    ''' Points: Ana 11 8 9, Bea 8 11 6, Cris 6 5 10, Dani 5 6 5. Dropping the worst: Ana 20, Bea
    ''' 19, Cris 16, Dani 11.
    ''' </summary>
    Private Shared Function Liga() As Competicion
        Dim c As New Competicion("LIGA", False)
        c.getConfig().puntosPorPole = 1
        c.getConfig().puntosPorVRC = 0
        c.getConfig().resultadosAQuitar = 1
        c.getConfig().kedadasAntesDeAplicarPeores = 2
        c.dias.Add(Dia(1, {"Ana", "Bea", "Cris", "Dani"}, {"Ana", "Bea", "Cris", "Dani"}))
        c.dias.Add(Dia(2, {"Bea", "Ana", "Cris", "Dani"}, {"Bea", "Ana", "Dani", "Cris"}))
        c.dias.Add(Dia(3, {"Ana", "Bea", "Cris", "Dani"}, {"Cris", "Ana", "Bea", "Dani"}))
        Return c
    End Function

    ''' <summary>Runs the report and returns its cells. A report that fails shows a message box,
    ''' so it runs on its own thread and a dialog is caught by the time limit.</summary>
    Private Shared Function Informe(ByVal informe_ As Action) As Dictionary(Of String, String)
        Dim salida As New StringWriter()
        Dim consola = Console.Out
        Console.SetOut(salida)
        Try
            Dim hilo As New Thread(Sub() informe_()) With {.IsBackground = True}
            hilo.Start()
            Assert.True(hilo.Join(TimeSpan.FromSeconds(60)), "El informe se quedó en un cuadro de mensaje (un error)")
        Finally
            Console.SetOut(consola)
        End Try
        Dim celdas As New Dictionary(Of String, String)
        For Each linea In salida.ToString().Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim t = linea.Split(vbTab(0))
            If t.Length = 2 Then celdas(t(0)) = t(1)
        Next
        Assert.NotEmpty(celdas)
        Return celdas
    End Function

    Private Shared Function Celda(ByVal c As Dictionary(Of String, String), ByVal nombre As String) As String
        Dim v As String = Nothing
        Return If(c.TryGetValue(nombre, v), v, "")
    End Function

    ''' <summary>The first row from desde on whose cell in column col holds valor.</summary>
    Private Shared Function Fila(ByVal c As Dictionary(Of String, String), ByVal hoja As String, ByVal col As String, ByVal valor As String, Optional ByVal desde As Integer = 1) As Integer
        For f = desde To 300
            If Celda(c, hoja & "!" & col & f) = valor Then Return f
        Next
        Throw New Exception(valor & " no está en la columna " & col & " de " & hoja)
    End Function

    Private Shared Function FilaDe(ByVal c As Dictionary(Of String, String), ByVal hoja As String, ByVal f As Integer, ByVal ParamArray cols() As String) As String()
        Return cols.Select(Function(x) Celda(c, hoja & "!" & x & f)).ToArray()
    End Function

    <Fact>
    Public Sub ResultadosDeCompeticiónPuntosClasificaciónYPeoresQuitados()
        Dim c = Guardada(Liga())

        Dim x = Informe(Sub() Call New CarreraSlotExcel().resultadosCOMPETICIÓN(c, carpeta))

        ' The day sheet: Ana won day 1 from the pole, 10 points plus 1.
        Assert.Equal({"1º", "Ana", "10+1"}, FilaDe(x, "01KEDADA", 11, "B", "C", "D"))
        ' The standings table, one column per day.
        Dim a = Fila(x, "Resultados", "C", "Ana", 5)
        Assert.Equal({"11", "8", "9", "=SUM(D" & a & ":F" & a & ")"}, FilaDe(x, "Resultados", a, "D", "E", "F", "G"))
        ' Poles and fastest laps per pilot.
        Dim p = Fila(x, "Resultados", "B", "POLES")
        Assert.Equal({"Ana", "2"}, FilaDe(x, "Resultados", p + 1, "C", "D"))
        Dim v = Fila(x, "Resultados", "B", "VUELTAS RÁPIDAS")
        Assert.Equal({"Dani", "3"}, FilaDe(x, "Resultados", v + 1, "C", "D"))
        ' The table without the worst result: Ana's 8 and Dani's first 5 are gone.
        Dim t = Fila(x, "Resultados", "C", "ELIMINANDO EL PEOR RESULTADO")
        Assert.Equal({"11", "", "9"}, FilaDe(x, "Resultados", Fila(x, "Resultados", "C", "Ana", t), "D", "E", "F"))
        Assert.Equal({"", "6", "5"}, FilaDe(x, "Resultados", Fila(x, "Resultados", "C", "Dani", t), "D", "E", "F"))
        ' The standings after the drops, best first.
        Assert.Equal({"LIGA", "3", "Ana (20)", "Bea (19)", "Cris (16)"}, FilaDe(x, "Palmarés", 5, "C", "E", "F", "G", "H"))
    End Sub

    <Fact>
    Public Sub ResultadosDeCampeonatoPonenLaFinalYDespuésLosEliminados()
        Dim c As New Competicion("COPA", False)
        c.modoCampeonato = True
        Dim eliminados = Dia(-1, Nothing, {"Dani", "Cris"})
        Dim final = Dia(2, Nothing, {"Bea", "Ana"})
        Dim ronda As New Carrera(2, "SEMI A")
        For Each p In {"Bea", "Ana", "Dani", "Cris"}
            ronda.detalles.Add(New Detalle(New CorreCon(p, ".", 0), 20) With {.tiempo = 9.8})
        Next
        final.semis.Add(ronda)
        c.dias.Add(eliminados)
        c.dias.Add(final)
        c = Guardada(c)

        Dim x = Informe(Sub() Call New CarreraSlotExcel().resultadosCAMPEONATO(c, carpeta))

        Assert.Equal({"1º", "Bea"}, FilaDe(x, "Resultados", 5, "B", "C"))
        Assert.Equal({"2º", "Ana"}, FilaDe(x, "Resultados", 6, "B", "C"))
        Assert.Equal({"3º", "Dani"}, FilaDe(x, "Resultados", 9, "B", "C"))
        Assert.Equal({"4º", "Cris"}, FilaDe(x, "Resultados", 10, "B", "C"))
    End Sub

    <Fact>
    Public Sub EvoluciónAcumulaLosPuntosYQuitaElPeor()
        Dim c = Guardada(Liga())

        Dim x = Informe(Sub() Call New CarreraSlotEvoluciónExcel().evoluciónCOMPETICIÓN(c, c.getConfig(), carpeta))

        Dim t = Fila(x, "Evolución", "C", "ACUMULADO")
        Assert.Equal({"Ana", "Bea", "Cris", "Dani"}, Enumerable.Range(t + 2, 4).Select(Function(f) Celda(x, "Evolución!C" & f)).ToArray())
        Assert.Equal({"11", "19", "28"}, FilaDe(x, "Evolución", t + 2, "D", "E", "F"))
        Dim m = Fila(x, "Evolución", "C", "ACUMULADO MENOS PEORES. VERSIÓN 2")
        Assert.Equal({"Ana", "20"}, FilaDe(x, "Evolución", m + 2, "C", "E"))
    End Sub

    <Fact>
    Public Sub ResultadosDeMetaCompeticiónCombinadaPuntúanCadaKedadaConSuCompetición()
        Guardada(Liga(), "liga")
        Dim copa As New Competicion("COPA", False)
        copa.getConfig().puntosPorPole = 0
        copa.dias.Add(Dia(2, {"Dani", "Cris", "Bea", "Ana"}, {"Dani", "Cris", "Bea", "Ana"}))
        Guardada(copa, "copa")
        Environment.CurrentDirectory = carpeta
        File.WriteAllLines("puntuacion.txt", {"10", "8", "6", "5"})
        Dim mc As New MetaCompeticion("TEMPORADA")
        mc.getConfig().resultadosAQuitar = 1
        mc.getConfig().kedadasAntesDeAplicarPeores = 2
        mc.añadirCompetición(Path.Combine(carpeta, "liga", "LIGA.comp"))
        mc.añadirCompetición(Path.Combine(carpeta, "copa", "COPA.comp"))

        Dim x = Informe(Sub() Call New CarreraSlotExcel().resultadosMETACOMPETICIÓN(mc, carpeta))

        ' Days in nKedada order: LIGA 1, LIGA 2, COPA 2, LIGA 3.
        Assert.Equal({"A", "A", "B", "A"}, FilaDe(x, "Resultados", 5, "D", "E", "F", "G"))
        ' COPA gives no pole point: Dani's win there is 10.
        Dim d = Fila(x, "Resultados", "C", "Dani", 6)
        Assert.Equal({"5", "6", "10", "5"}, FilaDe(x, "Resultados", d, "D", "E", "F", "G"))
        ' Ana's worst, COPA's 5, is dropped in the combined table.
        Dim t = Fila(x, "Resultados", "C", "ELIMINANDO EL PEOR RESULTADO")
        Assert.Equal({"11", "8", "", "9"}, FilaDe(x, "Resultados", Fila(x, "Resultados", "C", "Ana", t), "D", "E", "F", "G"))
    End Sub

    <Fact>
    Public Sub PalmarésDeMetaCompeticiónConMenosDeTresClasificados()
        Dim duo As New Competicion("DUO", False)
        duo.getConfig().resultadosAQuitar = 0
        duo.dias.Add(Dia(1, Nothing, {"Bea", "Ana"}))
        Guardada(duo, "duo")
        Environment.CurrentDirectory = carpeta
        File.WriteAllLines("puntuacion.txt", {"10", "8", "6", "5"})
        Dim mc As New MetaCompeticion("PAREJAS")
        mc.getConfig().metaCompComoCompCombinada = False
        mc.añadirCompetición(Path.Combine(carpeta, "duo", "DUO.comp"))

        Dim x = Informe(Sub() Call New CarreraSlotExcel().resultadosMETACOMPETICIÓN(mc, carpeta))

        ' Two classified: the summary row and the competition's row leave the third place empty.
        Assert.Equal({"PAREJAS", "Bea (10)", "Ana (8)", ""}, FilaDe(x, "Palmarés", 5, "C", "F", "G", "H"))
        Assert.Equal({"DUO", "Bea (10)", "Ana (8)", ""}, FilaDe(x, "Palmarés", 8, "C", "F", "G", "H"))
    End Sub

    <Fact>
    Public Sub ColoresSalvadosSeLeenIguales()
        Dim colores As New ColoresExcel() With {.victoria = ColoresExcel.ToRGB(System.Drawing.Color.Red), .peorResultado = 123456}
        ColoresExcel.salvarColoresExcel(colores)

        Dim leídos = ColoresExcel.cargarColoresExcel()

        Assert.Equal(255, leídos.victoria)
        Assert.Equal(123456, leídos.peorResultado)
        Assert.Equal(New ColoresExcel().resaltado, leídos.resaltado)
    End Sub

End Class
