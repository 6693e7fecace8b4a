' Builds Excel worksheets with slot-racing meetup results through Office Interop. Every block
' starts at row 4, column B, and uses the shared helpers Columna, coloresDatos, bordesMarco and
' colorE for addresses, fills and frames. hojaTodasKedadas fills a single "MANGAS" sheet, stacking
' each day's final tables downward below an optional pole table. The other routines lay out one
' meetup's pole, points, winners and grand chelem blocks on a given sheet. mostrarPoleKedada
' records the pole table size in the field cuantosPilotosEnPole, and the later blocks use that
' field to compute their rows, so the pole block must be written first.
Imports clCarreraSlot.logica
Imports Microsoft.Office.Interop.Excel


Partial Public Class CarreraSlotExcel

    ''' <summary>
    ''' Writes every day's finals onto a new sheet, with one row band per day and one 7-column table
    ''' per final inside that band, then closes with a grand chelem row and auto-fits the columns.
    ''' </summary>
    Private Sub hojaTodasKedadas(ByVal oWB As Microsoft.Office.Interop.Excel.Workbook)

        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        oSheet = oWB.Worksheets.Add()
        ' Excel rejects a sheet name that already exists in the workbook, so this runs once per
        ' workbook.
        oSheet.Name = "MANGAS"
        oSheet.Cells(2, 2) = competición.nombre & " - MANGAS"
        Dim rg As Microsoft.Office.Interop.Excel.Range =
                    oSheet.Range("B2:N2")
        With rg
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado()
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThick,
                        ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
        End With
        rg = Nothing

        Dim fila As Integer = 4
        Dim col As Integer = 2
        Dim maxFilas As Integer
        Dim numColumnasDatos As Integer = 7
        ' Only the first day's pole table is shown. The finals start below a gap sized by that
        ' day's driver count, not its pole count: 5 drivers gives 4 + 5 + 2 = row 11.
        If competición.dias(0).poles.Count > 0 Then
            mostrarPoleKedada(oSheet, competición.dias(0), fila, col)
            fila = 4 + competición.dias(0).corredores.Count + 2
        End If

        For Each kedada As clCarreraSlot.logica.Kedada In competición.dias

            maxFilas = 0
            col = 2
            ' Finals are read from last to first and placed left to right. With three finals the
            ' tables start at columns 2, 9 and 16 (B, I, P), each six columns wide plus one blank
            ' separator column.
            For i As Integer = kedada.finales.Count - 1 To 0 Step -1 'carrera
                Dim carrera As clCarreraSlot.logica.Carrera = kedada.finales(i)
                oSheet.Cells(fila, col) = carrera.nombre
                oSheet.Cells(fila, col + 1) = "PILOTO"
                oSheet.Cells(fila, col + 2) = "V.R.C."
                oSheet.Cells(fila, col + 3) = "VUELTAS"
                oSheet.Cells(fila, col + 4) = "DIF."
                oSheet.Cells(fila, col + 5) = "PEN."

                Dim numFila As Integer = 1
                ' Rank is most laps first, then lowest time among drivers on equal laps.
                For Each corred As clCarreraSlot.logica.Detalle In
                    carrera.detalles.OrderByDescending(Function(a) a.vueltas).ThenBy(Function(b) b.tiempo)

                    oSheet.Cells(fila + numFila, col) = numFila.ToString & "º"
                    oSheet.Cells(fila + numFila, col + 1) = corred.corredor.piloto
                    oSheet.Cells(fila + numFila, col + 2) = corred.tiempo
                    oSheet.Cells(fila + numFila, col + 2).NumberFormat = "0.00"
                    oSheet.Cells(fila + numFila, col + 3) = corred.vueltas
                    oSheet.Cells(fila + numFila, col + 3).NumberFormat = "0.0"


                    ' Builds a live formula that subtracts this row's laps from the leader's laps
                    ' on the first data row. A leader on 25.0 and this driver on 23.5 gives 1.5,
                    ' and the leader's own row gives 0.
                    oSheet.Cells(fila + numFila, col + 4) =
                        "=" & Columna(col + 3) & (fila + 1).ToString & "-" &
                        Columna(col + 3) & (fila + numFila).ToString
                    oSheet.Cells(fila + numFila, col + 4).NumberFormat = "0.0"

                    oSheet.Cells(fila + numFila, col + 5) =
                        mostrarPenalización(corred.penalizacion)
                    numFila += 1
                Next

                ' maxFilas only grows within a day, so it ends as the row count of that day's
                ' longest final. That value sets the fill and frame height here and the vertical
                ' advance for the next day.
                If numFila - 1 > maxFilas Then maxFilas = numFila - 1


                ' The shaded and framed area runs from col to col + 5, covering the six written
                ' columns but not the separator.
                coloresDatos(maxFilas, fila + 1, oSheet, Columna(col), Columna(col + numColumnasDatos - 2))

                bordesMarco(oSheet, Columna(col) & fila.ToString & ":" & Columna(col + numColumnasDatos - 2) & fila.ToString,
                            Columna(col) & (fila + 1).ToString & ":" & Columna(col + numColumnasDatos - 2) &
                            (fila + maxFilas).ToString)

                col += numColumnasDatos
            Next
            ' Skips one blank row (header row plus maxFilas data rows plus one) before the next
            ' day's band.
            fila += (maxFilas + 2)
        Next

        col = 2
        oSheet.Cells(fila, col) = "GRAN CHELEM"


        ' The label is merged across columns B:C.
        rg = oSheet.Range(Columna(col) & fila.ToString & ":" & Columna(col + 1) & fila.ToString)
        With rg
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado()
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThick,
                        ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
        End With
        rg = Nothing


        ' The competition-wide value is written to column E before the wider band from D to N is
        ' merged and highlighted.
        oSheet.Cells(fila, col + 3) = competición.granChelem


        rg = oSheet.Range(Columna(col + 2) & fila.ToString & ":N" & fila.ToString)
        With rg
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.linea1()
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThick,
                        ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
        End With
        rg = Nothing


        ' Auto-fits every column in the classic 256-column grid, so widths reflect all tables
        ' written above.
        oSheet.Range("A1:IV65536").EntireColumn.AutoFit()

    End Sub


    ''' <summary>
    ''' Writes the pole ranking for one meetup, with a time and a gap formula per row, and stores
    ''' how many drivers it listed.
    ''' </summary>
    Private Sub mostrarPoleKedada(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal k As clCarreraSlot.logica.Kedada,
        Optional ByVal filaCom As Integer = 4, Optional ByVal colcom As Integer = 2)

        ' With no poles nothing is written and cuantosPilotosEnPole keeps its previous value.
        If k.poles.Count < 1 Then Exit Sub

        oSheet.Cells(filaCom, colcom) = "POLE"
        oSheet.Cells(filaCom, colcom + 1) = "PILOTO"
        oSheet.Cells(filaCom, colcom + 2) = "TIEMPO"
        oSheet.Cells(filaCom, colcom + 3) = "DIF."

        Dim polesOrd As Object = k.polesOrdenadas()
        Dim numFila As Integer = 1

        For Each corr As Detalle In polesOrd
            oSheet.Cells(filaCom + numFila, colcom) = numFila.ToString & "º"
            ' The car is shown in parentheses unless it is the placeholder ".".
            oSheet.Cells(filaCom + numFila, colcom + 1) = corr.corredor.piloto &
                IIf(corr.corredor.coche.CompareTo(".") = 0, "", " (" & corr.corredor.coche & ")")
            oSheet.Cells(filaCom + numFila, colcom + 2) = corr.tiempo
            oSheet.Cells(filaCom + numFila, colcom + 2).NumberFormat = "0.00"

            ' The gap is this row's time minus the first row's time, so the first row always shows
            ' 0.00.
            oSheet.Cells(filaCom + numFila, colcom + 3) =
                "=" & Columna(colcom + 2) & (filaCom + numFila).ToString & "-" &
                Columna(colcom + 2) & (filaCom + 1).ToString
            oSheet.Cells(filaCom + numFila, colcom + 3).NumberFormat = "0.00"
            numFila += 1
        Next
        ' Shared with the points, winners and grand chelem blocks, which place themselves below
        ' this table using this count.
        cuantosPilotosEnPole = numFila - 1


        ' Shading and frames use the meetup's driver count, which can differ from the number of
        ' pole rows written above.
        Dim cuanto = k.corredores.Count
        coloresDatos(cuanto, filaCom + 1, oSheet, Columna(colcom), Columna(colcom + 3))

        bordesMarco(oSheet, Columna(colcom) & filaCom.ToString & ":" & Columna(colcom + 3) & filaCom.ToString,
                    Columna(colcom) & (filaCom + 1).ToString & ":" & Columna(colcom + 3) &
                    (filaCom + cuanto).ToString)

    End Sub

    ''' <summary>
    ''' Writes the meetup points table. It asks the meetup to score its finals, then shows each
    ''' driver's position, name and base points, followed by any pole or fastest-lap bonus as a "+N"
    ''' suffix.
    ''' </summary>
    Private Sub mostrarPuntosKedada(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet,
                                    ByVal k As clCarreraSlot.logica.Kedada)
        If k.finales.Count < 1 Then Exit Sub

        Dim fPunB As Integer
        Dim colPun As Integer
        Dim numPuntos As Integer
        Dim res

        ' modoFinales selects scoring per individual final or over the finals together. Both
        ' receive the points table and the pole and V.R.C. bonus values from the competition
        ' config.
        If modoFinales Then
            res = k.puntuarFinalesIndividuales(competición.dameLaPuntuación(),
                              competición.getConfig().puntosPorPole, competición.getConfig().puntosPorVRC)
        Else
            res = k.puntuarFinales(competición.dameLaPuntuación(),
                                   competición.getConfig().puntosPorPole, competición.getConfig().puntosPorVRC)
        End If

        numPuntos = res.Count
        ' Placed just below the pole block. For example, 6 pole rows gives 4 + 6 + 2 = row 12, and
        ' no pole rows gives row 4.
        fPunB = 4 + cuantosPilotosEnPole + IIf(cuantosPilotosEnPole > 0, 2, 0)
        colPun = 2

        oSheet.Cells(fPunB, colPun) = "CARRERA"
        oSheet.Cells(fPunB, colPun + 1) = "PILOTO"
        oSheet.Cells(fPunB, colPun + 2) = "PUNTOS"


        Dim fila As Object
        Dim sumaPuntos As Object
        Dim sufijoBonos As String
        Dim numFila As Integer = 1
        ' Each result row is indexed as (0) the detail with its driver, (1) the total points and
        ' (2) the position.
        For Each fila In res

            oSheet.Cells(fPunB + numFila, colPun) = fila(2).ToString & "º"
            oSheet.Cells(fPunB + numFila, colPun + 1) = fila(0).corredor.piloto &
                IIf(fila(0).corredor.coche.CompareTo(".") = 0, "", " (" & fila(0).corredor.coche & ")")
            sumaPuntos = fila(1)
            sufijoBonos = ""
            ' A bonus is taken out of the total and re-added as text. A total of 27 with a pole
            ' bonus of 2 prints "25+2". Rows whose position is 8889 keep their total without a
            ' suffix.
            If Not k.detallePole Is Nothing Then
                If k.detallePole.corredor.piloto.CompareTo(fila(0).corredor.piloto) = 0 And
                    fila(2) <> 8889 Then
                    sumaPuntos -= competición.getConfig().puntosPorPole
                    sufijoBonos &= IIf(competición.getConfig().puntosPorPole > 0, "+" & competición.getConfig().puntosPorPole.ToString, "")
                End If
            End If
            If Not k.detalleVRKedada Is Nothing Then
                If k.detalleVRKedada.corredor.piloto.CompareTo(fila(0).corredor.piloto) = 0 And
                    fila(2) <> 8889 Then
                    sumaPuntos -= competición.getConfig().puntosPorVRC
                    sufijoBonos &= IIf(competición.getConfig().puntosPorVRC > 0, "+" & competición.getConfig().puntosPorVRC.ToString, "")
                End If
            End If

            oSheet.Cells(fPunB + numFila, colPun + 2) = sumaPuntos.ToString & sufijoBonos
            ' The points cell holds text because of the suffix, so it is right-aligned to line up
            ' like numbers.
            oSheet.Cells(fPunB + numFila, colPun + 2).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            numFila += 1
        Next

        coloresDatos(numPuntos, fPunB + 1, oSheet, Columna(colPun), Columna(colPun + 2), False)

        bordesMarco(oSheet, Columna(colPun) & fPunB.ToString & ":" & Columna(colPun + 2) & fPunB.ToString,
                    Columna(colPun) & (fPunB + 1).ToString & ":" & Columna(colPun + 2) &
                    (fPunB + numPuntos).ToString)
    End Sub


    ''' <summary>
    ''' Writes a three-row summary (pole winner with time, race winner, fastest lap with time) below
    ''' the points table. It is skipped when none of the three is known.
    ''' </summary>
    Private Sub mostrarGanadoresKedada(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet,
                                       ByVal k As clCarreraSlot.logica.Kedada)
        If k.detallePole Is Nothing And k.detalleCarrera Is Nothing And k.detalleVRKedada Is Nothing Then _
            Exit Sub

        Dim filaGan As Integer                      'FILA GANADORES ETC
        Dim colGan As Integer
        Dim cuantosCorredores As Integer = k.corredores.Count
        ' Leaves room for the pole block and a points table of one row per driver plus a gap. For
        ' example, 6 pole rows and 8 drivers gives 4 + 6 + 2 + 8 + 2 = row 22.
        filaGan = 4 + cuantosPilotosEnPole + IIf(cuantosPilotosEnPole > 0, 2, 0) +
                cuantosCorredores + 2
        colGan = 2


        coloresDatos(3, filaGan, oSheet, Columna(colGan + 1), Columna(colGan + 2))

        ' The label column and the name and time columns are framed separately.
        bordesMarco(oSheet, Columna(colGan) & filaGan.ToString & ":" & Columna(colGan) & (filaGan + 2).ToString,
                    Columna(colGan + 1) & filaGan.ToString & ":" & Columna(colGan + 2) &
                    (filaGan + 2).ToString)


        oSheet.Cells(filaGan, colGan) = "POLE"
        oSheet.Cells(filaGan + 1, colGan) = "VICTORIA"
        oSheet.Cells(filaGan + 2, colGan) = "V.R.C."
        ' A missing winner leaves an empty name cell, and no time is written for it.
        If Not k.detallePole Is Nothing Then
            oSheet.Cells(filaGan, colGan + 1) = k.detallePole.corredor.piloto
            oSheet.Cells(filaGan, colGan + 2) = k.detallePole.tiempo
            oSheet.Cells(filaGan, colGan + 2).NumberFormat = "0.00"
        Else
            oSheet.Cells(filaGan, colGan + 1) = ""
        End If
        If Not k.detalleCarrera Is Nothing Then
            oSheet.Cells(filaGan + 1, colGan + 1) = k.detalleCarrera.corredor.piloto
        Else
            oSheet.Cells(filaGan + 1, colGan + 1) = ""
        End If
        If Not k.detalleVRKedada Is Nothing Then
            oSheet.Cells(filaGan + 2, colGan + 1) = k.detalleVRKedada.corredor.piloto
            oSheet.Cells(filaGan + 2, colGan + 2) = k.detalleVRKedada.tiempo
            oSheet.Cells(filaGan + 2, colGan + 2).NumberFormat = "0.00"
        Else
            oSheet.Cells(filaGan + 2, colGan + 1) = ""
        End If
    End Sub

    ''' <summary>
    ''' Writes the meetup's grand chelem line under the winners summary. It needs at least one known
    ''' winner and a non-empty grand chelem value.
    ''' </summary>
    Private Sub mostrarGranChelemEnHojaKedada(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet,
                                              ByVal k As clCarreraSlot.logica.Kedada)
        If k.detallePole Is Nothing And k.detalleCarrera Is Nothing And k.detalleVRKedada Is Nothing Then _
            Exit Sub

        If k.granChelem = "" Then Exit Sub

        Dim fila As Integer
        Dim col As Integer
        Dim cuantosCorredores As Integer = k.corredores.Count

        ' Four rows below the winners block, which covers its three rows plus one gap. The example
        ' with 6 pole rows and 8 drivers lands on row 26.
        fila = 4 + cuantosPilotosEnPole + IIf(cuantosPilotosEnPole > 0, 2, 0) +
                cuantosCorredores + 2 + 4
        col = 2


        oSheet.Cells(fila, col) = "GRAN CHELEM"

        Dim rg As Microsoft.Office.Interop.Excel.Range =
            oSheet.Range(Columna(col) & fila.ToString & ":" & Columna(col + 1) & fila.ToString)
        With rg
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado()
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThick,
                         ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
        End With
        rg = Nothing


        oSheet.Cells(fila, col + 3) = k.granChelem()


        ' This band ends at column L, two columns short of the one on the MANGAS sheet.
        rg = oSheet.Range(Columna(col + 2) & fila.ToString & ":L" & fila.ToString)
        With rg
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.linea1()
            .BorderAround(LineStyle:=XlLineStyle.xlContinuous, Weight:=XlBorderWeight.xlThick,
                         ColorIndex:=XlColorIndex.xlColorIndexAutomatic)
        End With
        rg = Nothing

    End Sub

End Class
