Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form


    Private Sub bRepostajes_Click(sender As System.Object, e As System.EventArgs) Handles bRepostajes1.Click
        Dim comando As New System.Data.OleDb.OleDbCommand
        Dim daDatos As New System.Data.OleDb.OleDbDataAdapter
        comando.Connection = conexión
        Dim RaceID As Integer = 0
        RaceID = carreraActual()
        Dim driverID As String = ""
        Dim pilotos As New List(Of String)
        Dim laVuelta As DataRow = Nothing


        If Not dbgDetalles.CurrentRow Is Nothing Then   ' Y si efectivamente ha designado alguno
            driverID = dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For i As Integer = 0 To dbgDetalles.SelectedRows.Count - 1
                    pilotos.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                pilotos.Add(driverID)
            End If
        Else
            For i As Integer = 0 To dbgDetalles.Rows.Count - 1
                pilotos.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next
        End If

        ' Construimos el comando que saque todas las vueltas de la carrera y del colchón
        comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, FuelUsed, FuelLeft, PitStopNo, FuelLeft As Repostaje, FuelLeft As EntroCon  FROM RaceHistoryLap "
        If pilotos.Count > 0 Then
            comando.CommandText &= " WHERE RaceID = " & RaceID & " AND DriverID IN ("
            For piloto As Integer = 0 To pilotos.Count - 1
                Dim idPiloto As String = pilotos(piloto)
                If piloto > 0 Then
                    comando.CommandText &= ", "
                End If
                comando.CommandText &= "? "
                ' OLE DB binds "?" markers by position, not by name. The order of AddWithValue
                ' calls must match the order of the markers in the text.
                comando.Parameters.AddWithValue("@piloto" & piloto, idPiloto)
            Next
            comando.CommandText &= " ) "
        ElseIf Not dbgDetalles.CurrentRow Is Nothing Then
            comando.CommandText &= " WHERE RaceID = " & RaceID & " AND DriverID = ? "
            comando.Parameters.AddWithValue("@piloto", driverID)
        Else
            comando.CommandText &= " WHERE RaceID = " & RaceID
        End If
        comando.CommandText &= " ORDER BY DriverID, Lap ;"

        ' Ejecutamos el comando
        daDatos.SelectCommand = comando
        ' Fill adds rows to an existing table of the same name, so the previous "Datos" is dropped
        ' first to keep earlier races or drivers out.
        If Not ds.Tables("Datos") Is Nothing Then ds.Tables.Remove("Datos")
        daDatos.Fill(ds, "Datos")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotos.Count = 0 Then pilotos = pilotosDeLasFilas(ds.Tables("Datos"))


        Dim pilotoActual As String = ""
        Dim lastPitStopWithStop As Integer = 0
        Dim lastFuelLeft As Double = 100.0
        ' Rows come sorted by DriverID then Lap, so this single pass can carry each driver's state
        ' from lap to lap. The state is reset whenever the driver changes, and every driver is
        ' assumed to start on 100.
        For Each laVuelta In ds.Tables("Datos").Rows
            If pilotoActual.CompareTo(laVuelta("Piloto")) <> 0 Then
                pilotoActual = laVuelta("Piloto")
                lastPitStopWithStop = 0
                lastFuelLeft = 100.0
            End If
            ' Si la vuelta acaba con un repostaje calculamos lo repostado
            If laVuelta("PitStopNo") <> lastPitStopWithStop Then
                lastPitStopWithStop = laVuelta("PitStopNo")
                ' A lap whose PitStopNo differs from the previous lap counts as a pit lap, and its
                ' refuel is FuelLeft + FuelUsed. For example, 60.5 + 3.25 gives 63.75. A first lap
                ' with PitStopNo 0 matches the initial 0, so it is never a pit lap.
                laVuelta("Repostaje") = Math.Round(laVuelta("FuelLeft") + laVuelta("FuelUsed"), 2)
                ' This must be read before lastFuelLeft is overwritten below, so it holds the
                ' previous lap's FuelLeft, or 100 on a driver's first lap.
                laVuelta("EntroCon") = lastFuelLeft
            Else
                laVuelta("Repostaje") = 0
            End If
            ' This update has to come after the pit check, or EntroCon would get this lap's own
            ' value.
            lastFuelLeft = laVuelta("FuelLeft")
        Next

        ' Creamos una tabla con los datos que se van a mostrar en el datagrid
        Dim dtpr As New DataTable
        ' Columns.Add with only a name creates a String column, so Vuelta is stored as text here.
        dtpr.Columns.Add("Vuelta")
        For Each pilotoActual In pilotos
            ' Column names are the driver ID plus "Entra" or "Sale". The series below refer to
            ' these exact names through YValueMembers.
            dtpr.Columns.Add(New DataColumn(pilotoActual & "Entra", Type.GetType("System.Double")))
            dtpr.Columns.Add(New DataColumn(pilotoActual & "Sale", Type.GetType("System.Double")))
        Next

        ' Ordenamos los datos de la carrera
        Dim dr As IEnumerable(Of Object) = From orig In ds.Tables("Datos").Rows Order By orig("Vuelta") ' Creamos un conjunto con los elementos ordenados

        Dim Vuelta As Integer = -1

        Dim maxRepostaje As Double = 0
        Dim minRepostaje As Double = Double.MaxValue
        For Each drow As DataRow In dr
            ' Introducimos cada vuelta en la tabla con los datos calculados
            If drow("Vuelta") <> Vuelta Then
                Vuelta = drow("Vuelta")
                laVuelta = dtpr.NewRow
                laVuelta("Vuelta") = Vuelta
                dtpr.Rows.Add(laVuelta)
            End If
            ' Almacenamos el valor que marca en la vuelta para hacer el ajuste de los dados del rep la vuelta anterior
            ' Y para poner el fondo de la salida del piloto el repostaje hecho
            Dim repostadoEnVuelta As Double = drow("Repostaje")
            ' Laps without a refuel leave both of the driver's columns as DBNull, so the chart
            ' only gets points at pit laps.
            If repostadoEnVuelta > 0 Then
                laVuelta(drow("Piloto") & "Sale") = repostadoEnVuelta
                laVuelta(drow("Piloto") & "Entra") = drow("EntroCon")                        ' Esta vuelta he repostado
            End If
            If maxRepostaje < repostadoEnVuelta Then
                maxRepostaje = repostadoEnVuelta
            End If
            If minRepostaje > repostadoEnVuelta Then
                minRepostaje = repostadoEnVuelta
            End If
        Next


        dtpr.TableName = "DatosCalculados"
        dbgVueltas.DataSource = Nothing
        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()
        For c As Integer = 0 To dbgVueltas.Columns.Count - 1
            dbgVueltas.Columns.Remove(0)
        Next
        dbgVueltas.Refresh()
        dbgVueltas.DataSource = dtpr       ' Mostramos los datos calculados 


        ' Sacamos los gráficos con los datos calculados     
        ' With no driver the title names none and the chart is empty.
        Dim titulo As String = If(pilotos.Count > 0, pilotos(0), "")
        For piloto As Integer = 1 To pilotos.Count - 1
            titulo &= ", " & pilotos(piloto)
        Next
        If Not carreraAMostrar Is Nothing Then titulo = carreraAMostrar.nombre & " - Repostajes de " & titulo
        Dim f As New fGraficos(titulo, Nothing)

        '1.- Saco el gráfico del repostaje
        Dim g As System.Windows.Forms.DataVisualization.Charting.Chart = f.dameElChart()
        ' Titulo del gráfico
        g.Text = "Repostajes"

        ' Límites
        g.ChartAreas(0).AxisY.Minimum = 0
        g.ChartAreas(0).AxisY.Maximum = 100
        ' With no lap found the X axis is left automatic.
        If dtpr.Rows.Count > 0 Then
            g.ChartAreas(0).AxisX.Minimum = 1
            g.ChartAreas(0).AxisX.Maximum = Vuelta
        End If
        ' Up to 80 laps, every lap is labelled. Beyond that, the step is Vuelta / 40 rounded to
        ' even, giving about 40 labels. For example, 120 laps gives 3, and 100 laps gives 2.5,
        ' which rounds to 2.
        g.ChartAreas(0).AxisX.Interval = IIf(Vuelta < 81, 1, Math.Round(Vuelta / 40))

        'Lineas de fondo
        g.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        g.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(Vuelta < 81, 1, Math.Round(Vuelta / 40))
        g.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        g.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        g.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        ' Letra del eje x
        g.ChartAreas(0).AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8)
        g.ChartAreas(0).AxisX.LabelStyle.Angle = -90


        ' Las leyendas las ponemos debajo del gráfico
        g.Legends(0).Docking = Windows.Forms.DataVisualization.Charting.Docking.Bottom
        g.Legends(0).Alignment = StringAlignment.Center
        g.Legends(0).BorderColor = Color.Black
        g.Legends(0).BorderWidth = 2
        g.Legends(0).BorderDashStyle = Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid

        'Transparencia
        g.ChartAreas(0).BackColor = Color.Transparent
        g.BackColor = Color.White

        g.BackSecondaryColor = Color.Gainsboro
        g.BackGradientStyle = Windows.Forms.DataVisualization.Charting.GradientStyle.LeftRight

        ' Doy valores a las series
        Dim colores() As Color = {Color.Red, Color.Blue, Color.Green, Color.Black, Color.Yellow, Color.LightGreen, _
                                  Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige, Color.Violet, _
                                  Color.Tomato, Color.Tan, Color.SlateBlue, Color.SeaGreen, Color.Purple, Color.Pink, _
                                  Color.OrangeRed}
        g.Series.Clear()
        For piloto As Integer = 0 To pilotos.Count - 1
            driverID = pilotos(piloto)
            ' Añaadimos una serie para cada piloto
            Dim serie As New System.Windows.Forms.DataVisualization.Charting.Series
            serie.Name = driverID
            serie.XValueMember = "Vuelta"
            ' Each Stock series takes two Y values per lap: fuel on entry and the refuel amount.
            serie.YValueMembers = driverID & "Entra, " & driverID & "Sale"
            serie.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
            serie.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Stock
            ' Colours are assigned by each driver's position in pilotos. There are 18 of them, and
            ' they repeat for more drivers.
            serie.Color = colores(piloto Mod colores.Length)
            serie.BorderWidth = 3
            g.Series.Add(serie)
        Next
        g.DataSource = dtpr
        f.Show()
    End Sub
    ''' <summary>
    ''' Batch entry point that runs the fuel chart without a click and returns the saved file name.
    ''' </summary>
    Public Function fuel() As String
        ' This is cleared first so a value left from an earlier call is never returned.
        nombreArchivoSalvado = ""
        bFuel_Click(Nothing, Nothing)
        Return nombreArchivoSalvado
    End Function

    Private Sub bFuel_Click(sender As System.Object, e As System.EventArgs) Handles bRepostajes2.Click
        Dim comando As New System.Data.OleDb.OleDbCommand
        Dim daDatos As New System.Data.OleDb.OleDbDataAdapter
        comando.Connection = conexión
        Dim RaceID As Integer = 0
        ' Only a call with both arguments Nothing, as from fuel(), runs in batch mode. A real
        ' click always passes the button as sender.
        Dim modoBatch As Boolean = IsNothing(sender) And IsNothing(e)
        RaceID = carreraActual()

        Dim driverID As String = ""
        Dim pilotos As New List(Of String)
        Dim laVuelta As DataRow = Nothing


        If Not dbgDetalles.CurrentRow Is Nothing Then   ' Y si efectivamente ha designado alguno
            driverID = dbgDetalles.CurrentRow.Cells("Piloto").Value
            If dbgDetalles.SelectedRows.Count > 0 Then
                For i As Integer = 0 To dbgDetalles.SelectedRows.Count - 1
                    pilotos.Add(dbgDetalles.SelectedRows(i).Cells("Piloto").Value)
                Next
            Else
                pilotos.Add(driverID)
            End If
        Else
            For i As Integer = 0 To dbgDetalles.Rows.Count - 1
                pilotos.Add(dbgDetalles.Rows(i).Cells("Piloto").Value)
            Next
        End If

        ' Construimos el comando que saque todas las vueltas de la carrera y del colchón
        comando.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, FuelUsed, FuelLeft, PitStopNo  FROM RaceHistoryLap "
        If pilotos.Count > 0 Then
            comando.CommandText &= " WHERE RaceID = " & RaceID & " AND DriverID IN ("
            For piloto As Integer = 0 To pilotos.Count - 1
                Dim idPiloto As String = pilotos(piloto)
                If piloto > 0 Then
                    comando.CommandText &= ", "
                End If
                comando.CommandText &= "? "
                comando.Parameters.AddWithValue("@piloto" & piloto, idPiloto)
            Next
            comando.CommandText &= " ) "
        ElseIf Not dbgDetalles.CurrentRow Is Nothing Then
            comando.CommandText &= " WHERE RaceID = " & RaceID & " AND DriverID = ? "
            comando.Parameters.AddWithValue("@piloto", driverID)
        Else
            comando.CommandText &= " WHERE RaceID = " & RaceID
        End If
        ' Sorting by Lap first delivers rows already grouped by lap, so one grid row per lap is
        ' built without sorting again.
        comando.CommandText &= " ORDER BY Lap, DriverID ;"

        ' Ejecutamos el comando
        daDatos.SelectCommand = comando
        ' Fill adds rows to an existing table of the same name, so the previous "Datos" is dropped
        ' first to keep earlier races or drivers out.
        If Not ds.Tables("Datos") Is Nothing Then ds.Tables.Remove("Datos")
        daDatos.Fill(ds, "Datos")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotos.Count = 0 Then pilotos = pilotosDeLasFilas(ds.Tables("Datos"))

        ' Creamos una tabla con los datos que se van a mostrar en el datagrid
        Dim dtpr As New DataTable
        dtpr.Columns.Add("Vuelta")
        For Each piloto As String In pilotos
            ' Each column is named with the bare driver ID, which is what the loop below uses to
            ' index laVuelta.
            dtpr.Columns.Add(New DataColumn(piloto, Type.GetType("System.Double")))
        Next

        Dim maxFuel As Double = 0
        Dim minFuel As Double = Double.MaxValue

        Dim Vuelta As Integer = -1
        For Each filaVuelta As DataRow In ds.Tables("Datos").Rows
            ' Introducimos cada vuelta en la tabla con los datos calculados
            If filaVuelta("Vuelta") <> Vuelta Then
                Vuelta = filaVuelta("Vuelta")
                laVuelta = dtpr.NewRow
                laVuelta("Vuelta") = Vuelta
                dtpr.Rows.Add(laVuelta)
            End If
            ' Almacenamos el valor que marca en la vuelta para hacer el ajuste de los dados del rep la vuelta anterior
            ' Y para poner el fondo de la salida del piloto el repostaje hecho
            Dim fuelRestante As Double = filaVuelta("FuelLeft")
            ' The query only returns drivers listed in pilotos, so a column with this name exists.
            laVuelta(filaVuelta("Piloto")) = fuelRestante
            If maxFuel < fuelRestante Then
                maxFuel = fuelRestante
            End If
            If minFuel > fuelRestante Then
                minFuel = fuelRestante
            End If
        Next

        dtpr.TableName = "DatosCalculados"
        dbgVueltas.DataSource = Nothing
        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()
        For c As Integer = 0 To dbgVueltas.Columns.Count - 1
            dbgVueltas.Columns.Remove(0)
        Next
        dbgVueltas.Refresh()
        dbgVueltas.DataSource = dtpr       ' Mostramos los datos calculados 


        ' Sacamos los gráficos con los datos calculados
        ' With no driver the title names none and the chart is empty.
        Dim titulo As String = If(pilotos.Count > 0, pilotos(0), "")
        For piloto As Integer = 1 To pilotos.Count - 1
            titulo &= ", " & pilotos(piloto)
        Next
        If Not carreraAMostrar Is Nothing Then titulo = carreraAMostrar.nombre & " - Fuel de " & titulo
        ' Only the fuel chart gets a save directory. The refuel chart passes Nothing.
        Dim f As New fGraficos(titulo, directorioASalvar)

        '3.- Saco el gráfico del fuel
        Dim g As System.Windows.Forms.DataVisualization.Charting.Chart = f.dameElChart()
        ' Titulo del gráfico
        g.Text = "Fuel"

        ' Límites
        g.ChartAreas(0).AxisY.Minimum = 0
        g.ChartAreas(0).AxisY.Maximum = 100
        ' With no lap found the X axis is left automatic.
        If dtpr.Rows.Count > 0 Then
            g.ChartAreas(0).AxisX.Minimum = 1
            g.ChartAreas(0).AxisX.Maximum = Vuelta
        End If
        g.ChartAreas(0).AxisX.Interval = IIf(Vuelta < 81, 1, Math.Round(Vuelta / 40))

        'Lineas de fondo
        g.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        g.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(Vuelta < 81, 1, Math.Round(Vuelta / 40))
        g.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        g.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        g.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        ' Letra del eje x
        g.ChartAreas(0).AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8)
        g.ChartAreas(0).AxisX.LabelStyle.Angle = -90


        ' Las leyendas las ponemos debajo del gráfico
        g.Legends(0).Docking = Windows.Forms.DataVisualization.Charting.Docking.Bottom
        g.Legends(0).Alignment = StringAlignment.Center
        g.Legends(0).BorderColor = Color.Black
        g.Legends(0).BorderWidth = 2
        g.Legends(0).BorderDashStyle = Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid

        'Transparencia
        g.ChartAreas(0).BackColor = Color.Transparent
        g.BackColor = Color.White

        g.BackSecondaryColor = Color.Gainsboro
        g.BackGradientStyle = Windows.Forms.DataVisualization.Charting.GradientStyle.LeftRight

        ' Doy valores a las series
        Dim colores() As Color = {Color.Red, Color.Blue, Color.Green, Color.Black, Color.Yellow, Color.LightGreen, _
                                  Color.Orange, Color.LightBlue, Color.Aqua, Color.Beige, Color.Violet, _
                                  Color.Tomato, Color.Tan, Color.SlateBlue, Color.SeaGreen, Color.Purple, Color.Pink, _
                                  Color.OrangeRed}
        g.Series.Clear()
        For piloto As Integer = 0 To pilotos.Count - 1
            driverID = pilotos(piloto)
            ' Añaadimos una serie para cada piloto
            Dim serie As New System.Windows.Forms.DataVisualization.Charting.Series
            serie.Name = driverID
            serie.XValueMember = "Vuelta"
            serie.YValueMembers = driverID
            serie.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Double
            serie.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
            serie.Color = colores(piloto Mod colores.Length)
            serie.BorderWidth = 3
            g.Series.Add(serie)
        Next
        g.DataSource = dtpr
        ' In batch mode the chart is saved and its form closed without being shown, and the file
        ' name is kept for fuel() to return.
        If modoBatch Then
            nombreArchivoSalvado = f.salvarGráfico()
            f.Close()
        Else
            f.Show()
        End If
    End Sub
    Private Sub bSalir_Click(sender As System.Object, e As System.EventArgs) Handles bSalir.Click
        Close()
    End Sub
    Public Function datosCarreraXml(tiempo As Double) As String
        ' This is cleared first so a value left from an earlier call is never returned.
        nombreArchivoSalvado = ""
        ' The field is stored before bTodo_Click runs, so the value is already in place when that
        ' handler executes.
        tiempoDemasiadoRápido = tiempo
        bTodo_Click(Nothing, Nothing)
        Return nombreArchivoSalvado
    End Function
End Class
