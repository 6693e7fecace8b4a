' Shows the races and per-driver lap summaries from a lap-timing SQLite database and copies the
' selected race's laps, best lap and average lap into a Carrera. The constructor stores the
' database path and the target race. Load reads both tables into one DataSet and links them so
' that the lower grid follows the selected race. The button then pushes the visible detail rows
' into the Carrera. Lap times are stored in milliseconds and converted to seconds only for display
' and export.
Imports Devart.Data.SQLite
Imports clCarreraSlot.logica

Public Class fUR30
    ''' <summary>
    ''' The connection, command and adapter are reused for both queries; the connection is closed at
    ''' the end of Load, and the data stays in ds.
    ''' </summary>
    Private conexión As SQLiteConnection
    Private comando As SQLiteCommand
    Private adaptador As SQLiteDataAdapter
    Private rutaUR30 As String
    Private ds As DataSet
    Private carreraAImportar As Carrera


    Public Sub New(ByVal rutaUR30BD As String, ByVal c As Carrera)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        rutaUR30 = rutaUR30BD
        carreraAImportar = c

    End Sub


    Private Sub fUR30_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With FailIfMissing=false, a missing file is created empty instead of raising an error,
        ' so the failure comes from the first SELECT and is shown by the Catch.
        Dim cadena As String = "FailIfMissing=false;Data Source="
        Try
            conexión = New SQLiteConnection
            cadena &= rutaUR30
            conexión.ConnectionString = cadena


            conexión.Open()


            comando = New SQLiteCommand
            comando.Connection = conexión
            comando.CommandText = "SELECT ID, Race, Date FROM RACE ORDER BY ID DESC"

            adaptador = New SQLiteDataAdapter
            adaptador.SelectCommand = comando
            ds = New DataSet
            adaptador.Fill(ds, "Carreras")

            dbgCarreras.DataSource = ds
            dbgCarreras.DataMember = "Carreras"
            dbgCarreras.Columns(0).Width = 40


            ' One row per race and driver: Vueltas is the highest lap number, VRC the fastest lap
            ' and TiempoTotal the sum of lap times, all in milliseconds.
            comando.CommandText = "SELECT L.RaceID, D.NickName AS Piloto, max(L.LapNo) AS Vueltas, min(L.LapTime) AS VRC, sum(L.LapTime) as TiempoTotal FROM LAP as L, Driver as D WHERE L.DriverID = D.ID GROUP BY L.RaceID, L.DriverID;"
            adaptador.SelectCommand = comando
            adaptador.Fill(ds, "Detalles")

            ' The relation lets dbgDetalles bind to the path Carreras.CarreraDetallesRel, so it
            ' shows only the rows of the race selected in dbgCarreras.
            Dim relacion As New DataRelation("CarreraDetallesRel", ds.Tables("Carreras").Columns("ID"), _
                                             ds.Tables("Detalles").Columns("RaceID"))
            ds.Relations.Add(relacion)


            dbgDetalles.DataSource = ds
            dbgDetalles.DataMember = "Carreras.CarreraDetallesRel"

            ' Hides RaceID, which leaves Piloto, Vueltas, VRC and TiempoTotal at cell indexes 1 to
            ' 4, the positions that bPasarDatos reads.
            dbgDetalles.Columns(0).Visible = False

            Text = "Extracción de datos del Ultimate Racing 3.0 para la " & carreraAImportar.nombre

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            If Not conexión Is Nothing Then
                conexión.Close()
            End If

        End Try

    End Sub

    Private Sub bPasarDatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPasarDatos.Click
        Dim promedio As Double
        Dim fila As DataGridViewRow

        ' Only the selected race's rows are in dbgDetalles, so only its drivers are sent, each
        ' identified by the nickname in cell 1.
        For Each fila In dbgDetalles.Rows
            carreraAImportar.cambiaVueltasEnCarrera(fila.Cells(1).Value, fila.Cells(2).Value)
            carreraAImportar.cambiaTiempoEnCarrera(fila.Cells(1).Value, fila.Cells(3).Value / 1000)
            ' A driver with no laps would cause a division by zero, so the total is used as it is.
            ' For example, 300000 ms over 10 laps gives 30000 ms, which is passed as 30 seconds.
            If fila.Cells(2).Value = 0 Then
                promedio = fila.Cells(4).Value
            Else
                promedio = fila.Cells(4).Value / fila.Cells(2).Value
            End If
            carreraAImportar.cambiaPromedioEnCarrera(fila.Cells(1).Value, promedio / 1000)
        Next

    End Sub

    Private Sub dbgDetalles_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dbgDetalles.CellFormatting
        Dim min As Integer = 0
        Dim seg As Double = 0
        Dim tiempo As Double

        ' Shows milliseconds as seconds with three decimals while the bound value stays in
        ' milliseconds; 83456 is shown as 83.456.
        If (dbgDetalles.Columns(e.ColumnIndex).Name.Equals("VRC")) Then
            tiempo = e.Value
            If (tiempo > 0) Then
                tiempo = tiempo / 1000
            End If
            e.Value = Format(tiempo, "00.000")
        End If

        If (dbgDetalles.Columns(e.ColumnIndex).Name.Equals("TiempoTotal")) Then
            tiempo = e.Value
            If (tiempo > 0) Then
                tiempo = tiempo / 1000
            End If
            ' Splits the seconds into minutes and a remainder: 125500 ms becomes 125.5 s, so min
            ' is 2 and seg is 5.5, shown as 02:05.500.
            min = CLng(Int(tiempo)) \ 60
            seg = tiempo Mod 60
            e.Value = Format(min, "00") + ":" + Format(seg, "00.000")
        End If

    End Sub

End Class
