Imports Devart.Data.SQLite
Imports clCarreraSlot.logica
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

    'CAMPOS PRINCIPALES


    ''' <summary>
    ''' Crea un gráfico con los tiempos de todas las vueltas sospechosas
    ''' de la carrera mostrada
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub bSospechosas_Click(sender As System.Object, e As System.EventArgs) Handles bSospechosas.Click
        '1) establecer los parámetros de la consulta SELECT
        Dim comando As New OleDb.OleDbCommand()
        Dim cmdAdaptador As New OleDb.OleDbDataAdapter()
        comando.Connection = conexión
        Dim númeroCarreraAMostrar As Integer = 0
        Dim indice As Integer

        '1)b.2) Averiguar el piloto a visualizar:
        '     en la fila actual de la tabla de detalles de las carrera
        'Esta variable contendrá el máximo tiempo con pit de la carrera
        Dim tiempoMáximo As Double

        '1)b.3) Averiguar el número de la carrera a mostrar:
        '     en la fila actual de la tabla de carreras
        Dim pilotoActual As String = ""
        Dim pilotosAMostrar As New List(Of String)
        Dim derivedTable As DataTable

        númeroCarreraAMostrar = carreraActual()

        'Aquí se supone que un piloto SOLO ha competido una vez por carrera
        'En caso contrario se produce un error!!

        If Not (dbgDetalles.CurrentRow Is Nothing) Then
            'obtener el piloto en la fila actual
            pilotoActual = Me.dbgDetalles.CurrentRow.Cells("Piloto").Value
            'y guardarlo como piloto a graficar
            If Me.dbgDetalles.SelectedRows.Count > 0 Then
                ' When rows are selected, they decide the drivers. The current row alone is used
                ' only when nothing is selected.
                For ind As Integer = 0 To Me.dbgDetalles.SelectedRows.Count - 1
                    pilotosAMostrar.Add(dbgDetalles.SelectedRows.Item(ind).Cells("Piloto").Value)
                Next
            Else
                pilotosAMostrar.Add(pilotoActual)
            End If
        Else
            'resulta que el programador no eligió (ni ha cliqueado) un piloto en concreto. Por tanto, mostramos tdos!
            For ind As Integer = 0 To Me.dbgDetalles.Rows.Count - 1
                pilotosAMostrar.Add(dbgDetalles.Rows.Item(ind).Cells("Piloto").Value)
            Next
        End If

        If pilotosAMostrar.Count > 0 Then
            'Muestra los tiempos con pit según se desee el tiempo con pit o sin pit
            comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, LapTime As TiempoConPit, BestLap  FROM RaceHistoryLap "

            comando.CommandText &= " WHERE RaceID = " & númeroCarreraAMostrar & " AND DriverID IN ("
            For indice = 0 To pilotosAMostrar.Count - 1
                If indice > 0 Then comando.CommandText &= ", "
                ' OleDb binds "?" placeholders by position and ignores the parameter names. Each
                ' AddWithValue must therefore be added in the same order as its placeholder.
                comando.CommandText &= "? "
                comando.Parameters.AddWithValue("@piloto" & indice, pilotosAMostrar.Item(indice))
            Next
            ' Only laps with BestLap = 3 are charted here. The fastest-lap chart uses 1 instead.
            comando.CommandText &= " ) AND BestLap = 3 "

        Else
            'Muestra los tiempos con pit según se desee el tiempo con pit o sin pit
            comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, LapTime As TiempoConPit, BestLap  FROM RaceHistoryLap "
            If Not (Me.dbgDetalles.CurrentRow Is Nothing) Then
                comando.CommandText &= " WHERE RaceID = " & númeroCarreraAMostrar & " AND DriverID = ? AND BestLap = 3 "
                comando.Parameters.AddWithValue("@piloto", pilotoActual)
            Else
                comando.CommandText &= " WHERE RaceID = " & númeroCarreraAMostrar & " AND BestLap = 3 "
            End If
        End If

        ' The pivot loop below depends on this ordering by lap.
        comando.CommandText &= " ORDER BY Lap ;"

        '2) establecer el comando select del adaptador y expectar los resultados
        cmdAdaptador.SelectCommand = comando
        ' Fill adds rows to an existing table, so the rows from the previous selection are cleared
        ' first. Otherwise they would be charted again.
        If Not ds.Tables.Item("Sospechosas") Is Nothing Then ds.Tables.Item("Sospechosas").Rows.Clear()
        cmdAdaptador.Fill(ds, "Sospechosas")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotosAMostrar.Count = 0 Then pilotosAMostrar = pilotosDeLasFilas(ds.Tables("Sospechosas"))

        derivedTable = New DataTable()
        derivedTable.Columns.Add("Vuelta", Type.GetType("System.Int32"))
        For Each piloto As String In pilotosAMostrar
            ' Each driver id becomes a column name. A driver listed twice makes Columns.Add throw
            ' DuplicateNameException, which is why each driver may appear only once.
            derivedTable.Columns.Add(New DataColumn(piloto, Type.GetType("System.Double")))
        Next
        Dim tiempo As Double = 0
        ' Starting at Double.MaxValue lets the first lap time always become the minimum.
        ' tiempoMáximo starts at 0 instead.
        Dim tiempoMínimo As Double = Double.MaxValue
        ' Starting at -1 makes the first result row always open a new lap row.
        Dim vueltaActual As Integer = -1
        Dim row As DataRow = Nothing
        For Each dr As DataRow In ds.Tables("Sospechosas").Rows
            ' This pivot starts a new output row each time the lap number changes. It relies on
            ' the ORDER BY Lap, so that all drivers' times for one lap arrive together. For
            ' example, rows (1,A,7.2), (1,B,7.5), (3,A,7.1) become lap 1 with A=7.2 and B=7.5,
            ' then lap 3 with A=7.1 and B left empty.
            If dr.Item("Vuelta") <> vueltaActual Then
                vueltaActual = dr.Item("Vuelta")
                row = derivedTable.NewRow()
                row.Item("Vuelta") = vueltaActual
                derivedTable.Rows.Add(row)
            End If
            tiempo = dr.Item("TiempoConPit")
            ' The driver id from the query selects the column. It matches because the query is
            ' filtered to the same list of drivers.
            row.Item(dr.Item("Piloto")) = tiempo
            If tiempoMáximo < tiempo Then
                tiempoMáximo = tiempo
            End If
            If tiempoMínimo > tiempo Then
                tiempoMínimo = tiempo
            End If
        Next

        ' The grid shows the same pivoted table that the chart binds to.
        Me.dbgVueltas.DataSource = derivedTable
        Me.dbgVueltas.Refresh()

        '3) estblecer los parámetros de display del gráfico

        '3)    Establecemos el número máximo de vueltas de la carrera
        Dim numMáximoVueltas As Integer = NumMaxVueltasDeUnaCarrera(númeroCarreraAMostrar)   'Vueltas totales de la carrera
        ' The title lists the drivers separated by commas, for example "A, B, C"; with no driver
        ' in the grid it names none and the chart is empty.
        Dim nombres As String = If(pilotosAMostrar.Count > 0, pilotosAMostrar.Item(0), "")
        'recorrer los pilotos y componer el título
        For ind As Integer = 1 To pilotosAMostrar.Count - 1
            nombres &= ", " & pilotosAMostrar.Item(ind)
        Next
        If carreraAMostrar IsNot Nothing Then
            nombres = carreraAMostrar.nombre & " - Vueltas sospechosas de " & nombres
        Else
            nombres = "Vueltas sospechosas de " & nombres
        End If
        Dim fg As New fGraficos(nombres, Nothing)
        Dim ch As Chart = fg.dameElChart()
        ch.Text = "Vuelta sospechosa"
        '3.A)  Posiciones y máximos y mínimos de la zona de representación
        'Buscar el mínimo Y máximo para adaptar el gráfico a la realidad de los datos
        ' With no lap found the bounds keep their start values, so the axis is left automatic.
        If derivedTable.Rows.Count > 0 Then
            ch.ChartAreas(0).AxisY.Minimum = Math.Floor(tiempoMínimo)
            ch.ChartAreas(0).AxisY.Maximum = Math.Ceiling(tiempoMáximo)
        End If
        ch.ChartAreas(0).AxisX.Minimum = 1
        ' The X axis spans the whole race length from the classification, not just the laps found
        ' by this query.
        ch.ChartAreas(0).AxisX.Maximum = numMáximoVueltas
        ' Under 81 laps, every lap gets a label. Above that, the step keeps about 40 labels. For
        ' example, 120 laps gives 3, and 100 laps gives Math.Round(2.5) = 2.
        ch.ChartAreas(0).AxisX.Interval = IIf(numMáximoVueltas < 81, 1, Math.Round(numMáximoVueltas / 40))

        '3.AxisX)  grid vertical
        ch.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        'DATOS PARA CHART
        ch.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(numMáximoVueltas < 81, 1, Math.Round(numMáximoVueltas / 40))
        ch.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        ch.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray

        '3.AxisY)  grid horizontal
        ch.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        ' configura la fuente de texto de los valores del eje X
        ch.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        '   ..y permite girarlo (para que quepan los números en el eje X)
        ch.ChartAreas(0).AxisX.LabelStyle.Angle = -90

        '3.B)  Posiciones y máximos y mínimos de las leyendas

        ch.Legends(0).Docking = DataVisualization.Charting.Docking.Bottom
        ch.Legends(0).Alignment = StringAlignment.Center
        ch.Legends(0).BorderColor = Color.Black
        ch.Legends(0).BorderWidth = 2
        ch.Legends(0).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid

        '3.C)  Posiciones y máximos y mínimos de las figuras representadas (series de datos)

        ch.ChartAreas(0).BackColor = Color.Transparent

        ch.BackColor = Color.White
        ch.BackSecondaryColor = Color.Gainsboro
        ch.BackGradientStyle = DataVisualization.Charting.GradientStyle.LeftRight

        ' The series are rebuilt from scratch, one per driver.
        ch.Series.Clear()
        ' Colors are assigned by driver position. The array holds 18, so they repeat from the 19th
        ' driver on.
        Dim bgColors() As System.Drawing.Color = {Color.Red(), Color.Blue(), Color.Green(), Color.Black(), Color.Yellow, Color.LightGreen, Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige, Color.Violet, Color.Tomato, Color.Tan, Color.SlateBlue, Color.SeaGreen, Color.Purple, Color.Pink, Color.OrangeRed()}
        For ind As Integer = 0 To pilotosAMostrar.Count - 1
            pilotoActual = pilotosAMostrar.Item(ind)
            Dim serie As New Windows.Forms.DataVisualization.Charting.Series
            serie.Name = pilotoActual
            serie.XValueMember = "Vuelta"
            ' The series name and Y member are the driver id, matching the column added to
            ' derivedTable. The binding happens when DataSource is set below.
            serie.YValueMembers = pilotoActual
            serie.YValueType = DataVisualization.Charting.ChartValueType.Double
            serie.ChartType = DataVisualization.Charting.SeriesChartType.Point
            serie.Color = bgColors(ind Mod bgColors.Length)
            serie.BorderWidth = 3
            ch.Series.Add(serie)
        Next

        ' Laps where a driver has no row stay empty in derivedTable.
        ch.DataSource = derivedTable

        '4) Mostrar los resultados
        fg.Show()
    End Sub

    'devuelve el número máximo de vueltas de la carrera dada
    Private Function NumMaxVueltasDeUnaCarrera(ByVal numCarrera As Integer) As Integer
        'IMPORTANTE: SE ASUME QUE CADA PILOTO ABANDONA A LO SUMO UNA VEZ POR CARRERA, ES DECIR, NO SE REINCORPORA A LA MISMA CARRERA.
        Dim miComando As New OleDb.OleDbCommand()
        Dim valor As Integer

        miComando.Connection = conexión
        ' With GROUP BY, a race with no classification rows returns no row at all. ExecuteScalar
        ' then gives Nothing, which raises the exception below.
        miComando.CommandText = "SELECT Max(TotalLaps) " & _
                                " FROM RaceHistoryClas " & _
                                " WHERE RaceID = " & numCarrera & " GROUP BY RaceID ;"

        Try
            ' Open needs the connection to be closed. Finally closes it again, even when the race
            ' is missing, so later Fill calls find it closed as well.
            conexión.Open()
            Dim retVal As Object = miComando.ExecuteScalar()
            If Not retVal Is Nothing Then
                valor = retVal
            Else
                'Marcar un error
                Throw New System.Exception("Carrera " & numCarrera & " no encontrada.")
            End If

        Finally
            If conexión IsNot Nothing Then conexión.Close()
        End Try

        Return valor
    End Function

    'llena las variables globales media y desvEst con la media y la desviación estándar
    'recibe el número de la carrera a buscar
    Private Sub CalculaLaMediaYLADesvEstDeUnaCarrera(ByVal numCarrera As Integer)
        Dim miComando As New OleDb.OleDbCommand()

        miComando.Connection = conexión
        ' Both values are rounded to 3 decimals and are stored in the fields media and desvEst.
        miComando.CommandText = "SELECT Round(AVG(LapTime),3), Round(StDev(LapTime),3) " & _
                                " FROM RaceHistoryLap " & _
                                " WHERE RaceID = " & numCarrera & " GROUP BY RaceID ;"
        Try
            ' The same connection rule applies as in NumMaxVueltasDeUnaCarrera. The connection
            ' must be closed before the call, and it is closed again afterwards.
            conexión.Open()
            Dim reader As System.Data.OleDb.OleDbDataReader = miComando.ExecuteReader()

            If reader.Read Then
                media = reader.Item(0)
                desvEst = reader.Item(1)
            Else
                'Marcar un error
                Throw New System.Exception("Carrera " & numCarrera & " no encontrada.")
            End If
        Finally
            If conexión IsNot Nothing Then conexión.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The race of the current row of dbgCarreras or, with no current row (a batch call, a
    ''' cleared selection), the first race listed, so the grid must hold at least one race.
    ''' </summary>
    Private Function carreraActual() As Integer
        If dbgCarreras.CurrentRow Is Nothing Then Return dbgCarreras.Rows(0).Cells("RaceID").Value
        Return dbgCarreras.CurrentRow.Cells("RaceID").Value
    End Function

    ''' <summary>
    ''' Each driver of the lap rows a query returned, once: the drivers charted when the details
    ''' grid lists none and the query took every driver of the race.
    ''' </summary>
    Private Shared Function pilotosDeLasFilas(ByVal tabla As DataTable) As List(Of String)
        Return (From fila In tabla.Rows Select CStr(fila("Piloto")) Distinct).ToList()
    End Function

    '************************************************************************************************
    '************************************************************************************************
    '* FUNCIONES PÚBLICAS para que fRalystWeb invoque automáticamente al
    '* fAnalizadorDeCarreras para generar informes gráficos de un modo automático,
    '* sin que el usuario intervenga.
    '* Estas funciones NO mostrarán informe visual alguno, pues solo deben
    '* de salvar unos archivos gráficos (a ser subidos luego a una web
    '* por la aplicación que nos ocupa fRalystWeb)
    '************************************************************************************************
    '************************************************************************************************
    'Enero'14
    Function vueltasRápidas() As String
        ' The return value stays empty unless bRápidas_Click reaches its saving branch.
        nombreArchivoSalvado = ""    'inicializar variable de valor de retorno
        'llamar a una funcion que lo lea de la pantalla
        bRápidas_Click(Nothing, Nothing)
        Return nombreArchivoSalvado
    End Function

    'Enero'14
    'NO utilizar esta rutina si los datos del gráfico han sido obtenidos de forma local
    Private Sub bRápidas_Click(sender As System.Object, e As System.EventArgs) Handles bRápidas.Click
        '1) establecer los parámetros de la consulta SELECT
        Dim comando As New OleDb.OleDbCommand()
        Dim cmdAdaptador As New OleDb.OleDbDataAdapter()
        comando.Connection = conexión
        Dim númeroCarreraAMostrar As Integer
        Dim indice As Integer

        Dim tiempoMáximo As Double

        ' Automatic saving is chosen only when both arguments are Nothing, as vueltasRápidas
        ' passes them. A real button click always has a sender, so it shows the chart instead.
        Dim esSalvadoElGráfico As Boolean = IsNothing(sender) And IsNothing(e)

        '1)b.3) Averiguar el número de la carrera a mostrar:
        '     en la fila actual de la tabla de carreras
        Dim pilotosAMostrar As List(Of String)
        Dim pilotoActual As String
        Dim derivedTable As DataTable

        númeroCarreraAMostrar = 0
        pilotoActual = ""
        pilotosAMostrar = New List(Of String)()
        ' During automatic saving there may be no current row, so the first race in the grid is
        ' used. The grid must then hold at least one race.
        númeroCarreraAMostrar = carreraActual()
        'Aquí se supone que un piloto SOLO ha competido una vez por carrera
        'En caso contrario se produce un error!!

        If Not (dbgDetalles.CurrentRow Is Nothing) Then
            'obtener el piloto en la fila actual
            pilotoActual = Me.dbgDetalles.CurrentRow.Cells("Piloto").Value
            'y guardarlo como piloto a graficar
            If Me.dbgDetalles.SelectedRows.Count > 0 Then
                For ind As Integer = 0 To Me.dbgDetalles.SelectedRows.Count - 1
                    pilotosAMostrar.Add(dbgDetalles.SelectedRows.Item(ind).Cells("Piloto").Value)
                Next
            Else
                pilotosAMostrar.Add(pilotoActual)
            End If
        Else
            'resulta que el programador no eligió (ni ha cliqueado) un piloto en concreto. Por tanto, mostramos tdos!
            For ind As Integer = 0 To Me.dbgDetalles.Rows.Count - 1
                pilotosAMostrar.Add(dbgDetalles.Rows.Item(ind).Cells("Piloto").Value)
            Next
        End If

        If pilotosAMostrar.Count > 0 Then
            'Muestra los tiempos con pit según se desee el tiempo con pit o sin pit
            comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, LapTime As TiempoConPit, BestLap  FROM RaceHistoryLap "

            comando.CommandText &= " WHERE RaceID = " & númeroCarreraAMostrar & " AND DriverID IN ("
            For indice = 0 To pilotosAMostrar.Count - 1
                If indice > 0 Then comando.CommandText &= ", "
                comando.CommandText &= "? "
                comando.Parameters.AddWithValue("@piloto" & indice, pilotosAMostrar.Item(indice))
            Next
            ' Only laps with BestLap = 1 are charted here. The suspicious-lap chart uses 3.
            comando.CommandText &= " ) AND BestLap = 1 "

        Else
            'Muestra los tiempos con pit según se desee el tiempo con pit o sin pit
            comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, LapTime As TiempoConPit, BestLap  FROM RaceHistoryLap "
            If Not (Me.dbgDetalles.CurrentRow Is Nothing) Then
                comando.CommandText &= " WHERE RaceID = " & númeroCarreraAMostrar & " AND DriverID = ? AND BestLap = 1 "
                comando.Parameters.AddWithValue("@piloto", pilotoActual)
            Else
                comando.CommandText &= " WHERE RaceID = " & númeroCarreraAMostrar & " AND BestLap = 1 "
            End If
        End If

        comando.CommandText &= " ORDER BY Lap ;"

        '2) establecer el comando select del adaptador y expectar los resultados
        cmdAdaptador.SelectCommand = comando
        If Not ds.Tables.Item("Rápidas") Is Nothing Then ds.Tables.Item("Rápidas").Rows.Clear()
        cmdAdaptador.Fill(ds, "Rápidas")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotosAMostrar.Count = 0 Then pilotosAMostrar = pilotosDeLasFilas(ds.Tables("Rápidas"))

        derivedTable = New DataTable()
        derivedTable.Columns.Add("Vuelta", Type.GetType("System.Int32"))
        For Each piloto As String In pilotosAMostrar
            derivedTable.Columns.Add(New DataColumn(piloto, Type.GetType("System.Double")))
        Next
        Dim tiempo As Double = 0
        Dim tiempoMínimo As Double = Double.MaxValue
        Dim vueltaActual As Integer = -1
        Dim row As DataRow = Nothing
        For Each dr As DataRow In ds.Tables("Rápidas").Rows
            If dr.Item("Vuelta") <> vueltaActual Then
                vueltaActual = dr.Item("Vuelta")
                row = derivedTable.NewRow()
                row.Item("Vuelta") = vueltaActual
                derivedTable.Rows.Add(row)
            End If
            tiempo = dr.Item("TiempoConPit")
            row.Item(dr.Item("Piloto")) = tiempo
            If tiempoMáximo < tiempo Then
                tiempoMáximo = tiempo
            End If
            If tiempoMínimo > tiempo Then
                tiempoMínimo = tiempo
            End If
        Next

        Me.dbgVueltas.DataSource = derivedTable
        Me.dbgVueltas.Refresh()

        '3) estblecer los parámetros de display del gráfico

        '3)    Establecemos el número máximo de vueltas de la carrera
        Dim numMáximoVueltas As Integer = NumMaxVueltasDeUnaCarrera(númeroCarreraAMostrar)   'Vueltas totales de la carrera
        Dim nombres As String = If(pilotosAMostrar.Count > 0, pilotosAMostrar.Item(0), "")
        'recorrer los pilotos y componer el título
        For ind As Integer = 1 To pilotosAMostrar.Count - 1
            nombres &= ", " & pilotosAMostrar.Item(ind)
        Next
        If carreraAMostrar IsNot Nothing Then
            nombres = carreraAMostrar.nombre & " - Vueltas rapidas de " & nombres
        Else
            nombres = "Vueltas rapidas de " & nombres
        End If
        ' Only the fastest-lap chart receives the save directory. The suspicious-lap chart passes
        ' Nothing.
        Dim fg As New fGraficos(nombres, directorioASalvar)

        Dim ch As Chart = fg.dameElChart()
        ch.Text = "Vuelta rápida"
        '3.A)  Posiciones y máximos y mínimos de la zona de representación
        'Buscar el mínimo Y máximo para adaptar el gráfico a la realidad de los datos
        ' With no lap found the bounds keep their start values, so the axis is left automatic.
        If derivedTable.Rows.Count > 0 Then
            ch.ChartAreas(0).AxisY.Minimum = Math.Floor(tiempoMínimo)
            ch.ChartAreas(0).AxisY.Maximum = Math.Ceiling(tiempoMáximo)
        End If
        ch.ChartAreas(0).AxisX.Minimum = 1
        ch.ChartAreas(0).AxisX.Maximum = numMáximoVueltas
        ch.ChartAreas(0).AxisX.Interval = IIf(numMáximoVueltas < 81, 1, Math.Round(numMáximoVueltas / 40))

        '3.AxisX)  grid vertical
        ch.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        'DATOS PARA CHART
        ch.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(numMáximoVueltas < 81, 1, Math.Round(numMáximoVueltas / 40))
        ch.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        ch.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray

        '3.AxisY)  grid horizontal
        ch.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        ' configura la fuente de texto de los valores del eje X
        ch.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        '   ..y permite girarlo (para que quepan los números en el eje X)
        ch.ChartAreas(0).AxisX.LabelStyle.Angle = -90

        '3.B)  Posiciones y máximos y mínimos de las leyendas

        ch.Legends(0).Docking = DataVisualization.Charting.Docking.Bottom
        ch.Legends(0).Alignment = StringAlignment.Center
        ch.Legends(0).BorderColor = Color.Black
        ch.Legends(0).BorderWidth = 2
        ch.Legends(0).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid

        '3.C)  Posiciones y máximos y mínimos de las figuras representadas (series de datos)

        ch.ChartAreas(0).BackColor = Color.Transparent

        ch.BackColor = Color.White
        ch.BackSecondaryColor = Color.Gainsboro
        ch.BackGradientStyle = DataVisualization.Charting.GradientStyle.LeftRight

        ch.Series.Clear()
        Dim bgColors() As System.Drawing.Color = {Color.Red(), Color.Blue(), Color.Green(), Color.Black(), Color.Yellow, Color.LightGreen, Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige, Color.Violet, Color.Tomato, Color.Tan, Color.SlateBlue, Color.SeaGreen, Color.Purple, Color.Pink, Color.OrangeRed()}
        For ind As Integer = 0 To pilotosAMostrar.Count - 1
            pilotoActual = pilotosAMostrar.Item(ind)
            Dim serie As New Windows.Forms.DataVisualization.Charting.Series
            serie.Name = pilotoActual
            serie.XValueMember = "Vuelta"
            serie.YValueMembers = pilotoActual
            serie.YValueType = DataVisualization.Charting.ChartValueType.Double
            serie.ChartType = DataVisualization.Charting.SeriesChartType.Point
            serie.Color = bgColors(ind Mod bgColors.Length)
            serie.BorderWidth = 3
            ch.Series.Add(serie)
        Next

        ch.DataSource = derivedTable

        '4) Mostrar los resultados
        If esSalvadoElGráfico Then
            'En el proceso de salvado automático, grabamos el gráfico y cerramos el formulario
            nombreArchivoSalvado = fg.salvarGráfico()
            fg.Close()
        Else
            fg.Show()
        End If
    End Sub

    'Enero'14
    Function tiemposSinPit() As String
        nombreArchivoSalvado = ""    'inicializar variable de valor de retorno
        'llamar a una funcion que lo lea de la pantalla
        bTiemposSinPit_Click(Me.bTiemposSinPit, Nothing)
        Return nombreArchivoSalvado
    End Function

    'Febrero'14
    Function tiemposConPit() As String
        nombreArchivoSalvado = ""    'inicializar variable de valor de retorno
        'llamar a una funcion que lo lea de la pantalla
        bTiemposSinPit_Click(Me.bTiemposConPit, Nothing)
        Return nombreArchivoSalvado
    End Function

End Class
