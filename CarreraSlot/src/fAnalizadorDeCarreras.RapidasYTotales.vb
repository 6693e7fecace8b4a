' Builds two per-lap charts for the race returned by carreraActual: laps faster than a threshold,
' and cumulative race time. Both handlers take the drivers from the dbgDetalles grid, query
' RaceHistoryLap over the form's shared connection into the DataSet ds, and pivot the rows into a
' table with one row per lap and one Double column per driver. That table is shown in dbgVueltas
' and bound to the chart of a new fGraficos window. The fast-lap handler gets its threshold from
' the fields media and desvEst, which CalculaLaMediaYLADesvEstDeUnaCarrera fills, and keeps it in
' the field tiempoDemasiadoRápido. The total-time handler passes its pivot and chart work to
' segundaParteTiempoTotales.
Imports clCarreraSlot.logica
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Charts, per lap, the chosen drivers' laps whose LapTime (pit included) is below a threshold.
    ''' The threshold field is checked before prompting, so a caller that sets tiempoDemasiadoRápido
    ''' beforehand skips the prompt. A run that reaches the end sets it back to 0.
    ''' </summary>
    Private Sub bDemasiadoRápidas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bDemasiadoRápidas.Click
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter

        ' The command uses the form's shared connection; DataAdapter.Fill opens it if closed and
        ' closes it again afterwards.
        cmd.Connection = conexión

        Dim pilotoActual As String = ""
        Dim raceId As Integer = 0
        Dim pilotos As New List(Of String)

        'Nos aseguramos de que se ha seleccionado una carrera. 
        raceId = carreraActual()

        ' With a current row, the fully selected rows are used, or only the current row if none is
        ' selected. With no current row, every row of dbgDetalles is taken. The list is empty only
        ' when the grid has no current row and no rows.
        If Not dbgDetalles.CurrentRow Is Nothing Then
            pilotoActual = dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For i = 0 To dbgDetalles.SelectedRows.Count - 1
                    pilotos.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                pilotos.Add(pilotoActual)
            End If
        Else
            For i = 0 To dbgDetalles.Rows.Count - 1
                pilotos.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next

        End If

        'La primera vez, cuando no tenemos ningún criterio de periodo, calcularemos :
        ' la media, la desv est y el criterio de "demasiado rápido",
        ' y preguntaremos al usuario si ese criterio es correcto
        If tiempoDemasiadoRápido = 0 Then
            ' Fills media and desvEst for the race. The proposed threshold is one standard
            ' deviation below the mean, rounded to three decimals: mean 30.4567 and deviation 1.2
            ' give 29.257.
            Me.CalculaLaMediaYLADesvEstDeUnaCarrera(raceId)
            tiempoDemasiadoRápido = media - desvEst
            tiempoDemasiadoRápido = Math.Round(tiempoDemasiadoRápido, 3)
            'usamos Inputbox para permitir introducir cualquier dato
            Dim cadena As String = Microsoft.VisualBasic.InputBox("¿Qué tiempo es demasiado rápido?", "Duda", tiempoDemasiadoRápido)
            'solo tenemos en cuenta el dato introducido si es un número
            If Not IsNumeric(cadena) Then
                ' Cancel ("") or text that is not a number keeps no threshold, so the next click
                ' asks again.
                tiempoDemasiadoRápido = 0
                Exit Sub
            Else
                ' The text is converted to Double using the current culture.
                tiempoDemasiadoRápido = cadena
            End If

        End If


        ' The race id is concatenated as an integer, while driver values and the threshold are
        ' passed as parameters.
        cmd.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, LapTime As TiempoConPit  FROM RaceHistoryLap "

        If pilotos.Count > 0 Then

            ' Adds one placeholder per driver: two drivers give "DriverID IN (@piloto0 , @piloto1
            ' )". OleDb binds parameters by position, not by name, so the parameters are added in
            ' the same order as their placeholders appear in the text.
            cmd.CommandText &= " WHERE RaceID = " & raceId & " AND DriverID IN ("
            For i = 0 To pilotos.Count - 1
                If i > 0 Then
                    cmd.CommandText &= ", "
                End If
                cmd.CommandText &= "@piloto" & i & " "
                cmd.Parameters.AddWithValue("@piloto" & i, pilotos(i))
            Next
            cmd.CommandText &= " ) AND LapTime < @tiempoRápido "

        Else

            If Not dbgDetalles.CurrentRow Is Nothing Then
                cmd.CommandText &= " WHERE RaceID = " & raceId & " AND DriverID = @piloto AND LapTime < @tiempoRápido "
                cmd.Parameters.AddWithValue("@piloto", pilotoActual)
            Else
                cmd.CommandText &= " WHERE RaceID = " & raceId & " AND LapTime < @tiempoRápido "
            End If

        End If
        ' Ordering by Lap keeps all rows of one lap next to each other, which the pivot loop below
        ' relies on.
        cmd.CommandText &= " ORDER BY Lap ;"
        ' Added after every driver parameter because its placeholder is the last one in the text.
        ' Typing it as Double makes the comparison with LapTime numeric.
        cmd.Parameters.Add("@tiempoRápido", OleDbType.Double)
        cmd.Parameters("@tiempoRápido").Value = tiempoDemasiadoRápido
        da.SelectCommand = cmd


        ' An existing Rápidas table keeps its columns and loses only its rows, so Fill does not
        ' pile this run's rows onto the previous run's.
        If ds.Tables("Rápidas") IsNot Nothing Then
            ds.Tables("Rápidas").Rows.Clear()
        End If
        da.Fill(ds, "Rápidas")
        ' With no driver listed the query returned the fast laps of every driver of the race, and
        ' those drivers are charted.
        If pilotos.Count = 0 Then pilotos = pilotosDeLasFilas(ds.Tables("Rápidas"))

        ' Pivot target: one row per lap and one Double column named after each driver. A driver
        ' with no fast lap on a given lap gets a null there and no plotted point.
        Dim dtVueltas As New DataTable
        dtVueltas.Columns.Add("Vuelta", System.Type.GetType("System.Int32"))
        For Each piloto In pilotos
            dtVueltas.Columns.Add(New DataColumn(piloto, System.Type.GetType("System.Double")))
        Next

        'Este proceso calcula el valor máximo y mínimo de los tiempos
        'para poder dimensionar la vertical del gráfico
        Dim maxTiempo As Double = 0
        Dim minTiempo As Double = Double.MaxValue
        Dim vueltaAnterior As Integer = -1
        Dim rowNew As DataRow = Nothing
        ' Rows arrive ordered by lap, so a new pivot row starts only when the lap changes. For
        ' example, (lap 3, A, 30.1), (lap 3, B, 29.8), (lap 5, A, 29.9) become row 3 with A 30.1
        ' and B 29.8, and row 5 with A 29.9 and B null. Min and max are tracked in the same pass.
        For Each rowOld As DataRow In ds.Tables("Rápidas").Rows

            If rowOld.Item("Vuelta") <> vueltaAnterior Then
                vueltaAnterior = rowOld.Item("Vuelta")
                rowNew = dtVueltas.NewRow
                rowNew("Vuelta") = vueltaAnterior
                dtVueltas.Rows.Add(rowNew)
            End If
            Dim tiempo As Double = rowOld.Item("TiempoConPit")
            ' The Piloto value is used as a column name, so it has to equal one of the names in
            ' pilotos. Both come from the same Piloto values.
            rowNew.Item(rowOld.Item("Piloto")) = tiempo

            If maxTiempo < tiempo Then
                maxTiempo = tiempo
            End If
            If minTiempo > tiempo Then
                minTiempo = tiempo
            End If
        Next

        dbgVueltas.DataSource = dtVueltas
        dbgVueltas.Refresh()

        ' The X axis spans the whole race length, not just the laps that produced a fast time.
        Dim maxNumVueltas As Integer = NumMaxVueltasDeUnaCarrera(raceId)

        Dim textoFijo As String

        ' With no driver the title names none and the chart is empty.
        textoFijo = If(pilotos.Count > 0, pilotos(0), "")
        For i = 1 To pilotos.Count - 1
            textoFijo &= ", " & pilotos(i)
        Next

        If Not carreraAMostrar Is Nothing Then
            textoFijo = carreraAMostrar.nombre & " - Vueltas por debajo de " & tiempoDemasiadoRápido & " de " & textoFijo
        Else
            textoFijo = "Vueltas por debajo de " & tiempoDemasiadoRápido & " de " & textoFijo
        End If

        Dim fGraficos As fGraficos = New fGraficos(textoFijo, directorioASalvar)

        Dim cartaTiempos As System.Windows.Forms.DataVisualization.Charting.Chart = fGraficos.dameElChart

        cartaTiempos.Text = "Vueltas muy rápidas"

        'Esto define los valores inicial y final del eje Y (Vertical)
        ' With no lap found the axis is left automatic.
        If ds.Tables("Rápidas").Rows.Count > 0 Then
            ' Floor and Ceiling widen the range to whole units: times from 28.4 to 31.2 give an
            ' axis from 28 to 32.
            cartaTiempos.ChartAreas(0).AxisY.Minimum = Math.Floor(minTiempo)
            cartaTiempos.ChartAreas(0).AxisY.Maximum = Math.Ceiling(maxTiempo)
        End If


        'Esto define los valores inicial y final del eje X (Horizontal)
        cartaTiempos.ChartAreas(0).AxisX.Minimum = 1
        cartaTiempos.ChartAreas(0).AxisX.Maximum = maxNumVueltas


        'Esto define el inicio, final y la división principal, de cada uno de los ejes
        cartaTiempos.ChartAreas(0).AxisX.Interval = IIf(maxNumVueltas < 81, 1, Math.Round(maxNumVueltas / 40))
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        ' Uses the same step as the label interval. Up to 80 laps, every lap gets a label and grid
        ' line. Beyond that the step is the lap count over 40, with ties rounded to even: 120 laps
        ' give 3, and 100 laps give 2.5, which rounds to 2.
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(maxNumVueltas < 81, 1, Math.Round(maxNumVueltas / 40))
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        cartaTiempos.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        cartaTiempos.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        cartaTiempos.ChartAreas(0).AxisX.LabelStyle.Angle = -90

        cartaTiempos.Legends(0).Docking = Docking.Bottom
        cartaTiempos.Legends(0).Alignment = StringAlignment.Center

        cartaTiempos.Legends(0).BorderColor = Color.Black
        cartaTiempos.Legends(0).BorderWidth = 2
        cartaTiempos.Legends(0).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid

        cartaTiempos.ChartAreas(0).BackColor = Color.Transparent
        cartaTiempos.BackColor = Color.White
        cartaTiempos.BackSecondaryColor = Color.Gainsboro
        cartaTiempos.BackGradientStyle = DataVisualization.Charting.GradientStyle.LeftRight


        ' The chart's series come only from pilotos, so any series already on the chart is removed
        ' first.
        cartaTiempos.Series.Clear()

        Dim colores() As Color = {Color.Red, Color.Blue, Color.Green, Color.Black, Color.Yellow,
                                  Color.LightGreen, Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige,
                                  Color.Violet, Color.Tomato, Color.Tan, Color.SlateBlue, Color.SeaGreen,
                                  Color.Purple, Color.Pink, Color.OrangeRed}

        ' Each driver becomes a point series bound by name: X from the Vuelta column and Y from
        ' that driver's column of dtVueltas. dtVueltas is attached as DataSource only after all
        ' series exist.
        For i = 0 To pilotos.Count - 1
            pilotoActual = pilotos(i)
            Dim serie As New System.Windows.Forms.DataVisualization.Charting.Series
            serie.Name = pilotoActual
            serie.XValueMember = "Vuelta"
            serie.YValueMembers = pilotoActual
            serie.YValueType = DataVisualization.Charting.ChartValueType.Double
            serie.ChartType = DataVisualization.Charting.SeriesChartType.Point
            ' Colours are picked by driver position; past the 18 entries of colores they repeat.
            serie.Color = colores(i Mod colores.Length)
            serie.BorderWidth = 3
            cartaTiempos.Series.Add(serie)

        Next

        cartaTiempos.DataSource = dtVueltas


        ' When both arguments are Nothing, the call came from code rather than a click. The chart
        ' is then saved, its file name is kept in nombreArchivoSalvado, and the window closes
        ' without being shown.
        If IsNothing(sender) And IsNothing(e) Then
            nombreArchivoSalvado = fGraficos.salvarGráfico
            fGraficos.Close()
        Else
            fGraficos.Show()
        End If

        ' Clearing the threshold makes the next run compute a new one and prompt again.
        tiempoDemasiadoRápido = 0

    End Sub

    ''' <summary>
    ''' Fetches each chosen driver's cumulative race time (DriverRaceTime) per lap and charts it as
    ''' one line per driver. Drivers are chosen the same way as in bDemasiadoRápidas_Click.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cmd As New OleDbCommand
        Dim da As New OleDbDataAdapter

        cmd.Connection = conexión

        Dim pilotoActual As String = ""
        Dim raceId As Integer = 0
        Dim pilotos As New List(Of String)

        raceId = carreraActual()

        If Not dbgDetalles.CurrentRow Is Nothing Then
            pilotoActual = dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For i = 0 To dbgDetalles.SelectedRows.Count - 1
                    pilotos.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                pilotos.Add(pilotoActual)
            End If
        Else
            For i = 0 To dbgDetalles.Rows.Count - 1
                pilotos.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next

        End If


        cmd.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, [Position] As Posición, DriverRaceTime As Tiempo  FROM RaceHistoryLap "

        If pilotos.Count > 0 Then

            ' Uses the same positional driver parameters as the fast-lap query, but with no
            ' threshold, so only driver values are bound.
            cmd.CommandText &= " WHERE RaceID = " & raceId & " AND DriverID IN ("

            For i = 0 To pilotos.Count - 1
                If i > 0 Then
                    cmd.CommandText &= ", "
                End If
                cmd.CommandText &= "@piloto" & i & " "
                cmd.Parameters.AddWithValue("@piloto" & i, pilotos(i))
            Next

            cmd.CommandText &= " ) "
        Else
            If Not dbgDetalles.CurrentRow Is Nothing Then
                cmd.CommandText &= " WHERE RaceID = " & raceId & " AND DriverID = @piloto "
                cmd.Parameters.AddWithValue("@piloto", pilotoActual)
            Else
                cmd.CommandText &= " WHERE RaceID = " & raceId
            End If
        End If

        ' Rows are ordered by driver first, so segundaParteTiempoTotales re-sorts them by lap
        ' before pivoting.
        cmd.CommandText &= " ORDER BY DriverID, Lap ;"
        da.SelectCommand = cmd

        ' The Datos table is removed rather than emptied, so Fill rebuilds its schema from this
        ' query each time.
        If ds.Tables("Datos") IsNot Nothing Then
            ds.Tables.Remove("Datos")
        End If

        da.Fill(ds, "Datos")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotos.Count = 0 Then pilotos = pilotosDeLasFilas(ds.Tables("Datos"))

        ' Select() with no filter passes every row of Datos, and False is given for soloSalvar.
        segundaParteTiempoTotales(ds.Tables("Datos").Select, pilotos, False)

    End Sub


    ''' <summary>
    ''' Pivots lap rows with the columns Vuelta, Piloto and Tiempo into one row per lap and one
    ''' Double column per driver. It shows the result in dbgVueltas and opens a line chart of it.
    ''' Every Piloto value in filas must match a name in pilotos, because it is used as a column
    ''' name.
    ''' </summary>
    Private Sub segundaParteTiempoTotales(filas() As DataRow, pilotos As List(Of String), soloSalvar As Boolean)

        Dim dtVueltas As New DataTable
        ' Added without a type, so the lap is stored as a String, unlike the Int32 Vuelta column
        ' of the fast-lap table.
        dtVueltas.Columns.Add("Vuelta")
        For Each piloto In pilotos
            dtVueltas.Columns.Add(New DataColumn(piloto, System.Type.GetType("System.Double")))
        Next

        Dim pilotoActual As String = ""

        ' Sorting by lap groups each lap's rows together, which the change-of-lap check below
        ' relies on. The query had ordered the rows by driver first.
        Dim rowsOrdenadas As IEnumerable(Of DataRow) = From fila In filas Order By fila("Vuelta") Select fila

        'Este proceso calcula el valor máximo y mínimo de los tiempos
        'para poder dimensionar la vertical del gráfico
        Dim maxTiempo As Double = 0
        Dim minTiempo As Double = Double.MaxValue

        Dim vueltaAnterior As Integer = -1
        Dim rowNew As DataRow = Nothing
        ' Same pivot as in the fast-lap chart, here reading the time from Tiempo. The min and max
        ' set the Y axis.
        For Each rowOld As DataRow In rowsOrdenadas

            If rowOld.Item("Vuelta") <> vueltaAnterior Then
                vueltaAnterior = rowOld.Item("Vuelta")
                rowNew = dtVueltas.NewRow
                rowNew.Item("Vuelta") = vueltaAnterior
                dtVueltas.Rows.Add(rowNew)
            End If
            Dim tiempo As Double = rowOld.Item("Tiempo")
            rowNew.Item(rowOld.Item("Piloto")) = tiempo

            If maxTiempo < tiempo Then
                maxTiempo = tiempo
            End If
            If minTiempo > tiempo Then
                minTiempo = tiempo
            End If
        Next

        dtVueltas.TableName = "DatosCalculados"

        ' Detaching the source and clearing rows and columns drops the previous table's columns
        ' before the new table, possibly with other drivers, is bound.
        dbgVueltas.DataSource = Nothing
        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()

        For i = 0 To dbgVueltas.Columns.Count - 1
            dbgVueltas.Columns.Remove(0)
        Next
        dbgVueltas.Refresh()
        dbgVueltas.DataSource = dtVueltas

        ' Rows are in lap order, so the last lap seen is the highest. With no rows it stays -1,
        ' which is why the axes are set only when filas has rows.
        Dim maxNumVueltas As Integer = vueltaAnterior
        Dim textoFijo As String

        ' With no driver the title names none and the chart is empty.
        textoFijo = If(pilotos.Count > 0, pilotos(0), "")
        For i = 1 To pilotos.Count - 1
            textoFijo &= ", " & pilotos(i)
        Next

        If Not carreraAMostrar Is Nothing Then
            textoFijo = carreraAMostrar.nombre & " - Tiempos totales de " & textoFijo
        Else
            textoFijo = "Tiempos totales de " & textoFijo
        End If

        ' Nothing is passed as the save directory. This path always shows the window and never
        ' saves the chart.
        Dim fGraficos As fGraficos = New fGraficos(textoFijo, Nothing)

        Dim cartaTiempos As System.Windows.Forms.DataVisualization.Charting.Chart = fGraficos.dameElChart

        cartaTiempos.Text = "Tiempos totales"

        ' With no lap rows both axes are left automatic.
        If filas.Length > 0 Then
            'Esto define los valores inicial y final del eje Y (Vertical)
            cartaTiempos.ChartAreas(0).AxisY.Minimum = Math.Floor(minTiempo)
            cartaTiempos.ChartAreas(0).AxisY.Maximum = Math.Ceiling(maxTiempo)

            'Esto define los valores inicial y final del eje X (Horizontal)
            cartaTiempos.ChartAreas(0).AxisX.Minimum = 1
            cartaTiempos.ChartAreas(0).AxisX.Maximum = maxNumVueltas
        End If


        'Esto define el inicio, final y la división principal, de cada uno de los ejes
        cartaTiempos.ChartAreas(0).AxisX.Interval = IIf(maxNumVueltas < 81, 1, Math.Round(maxNumVueltas / 40))
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(maxNumVueltas < 81, 1, Math.Round(maxNumVueltas / 40))
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        cartaTiempos.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        cartaTiempos.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        cartaTiempos.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        cartaTiempos.ChartAreas(0).AxisX.LabelStyle.Angle = -90


        cartaTiempos.Legends(0).Docking = Docking.Bottom
        cartaTiempos.Legends(0).Alignment = StringAlignment.Center

        cartaTiempos.Legends(0).BorderColor = Color.Black
        cartaTiempos.Legends(0).BorderWidth = 2
        cartaTiempos.Legends(0).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid

        cartaTiempos.ChartAreas(0).BackColor = Color.Transparent
        cartaTiempos.BackColor = Color.White
        cartaTiempos.BackSecondaryColor = Color.Gainsboro
        cartaTiempos.BackGradientStyle = DataVisualization.Charting.GradientStyle.LeftRight


        cartaTiempos.Series.Clear()
        Dim colores() As Color = {Color.Red, Color.Blue, Color.Green, Color.Black, Color.Yellow,
                                  Color.LightGreen, Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige,
                                  Color.Violet, Color.Tomato, Color.Tan, Color.SlateBlue, Color.SeaGreen,
                                  Color.Purple, Color.Pink, Color.OrangeRed} '18 colores, que se repiten si hay más pilotos


        ' One line series per driver, bound to the dtVueltas columns by name in the same way as
        ' the fast-lap chart.
        For i = 0 To pilotos.Count - 1
            pilotoActual = pilotos(i)
            Dim serie As New System.Windows.Forms.DataVisualization.Charting.Series
            serie.Name = pilotoActual
            serie.XValueMember = "Vuelta"
            serie.YValueMembers = pilotoActual
            serie.YValueType = DataVisualization.Charting.ChartValueType.Double
            serie.ChartType = DataVisualization.Charting.SeriesChartType.Line
            serie.Color = colores(i Mod colores.Length)
            serie.BorderWidth = 3
            cartaTiempos.Series.Add(serie)
        Next

        cartaTiempos.DataSource = dtVueltas
        fGraficos.Show()

    End Sub

End Class
