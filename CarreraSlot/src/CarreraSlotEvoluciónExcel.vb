' Builds an Excel workbook through COM interop that shows how a slot-car competition developed
' over its Kedadas, as tables of positions, points, cumulative points and laps, each with a line
' chart beside it. The public entry stores the competition, configuration, scoring list and colour
' set in fields that every helper reads, so they must be assigned before any sheet is drawn.
' hojaEvoluciónCompetición stacks the tables on one sheet: mostrarTabla or mostrarTablaVueltas
' write each table, coloresDatos and bordesMarco format it, and gráficoTabla embeds the chart. A
' per-driver region builds one sheet per driver in the same way, using mostrarFila and
' gráficoFila. Errors from any step end in one message box in the entry method.
Imports clCarreraSlot.logica

Public Class CarreraSlotEvoluciónExcel

    ''' <summary>
    ''' Scoring list taken from the competition on each export; it is passed to every call that
    ''' turns results into points.
    ''' </summary>
    Private puntuacion As List(Of Integer)
    ''' <summary>
    ''' Supplies the fill colours resaltado (headers and titles) and linea1/linea2 (alternating data
    ''' rows); the entry method replaces it with the loaded set.
    ''' </summary>
    Private colorE As New ColoresExcel
    ''' <summary>
    ''' Set by the entry method and read by every helper for nKedadas, dias and the data lists, so
    ''' helpers cannot run before it is assigned.
    ''' </summary>
    Private competición As Competicion
    Private conf As Configuracion
    Private modoFinales As Boolean = False
    ''' <summary>
    ''' When True, mostrarTablaVueltas lists the drivers from listaPilotosSemis and heads each
    ''' column with the day's nKedada instead of 1..n; it starts as False.
    ''' </summary>
    Private campeonato As Boolean = False

#Region "EVOLUCIÓN COMPETICIÓN"
    ''' <summary>
    ''' Dada una competición, crea un libro excel
    ''' y vuelca ahí los datos sobre la evolución de la competición
    ''' </summary>
    Public Sub evoluciónCOMPETICIÓN(ByVal c As Competicion, ByVal config As Configuracion, ByVal ruta As String)

        ' Every exception here, including the two checks below and any COM failure while drawing,
        ' ends in the Catch and becomes a message box; nothing reaches the caller, and a failure
        ' partway leaves the half-built workbook open.
        Try

            If c Is Nothing Then
                Throw New Exception("No hay ninguna competición.")
            End If

            If config Is Nothing Then
                Throw New Exception("No hay datos de la configuración.")
            End If

            ' The fields must be set before hojaEvoluciónCompetición runs, because it and every
            ' table and chart helper read competición and conf rather than taking them as
            ' parameters.
            competición = c
            conf = config
            Dim myApp As Microsoft.Office.Interop.Excel.Application
            Dim oWB As Microsoft.Office.Interop.Excel.Workbook

            ' CreateObject starts a new Excel instance through late binding; making it visible
            ' lets the user watch the workbook being filled.
            myApp = CreateObject("Excel.Application")
            myApp.Visible = True

            oWB = myApp.Workbooks.Add

            ' The scoring list and colours are loaded before drawing because every points table
            ' and every formatted range depend on them.
            puntuacion = c.dameLaPuntuación
            colorE = ColoresExcel.cargarColoresExcel()
            Me.hojaEvoluciónCompetición(oWB)

            ' Handing control to the user keeps Excel and the unsaved workbook open after this
            ' method returns.
            myApp.UserControl = True

        Catch ex As Exception
            ' The outer and inner messages are joined with no separator; without an inner
            ' exception only the outer message is shown.
            Dim s As String = ""
            If ex.InnerException IsNot Nothing Then
                s = ex.InnerException.Message
            End If
            MessageBox.Show(ex.Message & s, "ERROR")
        End Try

    End Sub

    ''' <summary>
    ''' Each block writes a bold caption in row fila-1, a table starting at row fila with driver
    ''' names in column C and one column per Kedada, and usually a chart to its right. Block k
    ''' starts at 6 + (n+4)*k, where n is the length of the latest list. With 10 drivers the starts
    ''' are rows 6, 20, 34, 48, so a table ending at row 16 leaves rows 17 and 18 empty before the
    ''' next caption in row 19.
    ''' </summary>
    Private Sub hojaEvoluciónCompetición(ByVal oWB As Microsoft.Office.Interop.Excel.Workbook)

        Dim fila As Integer
        Dim col As Integer
        Dim lPA As List(Of Object)

        ' Counts the embedded charts on this new sheet so that each call can pass the name the
        ' sheet will give the chart; it is raised only after a chart is really drawn.
        Dim ngrafico As Integer = 1

        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oRng As Microsoft.Office.Interop.Excel.Range

        oSheet = oWB.Worksheets.Add()
        oSheet.Name = "Evolución"

        ' TITULO
        oSheet.Cells(2, 2) = competición.nombre
        ' The title spans from B to column nKedadas+15; with 12 Kedadas that is Columna(27) =
        ' "AA", wide enough to cover the table and the chart beside it.
        oRng = oSheet.Range("B2:" & Columna(10 + competición.nKedadas + 5) & "2")

        With oRng
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, _
                              Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, _
                              Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)
        End With

        'POSICIONES
        '----------------------------------------------------------------------------------------------------------
        fila = 6
        col = 3
        oSheet.Cells(fila - 1, col) = "POSICIONES"
        oSheet.Cells(fila - 1, col).Font.Bold = True
        ' Each element is read by mostrarTabla as a pair: element 0 is the driver name and element
        ' 1 an indexable set of per-Kedada values.
        lPA = competición.listaDePosiciones(competición.nKedadas)
        ' Zeros are hidden here (mostrarCeros False), so a Kedada without a position shows as an
        ' empty cell.
        Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas, False)
        ' The value axis is reversed so that position 1 is drawn at the top of the chart.
        Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas, "Posiciones", "Chart " + ngrafico.ToString, True)
        ngrafico = ngrafico + 1

        'PUNTOS
        '----------------------------------------------------------------------------------------------------------
        fila = 6 + lPA.Count + 4
        col = 3
        oSheet.Cells(fila - 1, col) = "PUNTOS"
        oSheet.Cells(fila - 1, col).Font.Bold = True
        oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 5) & (fila - 1).ToString).Merge()
        ' This block has no chart, so ngrafico is not raised and the next chart is still "Chart
        ' 2".
        lPA = competición.listaDePuntos(puntuacion, conf.puntosPorPole, competición.nKedadas)
        Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas, False)

        'ACUMULADO
        '----------------------------------------------------------------------------------------------------------
        fila = 6 + (lPA.Count + 4) * 2
        col = 3
        oSheet.Cells(fila - 1, col) = "ACUMULADO"
        oSheet.Cells(fila - 1, col).Font.Bold = True
        oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 5) & (fila - 1).ToString).Merge()
        ' Cumulative totals keep zeros visible (True), so a driver who has not scored yet shows 0
        ' rather than a gap.
        lPA = competición.listaAcumuladoDePuntos(puntuacion, conf.puntosPorPole)
        Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas, True)
        Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas, "Acumulado", "Chart " + ngrafico.ToString)
        ngrafico = ngrafico + 1

        'POSICIONES POR ACUMULADO
        '----------------------------------------------------------------------------------------------------------
        fila = 6 + (lPA.Count + 4) * 3
        col = 3
        oSheet.Cells(fila - 1, col) = "POSICIONES POR ACUMULADO"
        oSheet.Cells(fila - 1, col).Font.Bold = True
        oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 5) & (fila - 1).ToString).Merge()
        ' Positions are recomputed from the cumulative list, so this table ranks drivers by
        ' running total after each Kedada.
        lPA = competición.listaPosicionesAPartirDeAcumuladoDePuntos(competición.listaAcumuladoDePuntos(puntuacion, conf.puntosPorPole))
        Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas, True)
        Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas, "Posiciones por acumulado", "Chart " + ngrafico.ToString, True)
        ngrafico = ngrafico + 1

        ' In modofinales the four blocks below are skipped, but the laps block still uses slot 8,
        ' which leaves the space of slots 4 to 7 empty on the sheet.
        If Not competición.modofinales Then

            'ACUMULADO MENOS PEORES
            '----------------------------------------------------------------------------------------------------------
            fila = 6 + (lPA.Count + 4) * 4
            col = 3
            oSheet.Cells(fila - 1, col) = "ACUMULADO MENOS PEORES"
            oSheet.Cells(fila - 1, col).Font.Bold = True
            oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 10) & (fila - 1).ToString).Merge()
            ' conf.resultadosAQuitar is handed to the competition, which decides which results to
            ' drop.
            lPA = competición.listaAcumuladoDePuntosMenosPeores(puntuacion, conf.puntosPorPole, conf.resultadosAQuitar)
            Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas, True)
            Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas, "Acumulado menos peores", "Chart " + ngrafico.ToString)
            ngrafico = ngrafico + 1

            'ACUMULADO MENOS PEORES version 2
            '----------------------------------------------------------------------------------------------------------
            fila = 6 + (lPA.Count + 4) * 5
            col = 3
            oSheet.Cells(fila - 1, col) = "ACUMULADO MENOS PEORES. VERSIÓN 2"
            oSheet.Cells(fila - 1, col).Font.Bold = True
            oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 10) & (fila - 1).ToString).Merge()
            lPA = competición.listaAcumuladoDePuntosMenosPeoresVersion2(puntuacion, conf.puntosPorPole, conf.resultadosAQuitar)
            ' Version 2 has nKedadas - resultadosAQuitar columns; for example 12 Kedadas with 2
            ' removed gives 10 columns. Because that count differs from nKedadas, mostrarTabla
            ' skips blanking annulled days for this table.
            Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas - conf.resultadosAQuitar, True)
            Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas - conf.resultadosAQuitar, "Acumulado menos peores V2", "Chart " + ngrafico.ToString)
            ngrafico = ngrafico + 1

            'POSICIONES POR ACUMULADO MENOS PEORES version 2
            '----------------------------------------------------------------------------------------------------------
            fila = 6 + (lPA.Count + 4) * 6
            col = 3
            oSheet.Cells(fila - 1, col) = "POSICIONES POR ACUMULADO MENOS PEORES. VERSIÓN 2"
            oSheet.Cells(fila - 1, col).Font.Bold = True
            oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 10) & (fila - 1).ToString).Merge()
            lPA = competición.listaPosicionesAPartirDeAcumuladoDePuntos(competición.listaAcumuladoDePuntosMenosPeoresVersion2(puntuacion, conf.puntosPorPole, conf.resultadosAQuitar))
            Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas - conf.resultadosAQuitar, True)
            Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas - conf.resultadosAQuitar, "Posiciones por acumulado menos peores V2", "Chart " + ngrafico.ToString, True)
            ngrafico = ngrafico + 1

            'VUELTAS RAPIDAS EN POLE
            '----------------------------------------------------------------------------------------------------------
            fila = 6 + (lPA.Count + 4) * 7
            col = 3
            oSheet.Cells(fila - 1, col) = "VUELTAS RÁPIDAS EN POLE"
            oSheet.Cells(fila - 1, col).Font.Bold = True
            oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 5) & (fila - 1).ToString).Merge()
            lPA = competición.listaVueltasRápidasPoles
            ' mostrarTabla returns True when no numeric value was nonzero; the chart and the
            ' counter increase happen only otherwise, so the chart names stay in step.
            If Not Me.mostrarTabla(oSheet, fila, col, lPA, competición.nKedadas, False) Then
                Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas, "Vueltas rápidas en pole", "Chart " + ngrafico.ToString, True)
                ngrafico = ngrafico + 1
            End If

        End If

        'TOTAL DE VUELTAS REALIZADAS
        '----------------------------------------------------------------------------------------------------------
        fila = 6 + (lPA.Count + 4) * 8
        col = 3
        oSheet.Cells(fila - 1, col) = "TOTAL DE VUELTAS REALIZADAS EN CARRERA"
        oSheet.Cells(fila - 1, col).Font.Bold = True
        oSheet.Range(Columna(col) & (fila - 1).ToString & ":" & Columna(col + 8) & (fila - 1).ToString).Merge()
        ' This table builds its own driver list and adds TOTAL and DIF columns after the Kedada
        ' columns.
        Me.mostrarTablaVueltas(oSheet, fila, col)
        ' desplazamiento 2 moves the chart two columns further right so that it clears the TOTAL
        ' and DIF columns; the value axis is not reversed because more laps should plot higher.
        Me.gráficoTabla(oSheet, fila, col, lPA.Count, competición.nKedadas, "Total de vueltas realizadas en carrera", "Chart " + ngrafico.ToString, False, 2)
        ngrafico = ngrafico + 1

        ' Auto-fits every column of the sheet once all blocks are written, so widths reflect the
        ' widest value in any table.
        oSheet.Range("A1:IV65536").EntireColumn().AutoFit()

    End Sub

    Private Sub gráficoTabla(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                            ByVal filaCom As Integer, ByVal colCom As Integer, _
                            ByVal cuantosPilotos As Integer, ByVal cuantasKedadas As Integer, _
                            ByVal titulo As String, ByVal nombreGrafico As String, Optional ByVal invertirEjeValores As Boolean = False, _
                            Optional ByVal desplazamiento As Integer = 0)

        With oSheet

            Dim oRngC As Microsoft.Office.Interop.Excel.Range
            ' The source covers the data rows only: from column colCom (names) across
            ' cuantasKedadas more columns (values), without the header row of Kedada numbers.
            oRngC = oSheet.Range(Columna(colCom) & (filaCom + 1).ToString & ":" & Columna(colCom) & (filaCom + cuantosPilotos).ToString).Resize(, cuantasKedadas + 1)

            Dim chart As Microsoft.Office.Interop.Excel.Chart
            Dim s As Microsoft.Office.Interop.Excel.Series
            Dim i As Integer

            ' Charts.Add on the workbook creates a chart sheet; Location below moves it onto the
            ' worksheet as an embedded object.
            chart = oSheet.Parent.Charts.Add

            ' PlotBy xlRows makes one line series per driver row, and the seventh argument turns
            ' the legend on.
            chart.ChartWizard(oRngC, Microsoft.Office.Interop.Excel.XlChartType.xlLine, , Microsoft.Office.Interop.Excel.XlRowCol.xlRows, , , True)

            ' En el libro me pide leyendas, en uno no
            s = chart.SeriesCollection(1)
            ' The X values are the Kedada numbers from the header row, from column colCom+1 to
            ' colCom+cuantasKedadas.
            s.XValues = oSheet.Range(Columna(colCom + 1) & filaCom.ToString & ":" & Columna(colCom + cuantasKedadas) & filaCom.ToString)

            ' Each series is named from the driver cell of its row, so the legend shows driver
            ' names.
            For i = 1 To cuantosPilotos
                chart.SeriesCollection(i).Name = oSheet.Cells(filaCom + i, colCom).value
            Next i

            ' Reversing the plot order puts low values at the top, which suits positions (1 is
            ' best).
            chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).ReversePlotOrder = invertirEjeValores

            chart.Location(Microsoft.Office.Interop.Excel.XlChartLocation.xlLocationAsObject, oSheet.Name)

            Dim oShp As Microsoft.Office.Interop.Excel.Shape
            ' The shape is found by name, so nombreGrafico must equal the name the sheet gives the
            ' embedded chart. The callers count "Chart 1", "Chart 2"... in creation order and
            ' raise the counter only after a chart is actually placed.
            oShp = oSheet.Shapes.Item(nombreGrafico)
            ' The chart starts one row above the caption and ends at the top of the row below the
            ' last driver; with colCom 3 and 12 Kedadas the table ends at column 15 and the chart
            ' starts at column 17.
            oShp.Top = oSheet.Rows(filaCom - 2).Top
            oShp.Left = oSheet.Columns(colCom + cuantasKedadas + 2 + desplazamiento).Left
            oShp.Height = oSheet.Rows(filaCom + cuantosPilotos + 1).Top - oShp.Top

            oShp = Nothing

        End With

    End Sub

    ''' <summary>
    ''' Writes a table whose header row holds "PILOTO" and the numbers 1..cuantasKedadas, then one
    ''' row per list element, followed by position labels, stripes and borders. It returns True only
    ''' when no numeric value in the table was nonzero, which callers use to decide whether a chart
    ''' is worth drawing.
    ''' </summary>
    Private Function mostrarTabla(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                          ByVal filaCom As Integer, ByVal colCom As Integer, _
                          ByVal lpA As List(Of Object), ByVal cuantasKedadas As Integer, _
                         Optional ByVal mostrarCeros As Boolean = True) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim lP As Object
        Dim dato As Object
        Dim cPilotos As Integer
        Dim out As Boolean = True
        Dim mostrarFinal As Boolean = True

        ' These exceptions are not caught here, so they stop the whole sheet and reach the message
        ' box of the entry method.
        If cuantasKedadas = 0 Then
            Throw New Exception("No hay Kedadas que mostrar.")
        End If

        cPilotos = lpA.Count
        If cPilotos = 0 Then
            Throw New Exception("Nadie ha corrido esta competición.")
        End If

        ' Annulled days are blanked only when the table has a column for every Kedada, since
        ' column k is then matched to competición.dias(k).
        If cuantasKedadas = competición.nKedadas Then
            mostrarFinal = True
        Else
            mostrarFinal = False
        End If

        ' cabeceras tabla
        '-----------------------
        oSheet.Cells(filaCom, colCom) = "PILOTO"

        oSheet.Cells(filaCom, colCom).Font.Bold = True
        For i = 1 To cuantasKedadas
            oSheet.Cells(filaCom, colCom + i) = i
        Next i

        ' datos
        '---------------
        i = 1
        For Each lP In lpA

            oSheet.Cells(filaCom + i, colCom) = lP(0)

            j = colCom + 1 'es la primera columna de datos
            For k = 0 To cuantasKedadas - 1

                dato = lP(1)(k)

                'si es cadena numérica -> la pasamos a número, si no, la dejamos como cadena
                If IsNumeric(dato) Then

                    ' The nonzero check runs before any blanking, so a value later hidden by 8889,
                    ' by an annulled day or by mostrarCeros still makes the result False.
                    If dato <> 0 Then
                        out = False
                    End If

                    ' The value 8889 is always written as an empty cell, and so is zero when
                    ' mostrarCeros is False; non-numeric values are also written as empty.
                    If (dato = 0 And mostrarCeros = False) Or dato = 8889 Then
                        dato = ""
                    End If

                    If mostrarFinal And competición.dias(k).anulada Then
                        dato = ""
                    End If

                Else
                    dato = ""
                End If

                oSheet.Cells(filaCom + i, j) = dato

                j = j + 1
            Next k

            i = i + 1

        Next

        ' The position labels "1º", "2º"... in column colCom-1 follow row order only; they are
        ' right as ranks only if the list arrives sorted.
        Call coloresDatos(cPilotos, filaCom + 1, oSheet, colCom - 1, colCom + cuantasKedadas)
        ' The header range and the data range both run from the position column to the last Kedada
        ' column, so borders cover the labels added by coloresDatos.
        Call Me.bordesMarco(oSheet, Columna(colCom - 1) + filaCom.ToString & ":" & Columna(colCom + cuantasKedadas) + filaCom.ToString, _
                 Columna(colCom - 1) + (filaCom + 1).ToString & ":" & Columna(colCom + cuantasKedadas) + (filaCom + cPilotos).ToString)

        Return out

    End Function

    ''' <summary>
    ''' Builds the laps table: names in colCom, one column per day in competición.dias, then TOTAL
    ''' and DIF formulas; it then sorts the rows by TOTAL and adds ranks, stripes and borders. Day
    ''' columns are filled in the order of competición.dias, so the headers 1..nKedadas match only
    ''' if dias holds nKedadas days in order.
    ''' </summary>
    Private Sub mostrarTablaVueltas(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                          ByVal filaCom As Integer, ByVal colCom As Integer)

        ' RECOGER LOS PILOTOS
        '----------------------------------------------------------------------------
        Dim lVueltas As List(Of Object)
        Dim i As Integer
        Dim j As Integer
        Dim piloto As String
        Dim totalVueltas As Double
        Dim lPilotos As List(Of String)

        If campeonato Then
            lPilotos = competición.listaPilotosSemis
        Else
            lPilotos = competición.listaPilotos
        End If

        Dim cPilotos As Integer = lPilotos.Count
        Dim cuantasKedadas As Integer = competición.nKedadas

        ' mostrar cabeceras
        For i = 1 To cuantasKedadas

            If campeonato Then
                oSheet.Cells(filaCom, colCom + i) = competición.dias(i - 1).nKedada
            Else
                oSheet.Cells(filaCom, colCom + i) = i
            End If
        Next i

        oSheet.Cells(filaCom, colCom) = "PILOTO"
        oSheet.Cells(filaCom, colCom + cuantasKedadas + 1) = "TOTAL"
        oSheet.Cells(filaCom, colCom + cuantasKedadas + 2) = "DIF."

        ' mostrar la lista de pilotos
        i = 1
        ' Names are written first and read back from the cells in the day loop, so the cell text
        ' is the lookup key.
        For Each piloto In lPilotos
            oSheet.Cells(filaCom + i, colCom) = piloto
            i = i + 1
        Next

        Dim diaKedada As Kedada

        j = colCom + 1
        For Each diaKedada In competición.dias

            ' calcularTotalVueltas returns (name, laps) pairs that buscaVueltasDelPiloto searches.
            lVueltas = diaKedada.calcularTotalVueltas(competición)

            For i = 1 To cPilotos

                ' si está anulada, no se busca nada y se deja vacía
                If diaKedada.anulada Then
                    oSheet.Cells(filaCom + i, j) = ""

                Else

                    ' Laps are filled only when the day has a detalleCarrera or the competition is
                    ' in campeonato or finales mode; otherwise the cells stay empty. Not binds to
                    ' the Is Nothing test alone.
                    If Not diaKedada.detalleCarrera Is Nothing Or competición.modoCampeonato Or competición.modofinales Then

                        ' localizamos al piloto por su nombre (celda del eje x) en los datos que nos quedan
                        piloto = oSheet.Cells(filaCom + i, colCom).Value

                        ' A driver not found returns 0, and only values above 0 are written, so
                        ' missing drivers and drivers with zero laps both show as empty cells with
                        ' the 0.00 format.
                        totalVueltas = Me.buscaVueltasDelPiloto(lVueltas, piloto)

                        ' formato a la celda para que muestre 2 decimales
                        oSheet.Cells(filaCom + i, j).NumberFormat = "0.00"

                        'si ha dado algún resultado insertarlo en la posición
                        If totalVueltas > 0 Then oSheet.Cells(filaCom + i, j) = totalVueltas

                    End If

                End If

            Next i

            j = j + 1

        Next

        'total
        Dim total As Microsoft.Office.Interop.Excel.Range = oSheet.Range(Columna(colCom + cuantasKedadas + 1) + (filaCom + 1).ToString, Columna(colCom + cuantasKedadas + 1) + (filaCom + 1).ToString).Resize(cPilotos)
        total.NumberFormat = "0.00"
        total.Formula = "=SUM(" & Columna(colCom + 1) & (filaCom + 1).ToString & ":" & Columna(colCom + cuantasKedadas) & (filaCom + 1).ToString & ")"

        ' dif con el lider
        total = oSheet.Range(Columna(colCom + cuantasKedadas + 2) + (filaCom + 1).ToString, Columna(colCom + cuantasKedadas + 2) + (filaCom + 1).ToString).Resize(cPilotos)
        total.NumberFormat = "0.00"
        ' DIF is the first data row's total (absolute $P$101 in the example) minus the row's own
        ' total (relative P101).
        total.Formula = "=$" & Columna(colCom + cuantasKedadas + 1) & "$" & (filaCom + 1).ToString & "-" & Columna(colCom + cuantasKedadas + 1) & (filaCom + 1).ToString

        With oSheet

            'mostrando el resultado en orden
            total = .Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + cuantasKedadas + 2) & (filaCom + cPilotos).ToString)
            ' The sorted range includes the header row, declared with xlYes; the key is column
            ' cuantasKedadas+2 of the range, which is TOTAL, in descending order. After the sort
            ' the absolute DIF reference points at the row with the highest total, so DIF becomes
            ' the gap to the leader.
            total.Sort(total.Columns(cuantasKedadas + 2), Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, , , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, , , Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes, , , Microsoft.Office.Interop.Excel.XlSortOrientation.xlSortColumns, Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin, Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal, Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal, Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

            ' color de las columnas de posición
            Call coloresDatos(cPilotos, filaCom + 1, oSheet, colCom - 1, colCom + cuantasKedadas + 2)

            'Bordes
            Call Me.bordesMarco(oSheet, Columna(colCom - 1) + filaCom.ToString & ":" & Columna(colCom + cuantasKedadas + 2) + filaCom.ToString, _
                     Columna(colCom - 1) + (filaCom + 1).ToString & ":" & Columna(colCom + cuantasKedadas + 2) + (filaCom + cPilotos).ToString)

        End With

    End Sub

    ''' <summary>
    ''' Returns the laps of the first pair whose name matches piloto by String.CompareTo, or 0 when
    ''' there is no match.
    ''' </summary>
    Private Function buscaVueltasDelPiloto(ByVal lVueltas As List(Of Object), ByVal piloto As String) As Double

        Dim par As Object
        Dim p As String
        Dim v As Double

        For Each par In lVueltas
            p = par(0)
            v = par(1)
            If p.CompareTo(piloto) = 0 Then

                Return v

            End If
        Next

        Return 0

    End Function

    ''' <summary>
    ''' Turns a 1-based column number into letters: 1→A, 26→Z, 27→AA, 52→AZ. Only two letters are
    ''' built, so the result is right for 1 to 702 (ZZ).
    ''' </summary>
    Private Function Columna(ByVal c As Integer) As String

        Dim i As Integer
        Dim j As Integer
        Dim s As String = ""

        c = c - 1
        i = c \ 26
        j = c Mod 26

        If i > 0 Then s = Chr(64 + i)

        Return s & Chr(65 + j)

    End Function

    ''' <summary>
    ''' Formats the header range as bold with the resaltado fill, thin inner borders and a thick
    ''' outline. The data range gets the same borders and font but no fill, so the stripes set
    ''' earlier by coloresDatos remain.
    ''' </summary>
    Private Sub bordesMarco(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal sCab As String, ByVal sDat As String)

        ' bordes
        Dim myRange As Microsoft.Office.Interop.Excel.Range = oSheet.Range(sCab)

        myRange.Font.Bold = True
        myRange.Font.Size = 10
        myRange.Interior.Color = colorE.resaltado
        myRange.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        myRange.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        myRange.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)

        myRange = Nothing

        ' data

        myRange = oSheet.Range(sDat)
        myRange.Font.Bold = True
        myRange.Font.Size = 10

        myRange.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        myRange.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin

        myRange.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)

        myRange = Nothing

    End Sub

    ''' <summary>
    ''' For nFilas rows starting at filaOri, centres column oCol and fills the row from oCol to dCol
    ''' with linea1 on the first row and then every other row, and linea2 on the rest. When pos is
    ''' True it also writes the ranks "1º", "2º"... in column oCol.
    ''' </summary>
    Private Sub coloresDatos(ByVal nFilas As Integer, ByVal filaOri As Integer, _
                     ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                     ByVal oCol As Integer, ByVal dCol As Integer, Optional ByVal pos As Boolean = True)

        Dim rCol As String = Columna(oCol)
        Dim hCol As String = Columna(dCol)

        Dim i As Integer

        For i = 0 To nFilas - 1
            If pos Then oSheet.Cells(filaOri + i, oCol) = Format(i + 1, "0") + "º"
            oSheet.Cells(filaOri + i, oCol).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

            With oSheet.Range(rCol & (filaOri + i).ToString & ":" & hCol & (filaOri + i).ToString)
                If i Mod 2 = 0 Then
                    .Interior.Color = colorE.linea1
                Else
                    .Interior.Color = colorE.linea2
                End If
            End With
        Next i

    End Sub

#End Region

#Region "EVOLUCIÓN PILOTOS"
    ''' <summary>
    ''' Crea una hoja excel por piloto en el libro que recibe por parámetro
    ''' y vuelca ahí los datos sobre la evolución de cada piloto
    ''' </summary>
    Private Sub hojaEvoluciónPorPiloto(ByVal oWB As Microsoft.Office.Interop.Excel.Workbook)

        ' RECOGER LOS PILOTOS
        Dim lPilotos As List(Of String) = competición.listaPilotos

        ' RECOGER LAS POSICIONES
        Dim listaPosiciones As List(Of Object) = competición.listaDePosiciones(competición.nKedadas)

        ' RECOGER LOS PUNTOS
        Dim listaPuntos As List(Of Object) = competición.listaDePuntos(puntuacion, conf.puntosPorPole, competición.nKedadas)

        ' RECOGER EL ACUMULADO DE PUNTOS
        Dim listaAcumulado As List(Of Object) = competición.listaAcumuladoDePuntos(puntuacion, conf.puntosPorPole)

        Dim aPuntosMenosPeores As List(Of Object) = Nothing
        Dim aPuntosMenosPeoresVersion2 As List(Of Object) = Nothing
        Dim vueltasRapidas As List(Of Object) = Nothing

        If Not competición.modofinales Then
            ' RECOGER EL ACUMULADO DE PUNTOS SIN EL PEOR RESULTADO
            aPuntosMenosPeores = competición.listaAcumuladoDePuntosMenosPeores(puntuacion, conf.puntosPorPole, conf.resultadosAQuitar)

            ' RECOGER EL ACUMULADO DE PUNTOS MENOS PEORES RESULTADOS versión 2
            aPuntosMenosPeoresVersion2 = competición.listaAcumuladoDePuntosMenosPeoresVersion2(puntuacion, conf.puntosPorPole, conf.resultadosAQuitar)

            ' Vueltas rapidas por piloto
            vueltasRapidas = competición.listaVueltasRápidasPoles
        End If


        ' recorremos la lista de pilotos y para cada piloto, creamos una hoja de datos------------
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oRng As Microsoft.Office.Interop.Excel.Range
        Dim piloto As String

        For Each piloto In lPilotos

            ' AÑADIR UNA HOJA AL LIBRO DE DATOS DE EXCEL
            oSheet = oWB.Worksheets.Add()

            ' "/" is not allowed in Excel sheet names, so it is replaced with "-"; two drivers
            ' whose names differ only in that character would clash.
            oSheet.Name = piloto.Replace("/", "-")

            ' TITULO
            oSheet.Cells(2, 2) = "Evolución de " & piloto
            ' The title always spans B to O, whatever the number of Kedadas.
            oRng = oSheet.Range("B2:" & Columna(15) & "2")

            With oRng
                .Merge()
                .Font.Bold = True
                .Font.Size = 16
                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                .Interior.Color = colorE.resaltado
                .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, _
                                  Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, _
                                  Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)
            End With

            'cuerpo POSICION
            '----------------------------------------------------------------------
            Dim fila As Integer = 6
            Dim col As Integer = 2
            oSheet.Cells(fila, col + 1) = "POSICIÓN"
            Call Me.mostrarFila(oSheet, fila, col, piloto, listaPosiciones, competición.nKedadas, False)
            ' Chart names restart at "Chart 1" on each new sheet, matching the order in which the
            ' six charts are created on that sheet.
            Call Me.gráficoFila(oSheet, fila, col, competición.nKedadas, "Posición de " & piloto, "Chart 1", True)

            'cuerpo Puntos
            '----------------------------------------------------------------------
            fila = 6 + (competición.nKedadas + 2)
            col = 2
            oSheet.Cells(fila, col + 1) = "PUNTOS"
            ' The data lists are computed once before the loop and shared by all driver sheets;
            ' each mostrarFila call picks this driver's entry by name.
            Call Me.mostrarFila(oSheet, fila, col, piloto, listaPuntos, competición.nKedadas)
            Call Me.gráficoFila(oSheet, fila, col, competición.nKedadas, "Puntos de " & piloto, "Chart 2")

            'cuerpo Puntos ACUMULADO
            '----------------------------------------------------------------------
            fila = 6 + (competición.nKedadas + 2) * 2
            col = 2
            oSheet.Cells(fila, col + 1) = "ACUMULADO"
            Call Me.mostrarFila(oSheet, fila, col, piloto, listaAcumulado, competición.nKedadas)
            Call Me.gráficoFila(oSheet, fila, col, competición.nKedadas, "Acumulado de " & piloto, "Chart 3")

            If Not competición.modofinales Then
                'cuerpo Puntos ACUMULADO - PEORES
                '----------------------------------------------------------------------
                fila = 6 + (competición.nKedadas + 2) * 3
                col = 2
                oSheet.Cells(fila, col + 1) = "MENOS PEORES"
                Call Me.mostrarFila(oSheet, fila, col, piloto, aPuntosMenosPeores, competición.nKedadas)
                Call Me.gráficoFila(oSheet, fila, col, competición.nKedadas, "Acumulado menos peores resultados de " & piloto, "Chart 4")

                'cuerpo Puntos ACUMULADO - PEORES v2
                '----------------------------------------------------------------------
                fila = 6 + (competición.nKedadas + 2) * 4
                col = 2
                oSheet.Cells(fila, col + 1) = "M.P.V2"
                ' Version 2 shows nKedadas - resultadosAQuitar rows, so mostrarFila does not blank
                ' annulled days here.
                Call Me.mostrarFila(oSheet, fila, col, piloto, aPuntosMenosPeoresVersion2, competición.nKedadas - conf.resultadosAQuitar)
                Call Me.gráficoFila(oSheet, fila, col, competición.nKedadas - conf.resultadosAQuitar, "Acumulado menos peores resultados v2 de " & piloto, "Chart 5")

                'cuerpo VUELTAS RÁPIDAS EN POLE
                '----------------------------------------------------------------------
                fila = 6 + (competición.nKedadas + 2) * 5
                col = 2
                oSheet.Cells(fila, col + 1) = "V.R.P."
                ' As on the summary sheet, the poles chart is drawn only when the driver has a
                ' nonzero value; being the last chart, skipping it does not shift the other names.
                If Not Me.mostrarFila(oSheet, fila, col, piloto, vueltasRapidas, competición.nKedadas, False) Then
                    Call Me.gráficoFila(oSheet, fila, col, competición.nKedadas, "V.R.P. de " & piloto, "Chart 6", True)
                End If
            End If

            ' Auto-fits the columns of A to BZ, which covers this sheet's tables and the area to
            ' their right.
            oSheet.Range("A1:BZ22").EntireColumn().AutoFit()

        Next

    End Sub

    ''' <summary>
    ''' Writes one driver's values vertically: Kedada numbers in column colCom and values in
    ''' colCom+1, with the header cell at (filaCom, colCom+1) holding the caption the caller wrote.
    ''' It returns True when the driver has no entry in the list (leaving the block empty) or when
    ''' none of the values is nonzero.
    ''' </summary>
    Private Function mostrarFila(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
               ByVal filaCom As Integer, ByVal colCom As Integer, _
               ByVal piloto As String, ByVal lpA As List(Of Object), _
               ByVal cuantasKedadas As Integer, _
               Optional ByVal mostrarCeros As Boolean = True) As Boolean

        Dim i As Integer
        Dim datosPiloto As Object
        Dim dato As Object
        Dim out As Boolean = True
        Dim mostrarFinal As Boolean = True

        datosPiloto = Me.buscaDatosDelPiloto(lpA, piloto)
        ' A missing driver returns before the Kedada check, so no exception is raised for a driver
        ' who is absent from the list.
        If datosPiloto Is Nothing Then Return out

        If cuantasKedadas = 0 Then
            Throw New Exception("No hay Kedadas que mostrar.")
        End If

        If cuantasKedadas = competición.nKedadas Then
            mostrarFinal = True
        Else
            mostrarFinal = False
        End If

        ' datos
        '---------------
        oSheet.Cells(filaCom, colCom + 1).Font.Bold = True

        'Parece que se le da la vuelta a la posición pero no, es que tenemos 13 datos, pero posición 0,1 ... 12
        'Para mostrarlos en orden correcto, repetiremos y restaremos uno a la i
        For i = 1 To cuantasKedadas

            oSheet.Cells(filaCom + i, colCom) = i

            ' Values are indexed from 0 while rows are numbered from 1, so row i shows element
            ' i-1.
            dato = datosPiloto(i - 1)

            'si es cadena numérica -> la pasamos a número, si no, la dejamos como cadena
            If IsNumeric(dato) Then
                If dato <> 0 Then
                    out = False
                End If

                ' The same blanking rules as in mostrarTabla apply: 8889, hidden zeros and
                ' non-numeric values become empty cells.
                If (dato = 0 And mostrarCeros = False) Or dato = 8889 Then
                    dato = ""
                End If

                If mostrarFinal And competición.dias(i - 1).anulada Then
                    dato = ""
                End If
            Else
                dato = ""
            End If

            oSheet.Cells(filaCom + i, colCom + 1) = dato

        Next i

        ' pos is False, so column colCom keeps its Kedada numbers instead of ranks, and only the
        ' two table columns are striped.
        Call coloresDatos(cuantasKedadas, filaCom + 1, oSheet, colCom, colCom + 1, False)
        Call Me.bordesMarco(oSheet, Columna(colCom) + filaCom.ToString & ":" & Columna(colCom + 1) + filaCom.ToString, _
                 Columna(colCom) + (filaCom + 1).ToString & ":" & Columna(colCom + 1) + (filaCom + cuantasKedadas).ToString)


        Return out

    End Function

    ''' <summary>
    ''' Returns element 1 of the first pair whose name matches piloto by String.CompareTo, or
    ''' Nothing when no pair matches.
    ''' </summary>
    Private Function buscaDatosDelPiloto(ByVal datos As List(Of Object), ByVal piloto As String) As Object

        Dim par As Object
        Dim p As String
        Dim lp As Object

        For Each par In datos
            p = par(0)
            lp = par(1)
            If p.CompareTo(piloto) = 0 Then

                Return lp

            End If
        Next

        Return Nothing

    End Function

    Private Sub gráficoFila(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                       ByVal filaCom As Integer, ByVal colCom As Integer, _
                       ByVal cuantasKedadas As Integer, ByVal titulo As String, _
                       ByVal nombreGrafico As String, Optional ByVal invertirEjeValores As Boolean = False)

        With oSheet

            Dim oRngC As Microsoft.Office.Interop.Excel.Range
            ' The source is a single column that starts at the caption cell and runs down through
            ' cuantasKedadas value rows.
            oRngC = oSheet.Range(Columna(colCom + 1) & filaCom.ToString & ":" & Columna(colCom + 1) & (filaCom + cuantasKedadas).ToString).Resize(, 1)

            Dim chart As Microsoft.Office.Interop.Excel.Chart
            Dim s As Microsoft.Office.Interop.Excel.Series

            chart = oSheet.Parent.Charts.Add

            ' PlotBy xlColumns gives one series; the legend is off and titulo becomes the chart
            ' title.
            chart.ChartWizard(oRngC, Microsoft.Office.Interop.Excel.XlChartType.xlLine, , Microsoft.Office.Interop.Excel.XlRowCol.xlColumns, , , False, titulo)

            ' En el libro me pide leyendas, en uno no
            s = chart.SeriesCollection(1)
            ' The X values are the Kedada numbers written by mostrarFila in column colCom.
            s.XValues = oSheet.Range(Columna(colCom) & (filaCom + 1).ToString & ":" & Columna(colCom) & (filaCom + cuantasKedadas).ToString)

            chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlValue, Microsoft.Office.Interop.Excel.XlAxisGroup.xlPrimary).ReversePlotOrder = invertirEjeValores

            chart.Location(Microsoft.Office.Interop.Excel.XlChartLocation.xlLocationAsObject, oSheet.Name)

            Dim oShp As Microsoft.Office.Interop.Excel.Shape
            oShp = oSheet.Shapes.Item(nombreGrafico)
            ' The chart is aligned with the block's header row and starts three columns to the
            ' right of colCom, which leaves one empty column after the table.
            oShp.Top = oSheet.Rows(filaCom).Top
            oShp.Left = oSheet.Columns(colCom + 3).Left
            oShp.Height = oSheet.Rows(filaCom + cuantasKedadas + 1).Top - oShp.Top

            oShp = Nothing

        End With

    End Sub

#End Region

End Class
