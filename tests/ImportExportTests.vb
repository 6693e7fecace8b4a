Imports System.Data.Common

''' <summary>
''' Import from Ultimate Racing 3.0 and MAARDS and export to PC Lap Counter, through the windows'
''' own Load and button handlers (needs a display: run under xvfb-run).
''' </summary>
Public Class ImportExportTests

    Private Shared ReadOnly carpetaTests As String =
        Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", ".."))

    Private Shared Function Manga(ParamArray corredores As CorreCon()) As Carrera
        Dim c As New Carrera(3, "Final A")
        For Each cc In corredores
            c.detalles.Add(New Detalle(cc))
        Next
        Return c
    End Function

    Private Shared Function DetalleDe(c As Carrera, piloto As String) As Detalle
        Return c.detalles.First(Function(d) d.corredor.piloto = piloto)
    End Function

    Private Shared Sub Pulsar(f As Form, boton As String)
        CType(f.Controls.Find(boton, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The UR30 sample database, made from stubs/ur30/ur30.sql with Mono's SQLite provider.</summary>
    Private Shared Function BaseUR30() As String
        Dim ruta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".db")
        Dim tipo = Type.GetType("Mono.Data.Sqlite.SqliteConnection, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756", True)
        Using cn = CType(Activator.CreateInstance(tipo), DbConnection)
            cn.ConnectionString = "Data Source=" & ruta
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = File.ReadAllText(Path.Combine(carpetaTests, "..", "stubs", "ur30", "ur30.sql"))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return ruta
    End Function

    <Fact>
    Public Sub ImportarDelUR30PasaVueltasVRCYPromedioDeLaUltimaCarrera()
        Dim c = Manga(New CorreCon("ANA", "Audi", 1), New CorreCon("BRUNO", "Seat", 2), New CorreCon("CARLOS", "Ford", 3))
        Using f As New fUR30(BaseUR30(), c)
            f.Show()
            Pulsar(f, "bPasarDatos")
        End Using

        ' Final A (the newest race) holds 3, 3 and 2 laps; times in ms become seconds.
        Dim ana = DetalleDe(c, "ANA"), bruno = DetalleDe(c, "BRUNO"), carlos = DetalleDe(c, "CARLOS")
        Assert.Equal({3.0, 12.1, 12.3}, {ana.vueltas, ana.tiempo, ana.promedio})
        Assert.Equal({3.0, 12.6}, {bruno.vueltas, bruno.tiempo})
        Assert.Equal(38.3 / 3, bruno.promedio, 9)
        Assert.Equal({2.0, 14.9, 15.2}, {carlos.vueltas, carlos.tiempo, carlos.promedio})
    End Sub

    <Fact>
    Public Sub ImportarDelMAARDSPasaVueltasYVRCDeLaUltimaCarreraDelArchivo()
        Dim c = Manga(New CorreCon("ANA", "Audi", 1), New CorreCon("BRUNO", "Seat", 2), New CorreCon("CARLOS", "Ford", 3))
        Using f As New fMAARDS(Path.Combine(carpetaTests, "data", "maards.txt"), c)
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
    Public Sub ExportarAlPCLAPEscribeCarrilYPilotoPorDorsalEnOrdenDeCarril()
        Dim ruta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        Dim c = Manga(New CorreCon("ANA", "Audi", 3), New CorreCon("NOPILOTO", "", 0), New CorreCon("BRUNO", "Seat", 1), New CorreCon("CARLOS", "Ford", 2))
        Using f As New fExportPCLAP(ruta, c)
            f.Show()
            Pulsar(f, "bExportar")
        End Using

        Assert.Equal({"Segment" & vbTab & "Piste" & vbTab & "Pilote" & vbTab & "Team" & vbTab & "car" & vbTab & "endlap" & vbTab & "fuel" & vbTab & "fuelmax",
                      "1" & vbTab & "1" & vbTab & "BRUNO" & vbTab & "(none)" & vbTab & "Seat" & vbTab & "0" & vbTab & "100" & vbTab & "100",
                      "1" & vbTab & "2" & vbTab & "CARLOS" & vbTab & "(none)" & vbTab & "Ford" & vbTab & "0" & vbTab & "100" & vbTab & "100",
                      "1" & vbTab & "3" & vbTab & "ANA" & vbTab & "(none)" & vbTab & "Audi" & vbTab & "0" & vbTab & "100" & vbTab & "100"},
                     File.ReadAllLines(ruta))
        Assert.Equal(3, c.detalles.Count)
    End Sub

    <Fact>
    Public Sub ExportarAlPCLAPSinDorsalUsaLaPosicionEnLaMangaContandoNOPILOTO()
        Dim ruta = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        Dim c = Manga(New CorreCon("ANA", "Audi"), New CorreCon("NOPILOTO", ""), New CorreCon("BRUNO", "Seat"))
        Using f As New fExportPCLAP(ruta, c)
            f.Show()
            Pulsar(f, "bExportar")
        End Using

        Dim lineas = File.ReadAllLines(ruta)
        Assert.Equal({"1", "3"}, lineas.Skip(1).Select(Function(l) l.Split(vbTab)(1)))
        Assert.Equal({"ANA", "BRUNO"}, lineas.Skip(1).Select(Function(l) l.Split(vbTab)(2)))
    End Sub

    <Fact>
    Public Sub ExportarAlPCLAPConDorsalRepetidoNoDejaExportar()
        Dim c = Manga(New CorreCon("ANA", "Audi", 4), New CorreCon("BRUNO", "Seat", 4))
        Using f As New fExportPCLAP(Path.Combine(Path.GetTempPath(), "noexiste.txt"), c)
            Dim boton = CType(f.Controls.Find("bExportar", True)(0), Button)
            Assert.False(boton.Enabled)
            Assert.Equal("4 ", boton.Text)
        End Using
    End Sub

End Class
