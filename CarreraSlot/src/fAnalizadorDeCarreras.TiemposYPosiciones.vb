' Builds charts of one race from the RaceHistoryLap table through OleDb: lap times, with or
' without the time spent in the pit lane, and the position on each lap. Both handlers take the
' race from carreraActual and the drivers from dbgDetalles (the selected rows, the current row, or
' every row), share the connection conexión, and fill the shared DataSet ds under a fixed table
' name that each run replaces. The times handler turns the laps into one column per driver, shows
' them in dbgVueltas and draws a line chart in an fGraficos window. The positions handler passes
' its rows and flags on to segundaParteGraficoPosiciones. A run with no event arguments saves
' instead of showing, and posiciones returns the saved file name through nombreArchivoSalvado.
Imports clCarreraSlot.logica
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

#Region "Tiempos de vuelta"
    ''' <summary>
    ''' One handler serves both buttons; the button's caption decides which time column is charted.
    ''' </summary>
    Private Sub bTiemposSinPit_Click(sender As System.Object, e As System.EventArgs) Handles bTiemposConPit.Click, bTiemposSinPit.Click
        Dim comando As New OleDbCommand
        Dim adaptador As New OleDbDataAdapter
        ' A missing EventArgs marks an unattended run: the chart is saved to a file and closed
        ' instead of shown.
        Dim sinNada As Boolean = IsNothing(e)
        Dim raceID As Integer = 0

        Dim piloto As String = ""
        Dim lista As New List(Of String)
        Dim drDatos As DataRow = Nothing
        ' Only the exact caption "Tiempos sin Pit" selects the times without pit; any other
        ' caption charts the raw lap times.
        Dim sinPit As Boolean = CType(sender, Button).Text.CompareTo("Tiempos sin Pit") = 0

        ' preparar el comando para pedir datos
        comando.Connection = conexión
        raceID = carreraActual()

        ' generar una lista de pilotos que quiero analizar.
        If dbgDetalles.CurrentRow Is Nothing = False Then
            ' The driver names read here become DataTable column names and series names later, so
            ' they must be distinct.
            piloto = dbgDetalles.CurrentRow.Cells("Piloto").Value
            ' puedo tener varios pilotos seleccionados y no estar enfocando a ninguno de ellos....

            If dbgDetalles.SelectedRows.Count > 0 Then
                For i As Integer = 0 To dbgDetalles.SelectedRows.Count - 1 Step 1
                    lista.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                lista.Add(piloto)
            End If
        Else
            ' no hay ninguna seleccionado...
            For i As Integer = 0 To dbgDetalles.Rows.Count - 1 Step 1
                lista.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next
        End If

        ' pedir los datos
        comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, " & _
                              "[Position] As Posición, LapTime As TiempoConPit, LapTime as TiempoSinPit, PitStopNo, " & _
                              "PitStopTime As TiempoEnPit  " & _
                              "FROM RaceHistoryLap "
        ' The race id is concatenated into the SQL, but each driver goes in as a positional ?
        ' placeholder.
        If lista.Count > 0 Then
            comando.CommandText &= " WHERE RaceID = " & raceID & " AND DriverID IN ("
            For i As Integer = 0 To lista.Count - 1 Step 1
                Dim item As String = lista.Item(i)
                If i > 0 Then
                    comando.CommandText &= ", "
                End If
                comando.CommandText &= "? "
                ' OleDb binds parameters by position, not by name, so they must be added in the
                ' same order as the ? marks; a null name is sent as an empty string.
                comando.Parameters.AddWithValue("@piloto" & i, If(item, ""))

            Next
            comando.CommandText &= " ) "
        ElseIf dbgDetalles.CurrentRow Is Nothing = False Then
            comando.CommandText &= " WHERE RaceID = " & raceID & _
                                   " AND DriverID = ? "
            comando.Parameters.AddWithValue("@piloto", If(piloto, ""))
        Else
            comando.CommandText &= _
                                  " WHERE RaceID = " & raceID

        End If
        ' Rows must come grouped by driver and ordered by lap, because the pit correction below
        ' resets its running values whenever the driver changes.
        comando.CommandText &= " ORDER BY DriverID, Lap ;"

        adaptador.SelectCommand = comando
        ' Filling into an existing table would add to the previous run's rows, so the old table is
        ' dropped first.
        If ds.Tables("Datos") IsNot Nothing Then
            ds.Tables.Remove("Datos")
        End If
        adaptador.Fill(ds, "Datos")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If lista.Count = 0 Then lista = pilotosDeLasFilas(ds.Tables("Datos"))

        ' tengo todos los datos en la tabla 'Datos'
        ' tengo que calcular los tiempos sin repostaje => quitar a cada vuelta del piloto los tiempos en pitlane..
        ' guardar en esta misma tabla los tiempos sin parar. Luego crear una tabla específica para los tiempos sin pit.

        Dim pilotoActual As String = ""
        ' Per-driver state: the last pit stop count seen and the TiempoEnPit stored at that stop.
        Dim totalesEnPit As Integer = 0
        Dim tiempoEnPit As Double = 0.0

        ' calculo de los tiempos sin parar.
        For Each drDatos In ds.Tables("Datos").Rows
            If pilotoActual.CompareTo(drDatos("Piloto")) <> 0 Then
                pilotoActual = drDatos("Piloto")
                totalesEnPit = 0
                tiempoEnPit = 0
            End If

            ' Only the first lap on which PitStopNo changes is corrected; the following laps with
            ' the same count are left as they are.
            If drDatos("PitStopNo") <> totalesEnPit Then
                ' Example: lap 12 has PitStopNo 1, TiempoEnPit 25 and LapTime 95, so TiempoSinPit
                ' becomes 95 + 0 - 25 = 70; a later stop with TiempoEnPit 50 adds 25 - 50 = -25.
                drDatos("TiempoSinPit") += tiempoEnPit - drDatos("TiempoEnPit")
                totalesEnPit = drDatos("PitStopNo")
                tiempoEnPit = drDatos("TiempoEnPit")
            End If

        Next

        ' tengo que totalizar las vueltas porque pueden haber pilotos que no hayan cubierto todas las vueltas, y obviarlas.
        ' crear una tabla con los datos para mostrar: 'DatosCalculados'

        Dim drNew As DataRow
        ' The pivot table has one row per lap and one Double column per driver. The Vuelta column
        ' gets no type, so it holds strings.
        Dim dtCalculada As New DataTable
        dtCalculada.Columns.Add("Vuelta")
        ' A name listed twice would make Columns.Add throw, and a driver whose rows come back
        ' without a column here would fail at the assignment below.
        For Each pilotoActual In lista
            dtCalculada.Columns.Add(New DataColumn(pilotoActual, Type.GetType("System.Double")))
        Next

        ' tengo que calcular el máximo y el mínimo, ordenar lo temporalmente, y crear los datos..

        Dim query = (From dr In ds.Tables("Datos").Rows
                    Order By dr("Vuelta")
                    Select dr)

        ' Starting at -1, which no lap number matches, makes the first row open a new lap row.
        ' After the loop it holds the highest lap, which sets the X axis.
        Dim myVuelta As Integer = -1
        Dim max As Double = 0.0
        Dim min As Double = Double.MaxValue
        Dim tmpTiempo As Double
        ' The rows are re-sorted by lap only; within a lap they stay in driver order.
        For Each drDatos In query

            ' Because the rows are ordered by lap, each lap opens exactly one pivot row, and drNew
            ' keeps pointing at it for the rest of that lap.
            If myVuelta <> drDatos("Vuelta") Then
                myVuelta = drDatos("Vuelta")
                drNew = dtCalculada.NewRow
                drNew("Vuelta") = myVuelta
                dtCalculada.Rows.Add(drNew)

            End If

            If sinPit Then
                tmpTiempo = drDatos("TiempoSinPit")
            Else
                tmpTiempo = drDatos("TiempoConPit")
            End If

            ' A driver with no row for a lap leaves that cell empty, so a shorter race shows as a
            ' shorter line.
            drNew.Item(drDatos("Piloto")) = tmpTiempo

            ' The extremes cover every plotted value of every driver and set the Y axis bounds.
            If max < tmpTiempo Then max = tmpTiempo
            If min > tmpTiempo Then min = tmpTiempo

        Next

        ' ahora creo los datos
        dtCalculada.TableName = "DatosCalculados"

        ' The grid is unbound and cleared before the new table is bound, so no columns are left
        ' over from the previous drivers.
        dbgVueltas.DataSource = Nothing
        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()
        For i As Integer = 0 To dbgVueltas.Columns.Count - 1 Step 1
            dbgVueltas.Columns.Remove(0)
        Next
        dbgVueltas.Refresh()
        dbgVueltas.DataSource = dtCalculada

        ' With no driver in the grid the title names none and the chart is empty.
        Dim tituloGrafico As String = If(lista.Count > 0, lista.Item(0), "")
        ' The title lists the drivers in list order, joined with commas.
        For i As Integer = 1 To lista.Count - 1 Step 1
            tituloGrafico &= ", " & lista.Item(i)
        Next
        If carreraAMostrar IsNot Nothing Then
            ' The race name, when a race is loaded, goes in front of the kind of chart and the
            ' driver list.
            tituloGrafico = carreraAMostrar.nombre & " - " & IIf(sinPit, "Tiempos sin repostajes de ", "Tiempos con repostajes de ") & tituloGrafico
        Else
            tituloGrafico = IIf(sinPit, "Tiempos sin repostajes de ", "Tiempos con repostajes de ") & tituloGrafico

        End If

        ' The chart window receives the title and the folder it saves into.
        Dim gráfico As New fGraficos(tituloGrafico, directorioASalvar)

        Dim chart As Chart = gráfico.dameElChart
        chart.Text = IIf(sinPit, "Tiempos sin repostajes", "Tiempos con repostajes")
        ' With no lap found the bounds keep their start values, so the axes are left automatic.
        If dtCalculada.Rows.Count > 0 Then
            ' Example: times between 70.4 and 98.7 give an axis from 70 to 99.
            chart.ChartAreas(0).AxisY.Minimum = Math.Floor(min)
            chart.ChartAreas(0).AxisY.Maximum = Math.Ceiling(max)

            chart.ChartAreas(0).AxisX.Minimum = 1
            chart.ChartAreas(0).AxisX.Maximum = myVuelta
        End If
        ' Up to 80 laps every lap is labelled; beyond that the step is laps/40 with banker's
        ' rounding. For example, 120 laps give 3 and 100 laps give 2 (2.5 rounds down).
        chart.ChartAreas(0).AxisX.Interval = IIf((myVuelta < 81), 1, Math.Round(myVuelta / 40))
        chart.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        chart.ChartAreas(0).AxisX.MajorGrid.Interval = IIf((myVuelta < 81), 1, Math.Round(myVuelta / 40))
        chart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        chart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray
        chart.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        chart.ChartAreas(0).AxisX.LabelStyle.Angle = -90

        chart.Legends(0).Docking = DataVisualization.Charting.Docking.Bottom
        chart.Legends(0).Alignment = StringAlignment.Center
        chart.Legends(0).BorderColor = Color.Black
        chart.Legends(0).BorderWidth = 2
        chart.Legends(0).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid

        chart.ChartAreas(0).BackColor = Color.Transparent
        chart.BackColor = Color.White
        chart.BackSecondaryColor = Color.Gainsboro
        chart.BackGradientStyle = DataVisualization.Charting.GradientStyle.LeftRight

        chart.Series.Clear()
        Dim serie As Series
        ' Colours are taken by driver index; they repeat past 18 drivers.
        Dim colores() As Color = {Color.Red, Color.Blue, Color.Green, Color.Black, Color.Yellow, Color.LightGreen, _
                                  Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige, Color.Violet, Color.Tomato, _
                                  Color.Tan, Color.SlateBlue, Color.SeaGreen, Color.Purple, Color.Pink, Color.OrangeRed}
        ' Each series binds by name: X from the Vuelta column, Y from the column named after the
        ' driver.
        For i As Integer = 0 To lista.Count - 1 Step 1
            piloto = lista.Item(i)
            serie = New Series
            serie.Name = piloto
            serie.XValueMember = "Vuelta"
            serie.YValueMembers = piloto
            serie.YValueType = ChartValueType.Double
            serie.ChartType = SeriesChartType.Line
            serie.Color = colores(i Mod colores.Length)
            serie.BorderWidth = 3
            chart.Series.Add(serie)
        Next

        ' The binding to the pivot table happens only after all series exist, so each series finds
        ' its columns.
        chart.DataSource = dtCalculada
        ' The saved file name is left in nombreArchivoSalvado for the caller.
        If sinNada Then
            nombreArchivoSalvado = gráfico.salvarGráfico
            gráfico.Close()
        Else
            gráfico.Show()
        End If

    End Sub
#End Region
#Region "Posiciones"

    ''' <summary>
    ''' Clearing the name first means a run that fails before saving returns an empty string, not a
    ''' name from an earlier call.
    ''' </summary>
    Public Function posiciones() As String
        nombreArchivoSalvado = ""
        ' Passing Nothing for both arguments makes the handler take its unattended, save-to-file
        ' path.
        Me.bPosiciones_Click(Nothing, Nothing)

        Return nombreArchivoSalvado
    End Function

    Private Sub bPosiciones_Click(sender As System.Object, e As System.EventArgs) Handles bPosiciones.Click
        ' esta funcion muestra las posiciones de todos los corredores elegidos seleccionados en el detalle

        Dim comando As New OleDbCommand
        Dim adaptador As New OleDbDataAdapter
        ' Unlike the times handler, both the sender and the EventArgs must be Nothing for the
        ' unattended path.
        Dim sinNada As Boolean = IsNothing(sender) And IsNothing(e)
        ' The question is asked on every run, the unattended one included.
        Dim mostrarPitlane As Boolean = (MessageBox.Show("¿Quieres ver las entradas al pitlane?", "Pitlane", _
                                                         MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                                         MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes)

        comando.Connection = conexión
        Dim raceID As Integer = 0
        Dim piloto As String = ""
        Dim lista As New List(Of String)

        Try

            raceID = carreraActual()

            ' generar una lista de pilotos que quiero analizar.
            If dbgDetalles.CurrentRow Is Nothing = False Then
                piloto = dbgDetalles.CurrentRow.Cells("Piloto").Value
                ' puedo tener varios pilotos seleccionados y no estar enfocando a ninguno de ellos....

                If dbgDetalles.SelectedRows.Count > 0 Then
                    For i As Integer = 0 To dbgDetalles.SelectedRows.Count - 1 Step 1
                        lista.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                    Next
                Else
                    lista.Add(piloto)
                End If
            Else
                ' no hay ninguna seleccionado...
                For i As Integer = 0 To dbgDetalles.Rows.Count - 1 Step 1
                    lista.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
                Next
            End If

            ' Without pit entries the query still returns a StopAndGo column, fixed at 0, so the
            ' chart step gets the same columns either way.
            If mostrarPitlane Then
                comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, " & _
                                      "[Position] As Posición, PitStopNo, StopAndGo  " & _
                                      "FROM RaceHistoryLap "
            Else
                comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, " & _
                                      "[Position] As Posición, PitStopNo, 0 As StopAndGo  " & _
                                      "FROM RaceHistoryLap "

            End If
            ' The filter is built the same way as for the times: the race id goes into the text,
            ' and drivers go in as positional parameters added in placeholder order.
            If lista.Count > 0 Then
                comando.CommandText &= " WHERE RaceID = " & raceID & " AND DriverID IN ("
                For i As Integer = 0 To lista.Count - 1 Step 1
                    Dim item As String = lista.Item(i)
                    If i > 0 Then
                        comando.CommandText &= ", "
                    End If
                    comando.CommandText &= "? "
                    comando.Parameters.AddWithValue("@piloto" & i, If(item, ""))

                Next
                comando.CommandText &= " ) "
            ElseIf dbgDetalles.CurrentRow Is Nothing = False Then
                comando.CommandText &= " WHERE RaceID = " & raceID & _
                                       " AND DriverID = ? "
                comando.Parameters.AddWithValue("@piloto", If(piloto, ""))
            Else
                comando.CommandText &= _
                                      " WHERE RaceID = " & raceID

            End If
            ' Here the rows are ordered by lap first, so each lap's drivers arrive together.
            comando.CommandText &= " ORDER BY Lap, DriverID ;"

            adaptador.SelectCommand = comando
            If ds.Tables("DatosPosiciones") IsNot Nothing Then
                ds.Tables.Remove("DatosPosiciones")
            End If
            adaptador.Fill(ds, "DatosPosiciones")
            ' With no driver listed the query returned every driver of the race, and they are charted.
            If lista.Count = 0 Then lista = pilotosDeLasFilas(ds.Tables("DatosPosiciones"))

            ' Select() with no filter passes every fetched row, together with the driver list and
            ' both flags.
            segundaParteGraficoPosiciones(ds.Tables("DatosPosiciones").Select(), lista, _
                                          sinNada, mostrarPitlane)
        Catch ex As Exception
            ' Any failure while querying or charting is reported in a message box and ends the
            ' handler.
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try

    End Sub
#End Region
End Class
