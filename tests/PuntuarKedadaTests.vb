''' <summary>
''' Points of a day: rows {Detalle, puntos, posición} from each scorer, and the day's winners.
''' </summary>
Public Class PuntuarKedadaTests

    ''' <summary>A heat from triples: driver name, laps, best lap.</summary>
    Private Shared Function Heat(nombre As String, ParamArray filas As Object()) As Carrera
        ' Each group of three arguments becomes one Detalle: the name is wrapped in a CorreCon,
        ' the second value is passed as the laps argument, and the third is set as tiempo; a
        ' trailing group with fewer than three values would index past the array.
        Dim c As New Carrera(3, nombre)
        For i = 0 To filas.Length - 1 Step 3
            c.detalles.Add(New Detalle(New CorreCon(filas(i), "."), filas(i + 1)) With {.tiempo = filas(i + 2)})
        Next
        Return c
    End Function

    Private Shared Function Tabla(filas As List(Of Object)) As String()
        ' Each row is flattened to "piloto puntos posición", so a whole scoring result can be
        ' compared with one string array.
        Return filas.Select(Function(f) CStr(CType(f(0), Detalle).corredor.piloto & " " & f(1) & " " & f(2))).ToArray()
    End Function

    Private Shared Function Puntos(ParamArray p As Integer()) As List(Of Integer)
        Return New List(Of Integer)(p)
    End Function

    <Fact>
    Public Sub DiaNormalConPenalizacionesYBonus()
        Dim k As New Kedada(#10/10/2010#, 1)
        ' With no finals, puntuarFinales returns no rows and Ganador is empty.
        Assert.Empty(k.puntuarFinales(Puntos(10), 2, 1))
        Assert.Equal("", k.Ganador)
        k.poles.Add(Heat("Pole A", "A", 0.0, 9.8, "B", 0.0, 9.0, "C", 0.0, 9.9))
        k.finales.Add(Heat("Final A", "A", 40.0, 10.0, "B", 39.0, 10.2, "C", 38.0, 10.3, "D", 37.0, 9.5))
        k.finales.Add(Heat("Final B", "E", 36.0, 10.0, "F", 35.0, 10.1, "G", 34.0, 9.1))
        k.finales(1).detalles.Add(New Detalle(New CorreCon("NOPILOTO", "."), 0))
        k.finales(0).cambiaPenalizaciónEnCarrera("A", -1002)
        k.finales(0).cambiaPenalizaciónEnCarrera("C", -8888)
        k.finales(1).cambiaPenalizaciónEnCarrera("E", -9999)
        k.finales(1).cambiaPenalizaciónEnCarrera("G", -8889)
        ' G's 9.1 is the fastest race lap; the pole's 9.0 does not count.
        Assert.Equal("G", k.detalleVRKedada.corredor.piloto)
        ' Slowing G's lap makes D's 9.5 the fastest race lap, so D gets the +1 bonus.
        k.finales(1).cambiaTiempoEnCarrera("G", 10.4)

        ' Laps rank A, B, C, D, E, F, G before penalties; the penalty codes then give the order B,
        ' D, A, C, F, E, G.
        Dim filas = k.puntuarFinales(Puntos(10, 8, 6, 5, 4), 2, 1)
        ' B pole (+2); D fastest race lap (+1); A -2 places; C retired; E last; G not classified.
        Assert.Equal({"B 12 1", "D 9 2", "A 6 3", "C 5 4", "F 4 5", "E 0 6", "G 0 8889"}, Tabla(filas))
        Assert.Equal("B", k.Ganador)
        Assert.Equal("", k.granChelem())
        ' The grand chelem is expected only once B, already on pole and winning, also holds the
        ' fastest race lap (9.4 under 9.5) and has led every lap.
        k.finales(0).cambiaTiempoEnCarrera("B", 9.4)
        k.finales(0).lideroTodasLasVueltas = "B"
        Assert.Equal("B", k.granChelem())
    End Sub

    <Fact>
    Public Sub ModoFinalesPuntuaCadaFinalPorSeparado()
        Dim k As New Kedada(#10/10/2010#, 1)
        k.finales.Add(Heat("Final A", "A", 30.0, 10.0, "B", 31.0, 10.0))
        k.finales.Add(Heat("Final B", "C", 20.0, 10.0, "D", 25.0, 10.0))
        k.finales.Add(Heat("Final C", "E", 0.0, 0.0))
        ' Points restart for each final, ordered by laps within it, and the final whose only
        ' driver has 0 laps adds no rows.
        Assert.Equal({"B 10 1", "A 8 2", "D 10 1", "C 8 2"}, Tabla(k.puntuarFinalesIndividuales(Puntos(10, 8), 0, 0)))
    End Sub

    <Fact>
    Public Sub CampeonatoPuntuaTodasLasFinalesJuntas()
        Dim k As New Kedada(#10/10/2010#, 1)
        k.finales.Add(Heat("Final A", "A", 30.0, 10.0, "B", 28.0, 10.0))
        k.finales.Add(Heat("Final B", "C", 29.0, 10.0, "D", 27.0, 10.0))
        ' All finals are ranked as one list by laps: 30, 29, 28, 27.
        Assert.Equal({"A 10 1", "C 8 2", "B 6 3", "D 4 4"}, Tabla(k.puntuarFinalesConjuntas(Puntos(10, 8, 6, 4), 0)))
    End Sub

    <Fact>
    Public Sub ResistenciaPuntuaLasVueltasDeTresDias()
        Dim comp As New Competicion("Resistencia", False)
        comp.modoResitenciaDiscont = True
        comp.getConfig().puntosPorPole = 2
        comp.getConfig().puntosPorVRC = 1
        comp.dameLaPuntuación().AddRange({10, 8, 6})
        For i = 1 To 3
            comp.dias.Add(New Kedada(#10/10/2010#.AddDays(i), i))
        Next
        comp.dias(0).poles.Add(Heat("Pole A", "A", 0.0, 9.0, "B", 0.0, 9.5))
        comp.dias(0).finales.Add(Heat("Final A", "A", 30.0, 10.0, "B", 32.0, 9.8, "C", 29.0, 10.1))
        comp.dias(1).finales.Add(Heat("Final A", "A", 31.0, 10.5, "B", 30.0, 10.5, "C", 28.0, 10.5))
        comp.dias(2).finales.Add(Heat("Final A", "A", 30.0, 10.5, "B", 28.5, 10.5, "C", 33.0, 8.5))
        ' On the first day alone, B's 32 laps win.
        Assert.Equal("B", comp.dias(0).Ganador)

        comp.dias(0).lideroTodasLasVueltasDeKedada = "A"
        ' Laps A 91, B 90.5, C 90; A has the pole, C the fastest lap of all three days.
        Dim filas = comp.dias(0).puntuarResistencia(comp)
        Assert.Equal({"A 12 1", "B 8 2", "C 7 3"}, Tabla(filas))
        ' The row keeps the laps summed over the three days: 30 plus 31 plus 30 makes 91.
        Assert.Equal(91.0, CType(filas(0)(0), Detalle).vueltas)
        Assert.Equal("A", comp.dias(0).detalleCarrera.corredor.piloto)
        Assert.Equal("A", comp.dias(0).granChelem())
        ' calcularTotalVueltas on the second day gives only that day's laps, highest first.
        Assert.Equal({"A 31", "B 30", "C 28"}, comp.dias(1).calcularTotalVueltas(comp).Select(Function(f) CStr(f(0) & " " & f(1))).ToArray())
    End Sub

    <Fact>
    Public Sub DiaResumenTomaLosPuntosDelPromedio()
        Dim k As New Kedada(#10/10/2010#, 1)
        Dim c As New Carrera(3, "Copa")
        c.detalles.Add(New Detalle(k.añadirCorreCon("A", ".", 0), 120) With {.promedio = 30})
        c.detalles.Add(New Detalle(k.añadirCorreCon("B", ".", 0), 90) With {.promedio = 45})
        k.finales.Add(c)
        ' Ranking and points come from promedio, not laps, so B ranks first with 45 despite having
        ' 90 laps against A's 120.
        Assert.Equal({"B 45 1", "A 30 2"}, Tabla(k.noPuntuarResumenes()))
        Assert.Equal("B", k.detalleCarrera.corredor.piloto)
    End Sub

End Class
