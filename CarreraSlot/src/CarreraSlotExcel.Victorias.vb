' Builds ranking tables on an Excel worksheet: the fastest pole laps, the fastest race laps, and
' per-pilot counts of wins, poles and fastest laps. Each table writer follows the same steps. It
' writes a header row, fills the data cells from a list on competición, and sorts only the data
' rows in place with Range.Sort. Then coloresDatos writes the positions and the alternating row
' fills, and bordesMarco bolds and frames the header and data blocks. Positions must be written
' after the sort so they follow the sorted order. conCoches adds a car column to the lap-time
' tables, while modoFinales and modoResitenciaDiscont suppress the count tables.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing
Imports clCarreraSlot

Partial Public Class CarreraSlotExcel


    ''' <summary>
    ''' Muestra los mejores resultados 
    ''' </summary>
    Private Sub mostrarVRPole(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet)

        ' fila is a 1-based offset of the data row below the header row formatFila, and numTiempos
        ' is the number of data rows.
        Dim fila, formatFila, colIni, numTiempos As Integer
        Dim xRange As Microsoft.Office.Interop.Excel.Range

        formatFila = 4 'HOJA_CLASIFICACION_FILA
        ' With nKedadas = 5, colIni = 12, so the table runs from column 12 to 14, or to 15 when
        ' conCoches adds the car column.
        colIni = 3 + competición.nKedadas + 4

        Dim lResultado As List(Of clCarreraSlot.logica.Detalle) = competición.listaPilotosPole
        numTiempos = lResultado.Count
        ' An empty pole list returns before anything is written, not even the header row.
        If numTiempos = 0 Then Exit Sub

        oSheet.Cells(formatFila, colIni) = "V.R.P."
        oSheet.Cells(formatFila, colIni + 1) = "PILOTO"
        oSheet.Cells(formatFila, colIni + 2) = "TIEMPO"

        If conCoches Then oSheet.Cells(formatFila, colIni + 3) = "COCHE"

        fila = 1

        For Each r As clCarreraSlot.logica.Detalle In lResultado
            oSheet.Cells(formatFila + fila, colIni + 1) = r.corredor.piloto
            oSheet.Cells(formatFila + fila, colIni + 2) = r.tiempo
            oSheet.Cells(formatFila + fila, colIni + 2).NumberFormat = "0.00"

            ' A car stored as "." is shown as an empty cell rather than the dot.
            If conCoches Then oSheet.Cells(formatFila + fila, colIni + 3) = IIf(r.corredor.coche.CompareTo(".") = 0, "", r.corredor.coche)
            fila = fila + 1
        Next

        ' marco y fondos 
        xRange = oSheet.Range(Columna(colIni + 1) & (formatFila + 1).ToString & ":" & Columna(colIni + 3) & (formatFila + numTiempos).ToString)
        ' Sorts only the data rows, below the header row, by the second column of the range
        ' (TIEMPO), ascending by default. The position column colIni is outside the range, so the
        ' "1º", "2º"… written afterwards by coloresDatos follow the sorted order.
        xRange.Sort(xRange.Columns(2))

        ' The position column plus PILOTO and TIEMPO, and COCHE when conCoches, get the row fills.
        ' With three times, rows 5, 6 and 7 get 1º, 2º and 3º.
        coloresDatos(numTiempos, formatFila + 1, oSheet, Columna(colIni), Columna(colIni + 2 + IIf(conCoches, 1, 0)))
        ' The header block is the single row formatFila, and the data block covers rows
        ' formatFila+1 to formatFila+numTiempos, both across the same columns that were shaded.
        bordesMarco(oSheet, Columna(colIni) & formatFila.ToString & ":" & Columna(colIni + 2 + IIf(conCoches, 1, 0)) & formatFila.ToString, Columna(colIni) & (formatFila + 1).ToString & ":" & Columna(colIni + 2 + IIf(conCoches, 1, 0)) & (formatFila + numTiempos).ToString())

    End Sub

    ''' <summary>
    ''' Muestra los VRC de la Competición
    ''' </summary>
    Private Sub mostrarVRCarrera(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)

        Dim fila As Integer
        Dim r As clCarreraSlot.logica.Detalle
        Dim xRange As Microsoft.Office.Interop.Excel.Range

        ' The header is written before the empty check, so an empty listaVRCarrera still leaves
        ' this header row on the sheet, without the colours and borders applied below.
        oSheet.Cells(filaCom, colCom) = "V.R.C."
        oSheet.Cells(filaCom, colCom + 1) = "PILOTO"
        oSheet.Cells(filaCom, colCom + 2) = "TIEMPO"

        If conCoches Then oSheet.Cells(filaCom, colCom + 3) = "COCHE"

        Dim lResultado As List(Of clCarreraSlot.logica.Detalle) = competición.listaVRCarrera
        Dim numTiempos As Integer = lResultado.Count
        If numTiempos = 0 Then Exit Sub

        fila = 1
        ' r is the Detalle declared above. Each item gives a pilot name, a time formatted to two
        ' decimals and, optionally, a car.
        For Each r In lResultado
            oSheet.Cells(filaCom + fila, colCom + 1) = r.corredor.piloto
            oSheet.Cells(filaCom + fila, colCom + 2) = r.tiempo
            oSheet.Cells(filaCom + fila, colCom + 2).NumberFormat = "0.00"
            If conCoches Then oSheet.Cells(filaCom + fila, colCom + 3) = IIf(r.corredor.coche.CompareTo(".") = 0, "", r.corredor.coche)
            fila = fila + 1
        Next

        ' Ordenar. Debe estar después de rellenar 
        xRange = oSheet.Range(Columna(colCom + 1) & (filaCom + 1).ToString & ":" & Columna(colCom + 3) & (filaCom + numTiempos).ToString)
        ' Same sort as in mostrarVRPole, of the data rows only. It has to run after the rows are
        ' filled, and it leaves the header row and the position column colCom out of the range.
        xRange.Sort(xRange.Columns(2))

        ' filaCom+1 is the first data row, and the last shaded column is colCom+2, or colCom+3
        ' with cars.
        coloresDatos(numTiempos, filaCom + 1, oSheet, Columna(colCom), Columna(colCom + 2 + IIf(conCoches, 1, 0)))
        bordesMarco(oSheet, Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + 2 + IIf(conCoches, 1, 0)) & filaCom.ToString, Columna(colCom) & (filaCom + 1).ToString & ":" & Columna(colCom + 2 + IIf(conCoches, 1, 0)) & (filaCom + numTiempos).ToString())

    End Sub

    ''' <summary>
    ''' sCab and sDat are A1-style range addresses. Both blocks get bold size-10 text, thin inner
    ''' borders and a thick outline, but only the header gets the resaltado fill. The data block
    ''' keeps the striped fills set earlier by coloresDatos, so that call must come first.
    ''' </summary>
    Private Sub bordesMarco(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal sCab As String, ByVal sDat As String)

        Dim cabecera As Microsoft.Office.Interop.Excel.Range
        cabecera = oSheet.Range(sCab)
        cabecera.Font.Bold = True
        cabecera.Font.Size = 10
        cabecera.Interior.Color = colorE.resaltado
        cabecera.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        cabecera.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        ' Inner borders are continuous and thin. BorderAround draws a thick
        ' outline around the whole range.
        cabecera.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick)
        ' Clearing the variable drops this reference to the Excel range before the data block is
        ' formatted.
        cabecera = Nothing

        Dim xr As Microsoft.Office.Interop.Excel.Range
        xr = oSheet.Range(sDat)
        xr.Font.Bold = True
        xr.Font.Size = 10
        xr.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
        xr.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        xr.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick)
        xr = Nothing

    End Sub

    ''' <summary>
    ''' For each of nFilas rows starting at filaOri, writes an ordinal in column oCol when pos is
    ''' true and centres it. It then fills oCol to dCol with linea1 on even offsets and linea2 on
    ''' odd ones. For example, nFilas = 3 and filaOri = 5 give linea1 on rows 5 and 7 and linea2 on
    ''' row 6.
    ''' </summary>
    Private Sub coloresDatos(ByVal nFilas As Integer, ByVal filaOri As Integer, ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal oCol As String, ByVal dCol As String, Optional ByVal pos As Boolean = True)
        Dim i As Integer

        For i = 0 To nFilas - 1
            If pos Then
                oSheet.Cells(filaOri + i, oCol) = Format(i + 1, "0") & "º"
            End If
            oSheet.Cells(filaOri + i, oCol).HorizontalAlignment = -4108 ' xlCenter

            Dim xr As Microsoft.Office.Interop.Excel.Range
            xr = oSheet.Range(oCol & (filaOri + i).ToString & ":" & dCol & (filaOri + i).ToString)
            If i Mod 2 = 0 Then
                xr.Interior.Color = colorE.linea1
            Else
                xr.Interior.Color = colorE.linea2
            End If
            xr = Nothing
        Next i

    End Sub

    ''' <summary>
    ''' Lays out the wins table in columns colCom to colCom+2, with a merged title at filaCom-1 and
    ''' data from filaCom down. A colour legend sits to the right, with swatches in column colCom+5
    ''' and labels merged over colCom+6 to colCom+9.
    ''' </summary>
    Private Sub mostrarVictorias(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer)

        Dim filaVic As Integer
        Dim x As Object
        Dim xRange As Microsoft.Office.Interop.Excel.Range

        ' In finals mode or discontinuous endurance mode, no wins table or legend is written.
        If modoFinales Then Exit Sub
        If competición.modoResitenciaDiscont Then Exit Sub

        Dim colCom As Integer = 2
        oSheet.Cells(filaCom - 1, colCom) = "VICTORIAS"
        With oSheet.Range(Columna(colCom) & (filaCom - 1).ToString & ":" & Columna(colCom + 2) & (filaCom - 1).ToString)
            .Merge()
            .Font.Bold = True
            .HorizontalAlignment = -4108 ' xlCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick)
        End With

        ' The Victoria swatch is always drawn at filaCom+1. The other four legend rows fill
        ' filaCom-1, filaCom, filaCom+2 and filaCom+3 around it.
        oSheet.Cells(filaCom + 1, colCom + 5).Interior.Color = colorE.victoria
        oSheet.Cells(filaCom + 1, colCom + 6) = "Victoria"
        oSheet.Cells(filaCom + 1, colCom + 6).Font.Bold = True
        oSheet.Range(Columna(colCom + 6) & (filaCom + 1).ToString & ":" & Columna(colCom + 9) & (filaCom + 1).ToString).Merge()

        ' With mcSoloResumen set, only the Victoria entry of the legend appears.
        If Not mcSoloResumen Then
            oSheet.Cells(filaCom - 1, colCom + 5).Interior.Color = colorE.granChelem
            oSheet.Cells(filaCom - 1, colCom + 6) = "Gran Chelem"
            oSheet.Cells(filaCom - 1, colCom + 6).Font.Bold = True
            oSheet.Range(Columna(colCom + 6) & (filaCom - 1).ToString & ":" & Columna(colCom + 9) & (filaCom - 1).ToString).Merge()

            oSheet.Cells(filaCom, colCom + 5).Interior.Color = colorE.victoriaYSuperPole
            oSheet.Cells(filaCom, colCom + 6) = "Victoria y Superpole"
            oSheet.Cells(filaCom, colCom + 6).Font.Bold = True
            oSheet.Range(Columna(colCom + 6) & filaCom.ToString & ":" & Columna(colCom + 9) & (filaCom).ToString).Merge()

            oSheet.Cells(filaCom + 2, colCom + 5).Interior.Color = colorE.superPole
            oSheet.Cells(filaCom + 2, colCom + 6) = "Superpole"
            oSheet.Cells(filaCom + 2, colCom + 6).Font.Bold = True
            oSheet.Range(Columna(colCom + 6) & (filaCom + 2).ToString & ":" & Columna(colCom + 9) & (filaCom + 2).ToString).Merge()

            oSheet.Cells(filaCom + 3, colCom + 5).Interior.Color = colorE.peorResultado
            oSheet.Cells(filaCom + 3, colCom + 6) = "Resultado descontado"
            oSheet.Cells(filaCom + 3, colCom + 6).Font.Bold = True
            oSheet.Range(Columna(colCom + 6) & (filaCom + 3).ToString & ":" & Columna(colCom + 9) & (filaCom + 3).ToString).Merge()

            ' The five swatch cells, rows filaCom-1 to filaCom+3 of column colCom+5, get a thin
            ' grid so the colours read as boxes.
            xRange = oSheet.Range(Columna(colCom + 5) & (filaCom - 1).ToString & ":" & Columna(colCom + 5) & (filaCom + 3).ToString)
            xRange.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            xRange.Borders.Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End If

        ' Each item is indexed late-bound as x(0), the pilot, and x(1), the win count. With
        ' filaCom = 10, pilots go to column 3 and counts to column 4 from row 10.
        Dim lResultado As List(Of Object) = competición.listaVictorias
        Dim numVictorias As Integer = lResultado.Count
        filaVic = 0
        For Each x In lResultado
            oSheet.Cells(filaCom + filaVic, colCom + 1) = x(0)
            oSheet.Cells(filaCom + filaVic, colCom + 2) = x(1)
            filaVic = filaVic + 1
        Next

        ' The 2 sorts descending by the second column (the count in x(1)), so the most wins come
        ' first. Only the data rows are sorted, from filaCom to the last one, not the merged title.
        xRange = oSheet.Range(Columna(colCom + 1) & filaCom.ToString & ":" & Columna(colCom + 2) & (filaCom + numVictorias - 1).ToString)
        xRange.Sort(xRange.Columns(2), Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending)

        ' Positions 1º, 2º… are written only now, after the descending sort, so they match the
        ' ranking by wins.
        coloresDatos(numVictorias, filaCom, oSheet, Columna(colCom), Columna(colCom + 2))
        ' marco y fondos
        bordesMarco(oSheet, Columna(colCom) & (filaCom - 1).ToString & ":" & Columna(colCom + 2) & (filaCom - 1).ToString,
                    Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + 2) & (filaCom + numVictorias - 1).ToString)

    End Sub

    ''' <summary>
    ''' The poles table: title at filaCom - 1, then one row per item of listaPoles (pilot, count),
    ''' laid out like mostrarVictorias without its colour legend.
    ''' </summary>
    Private Sub mostrarPoles(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer)
        mostrarTablaCuenta(oSheet, filaCom, "POLES", competición.listaPoles)
    End Sub

    ''' <summary>
    ''' The fastest laps table: title at filaCom - 1, then one row per item of listaVRKedadas
    ''' (pilot, count of kedadas with the fastest lap).
    ''' </summary>
    Private Sub mostrarVRKedadas(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer)
        mostrarTablaCuenta(oSheet, filaCom, "VUELTAS RÁPIDAS", competición.listaVRKedadas)
    End Sub

    ''' <summary>
    ''' This is the shared writer for the count tables. It uses the same title, data, sort, shading
    ''' and border layout as mostrarVictorias, but draws no legend. Each item of lResultado is read
    ''' as (pilot, count).
    ''' </summary>
    Private Sub mostrarTablaCuenta(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer, ByVal titulo As String, ByVal lResultado As List(Of Object))

        ' Like mostrarVictorias, nothing is written in finals mode or discontinuous endurance mode.
        If modoFinales Then Exit Sub
        If competición.modoResitenciaDiscont Then Exit Sub

        ' The fixed column 2 puts the title merge in columns 2–4 and the data in columns 3–4, with
        ' positions in column 2.
        Dim colCom As Integer = 2
        oSheet.Cells(filaCom - 1, colCom) = titulo
        With oSheet.Range(Columna(colCom) & (filaCom - 1).ToString & ":" & Columna(colCom + 2) & (filaCom - 1).ToString)
            .Merge()
            .Font.Bold = True
            .HorizontalAlignment = -4108 ' xlCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick)
        End With

        Dim numFilas As Integer = lResultado.Count
        Dim fila As Integer = 0
        ' x has no As clause, so it is typed Object, and x(0) and x(1) are resolved at run time on
        ' whatever item type the list holds.
        For Each x In lResultado
            oSheet.Cells(filaCom + fila, colCom + 1) = x(0)
            oSheet.Cells(filaCom + fila, colCom + 2) = x(1)
            fila = fila + 1
        Next

        ' Only the data rows are sorted, descending by the count.
        Dim xRange As Microsoft.Office.Interop.Excel.Range = oSheet.Range(Columna(colCom + 1) & filaCom.ToString & ":" & Columna(colCom + 2) & (filaCom + numFilas - 1).ToString)
        xRange.Sort(xRange.Columns(2), Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending)

        ' The rows start at filaCom, the row right under the title, with no extra header row as in
        ' the lap-time tables.
        coloresDatos(numFilas, filaCom, oSheet, Columna(colCom), Columna(colCom + 2))
        bordesMarco(oSheet, Columna(colCom) & (filaCom - 1).ToString & ":" & Columna(colCom + 2) & (filaCom - 1).ToString,
                    Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + 2) & (filaCom + numFilas - 1).ToString)

    End Sub

End Class
