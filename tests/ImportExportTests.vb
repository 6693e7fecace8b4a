''' <summary>
''' Import from Ultimate Racing 3.0 and MAARDS and export to PC Lap Counter, through the windows'
''' own Load and button handlers (needs a display: run under xvfb-run).
''' </summary>
Public Class ImportExportTests

    ''' <summary>
    ''' Builds a heat named Final A with one blank Detalle per driver, in the order given. The
    ''' import forms write laps and times into these same objects, which is why each test reads c
    ''' after the form is closed.
    ''' </summary>
    Private Shared Function Manga(ParamArray corredores As CorreCon()) As Carrera
        Dim c As New Carrera(3, "Final A")
        For Each cc In corredores
            c.detalles.Add(New Detalle(cc))
        Next
        Return c
    End Function

    ''' <summary>
    ''' First throws when no detail has that driver, so a driver dropped or renamed by an import
    ''' fails the test at this lookup instead of later.
    ''' </summary>
    Private Shared Function DetalleDe(c As Carrera, piloto As String) As Detalle
        Return c.detalles.First(Function(d) d.corredor.piloto = piloto)
    End Function

    ''' <summary>
    ''' Find with True also searches nested containers, and (0) throws if no control has that name.
    ''' PerformClick raises Click only when the button can be selected, so the form must be shown
    ''' first, as each test does.
    ''' </summary>
    Private Shared Sub Pulsar(f As Form, boton As String)
        CType(f.Controls.Find(boton, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub ImportarDelUR30PasaVueltasVRCYPromedioDeLaUltimaCarrera()
        Dim c = Manga(New CorreCon("ANA", "Audi", 1), New CorreCon("BRUNO", "Seat", 2), New CorreCon("CARLOS", "Ford", 3))
        ' Show runs the form's Load handler before the click, and the Using block disposes the
        ' window once the data have been passed.
        Using f As New fUR30(BaseSqlite(Path.Combine("stubs", "ur30", "ur30.sql"), "ur30.db"), c)
            f.Show()
            Pulsar(f, "bPasarDatos")
        End Using

        ' Final A (the newest race) holds 3, 3 and 2 laps; times in ms become seconds.
        Dim ana = DetalleDe(c, "ANA"), bruno = DetalleDe(c, "BRUNO"), carlos = DetalleDe(c, "CARLOS")
        Assert.Equal({3.0, 12.1, 12.3}, {ana.vueltas, ana.tiempo, ana.promedio})
        Assert.Equal({3.0, 12.6}, {bruno.vueltas, bruno.tiempo})
        ' Compared to 9 decimal places because 38.3 / 3 has no exact double value, so an exact
        ' comparison could fail on rounding alone.
        Assert.Equal(38.3 / 3, bruno.promedio, 9)
        Assert.Equal({2.0, 14.9, 15.2}, {carlos.vueltas, carlos.tiempo, carlos.promedio})
    End Sub

    <Fact>
    Public Sub ImportarDelMAARDSPasaVueltasYVRCDeLaUltimaCarreraDelArchivo()
        Dim c = Manga(New CorreCon("ANA", "Audi", 1), New CorreCon("BRUNO", "Seat", 2), New CorreCon("CARLOS", "Ford", 3))
        ' The MAARDS form is given a text file path, where the UR30 form gets a database.
        Using f As New fMAARDS(Path.Combine(raiz, "tests", "data", "maards.txt"), c)
            f.Show()
            Pulsar(f, "bPasarDatos")
        End Using

        ' The file holds two races (18:00 and 19:30); the last one read is listed first and imported.
        Dim ana = DetalleDe(c, "ANA"), bruno = DetalleDe(c, "BRUNO"), carlos = DetalleDe(c, "CARLOS")
        Assert.Equal({22.0, 12.08}, {ana.vueltas, ana.tiempo})
        Assert.Equal({23.0, 11.87}, {bruno.vueltas, bruno.tiempo})
        Assert.Equal({19.0, 14.02}, {carlos.vueltas, carlos.tiempo})
    End Sub

    <Fact>
    Public Sub ExportarAlPCLAPEscribeCarrilYPilotoPorDorsalOPosicionEnOrdenDeCarril()
        Dim ruta = Path.Combine(NuevaCarpeta(), "carrera.txt")
        ' DANI has no dorsal: his lane is his place in the heat, NOPILOTO counted.
        Dim c = Manga(New CorreCon("ANA", "Audi", 3), New CorreCon("NOPILOTO", "", 0), New CorreCon("BRUNO", "Seat", 1), New CorreCon("DANI", "Ford"))
        Using f As New fExportPCLAP(ruta, c)
            f.Show()
            Pulsar(f, "bExportar")
        End Using

        ' The lines follow the lane: BRUNO with dorsal 1 in lane 1, ANA with dorsal 3 in lane 3,
        ' and DANI in lane 4 as the fourth detail. NOPILOTO gets no line, and Team, endlap, fuel
        ' and fuelmax hold the same fixed values on every line.
        Assert.Equal({"Segment" & vbTab & "Piste" & vbTab & "Pilote" & vbTab & "Team" & vbTab & "car" & vbTab & "endlap" & vbTab & "fuel" & vbTab & "fuelmax",
                      "1" & vbTab & "1" & vbTab & "BRUNO" & vbTab & "(none)" & vbTab & "Seat" & vbTab & "0" & vbTab & "100" & vbTab & "100",
                      "1" & vbTab & "3" & vbTab & "ANA" & vbTab & "(none)" & vbTab & "Audi" & vbTab & "0" & vbTab & "100" & vbTab & "100",
                      "1" & vbTab & "4" & vbTab & "DANI" & vbTab & "(none)" & vbTab & "Ford" & vbTab & "0" & vbTab & "100" & vbTab & "100"},
                     File.ReadAllLines(ruta))
        ' Four details went in and three remain, so by the end of the export NOPILOTO is gone from
        ' the heat itself as well as from the file.
        Assert.Equal(3, c.detalles.Count)
    End Sub

    <Fact>
    Public Sub ExportarAlPCLAPConDorsalRepetidoNoDejaExportar()
        ' Both drivers carry dorsal 4. The form disables bExportar as soon as it is built, before
        ' any Show or click, and puts the repeated dorsal in the button text, so nothing is
        ' written to the path.
        Dim c = Manga(New CorreCon("ANA", "Audi", 4), New CorreCon("BRUNO", "Seat", 4))
        Using f As New fExportPCLAP(Path.Combine(Path.GetTempPath(), "noexiste.txt"), c)
            Dim boton = CType(f.Controls.Find("bExportar", True)(0), Button)
            Assert.False(boton.Enabled)
            Assert.Equal("4 ", boton.Text)
        End Using
    End Sub

End Class
