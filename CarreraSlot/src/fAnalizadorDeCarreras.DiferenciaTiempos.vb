Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports clCarreraSlot.logica

Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

    Private Sub bReplicador_Click(sender As System.Object, e As System.EventArgs) Handles bReplicador.Click


        Dim comandoVía As New OleDbCommand
        Dim daVueltas As New OleDbDataAdapter

        'Seleccionar del dataset

        comandoVía.Connection = Me.conexión


        Dim raceID As Integer = 0
        Dim piloto As String = ""
        Dim pilotos As New List(Of String)

        'Traer todos los detalles
        'Las carreras son las seleccionadas en el grid y si no hay niguna todas están en el dataset


        raceID = carreraActual()


        comandoVía.CommandText = "SELECT *  FROM RaceHistoryLap "
        comandoVía.CommandText += " WHERE RaceID = " & raceID
        comandoVía.CommandText += " ORDER BY DriverRaceTime ;"

        'Sacamos los datos de la carrera que es el primer item
        daVueltas.SelectCommand = comandoVía

        ' Fill appends to an existing table, so its rows are cleared first to keep laps from an
        ' earlier race out.
        If (Not ds.Tables("TablaVisor") Is Nothing) Then

            ds.Tables("TablaVisor").Rows.Clear()

        End If



        daVueltas.Fill(ds, "TablaVisor")

        ' The grid is unbound before Rows.Clear, which throws on a data-bound DataGridView.
        dbgVueltas.DataSource = Nothing

        dbgVueltas.Rows.Clear()
        dbgVueltas.Columns.Clear()

        For i As Integer = 0 To dbgVueltas.Columns.Count - 1
            dbgVueltas.Columns.Remove(0)
        Next

        dbgVueltas.DataSource = ds.Tables("TablaVisor")

        dbgVueltas.Refresh()


        Dim visor As New RepPCLAP
        visor.setDatosCarrera(ds.Tables("TablaVisor"))
        visor.Show()

    End Sub

    'Gráfica de Tiempos Totales
    Private Sub DifTiempos_Click(sender As System.Object, e As System.EventArgs) Handles DifTiempos.Click

        Dim comandoVía As New OleDbCommand
        Dim daVueltas As New OleDbDataAdapter

        'Seleccionar del dataset

        comandoVía.Connection = Me.conexión


        Dim raceID As Integer = 0
        Dim piloto As String = ""
        Dim pilotos As New List(Of String)


        'Traer todos los detalles
        'Las carreras son las seleccionadas en el grid y si no hay niguna todas están en el dataset

        raceID = carreraActual()


        'Comprobar primero que hay algún piloto seleccionado
        If Not dbgDetalles.CurrentRow Is Nothing Then

            piloto = dbgDetalles.CurrentRow.Cells("Piloto").Value

            ' Selected rows take precedence; if none are selected, only the current row's driver
            ' is used.
            If (dbgDetalles.SelectedRows.Count > 0) Then

                For v As Integer = 0 To dbgDetalles.SelectedRows.Count - 1

                    pilotos.Add(dbgDetalles.SelectedRows(v).Cells("Piloto").Value)

                Next

            Else

                pilotos.Add(piloto)

            End If

        Else

            ' With no current row, every driver listed in the detail grid is charted.
            For wPiloto As Integer = 0 To dbgDetalles.Rows.Count - 1

                pilotos.Add(dbgDetalles.Rows(wPiloto).Cells("Piloto").Value)

            Next

        End If

        ' The aliases Piloto, Vuelta and Tiempo are the column names segundaDiferenciaTiempos
        ' reads.
        comandoVía.CommandText = "SELECT RaceID , DriverID As Piloto, Lap as Vuelta, [Position] As Posición, DriverRaceTime As Tiempo  FROM RaceHistoryLap "


        If pilotos.Count > 0 Then

            'Seleccionar la carrera con los pilotos indicados
            comandoVía.CommandText += " WHERE RaceID = " & raceID & " AND DriverID IN ("

            'procesamos 
            For wl As Integer = 0 To pilotos.Count - 1

                Dim pilotoEnCurso As String = pilotos(wl)

                If wl > 0 Then
                    comandoVía.CommandText += ", "
                End If

                ' OleDb binds ? placeholders by position and ignores parameter names, so
                ' parameters must be added in the same order as the ? marks are written.
                comandoVía.CommandText += "? "
                comandoVía.Parameters.AddWithValue("@piloto" & wl, pilotoEnCurso)

            Next

            comandoVía.CommandText += " ) "

        Else

            'Selecciona la carrera y el piloto

            If Not dbgDetalles.CurrentRow Is Nothing Then
                comandoVía.CommandText += " WHERE RaceID = " & raceID & " AND DriverID = ? "
                comandoVía.Parameters.AddWithValue("@piloto", piloto)

            Else
                'Todas los pilotos de la carrera
                comandoVía.CommandText += " WHERE RaceID = " & raceID

            End If


        End If

        comandoVía.CommandText += " ORDER BY DriverID, Lap ;"

        'Sacamos los datos de la carrera que es el primer item


        daVueltas.SelectCommand = comandoVía

        If (Not ds.Tables("Datos") Is Nothing) Then

            ' The table is removed rather than cleared so that Fill rebuilds it with exactly this
            ' query's aliased columns.
            ds.Tables.Remove("Datos")

        End If
        daVueltas.Fill(ds, "Datos")
        Dim dtDatos As DataTable = ds.Tables("Datos")
        ' With no driver listed the query returned every driver of the race, and they are charted.
        If pilotos.Count = 0 Then pilotos = pilotosDeLasFilas(dtDatos)

        ' Select() with no filter returns every row of the table.
        Me.segundaDiferenciaTiempos(dtDatos.Select(), pilotos, False)


        Return


    End Sub


    ''' <summary>
    ''' Builds one row per lap and one Double column per driver, then replaces each time with
    ''' seconds behind the fastest driver on that lap.
    ''' </summary>
    Private Sub segundaDiferenciaTiempos(filas As DataRow(), pilotos As List(Of String), soloSalvar As Boolean)
        'Cargamos los datos en un array para cada piloto

        Dim datosSeries As New DataTable()
        Dim filasAAgregar As IEnumerable(Of DataRow)

        Dim diferenciaDeTiempoMáxima As Double = 0
        Dim diferenciaDeTiempoMínima As Double = Double.MaxValue
        Dim vueltaEnProceso As Integer = -1

        'Bucles de pilotos
        'ciclo de vueltas
        'El tiempo de referencia
        'Salvar datos de referencia

        Dim tiempoReferencia As Double
        Dim nuevaFila As DataRow = Nothing
        Dim tFilaEnProceso As Double

        datosSeries.Columns.Add("Vuelta")
        'Generar una columna para cada piloto

        For Each nombrePiloto As String In pilotos

            ' One column per driver, named with the driver's name; a repeated name in pilotos
            ' would clash with an existing column.
            datosSeries.Columns.Add(New DataColumn(nombrePiloto, Type.GetType("System.Double")))

        Next

        'Generar la secuencia de registros ordenados por vuelta
        filasAAgregar = filas.OrderBy(Function(ro) ro("Vuelta"))

        'Crear una fila
        For Each filaActual As DataRow In filasAAgregar

            ' Rows are sorted by Vuelta, so each lap's rows are adjacent and one table row is
            ' started per distinct lap; the -1 start means the first row always opens a lap.
            If (filaActual.Item("Vuelta") <> vueltaEnProceso) Then
                vueltaEnProceso = filaActual.Item("Vuelta")
                nuevaFila = datosSeries.NewRow
                nuevaFila.Item("Vuelta") = vueltaEnProceso
                datosSeries.Rows.Add(nuevaFila)
            End If

            tFilaEnProceso = filaActual.Item("Tiempo")
            ' The value in Piloto selects the column, so it must match a name in pilotos exactly,
            ' or no column is found for this driver.
            nuevaFila.Item(filaActual.Item("Piloto")) = tFilaEnProceso

            If (diferenciaDeTiempoMáxima < tFilaEnProceso) Then
                diferenciaDeTiempoMáxima = tFilaEnProceso
            End If

            If (diferenciaDeTiempoMínima > tFilaEnProceso) Then
                diferenciaDeTiempoMínima = tFilaEnProceso
            End If

        Next

        ' The raw-time range found above is discarded; the Y-axis range comes only from the
        ' differences, where the fastest driver is always 0.
        diferenciaDeTiempoMáxima = 0
        diferenciaDeTiempoMínima = Double.MaxValue


        'Calculamos las diferencias de tiempo para cada 
        For Each filaActual As DataRow In datosSeries.Rows


            'Buscamos el piloto más rápido
            tiempoReferencia = Double.MaxValue

            For Each nombrePiloto As String In pilotos

                ' A cell is empty when that driver has no row for this lap; empty cells are
                ' skipped both when finding the fastest time and when computing differences, and
                ' stay empty.
                If filaActual.Item(nombrePiloto) IsNot DBNull.Value Then
                    ' The reference is the smallest cumulative DriverRaceTime on this lap; with
                    ' 62.40 and 63.15 the results are 0 and 0.75.
                    If (tiempoReferencia > filaActual.Item(nombrePiloto)) Then
                        tiempoReferencia = filaActual.Item(nombrePiloto)
                    End If
                End If

            Next

            'Calculamos diferencias de tiempo
            For Each nombrePiloto As String In pilotos

                If filaActual.Item(nombrePiloto) IsNot DBNull.Value Then

                    filaActual.Item(nombrePiloto) = Math.Round(filaActual.Item(nombrePiloto) - tiempoReferencia, 2)
                    tFilaEnProceso = filaActual.Item(nombrePiloto)

                    If (diferenciaDeTiempoMáxima < tFilaEnProceso) Then
                        diferenciaDeTiempoMáxima = tFilaEnProceso
                    End If

                    If (diferenciaDeTiempoMínima > tFilaEnProceso) Then
                        diferenciaDeTiempoMínima = tFilaEnProceso
                    End If
                End If

            Next

        Next

        datosSeries.TableName = "DatosCalculados"
        Me.dbgVueltas.DataSource = Nothing
        Me.dbgVueltas.Rows.Clear()

        Me.dbgVueltas.Columns.Clear()
        For i As Integer = 0 To Me.dbgVueltas.Columns.Count - 1
            Me.dbgVueltas.Columns.Remove(0)
        Next

        Me.dbgVueltas.Refresh()
        Me.dbgVueltas.DataSource = datosSeries

        '-----------------------
        'Abrir gráfico pasándole la tabla

        Dim nombrePilotos As String

        ' With no driver the title names none and the chart is empty.
        nombrePilotos = If(pilotos.Count > 0, pilotos(0), "")

        For l2 As Integer = 1 To pilotos.Count - 1
            nombrePilotos = nombrePilotos & ", " & pilotos(l2)
        Next
        If Not carreraAMostrar Is Nothing Then
            nombrePilotos = carreraAMostrar.nombre & " - " & "Diferencia de tiempos de " & nombrePilotos
        Else

            nombrePilotos = "Diferencia de tiempos de " & nombrePilotos

        End If


        Dim fgraph As New fGraficos(nombrePilotos, Nothing)

        Dim graph As Chart = fgraph.dameElChart()

        graph.Text = "Tiempos totales"
        ' With no lap found the bounds keep their start values, so the axes are left automatic.
        If datosSeries.Rows.Count > 0 Then
            'Mostrar la diferencia de los tiempos de la vuelta
            graph.ChartAreas(0).AxisY.Minimum = Math.Floor(diferenciaDeTiempoMínima)
            graph.ChartAreas(0).AxisY.Maximum = Math.Ceiling(diferenciaDeTiempoMáxima)

            ' Reversed so the fastest driver (0) sits at the top and drivers further behind fall
            ' lower.
            graph.ChartAreas(0).AxisY.IsReversed = True

            graph.ChartAreas(0).AxisX.Minimum = 1
            ' After the loop vueltaEnProceso holds the highest lap number, because rows were taken
            ' in lap order.
            graph.ChartAreas(0).AxisX.Maximum = vueltaEnProceso
        End If
        ' One label per lap up to 80 laps; above that about 40 labels, e.g. 120 laps gives an
        ' interval of 3.
        graph.ChartAreas(0).AxisX.Interval = IIf(vueltaEnProceso < 81, 1, Math.Round(vueltaEnProceso / 40))
        graph.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        graph.ChartAreas(0).AxisX.MajorGrid.Interval = IIf(vueltaEnProceso < 81, 1, Math.Round(vueltaEnProceso / 40))
        graph.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Dash
        graph.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.LightGray
        graph.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.LightGray

        graph.ChartAreas(0).AxisX.LabelStyle.Font = New Font("Arial", 8)
        graph.ChartAreas(0).AxisX.LabelStyle.Angle = -90

        '------------------------------
        'Modificar la leyenda
        '------------------------------

        graph.Legends(0).Docking = Docking.Bottom
        graph.Legends(0).Alignment = StringAlignment.Center
        graph.Legends(0).BorderColor = Color.Black
        graph.Legends(0).BorderWidth = 2
        graph.Legends(0).BorderDashStyle = ChartDashStyle.Solid

        '---------------------------------------
        'La grafica puede quedar bonita
        '----------------------------------------
        graph.ChartAreas(0).BackColor = Color.Transparent
        graph.BackColor = Color.White
        graph.BackSecondaryColor = Color.Gainsboro
        graph.BackGradientStyle = GradientStyle.LeftRight

        '-------------------------------------
        'Añadimos las series
        '-------------------------------------

        graph.Series.Clear()


        Dim nombre As String

        Dim serie As Series
        ' Colours are assigned by driver position; the list has 18 entries, which repeat for more
        ' drivers.
        Dim colores() As Color = {Color.Red, Color.Blue, Color.Green, Color.Black, Color.Yellow, Color.LightGreen, Color.Orange, _
                            Color.LightBlue, Color.Aqua, Color.Beige, Color.Violet, _
                            Color.Tomato, Color.Tan, Color.SlateBlue, _
                            Color.SeaGreen, Color.Purple, Color.Pink, Color.OrangeRed}
        For j As Integer = 0 To pilotos.Count - 1

            nombre = pilotos(j)
            serie = New Series

            serie.Name = nombre
            serie.XValueMember = "Vuelta"
            ' The series reads the column whose name equals the driver's name, created above.
            serie.YValueMembers = nombre
            serie.YValueType = ChartValueType.Double
            serie.ChartType = SeriesChartType.Line
            serie.Color = colores(j Mod colores.Length)
            serie.BorderWidth = 3
            graph.Series.Add(serie)

        Next


        'Mostrar el chart
        graph.DataSource = datosSeries


        '-----------------------

        fgraph.Show()

    End Sub


End Class
