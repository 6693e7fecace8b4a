' Charts and tabulates slow laps for a slot-car race analysis form, and fills its lap grid with
' race-wide lap-time statistics. The form's DataSet `ds` is shared: the handlers refill its
' "Estadísticas" and "Rápidas" tables on each run. The threshold fields and `nombreArchivoSalvado`
' are also shared, between the public functions and the click handlers they call. `noContadas` and
' `demasiadoRápidas` set a threshold and call a button handler with both arguments Nothing. Given
' Nothing arguments, `bRegaladas_Click` saves its chart to a file and closes it instead of showing
' it. It then resets the slow threshold to 0, so a later interactive click asks for a new one.
Option Strict Off

Imports clCarreraSlot.logica
Imports System.Data.OleDb
Imports clCarreraSlot
Imports System.Windows.Forms.DataVisualization.Charting
Imports System

Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Shows a one-row summary of every lap of the current race in dbgVueltas, replacing whatever
    ''' that grid held.
    ''' </summary>
    Private Sub bEstadísticas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bEstadísticas.Click
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim unaCarrera As Integer
        Dim piloto As String
        Dim pilotos As List(Of String)

        Dim i As Integer
        'Establecemos la conexión
        cmd.Connection = conexión
        unaCarrera = 0
        piloto = ""
        pilotos = New List(Of String)

        'obtenemos la carrera actual.
        unaCarrera = carreraActual()

        If dbgDetalles.CurrentRow IsNot Nothing Then
            piloto = dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For i = 0 To dbgDetalles.SelectedRows.Count - 1
                    pilotos.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                pilotos.Add(piloto)
            End If
        Else
            For i = 0 To dbgDetalles.Rows.Count - 1

                pilotos.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next
        End If


        'Establecemos la consulta
        cmd.CommandText = _
            "SELECT MAX(L.Lap) as MaxVueltas, MIN(C.TotalLaps) AS MinVueltas, Min(L.LapTime) As VRC, AVG(L.LapTime) As Promedio, Max(L.LapTime) As VLC, Round(VAR(L.LapTime),3) As Varianza, Round(StDev(L.LapTime),3) As DesvEst " & _
            " FROM RaceHistoryLap AS L, RaceHistoryClas as C " & _
            " WHERE L.RaceID = " & unaCarrera & _
            " AND L.DriverID=C.DriverID AND L.RaceID=C.RaceID " & _
            " GROUP BY L.RaceID ;"

        ' Each lap is joined to its driver's classification row for the same race and grouped by
        ' RaceID, so one row comes back: highest lap number, fewest total laps, fastest, mean and
        ' slowest lap, and variance and standard deviation rounded to 3 places.
        da.SelectCommand = cmd
        ' Fill appends to a table that already exists, so the old rows are dropped first to keep a
        ' single summary row.
        If ds.Tables("Estadísticas") IsNot Nothing Then ds.Tables("Estadísticas").Rows.Clear()
        da.Fill(ds, "Estadísticas")


        ' The grid is unbound and its columns cleared so that the new source builds its columns
        ' from scratch.
        dbgVueltas.DataSource = Nothing
        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()
        For i = 0 To dbgVueltas.Columns.Count - 1
            dbgVueltas.Columns.Remove(0)
        Next

        dbgVueltas.DataSource = ds.Tables("Estadísticas")


        dbgVueltas.Refresh()

    End Sub


    ''' <summary>
    ''' Runs for clicks on both dbgCarreras and dbgDetalles, so the lap grid never shows data left
    ''' from another race or selection.
    ''' </summary>
    Private Sub dbgDetalles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles dbgCarreras.Click, dbgDetalles.Click
        'Vaciamos la dbgVueltas porque ya hemos cambiado de carrera
        dbgVueltas.DataSource = Nothing
        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()
        For i As Integer = 0 To dbgVueltas.Columns.Count - 1
            dbgVueltas.Columns.Remove(0)
        Next

        dbgVueltas.Refresh()
    End Sub

    ''' <summary>
    ''' Runs the slow-lap report without user interaction. With a nonzero tiempo the prompt is
    ''' skipped, the chart is saved and closed, and its file name is returned. A tiempo of 0 makes
    ''' the handler ask for the threshold instead.
    ''' </summary>
    Public Function noContadas(ByVal tiempo As Double) As String
        nombreArchivoSalvado = ""
        Me.tiempoDemasiadoLento = tiempo
        bRegaladas_Click(Nothing, Nothing)

        Return nombreArchivoSalvado

    End Function


    ''' <summary>
    ''' Lists the laps of the chosen drivers whose time, once pit time is removed, is not below
    ''' tiempoDemasiadoLento. It shows them in dbgVueltas and as a point chart with one series per
    ''' driver. Both arguments being Nothing, as noContadas passes, selects the save-and-close mode.
    ''' </summary>
    Private Sub bRegaladas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRegaladas.Click
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter
        Dim unaCarrera As Integer
        Dim elChart As Chart
        Dim colores As Color()
        Dim dtVueltas As DataTable
        Dim grafico As fGraficos
        Dim cmbXAxis As Integer
        Dim limInferiorYAxis As Double
        Dim limSuperiorYAxis As Double
        Dim pilotoAMostrar As String
        Dim pilotos As List(Of String)
        Dim fila As DataRow = Nothing
        Dim serie As Series
        Dim salvarGráficoAOculta As Boolean
        Dim titulo As String
        Dim pitStopAnterior As Integer
        Dim TiempoEnPit As Double
        Dim tiempoVuelta As Double
        Dim intentoTiempoDemasiadoLento As String

        Dim i As Integer
        Dim j As Integer
        Dim filaDeDatos As DataRow
        'Establecemos la conexión
        salvarGráficoAOculta = IsNothing(sender) And IsNothing(e)

        cmd.Connection = conexión
        unaCarrera = 0
        pilotoAMostrar = ""
        pilotos = New List(Of String)

        'obtenemos la carrera actual.
        unaCarrera = carreraActual()

        ' Drivers come from the selected rows when there are any, otherwise from the current row
        ' alone. With no current row every driver in the grid is taken.
        If dbgDetalles.CurrentRow IsNot Nothing Then
            pilotoAMostrar = dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For i = 0 To dbgDetalles.SelectedRows.Count - 1
                    pilotos.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                pilotos.Add(pilotoAMostrar)
            End If
        Else
            For i = 0 To dbgDetalles.Rows.Count - 1

                pilotos.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next
        End If


        'Establecemos la consulta
        If tiempoDemasiadoLento = 0 Then
            Call CalculaLaMediaYLADesvEstDeUnaCarrera(unaCarrera)
            'Establecemos el parámetro.

            Me.tiempoDemasiadoLento = Math.Round(media * 2, 3)
            ' The default offered is twice the race mean, to 3 decimals: a mean of 5.4321 gives
            ' 10.864. An empty answer, as Cancel gives, or one that is not a number stops here,
            ' and the threshold goes back to 0 so the next click asks again.
            intentoTiempoDemasiadoLento = InputBox("¿Qué tiempo es demasiado lento?", "Duda", tiempoDemasiadoLento)

            If Not IsNumeric(intentoTiempoDemasiadoLento) Then
                tiempoDemasiadoLento = 0
                Exit Sub
            Else
                ' Converted under Option Strict Off, in the current culture.
                Me.tiempoDemasiadoLento = intentoTiempoDemasiadoLento
            End If
        End If


        ' LapTime is read twice: TiempoConPit keeps the raw time for plotting, while TiempoSinPit
        ' is reduced by pit time in the loop below.
        cmd.CommandText = _
            "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, LapTime As TiempoConPit, LapTime as TiempoSinPit, " & _
                        "PitStopNo, PitStopTime As TiempoEnPit " & _
            " FROM RaceHistoryLap "

        If pilotos.Count > 0 Then
            cmd.CommandText &= " WHERE RaceID = " & unaCarrera & " AND DriverID IN ("

            ' Placeholders are named @piloto0, @piloto1 and so on. OleDb binds parameters by
            ' position, so each value is added in the same order its placeholder appears.
            For j = 0 To pilotos.Count - 1
                Dim piloto As String

                piloto = pilotos(j)

                If j > 0 Then
                    cmd.CommandText &= ", "
                End If

                cmd.CommandText &= "@piloto" & j & " "
                cmd.Parameters.AddWithValue("@piloto" & j, piloto)
            Next

            cmd.CommandText &= " ) AND LapTime > @tiempoLento "
        ElseIf dbgDetalles.CurrentRow IsNot Nothing Then
            cmd.CommandText &= " WHERE RaceID = " & unaCarrera & " AND DriverID = @piloto AND LapTime > @tiempoLento "
            cmd.Parameters.AddWithValue("@piloto", pilotoAMostrar)
        Else
            cmd.CommandText &= " WHERE RaceID = " & unaCarrera & " AND LapTime > @tiempoLento "
        End If


        ' Ordering by lap is what lets the pit loop see stops in sequence and lets the table
        ' builder group drivers sharing a lap into one row.
        cmd.CommandText &= " ORDER BY Lap ;"

        ' Added after the driver parameters to match its place at the end of the WHERE clause. Its
        ' value of 0 returns every lap with a positive time; the threshold is applied afterwards
        ' to pit-corrected times.
        cmd.Parameters.Add("@tiempoLento", OleDbType.Double)
        cmd.Parameters("@tiempoLento").Value = 0

        da.SelectCommand = cmd
        ' Cleared because Fill appends; the table keeps its columns between runs.
        If ds.Tables("Rápidas") IsNot Nothing Then ds.Tables("Rápidas").Rows.Clear()

        da.Fill(ds, "Rápidas")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotos.Count = 0 Then pilotos = pilotosDeLasFilas(ds.Tables("Rápidas"))

        '''''''Le restamos a TiempoSinPit el tiempo en Pits. ''''''
        For Each piloto In pilotos
            ' pitStopAnterior holds the last PitStopNo seen; both counters restart for each driver.
            pitStopAnterior = 0

            TiempoEnPit = 0

            For Each fila In ds.Tables("Rápidas").Rows
                If piloto.CompareTo(fila("Piloto")) = 0 Then
                    ' Pit time is subtracted only on the lap where PitStopNo changes, and only by
                    ' its growth since the previous stop. With a 30.2 lap at stop 1 with 20.0,
                    ' TiempoSinPit becomes 10.2. If stop 2 later shows 45.0, that lap loses 25.0.
                    If fila("PitStopNo") <> pitStopAnterior Then
                        fila("TiempoSinPit") += TiempoEnPit - fila("TiempoEnPit")
                        pitStopAnterior = fila("PitStopNo")
                        TiempoEnPit = fila("TiempoEnPit")
                    End If

                    ' A zero marks the lap as not slow; a time exactly equal to the threshold is
                    ' kept.
                    If fila("TiempoSinPit") < tiempoDemasiadoLento Then
                        fila("TiempoSinPit") = 0
                    End If
                End If
            Next
        Next


        'Creamos y rellenamos el DataTable con el que relleno el control
        '   dbgVueltas y con el que preparo el Chart
        dtVueltas = New DataTable

        ' One Vuelta column plus one Double column per driver, named after the driver, so each row
        ' holds one lap for all drivers.
        dtVueltas.Columns.Add("Vuelta", Type.GetType("System.Int32"))

        For Each piloto In pilotos
            Dim dc As New DataColumn(piloto, Type.GetType("System.Double"))
            dtVueltas.Columns.Add(dc)
        Next

        limInferiorYAxis = Double.MaxValue
        limSuperiorYAxis = 0
        ' Starting at -1 makes the first kept row always open a new table row.
        cmbXAxis = -1
        fila = Nothing

        For Each filaDeDatos In ds.Tables("Rápidas").Rows
            If filaDeDatos("TiempoSinPit") > 0 Then

                ' Rows arrive ordered by lap, so a lap number different from the previous one
                ' starts a new table row. Drivers with no slow lap there leave that cell DBNull
                ' and get no point.
                If filaDeDatos("Vuelta") <> cmbXAxis Then
                    cmbXAxis = filaDeDatos("Vuelta")
                    fila = dtVueltas.NewRow
                    fila("Vuelta") = cmbXAxis

                    dtVueltas.Rows.Add(fila)
                End If

                ' The plotted value is the raw time including the pit stop, although the selection
                ' used the pit-corrected time.
                tiempoVuelta = filaDeDatos("TiempoConPit")

                fila.Item(filaDeDatos("Piloto")) = tiempoVuelta


                If limSuperiorYAxis < tiempoVuelta Then
                    limSuperiorYAxis = tiempoVuelta
                End If

                If limInferiorYAxis > tiempoVuelta Then
                    limInferiorYAxis = tiempoVuelta
                End If
            End If
        Next

        dbgVueltas.DataSource = dtVueltas
        dbgVueltas.Refresh()

        ' cmbXAxis now switches from tracking the last lap seen to holding the X-axis maximum.
        cmbXAxis = NumMaxVueltasDeUnaCarrera(unaCarrera)

        'Sacamos el nombre de la carrera y de los pilotos ...
        ' With no driver in the grid the title names none and the chart is empty.
        titulo = If(pilotos.Count > 0, pilotos(0), "")
        For i = 1 To pilotos.Count - 1
            titulo = titulo & ", " & pilotos(i)
        Next

        If carreraAMostrar IsNot Nothing Then
            titulo = carreraAMostrar.nombre & " - Vueltas por encima de " & tiempoDemasiadoLento & " de " & titulo
        Else
            titulo = "Vueltas por encima de " & tiempoDemasiadoLento & " de " & titulo
        End If

        'Construimos el gráfico ...
        grafico = New fGraficos(titulo, directorioASalvar)
        elChart = grafico.dameElChart

        elChart.Text = "Vueltas demasiado lentas"

        ' Widened to whole seconds: times from 7.8 to 12.3 give an axis from 7 to 13. With no lap
        ' kept the bounds keep their start values, so the axis is left automatic.
        If dtVueltas.Rows.Count > 0 Then
            elChart.ChartAreas(0).AxisY.Minimum = Math.Floor(limInferiorYAxis)
            elChart.ChartAreas(0).AxisY.Maximum = Math.Ceiling(limSuperiorYAxis)
        End If
        elChart.ChartAreas(0).AxisX.Minimum = 1
        elChart.ChartAreas(0).AxisX.Maximum = cmbXAxis

        ' Up to 80 laps every lap gets a label and grid line. Beyond that the step is laps/40
        ' rounded to even: 120 laps gives 3, and 100 gives 2.5, which rounds to 2.
        elChart.ChartAreas(0).AxisX.Interval = IIf(cmbXAxis < 81, 1, Math.Round(cmbXAxis / 40))

        elChart.ChartAreas(0).AxisX.MajorGrid.Enabled = True

        elChart.ChartAreas.Item(0).AxisX.MajorGrid.Interval = IIf(cmbXAxis < 81, 1, Math.Round(cmbXAxis / 40))
        elChart.ChartAreas.Item(0).AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Dash
        elChart.ChartAreas.Item(0).AxisX.MajorGrid.LineColor = Color.LightGray
        elChart.ChartAreas.Item(0).AxisY.MajorGrid.LineColor = Color.LightGray

        elChart.ChartAreas.Item(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        elChart.ChartAreas.Item(0).AxisX.LabelStyle.Angle = -90

        elChart.Legends.Item(0).Docking = Docking.Bottom
        elChart.Legends.Item(0).Alignment = StringAlignment.Center
        elChart.Legends.Item(0).BorderColor = Color.Black
        elChart.Legends.Item(0).BorderWidth = 2
        elChart.Legends.Item(0).BorderDashStyle = ChartDashStyle.Solid


        elChart.ChartAreas(0).BackColor = Color.Transparent
        elChart.BackColor = Color.White
        elChart.BackSecondaryColor = Color.Gainsboro
        elChart.BackGradientStyle = GradientStyle.LeftRight


        elChart.Series.Clear()
        ' One colour per driver by index; they repeat past 18 drivers.
        colores = New Color() {Color.Red, Color.Blue, Color.Green, Color.Black, _
                               Color.Yellow, Color.LightGreen, Color.Orange, Color.LightBlue, _
                               Color.Aqua, Color.Beige, Color.Violet, Color.Tomato, _
                               Color.Tan, Color.SlateBlue, Color.SeaGreen, Color.Purple, _
                               Color.Pink, Color.OrangeRed}
        For i = 0 To pilotos.Count - 1
            pilotoAMostrar = pilotos(i)
            serie = New Series

            serie.Name = pilotoAMostrar
            serie.XValueMember = "Vuelta"
            serie.YValueMembers = pilotoAMostrar
            serie.YValueType = ChartValueType.Double

            serie.ChartType = SeriesChartType.Point
            serie.Color = colores(i Mod colores.Length)
            serie.BorderWidth = 3


            elChart.Series.Add(serie)
        Next


        ' Each series binds to the dtVueltas column of its driver's name when the data source is set.
        elChart.DataSource = dtVueltas
        ' In save mode the file name returned by the chart form is kept for noContadas to return,
        ' and the form is closed without being shown.
        If salvarGráficoAOculta Then
            Me.nombreArchivoSalvado = grafico.salvarGráfico()

            grafico.Close()
        Else
            grafico.Show()
        End If
        ' Resetting here means the next button click prompts again, and a caller's threshold never
        ' carries over.
        tiempoDemasiadoLento = 0
    End Sub

    ''' <summary>
    ''' Same pattern as noContadas for the fast-lap report: it stores the threshold, runs
    ''' bDemasiadoRápidas_Click with Nothing arguments, and returns nombreArchivoSalvado, which is
    ''' cleared first so no earlier run's name is returned.
    ''' </summary>
    Public Function demasiadoRápidas(ByVal tiempo As Double) As String
        nombreArchivoSalvado = ""
        Me.tiempoDemasiadoRápido = tiempo
        bDemasiadoRápidas_Click(Nothing, Nothing)

        Return nombreArchivoSalvado
    End Function

End Class
