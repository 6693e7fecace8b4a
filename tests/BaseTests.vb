Imports System.Data.Common

''' <summary>
''' Helpers the test files share: new temporary folders, the repository's root and the sample
''' databases made from the scripts in stubs/.
''' </summary>
Friend Module Comun

    ''' <summary>The repository's root (the tests run from tests/bin/Debug/net48).</summary>
    Friend ReadOnly raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    Friend Function NuevaCarpeta() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>A database archivo in a new folder, made from the SQL script (a path under the
    ''' repository's root) with Mono's SQLite provider.</summary>
    Friend Function BaseSqlite(ByVal script As String, ByVal archivo As String) As String
        Dim ruta = Path.Combine(NuevaCarpeta(), archivo)
        Dim tipo = Type.GetType("Mono.Data.Sqlite.SqliteConnection, Mono.Data.Sqlite, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756", True)
        Using cn = CType(Activator.CreateInstance(tipo), DbConnection)
            cn.ConnectionString = "Data Source=" & ruta
            cn.Open()
            Using cmd = cn.CreateCommand()
                cmd.CommandText = File.ReadAllText(Path.Combine(raiz, script))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return ruta
    End Function

    ''' <summary>Runs accion answering each dialog it opens (message box, input box, file dialog,
    ''' import window), once it has been up for a moment, with the next of respuestas as its
    ''' button of that result would (Cancel when they run out); returns the dialogs' titles.</summary>
    Friend Function Respondiendo(ByVal accion As Action, ParamArray respuestas As DialogResult()) As List(Of String)
        Dim títulos As New List(Of String)
        Dim cola As New Queue(Of DialogResult)(respuestas)
        Dim vistos As New HashSet(Of Form)
        Using t As New Timer() With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       If vistos.Add(d) Then Continue For
                                       títulos.Add(d.Text)
                                       Dim r = If(cola.Count > 0, cola.Dequeue(), DialogResult.Cancel)
                                       Dim boton = d.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = r)
                                       If boton IsNot Nothing Then boton.PerformClick() Else d.DialogResult = r
                                   Next
                               End Sub
            t.Start()
            accion()
        End Using
        Return títulos
    End Function

End Module

''' <summary>
''' A new temporary folder, the current directory until Dispose puts the previous one back (the
''' program works in the current directory, as it does when it opens a competition).
''' </summary>
Friend Class CarpetaActual
    Implements IDisposable

    Private ReadOnly anterior As String = Environment.CurrentDirectory
    Public ReadOnly ruta As String = NuevaCarpeta()

    Public Sub New()
        Environment.CurrentDirectory = ruta
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = anterior
    End Sub

End Class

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

Public Class RutaRelativaTests

    <Fact>
    Public Sub SubeUnaCarpetaYBajaALaOtra()
        Assert.Equal(".\..\c", MetaCompeticion.calculoRutaRelativa("C:\a\b\", "C:\a\c"))
    End Sub

    <Fact>
    Public Sub UnaMetacompeticionGuardadaEncuentraSusCompeticionesAlAbrirlaYSinCerrarla()
        Using carpeta As New CarpetaActual()
            Dim comp = Path.Combine(carpeta.ruta, "liga.comp")
            Competicion.salvarCompetición(New Competicion("Liga", False), comp)
            Dim meta = Path.Combine(Directory.CreateDirectory(Path.Combine(carpeta.ruta, "meta")).FullName, "t.metaComp")
            Dim m As New MetaCompeticion("T")
            m.añadirCompetición(comp)
            Environment.CurrentDirectory = Path.GetDirectoryName(meta)
            MetaCompeticion.salvarMetaCompetición(m, meta)
            Environment.CurrentDirectory = carpeta.ruta
            Assert.Equal({"Liga"}, m.listaDeCompeticionesIndependientes().Select(Function(c) c.nombre))
            Dim cargada = MetaCompeticion.cargarMetaCompetición(meta)
            Assert.Equal(comp, cargada.competiciones.Single())
        End Using
    End Sub

End Class
