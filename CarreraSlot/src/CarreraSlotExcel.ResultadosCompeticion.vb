' Writes competition results and honours tables into Excel worksheets through Interop.
' hojaResultadosCompetición adds a "Resultados" sheet and writes a merged title. It then places
' several tables at rows and columns worked out from counts on the shared competición object
' (pilots, victories, poles, meeting lap records), so those counts must be final before it runs.
' mostrarResultadosPalmarés and mostrarPalmarés build summary tables over a list of competitions,
' one row per competition or per honours entry. Both finish with the same coloresDatos and
' bordesMarco styling, which starts one column left of the table.
Partial Public Class CarreraSlotExcel

    ''' <summary>
    ''' Writes one row per qualifying competition with its season, its count of counted meetings and
    ''' its top three, plus the totals taken from each one's accumulated standings.
    ''' </summary>
    Private Sub mostrarResultadosPalmarés(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                                       ByVal filaCom As Integer, _
                                       ByVal colCom As Integer, _
                                       ByVal listaCompeticiones As List(Of clCarreraSlot.logica.Competicion))

        Dim rg As Microsoft.Office.Interop.Excel.Range
        Dim linea As Integer
        Dim cuenta As Integer

        ' An empty list is rejected before any cell is written, so the sheet is left untouched.
        cuenta = listaCompeticiones.Count
        If cuenta = 0 Then
            Throw New System.Exception("No hay competiciones a mostrar")
        End If


        oSheet.Cells(filaCom, colCom) = "COMPETICIÓN"
        oSheet.Cells(filaCom, colCom + 1) = "AÑO"
        ' The third header is chosen from the shared competición flags and mcSoloResumen, not from
        ' the listed competitions, so it applies to every row.
        oSheet.Cells(filaCom, colCom + 2) = IIf(competición.modofinales, "MANGAS", IIf(competición.modoCampeonato, "RONDAS", IIf(mcSoloResumen, "COMPETICINES", "KEDADAS")))
        oSheet.Cells(filaCom, colCom + 3) = "1r CLASIFICADO"
        oSheet.Cells(filaCom, colCom + 4) = "2o CLASIFICADO"
        oSheet.Cells(filaCom, colCom + 5) = "3r CLASIFICADO"
        linea = 1
        For Each com As clCarreraSlot.logica.Competicion In listaCompeticiones
            ' A competition is listed only when its valid meetings exceed resultadosAQuitar, or
            ' always in summary mode. Example: 5 meetings, 1 annulled, resultadosAQuitar 3 gives 4
            ' > 3 and the row is listed; with 4 to drop it is skipped. Or does not short-circuit,
            ' so getConfig is called even in summary mode.
            If com.nKedadas - com.nKedadasAnuladas > com.getConfig.resultadosAQuitar Or mcSoloResumen Then
                oSheet.Cells(filaCom + linea, colCom) = com.nombre
                oSheet.Cells(filaCom + linea, colCom + 1) = com.temporada
                ' In discontinuous endurance mode the count column shows 1 whatever the meeting
                ' count is.
                oSheet.Cells(filaCom + linea, colCom + 2) = IIf(com.modoResitenciaDiscont, 1, com.nKedadas - com.nKedadasAnuladas)
                Dim mcTableroClasi As List(Of Object)
                If mcSoloResumen Then
                    ' Summary mode uses the overload that takes the competition itself instead of
                    ' its scoring and drop settings.
                    mcTableroClasi = com.listaAcumuladoDePuntosMenosPeoresVersion2(com)
                Else
                    mcTableroClasi = com.listaAcumuladoDePuntosMenosPeoresVersion2(com.dameLaPuntuación, com.getConfig.puntosPorPole, com.getConfig.resultadosAQuitar)
                End If
                ' Each entry holds the name at index 0 and a list at index 1 whose last item is
                ' shown as the total. With fewer than three entries the missing places stay empty.
                If mcTableroClasi.Count > 0 Then oSheet.Cells(filaCom + linea, colCom + 3) = mcTableroClasi(0)(0) & " (" & mcTableroClasi(0)(1).item(mcTableroClasi(0)(1).count - 1).ToString & ")"
                If mcTableroClasi.Count > 1 Then oSheet.Cells(filaCom + linea, colCom + 4) = mcTableroClasi(1)(0) & " (" & mcTableroClasi(1)(1).item(mcTableroClasi(1)(1).count - 1).ToString & ")"
                If mcTableroClasi.Count > 2 Then oSheet.Cells(filaCom + linea, colCom + 5) = mcTableroClasi(2)(0) & " (" & mcTableroClasi(2)(1).item(mcTableroClasi(2)(1).count - 1).ToString & ")"
                linea += 1
            End If
        Next
        ' From here, cuenta counts the rows written, not the listed competitions. Colours and
        ' borders start one column to the left of colCom.
        cuenta = linea - 1
        ' cuenta rows are coloured from filaCom + 1, matching the data rows actually written
        ' rather than the list length.
        coloresDatos(cuenta, filaCom + 1, oSheet, CarreraSlotExcel.Columna(colCom - 1), CarreraSlotExcel.Columna(colCom + 5), True)
        bordesMarco(oSheet, CarreraSlotExcel.Columna(colCom - 1) & filaCom.ToString & ":" & CarreraSlotExcel.Columna(colCom + 5) & filaCom.ToString, CarreraSlotExcel.Columna(colCom - 1) & (filaCom + 1).ToString & ":" & CarreraSlotExcel.Columna(colCom + 5) & (filaCom + cuenta).ToString)
        ' The centring range includes the header row but starts at colCom, not at the extra left
        ' column used for styling.
        rg = oSheet.Range(CarreraSlotExcel.Columna(colCom) & filaCom.ToString & ":" & CarreraSlotExcel.Columna(colCom + 5) & (filaCom + cuenta).ToString)
        rg.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter


    End Sub

    ''' <summary>
    ''' Builds a pilot honours table from every competition in lComp and returns the combined
    ''' entries. The empty checks use the shared competición, not lComp.
    ''' </summary>
    Private Function mostrarPalmarés(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                                       ByVal filaCom As Integer, _
                                       ByVal colCom As Integer, _
                                       ByVal lComp As List(Of clCarreraSlot.logica.Competicion)) As List(Of Object)
        Dim rg As Microsoft.Office.Interop.Excel.Range
        Dim nKedadas As Integer = competición.nKedadas

        If nKedadas = 0 Then
            Throw New System.Exception("No hay Kedadas que mostrar.")
        End If
        Dim lPil As List(Of String) = competición.listaPilotos
        Dim cuenta As Integer = lPil.Count
        If cuenta = 0 Then
            Throw New System.Exception("Nadie ha corrido esta competición.")
        End If
        oSheet.Cells(filaCom, colCom) = "PILOTO"
        oSheet.Cells(filaCom, colCom + 1) = "PODIUMS"
        oSheet.Cells(filaCom, colCom + 2) = "POLES"
        oSheet.Cells(filaCom, colCom + 3) = "1r CLASIFICADO"
        oSheet.Cells(filaCom, colCom + 4) = "2o CLASIFICADO"
        oSheet.Cells(filaCom, colCom + 5) = "3r CLASIFICADO"

        Dim lPalmarés = New List(Of Object)
        'recorremos todas las competiciones

        For Each com As clCarreraSlot.logica.Competicion In lComp
            'obtenemos el palmarés de la competición y lo añadamos a la lista global
            Call com.listaPalmarés(com.dameLaPuntuación, com.getConfig.puntosPorPole, com.getConfig.puntosPorVRC, lPalmarés)
        Next

        ' cuenta is reused as the number of honours entries and sizes every range below.
        cuenta = lPalmarés.Count
        Dim linea As Integer = 1
        For Each palm In lPalmarés
            ' Each entry holds the pilot at index 0 and a list at index 1: poles, then first,
            ' second and third places. Column colCom + 1 is left for the formula.
            oSheet.Cells(filaCom + linea, colCom) = palm(0)
            'poll
            oSheet.Cells(filaCom + linea, colCom + 2) = palm(1)(0)
            'resultados
            'Oro
            oSheet.Cells(filaCom + linea, colCom + 3) = palm(1)(1)
            'Plata
            oSheet.Cells(filaCom + linea, colCom + 4) = palm(1)(2)
            'Bronce
            oSheet.Cells(filaCom + linea, colCom + 5) = palm(1)(3)
            linea += 1
        Next
        ' The single cell is resized to cuenta rows. The relative SUM formula then adjusts per
        ' row, so each row's podiums equal its first + second + third counts. Example: 2, 1, 0
        ' gives 3.
        rg = oSheet.Range(CarreraSlotExcel.Columna(colCom + 1) & (filaCom + 1).ToString, CarreraSlotExcel.Columna(colCom + 1) & (filaCom + 1).ToString).Resize(cuenta)
        With rg
            .Formula = "=SUM(" & CarreraSlotExcel.Columna(colCom + 3) & (filaCom + 1).ToString & ":" & CarreraSlotExcel.Columna(colCom + 5) & (filaCom + 1).ToString & ")"
        End With
        rg = oSheet.Range(CarreraSlotExcel.Columna(colCom) & filaCom.ToString & ":" & CarreraSlotExcel.Columna(colCom + 6) & (filaCom + cuenta).ToString)
        ' Three descending sorts run from the least important key to the most: thirds (range
        ' column 6), seconds (5), then firsts (4). First places decide the final order. Where the
        ' sort keeps ties in their prior order, seconds and then thirds break them. xlYes keeps
        ' the header row out of the sort.
        rg.Sort(rg.Columns(6), Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, , , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes)
        rg.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(CarreraSlotExcel.Columna(colCom) & filaCom.ToString & ":" & CarreraSlotExcel.Columna(colCom + 6) & (filaCom + cuenta).ToString)
        rg.Sort(rg.Columns(5), Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, , , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes)
        rg.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        rg = oSheet.Range(CarreraSlotExcel.Columna(colCom) & filaCom.ToString & ":" & CarreraSlotExcel.Columna(colCom + 6) & (filaCom + cuenta).ToString)
        rg.Sort(rg.Columns(4), Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, , , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, , Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes)
        rg.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter


        ' Styling covers colCom - 1 to colCom + 5, while the sort ranges reach colCom + 6.
        coloresDatos(cuenta, filaCom + 1, oSheet, CarreraSlotExcel.Columna(colCom - 1), CarreraSlotExcel.Columna(colCom + 5), True)
        bordesMarco(oSheet, CarreraSlotExcel.Columna(colCom - 1) & filaCom.ToString & ":" & CarreraSlotExcel.Columna(colCom + 5) & filaCom.ToString, CarreraSlotExcel.Columna(colCom - 1) & (filaCom + 1).ToString & ":" & CarreraSlotExcel.Columna(colCom + 5) & (filaCom + cuenta).ToString)

        Return lPalmarés
    End Function


    Private Sub hojaResultadosCompetición(ByVal oWB As Microsoft.Office.Interop.Excel.Workbook, ByVal ruta As String)
        Dim rg As Microsoft.Office.Interop.Excel.Range
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim fila As Integer
        Dim col As Integer

        'Y creamos la hoja de resultados.
        oSheet = oWB.Worksheets.Add
        oSheet.Name = "Resultados"
        oSheet.Cells(2, 2) = competición.nombre
        ' The title spans from B to column 9 + nKedadas, plus one when cars are shown. Example: 6
        ' meetings without cars reaches column 15.
        rg = oSheet.Range("B2:" & CarreraSlotExcel.Columna(9 + competición.nKedadas + IIf(conCoches, 1, 0)) & "2")
        With rg
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        fila = 4
        col = 3

        Call mostrarResultadosCompetición(oSheet, fila, col)
        ' mostrarVRPole receives only the sheet, so it decides its own position.
        Call mostrarVRPole(oSheet)
        ' Skips the results table and the victories, poles and meeting-record blocks with their
        ' gaps. Example: 10 pilots, 3 victories, 2 poles and 4 records give 4 + 10 + 2 + 3 + 2 + 2
        ' + 2 + 4 + 3 = 32.
        fila = 4 + competición.nPilotos + 2 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 3
        ' The race lap-record table goes four columns right of the last meeting column.
        col = 3 + competición.nKedadas + 4
        Call mostrarVRCarrera(oSheet, fila, col)

        ' Each block below starts after the previous one: results end at row 4 + nPilotos, then
        ' there is a gap, then victories, poles and meeting records follow with two-row gaps.
        Call mostrarVictorias(oSheet, 4 + competición.nPilotos + 3)
        Call mostrarPoles(oSheet, 4 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2)
        Call mostrarVRKedadas(oSheet, 4 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2)
        ' Columns are autofitted before the less-worst table is written, so that table's content
        ' does not affect the widths.
        oSheet.Range("A1:IV65536").EntireColumn.AutoFit
        ' Recomputed with the same formula as the race-record row, so the less-worst table starts
        ' in column C at that row.
        fila = 4 + competición.nPilotos + 2 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 3
        col = 3
        Call mostrarResultadosCompetiMenosPeores(oSheet, fila, col, Nothing)

        Dim logo As String = ruta & "\logo.jpg"
        ' The logo is added only if logo.jpg exists in ruta; otherwise the sheet is finished
        ' without it.
        If My.Computer.FileSystem.FileExists(logo) Then
            fila = 4 + competición.nPilotos + 3 + 5
            col = 7
            ' msoFalse/msoTrue embed the picture in the workbook instead of linking it, sized at
            ' 132 by 48 points.
            oSheet.Shapes.AddPicture(logo, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, oSheet.Columns(col).Left, oSheet.Rows(fila).Top, 24 * 5.5, 24 * 2)

        End If


    End Sub

    ''' <summary>
    ''' Discontinuous endurance competitions get the lap-sum table, and lkO is ignored there. All
    ''' others get the standard results table with lkO passed through.
    ''' </summary>
    Private Sub mostrarResultadosCompetición(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, _
                                      ByVal filaCom As Integer, _
                                      ByVal colCom As Integer, _
                                      Optional ByVal lkO As List(Of Object) = Nothing)
        If competición.modoResitenciaDiscont Then
            mostrarTablaSumaVueltas(oSheet, filaCom, colCom)
        Else
            mostrarTablaResultados(oSheet, filaCom, colCom, lkO)
        End If

    End Sub

End Class
