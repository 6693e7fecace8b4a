' Builds line charts of race positions by lap from lap-history data. Each chart opens in its own
' fGraficos window, and the data behind it is also shown as a table in dbgVueltas.
' segundaParteGraficoPosiciones takes per-driver lap rows that are already computed and pivots
' them into one row per lap, with position, pit and stop-and-go columns for each driver. It then
' draws one line per driver and either shows the chart or saves it. bTiempoPosición_Click queries
' RaceHistoryLap over conexión for the driver selected in the grids, keeps the result in the
' shared DataSet ds, and plots position and lap time on two Y axes. Both routines reduce the
' cumulative pit-stop counter to a marker on the lap where it changes.
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pivots rowsPos, which must arrive grouped by lap in ascending order, into a per-lap table,
    ''' turns pit counters into point labels and builds the chart. soloSalvar saves the image and
    ''' closes the window instead of showing it, and entradasAlPit turns the pit labels on or off.
    ''' </summary>
    Private Sub segundaParteGraficoPosiciones(ByVal rowsPos() As DataRow, pilotos As List(Of String), soloSalvar As Boolean, Optional entradasAlPit As Boolean = True)
        'Dibujar en el Chart los datos de la parte ya calculada en un DataTable
        'rowPos debe contener: Vuelta, Piloto, PitStopNo, StopAndGo y Posición

        Dim c As Chart
        ' Tracks the best and worst positions seen across all drivers, to size the reversed Y
        ' axis.
        Dim maxN As Integer = 0
        Dim minN As Integer = Integer.MaxValue
        ' cur_lap starts at -1 so the first row always opens a new lap row; after the loop it
        ' holds the last lap, which becomes the X-axis maximum.
        Dim cur_lap As Integer = -1, cur_pos As Integer
        Dim pitstop As Integer
        Dim row As DataRow = Nothing, StopAndGo As Integer
        Dim rowPilotoPosXVuelta As DataRow
        Dim line As DataRow
        ' Each driver gets three columns: the driver name holds the position, name+"Pit" is a
        ' string so it can carry either a pit number or "SG", and name+"SAG" holds the stop-and-go
        ' value.
        Dim tablaDatosParaGrafico As New DataTable
        tablaDatosParaGrafico.Columns.Add("Vuelta")
        For Each piloto As String In pilotos
            tablaDatosParaGrafico.Columns.Add(New DataColumn(piloto, Type.GetType("System.Int32")))
            tablaDatosParaGrafico.Columns.Add(New DataColumn(piloto & "Pit", Type.GetType("System.String")))
            tablaDatosParaGrafico.Columns.Add(New DataColumn(piloto & "SAG", Type.GetType("System.Int32")))
        Next

        For Each rowPilotoPosXVuelta In rowsPos

            ' A new table row opens only when the lap number changes, so rows of the same lap must
            ' be consecutive; a lap that reappears later gets a second row.
            If rowPilotoPosXVuelta("Vuelta") <> cur_lap Then
                cur_lap = CInt(rowPilotoPosXVuelta("Vuelta"))
                row = tablaDatosParaGrafico.NewRow()
                row("Vuelta") = cur_lap
                tablaDatosParaGrafico.Rows.Add(row)
            End If

            ' Cells are addressed by the driver name taken from the row, so every driver in
            ' rowsPos must also be in pilotos or the column lookup throws.
            cur_pos = CInt(rowPilotoPosXVuelta("Posición"))
            row.Item(rowPilotoPosXVuelta("Piloto")) = cur_pos

            pitstop = CInt(rowPilotoPosXVuelta("PitStopNo"))

            row.Item(rowPilotoPosXVuelta("Piloto") & "Pit") = pitstop
            ' A missing stop-and-go value counts as none.
            If IsDBNull(rowPilotoPosXVuelta("StopAndGo")) Then
                StopAndGo = 0
            Else
                StopAndGo = CInt(rowPilotoPosXVuelta("StopAndGo"))
            End If


            row.Item(rowPilotoPosXVuelta("Piloto") & "SAG") = StopAndGo

            If maxN < cur_pos Then maxN = cur_pos
            If minN > cur_pos Then minN = cur_pos
        Next

        'recorro línea por línea, por piloto, para ver si hay pitstops, o parada de StopAndGo
        'si pitstop, dejo la línea y la marco
        Dim currentPit As Integer
        Dim sag As Boolean
        ' Second pass, per driver in lap order: the Pit column starts as the cumulative PitStopNo
        ' and is rewritten so that only the lap where the count rises keeps its number, while
        ' every other lap gets 0. For example, counts 0,0,1,1,2 become 0,0,1,0,2.
        For Each piloto In pilotos
            currentPit = 0
            sag = False
            For Each line In tablaDatosParaGrafico.Rows
                ' Laps with no data for this driver are skipped and leave both currentPit and sag
                ' untouched.
                If Not TypeOf (line(piloto & "Pit")) Is System.DBNull Then
                    pitstop = CInt(line(piloto & "Pit"))
                    If pitstop <> currentPit Then
                        currentPit = pitstop
                        line(piloto & "Pit") = pitstop
                        ' When the counter rises right after a lap flagged with stop-and-go, and
                        ' this lap no longer carries the flag, the stop is shown as "SG" instead
                        ' of its number.
                        If sag And line(piloto & "SAG") = 0 Then
                            line(piloto & "Pit") = "SG"
                        End If
                    Else
                        line(piloto & "Pit") = 0
                    End If
                    ' sag remembers whether this lap had a stop-and-go flag, for the check on the
                    ' driver's next lap.
                    sag = line(piloto & "SAG") <> 0
                End If
            Next
        Next

        tablaDatosParaGrafico.TableName = "DatosCalculados"

        'mostrar datos en el dbg
        Me.dbgVueltas.DataSource = Nothing
        Me.dbgVueltas.Rows.Clear()
        Me.dbgVueltas.Columns.Clear()
        For n = 0 To dbgVueltas.Columns.Count - 1
            Me.dbgVueltas.Columns.Remove(0)
        Next
        Me.dbgVueltas.Refresh()
        ' The grid shows the pivoted table, including the Pit and SAG helper columns.
        Me.dbgVueltas.DataSource = tablaDatosParaGrafico

        'creo el nombre de los pilotos que intervienen en la carrera, o solo el del piloto seleccionado
        ' With no driver the title names none and the chart is empty.
        Dim pilotosStr As String = If(pilotos.Count > 0, pilotos(0), "")
        ' Joins the driver names with commas for the window title, e.g. "A, B, C".
        For i = 1 To pilotos.Count - 1
            pilotosStr &= ", " & pilotos(i)
        Next

        ' When carreraAMostrar is set, the title is prefixed with the race name.
        If carreraAMostrar IsNot Nothing Then
            pilotosStr = Me.carreraAMostrar.nombre & " - Posiciones de " & pilotosStr
        Else
            pilotosStr = "Posiciones de " & pilotosStr
        End If

        ' fGraficos receives the title and the save folder; the chart it hands back is configured
        ' entirely here.
        Dim f As New fGraficos(pilotosStr, Me.directorioASalvar)
        c = f.dameElChart()
        c.Text = "Posiciones"

        'rango de las Y con los piltos que intervienen
        c.ChartAreas(0).AxisY.Minimum = Math.Floor(minN) - IIf(pilotos.Count = 1, 1, 0)
        ' With a single driver the Y range is widened by one position on each side, so the line
        ' does not sit on the chart edge. With several drivers it spans exactly from the best to
        ' the worst position found.
        c.ChartAreas(0).AxisY.Maximum = Math.Ceiling(maxN) + IIf(pilotos.Count = 1, 1, 0)
        c.ChartAreas(0).AxisY.IsInterlaced = True
        ' Reversed so that position 1 is drawn at the top.
        c.ChartAreas(0).AxisY.IsReversed = True

        'rango de las X
        c.ChartAreas(0).AxisX.Minimum = 1
        c.ChartAreas(0).AxisX.Maximum = cur_lap
        ' Up to 80 laps, every lap gets a label and a grid line. Beyond that the step is
        ' cur_lap/40 rounded, giving about 40 marks; e.g. 120 laps gives 3. Math.Round rounds
        ' halves to even, so 100 laps gives 2.5, rounded to 2.
        c.ChartAreas(0).AxisX.Interval = IIf(cur_lap < 81, 1, Math.Round(cur_lap / 40))

        'Grilla visible
        c.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        c.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(cur_lap < 81, 1, Math.Round(cur_lap / 40))
        c.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        c.ChartAreas(0).AxisX.MajorGrid.LineColor = System.Drawing.Color.LightGray

        c.ChartAreas(0).AxisY.MajorGrid.LineColor = System.Drawing.Color.LightGray

        c.ChartAreas(0).AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8)
        c.ChartAreas(0).AxisX.LabelStyle.Angle = -90

        'Legend
        c.Legends(0).Docking = DataVisualization.Charting.Docking.Bottom
        c.Legends(0).Alignment = StringAlignment.Center
        c.Legends(0).BorderColor = Drawing.Color.Black
        c.Legends(0).BorderWidth = 2
        c.Legends(0).BorderDashStyle = ChartDashStyle.Solid

        'Fondo
        c.ChartAreas(0).BackColor = Drawing.Color.Transparent
        c.BackColor = Drawing.Color.White
        c.BackSecondaryColor = Drawing.Color.Gainsboro
        c.BackGradientStyle = GradientStyle.LeftRight

        ' Series already in the chart are removed before one series per driver is added.
        c.Series.Clear()

        Dim Colores() As System.Drawing.Color = _
            {System.Drawing.Color.Red, _
             Drawing.Color.Blue, _
             Drawing.Color.Green, _
             Drawing.Color.Black, _
             Drawing.Color.Yellow, _
             Drawing.Color.LightGreen, _
             Drawing.Color.Orange, _
             Drawing.Color.LightBlue, _
             Drawing.Color.Aqua, _
             Drawing.Color.Beige, _
             Drawing.Color.Violet, _
             Drawing.Color.Tomato, _
             Drawing.Color.Tan, _
             Drawing.Color.SlateBlue, _
             Drawing.Color.SeaGreen, _
             Drawing.Color.Purple, _
             Drawing.Color.Pink, _
             Drawing.Color.OrangeRed}

        Dim series As DataVisualization.Charting.Series
        Dim PilotoId As String
        Dim vuelta As DataRow
        Dim entrada As String

        ' Pos indexes both pilotos and Colores, so the colours follow the order of the list.
        For Pos = 0 To pilotos.Count - 1
            PilotoId = pilotos(Pos)
            series = New DataVisualization.Charting.Series
            series.Name = PilotoId
            Dim n As Integer = 0

            For Each vuelta In tablaDatosParaGrafico.Rows
                ' One point is added per table row, so n stays equal to the index of the point
                ' just added and can address it for labelling.
                series.Points.AddXY(vuelta("Vuelta"), vuelta(PilotoId))
                'buscar should entry and add attribute
                If Not TypeOf (vuelta(PilotoId & "Pit")) Is System.DBNull And entradasAlPit Then
                    entrada = CStr(vuelta(PilotoId & "Pit"))
                    ' The Pit column is a string, so it is compared with "0". Any other value, a
                    ' pit number or "SG", becomes a yellow centred label on that lap's point.
                    If vuelta(PilotoId & "Pit").compareto("0") <> 0 Then
                        series.Points(n).Label = entrada
                        series.Points(n)("LabelStyle") = "Center"
                        series.Points(n).LabelBackColor = Drawing.Color.Yellow
                        series.Points(n).Font = New System.Drawing.Font("Tahoma", 6, System.Drawing.FontStyle.Bold)
                    End If
                End If
                n += 1
            Next
            series.YValueType = DataVisualization.Charting.ChartValueType.Int32

            series.ChartType = DataVisualization.Charting.SeriesChartType.Line
            ' Each pilot takes the color at his index in pilotos; past the 18th they repeat.
            series.Color = Colores(Pos Mod Colores.Length)
            series.BorderWidth = 3
            c.Series.Add(series)
        Next

        c.DataSource = tablaDatosParaGrafico

        ' When only saving, the file name returned by salvarGráfico is kept in
        ' nombreArchivoSalvado for the caller.
        If soloSalvar Then
            Me.nombreArchivoSalvado = f.salvarGráfico
            f.Close()
        Else
            f.Show()
        End If

    End Sub

    ''' <summary>
    ''' Charts the selected driver's position and lap time per lap for the race selected in
    ''' dbgCarreras. Errors, including having no driver selected, are shown in a message box.
    ''' </summary>
    Private Sub bTiempoPosición_Click(sender As Object, e As System.EventArgs) Handles bTiempoPosición.Click
        'Mostrar gráfico de los tiempos por posición por vuelta para un piloto
        Dim comando As New OleDbCommand
        Dim adaptador As New OleDbDataAdapter
        Dim raceID As Integer
        Dim piloto As String

        comando.Connection = conexión

        raceID = 0
        piloto = ""

        Dim pilotos As New List(Of String)

        Try

            ' The race id comes from the current row of the races grid and is concatenated into
            ' the SQL as an integer.
            raceID = CInt(dbgCarreras.CurrentRow.Cells("RaceID").Value)

            If dbgDetalles.CurrentRow IsNot Nothing Then
                piloto = CStr(dbgDetalles.CurrentRow.Cells("Piloto").Value)
            Else
                Throw New Exception("Debes seleccionar un piloto.")
            End If
            ' Answering No replaces StopAndGo with a constant 0 in the query, so no lap is later
            ' marked as a stop-and-go.
            Dim mostrarStopAndGo = MessageBox.Show("¿Quieres ver los StopAndGo?", "Pitlane", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes

            If mostrarStopAndGo Then
                comando.CommandText = _
                    "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, [Position] As Posición, LapTime As TiempoConPit, PitStopNo as PitStop, StopAndGo " & _
                      "  FROM RaceHistoryLap "
            Else
                comando.CommandText = _
                    "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, [Position] As Posición, LapTime As TiempoConPit, PitStopNo as PitStop, 0 as StopAndGo " & _
                      "  FROM RaceHistoryLap "
            End If
            If dbgDetalles.CurrentRow IsNot Nothing Then
                ' OleDb binds parameters by position, so the "?" receives the driver value
                ' whatever name the parameter is given.
                comando.CommandText &= " WHERE RaceID = " & raceID & " AND DriverID = ? "
                comando.Parameters.AddWithValue("@Piloto", piloto)
            End If
            comando.CommandText &= " ORDER BY Lap ;"

            adaptador.SelectCommand = comando

            ' The old table is dropped first, because Fill into an existing table would add these
            ' rows to the previous ones.
            If ds.Tables("DatosPosicionesXTiempo") IsNot Nothing Then
                ds.Tables.Remove("DatosPosicionesXTiempo")
            End If

            adaptador.Fill(ds, "DatosPosicionesXTiempo")

            ' maxN and minN bound the position axis, and maxT and minT bound the time axis.
            ' cur_lap ends on the last lap because the query orders by Lap.
            Dim maxN = 0
            Dim minN = Integer.MaxValue
            Dim maxT = 0.0
            Dim minT = Double.MaxValue
            Dim cur_lap As Integer = -1, cur_pos As Integer
            For Each vuelta As DataRow In ds.Tables("DatosPosicionesXTiempo").Rows
                If vuelta("Vuelta") <> cur_lap Then
                    cur_lap = CInt(vuelta("Vuelta"))
                End If
                cur_pos = CInt(vuelta("Posición"))
                If maxN < cur_pos Then maxN = cur_pos
                If minN > cur_pos Then minN = cur_pos

                Dim tiempo As Double = CDbl(vuelta("TiempoConPit"))
                If maxT < tiempo Then maxT = tiempo
                If minT > tiempo Then minT = tiempo
            Next

            ' Same pit-marker rewrite as in segundaParteGraficoPosiciones, but PitStop is numeric
            ' here, so a stop-and-go stop is marked with -1 instead of "SG".
            Dim currentPit As Integer = 0
            Dim vueltaSAGanterior As Boolean = False
            Dim sag As Integer

            For Each vuelta As DataRow In ds.Tables("DatosPosicionesXTiempo").Rows
                If Not TypeOf (vuelta("PitStop")) Is System.DBNull Then
                    Dim pitstop As Integer = CInt(vuelta("PitStop"))
                    If pitstop <> currentPit Then
                        currentPit = pitstop
                        vuelta("PitStop") = pitstop
                        If IsDBNull(vuelta("StopAndGo")) Then
                            sag = 0
                        Else
                            sag = CInt(vuelta("StopAndGo"))
                        End If
                        ' Example: stop-and-go is flagged on lap 10, and on lap 11 the pit count
                        ' rises from 1 to 2 with the flag cleared, so lap 11 gets -1. Had the flag
                        ' still been set, lap 11 would keep 2.
                        If vueltaSAGanterior And sag = 0 Then
                            vuelta("PitStop") = -1
                        End If
                    Else
                        vuelta("PitStop") = 0
                    End If

                End If

                ' Unlike the multi-driver version, the previous-lap flag is updated on every row,
                ' even when PitStop is null.
                If IsDBNull(vuelta("StopAndGo")) Then
                    vueltaSAGanterior = False
                Else
                    vueltaSAGanterior = vuelta("StopAndGo") <> 0
                End If
            Next

            'mostrar datos en el dbg
            ' Workaround para el bug del datagridview
            Me.dbgVueltas.DataSource = Nothing
            Me.dbgVueltas.Rows.Clear()
            Me.dbgVueltas.Columns.Clear()
            For i = 0 To dbgVueltas.Columns.Count - 1
                Me.dbgVueltas.Columns.Remove(0)
            Next
            Me.dbgVueltas.DataSource = ds.Tables("DatosPosicionesXTiempo")
            ' RaceID and Piloto are hidden because every row has the same race and driver.
            Me.dbgVueltas.Columns("RaceID").Visible = False
            Me.dbgVueltas.Columns("Piloto").Visible = False
            Me.dbgVueltas.Refresh()

            'Formatear y mostrar el grafico con los datos en ds.Tabled("DatosPosiciones")
            Dim c As Chart
            Dim seriePos As DataVisualization.Charting.Series
            Dim serieTimes As DataVisualization.Charting.Series

            If Me.carreraAMostrar IsNot Nothing Then
                piloto = Me.carreraAMostrar.nombre & " - Posiciones y Tiempos de " & piloto
            Else
                piloto = "Posiciones y Tiempos de " & piloto
            End If

            ' No save folder is passed; this chart is only shown.
            Dim f As New fGraficos(piloto, Nothing)

            c = f.dameElChart
            c.Text = "Posiciones y Tiempo"

            ' Positions get one extra step on each side. Lap times use the secondary axis, from
            ' the floor of the fastest lap to the ceiling of the slowest.
            c.ChartAreas(0).AxisY.Minimum = Math.Floor(minN) - 1
            c.ChartAreas(0).AxisY.Maximum = Math.Ceiling(maxN) + 1
            c.ChartAreas(0).AxisY.IsReversed = True
            c.ChartAreas(0).AxisY.MajorGrid.Enabled = False

            c.ChartAreas(0).AxisY2.Minimum = Math.Floor(minT)
            c.ChartAreas(0).AxisY2.Maximum = Math.Ceiling(maxT)

            c.ChartAreas(0).AxisX.Minimum = 1
            c.ChartAreas(0).AxisX.Maximum = cur_lap

            c.ChartAreas(0).AxisX.Interval = IIf(cur_lap < 81, 1, Math.Round(cur_lap / 40))
            c.ChartAreas(0).AxisX.MajorGrid.Enabled = True
            c.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(cur_lap < 81, 1, Math.Round(cur_lap / 40))
            c.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
            c.ChartAreas(0).AxisX.MajorGrid.LineColor = System.Drawing.Color.LightGray
            c.ChartAreas(0).AxisY2.MajorGrid.LineColor = System.Drawing.Color.LightGray


            c.ChartAreas(0).AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8)
            c.ChartAreas(0).AxisX.LabelStyle.Angle = -90

            c.Legends(0).Docking = DataVisualization.Charting.Docking.Bottom
            c.Legends(0).Alignment = StringAlignment.Center
            c.Legends(0).BorderColor = Drawing.Color.Black
            c.Legends(0).BorderWidth = 2
            c.Legends(0).BorderDashStyle = ChartDashStyle.Solid

            c.ChartAreas(0).BackColor = Drawing.Color.Transparent
            c.BackColor = Drawing.Color.White
            c.BackSecondaryColor = Drawing.Color.Gainsboro
            c.BackGradientStyle = GradientStyle.LeftRight


            c.Series.Clear()

            seriePos = New DataVisualization.Charting.Series
            seriePos.Name = "Posición"
            Dim n As Integer = 0

            For Each vuelta As DataRow In ds.Tables("DatosPosicionesXTiempo").Rows
                ' Position points are added by hand so that pit laps can carry labels: -1 shows
                ' "SG", and any other non-zero value shows the stop number.
                seriePos.Points.AddXY(vuelta("Vuelta"), vuelta("Posición"))

                If Not TypeOf (vuelta("PitStop")) Is System.DBNull Then
                    Dim pitstop = vuelta("PitStop")
                    If pitstop <> 0 Then
                        If pitstop = -1 Then
                            seriePos.Points(n).Label = "SG"
                        Else
                            seriePos.Points(n).Label = pitstop
                        End If
                        seriePos.Points(n)("LabelStyle") = "Center"
                        seriePos.Points(n).LabelBackColor = Drawing.Color.Yellow
                        seriePos.Points(n).Font = New System.Drawing.Font("Tahoma", 6, System.Drawing.FontStyle.Bold)
                    End If
                End If
                n += 1

            Next
            seriePos.YValueType = DataVisualization.Charting.ChartValueType.Int32

            seriePos.ChartType = DataVisualization.Charting.SeriesChartType.Line
            seriePos.Color = Drawing.Color.Red
            seriePos.BorderWidth = 3
            c.Series.Add(seriePos)

            serieTimes = New DataVisualization.Charting.Series
            serieTimes.Name = "Tiempo"
            ' The time series gets its points by binding to the Vuelta and TiempoConPit columns of
            ' the table set as the chart's DataSource below.
            serieTimes.XValueMember = "Vuelta"

            serieTimes.YValueMembers = "TiempoConPit"

            serieTimes.YValueType = DataVisualization.Charting.ChartValueType.Double

            serieTimes.ChartType = DataVisualization.Charting.SeriesChartType.Line
            serieTimes.Color = Drawing.Color.Blue
            ' Drawn against AxisY2 so that seconds and positions keep separate scales.
            serieTimes.YAxisType = DataVisualization.Charting.AxisType.Secondary
            serieTimes.BorderWidth = 2
            c.Series.Add(serieTimes)

            c.DataSource = ds.Tables("DatosPosicionesXTiempo")

            f.Show()

        Catch ex As Exception
            ' Shows only the exception message, which for a missing driver is the prompt thrown
            ' above.
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try


    End Sub

End Class
