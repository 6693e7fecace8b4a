' Writes a competition's standings tables into an Excel worksheet through the interop API, each
' table anchored at a given top-left cell. Each table writes a header row and one pilot name per
' row, then fills one column per kedada by reading each row's name back from the sheet and looking
' it up in scoring lists from competición. It then adds Excel formulas for the gap to the first
' row, sorts the block in place, and calls the shared colouring and border routines.
' mostrarTablaResultados overwrites the shared modoFinales field for each kedada and restores it
' before it is read again. The title helpers write a merged heading above the anchor row and then
' hand off to the table routines.
Imports clCarreraSlot.logica
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class CarreraSlotExcel

    ''' <summary>
    ''' Builds the resistance table with columns PILOTO, one lap column per manga, DIF. and PUNTOS,
    ''' and rows sorted by points, highest first.
    ''' </summary>
    Private Sub mostrarTablaSumaVueltas(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)
        Dim j, K As Integer
        Dim nK As Kedada
        Dim pilotos As New List(Of String)
        Dim numMangas As Integer = competición.nKedadas
        Dim lPuntuaciones As List(Of Object)

        ' Both this check and the pilot check below throw before any cell is written, so a failed
        ' call leaves the sheet untouched.
        If numMangas = 0 Then
            Throw New Exception("No hay mangas que mostrar.")
        End If
        ' The pilot rows come from the detail list for the last day, index dias.Count. Only pilots
        ' in that list get a row, in that list's order, and element 0 of each entry carries the
        ' corredor.
        For Each detM In competición.listaDetallePorCantidadVueltasResistencia(competición.dias.Count)
            Dim corre As CorreCon = detM(0).corredor
            pilotos.Add(corre.piloto)
        Next
        Dim nPilotos As Integer = pilotos.Count

        If nPilotos = 0 Then
            Throw New Exception("Nadie ha corrido esta competición.")
        End If

        oSheet.Cells(filaCom, colCom) = "PILOTO"
        oSheet.Cells(filaCom, colCom).Font.Bold = True
        For j = 1 To numMangas
            oSheet.Cells(filaCom, colCom + j) = j
        Next
        oSheet.Cells(filaCom, colCom + numMangas + 1) = "DIF."
        oSheet.Cells(filaCom, colCom + numMangas + 2) = "PUNTOS"
        j = 1
        For Each piloto In pilotos
            oSheet.Cells(filaCom + j, colCom) = piloto
            j += 1
        Next
        ' K is the sheet column of the current day. The day index passed to
        ' listaDetallePorCantidadVueltasResistencia starts at 1, in step with the order of
        ' competición.dias.
        K = colCom + 1
        Dim nDias As Integer = 1
        Dim vueltInc As Double
        Dim pil As String
        For Each nK In competición.dias
            Dim lk As List(Of Object) = competición.listaDetallePorCantidadVueltasResistencia(nDias)
            For j = 1 To nPilotos
                pil = oSheet.Cells(filaCom + j, colCom).Value
                ' A pilot missing from that day's list gets 0 laps, so the cell shows 0.0 rather
                ' than staying empty.
                vueltInc = buscaVueltDelPiloto(lk, pil)
                oSheet.Cells(filaCom + j, K) = vueltInc
                oSheet.Cells(filaCom + j, K).NumberFormat = "0.0"
            Next
            K += 1
            nDias += 1
        Next
        ' Points come from a single call on the first day, which scores resistance over the whole
        ' competición. nK keeps pointing at that day for the pole and VR checks that follow.
        nK = competición.dias(0)
        lPuntuaciones = nK.puntuarResistencia(competición)

        For j = 1 To nPilotos
            pil = oSheet.Cells(filaCom + j, colCom).Value
            Dim Punto As Object = buscaPuntosDelPiloto(lPuntuaciones, pil)
            oSheet.Cells(filaCom + j, colCom + numMangas + 2) = Punto
            Dim obs As String = ""
            If Not nK.detallePole Is Nothing Then
                If nK.detallePole.corredor.piloto.CompareTo(pil) = 0 Then
                    Punto -= competición.getConfig.puntosPorPole
                    obs &= IIf(competición.getConfig.puntosPorPole > 0, "+" & competición.getConfig.puntosPorPole.ToString, "")
                End If
            End If
            If Not nK.detalleVRKedada Is Nothing Then
                If nK.detalleVRKedada.corredor.piloto.CompareTo(pil) = 0 Then
                    Punto -= competición.getConfig.puntosPorVRC
                    obs &= IIf(competición.getConfig.puntosPorVRC > 0, "+" & competición.getConfig.puntosPorVRC.ToString, "")
                End If
            End If
        Next
        ' The formula is written once and Resize fills it down, so the row reference moves while
        ' the $-fixed one stays on the first data row. If the last manga column is X and data
        ' starts at row 5, the rows get =X5-$X$5, =X6-$X$5 and so on.
        With oSheet.Range(Columna(colCom + numMangas + 1) & (filaCom + 1).ToString, Columna(colCom + numMangas + 1) & (filaCom + 1).ToString).Resize(nPilotos)
            .Formula = "=" & Columna(colCom + numMangas) & (filaCom + 1).ToString & "-$" & Columna(colCom + numMangas) & "$" & (filaCom + 1).ToString
        End With


        ' Sort keys count from the range's first column, colCom. Column numMangas+3 is therefore
        ' PUNTOS, and xlYes keeps the header row in place. After the sort, the fixed first-row
        ' reference in DIF. points at the points leader.
        With oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + numMangas + 3) & (filaCom + nPilotos).ToString, System.Reflection.Missing.Value)
            .Sort(.Columns(numMangas + 3), Excel.XlSortOrder.xlDescending, , , Excel.XlSortOrder.xlAscending, , Excel.XlSortOrder.xlAscending, Excel.XlYesNoGuess.xlYes)
        End With

        ' Colouring and borders cover the columns from the one before colCom through PUNTOS.
        coloresDatos(nPilotos, filaCom + 1, oSheet, Columna(colCom - 1), Columna(colCom + numMangas + 2), True)
        bordesMarco(oSheet, Columna(colCom - 1) & filaCom.ToString & ":" & Columna(colCom + numMangas + 2) & filaCom.ToString,
                    Columna(colCom - 1) & (filaCom + 1).ToString & ":" & Columna(colCom + numMangas + 2) & (filaCom + nPilotos).ToString)

    End Sub
    ''' <summary>
    ''' Searches the list in order for an exact match on piloto and returns element 1 of the first
    ''' matching entry. It returns 0 when nothing matches, so an absent pilot and a zero result look
    ''' the same.
    ''' </summary>
    Private Function buscaVueltDelPiloto(ByVal lPuntos As List(Of Object), ByVal piloto As String) As Double
        Dim pil As CorreCon
        For Each detC As Object In lPuntos
            pil = detC(0).corredor
            'Lo ponemos así para que los corredores visitantes 
            'que van en el campeonato deje el nombre de la escudería
            If pil.piloto.CompareTo(piloto) = 0 Then
                Return detC(1)
            End If
        Next
        Return 0
    End Function
    ''' <summary>
    ''' With lkO, each kedada is scored with the settings of the object at index 2 of its lkO entry.
    ''' Without lkO, every kedada uses competición's own scoring and configuration.
    ''' </summary>
    Private Sub mostrarTablaResultados(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer, Optional ByVal lkO As List(Of Object) = Nothing)
        Dim j, K As Integer
        Dim nK As Kedada
        ' modoFinales is shared state that the loop below changes for each kedada. It is saved
        ' here and restored after the loop, because the positions column and the extra sort depend
        ' on its original value.
        Dim modoFinalesInicial As Boolean = modoFinales
        Dim numMangas As Integer = competición.nKedadas
        Dim lPuntos As List(Of Object)


        If numMangas = 0 Then
            Throw New Exception("No hay Kedadas que mostrar.")
        End If
        Dim lPilotos As List(Of String) = competición.listaPilotos()
        Dim nPilotos As Integer = lPilotos.Count

        If nPilotos = 0 Then
            Throw New Exception("Nadie ha corrido esta competición.")
        End If

        oSheet.Cells(filaCom, colCom) = "PILOTO"
        oSheet.Cells(filaCom, colCom).Font.Bold = True
        For j = 1 To numMangas
            oSheet.Cells(filaCom, colCom + j) = j
        Next
        oSheet.Cells(filaCom, colCom + numMangas + 1) = "TOTAL"
        oSheet.Cells(filaCom, colCom + numMangas + 2) = "DIF."
        j = 1
        For Each piloto In lPilotos
            oSheet.Cells(filaCom + j, colCom) = piloto
            j += 1
        Next
        K = colCom + 1
        Dim puntuación As List(Of Integer) = Nothing
        Dim puntoPorPole As Integer = 0
        Dim puntosPorVRK As Integer
        Dim posKedada As Integer = 0
        Dim modoR As Boolean = False
        For Each nK In competición.dias
            If Not lkO Is Nothing Then
                ' In summary-only mode the per-kedada settings are not read. puntuación, the pole
                ' and VR values, modoFinales and modoR keep whatever they held before.
                If mcSoloResumen Then GoTo sigui
                puntuación = lkO(posKedada)(2).dameLaPuntuación()
                puntoPorPole = lkO(posKedada)(2).getConfig.puntosPorPole
                puntosPorVRK = lkO(posKedada)(2).getConfig.puntosPorVRC
                modoFinales = lkO(posKedada)(2).modoFinales
                modoR = lkO(posKedada)(2).modoResitenciaDiscont
            Else
                puntuación = competición.dameLaPuntuación()
                puntoPorPole = competición.getConfig.puntosPorPole
                puntosPorVRK = competición.getConfig.puntosPorVRC
            End If
sigui:
            ' Only one scoring routine runs per kedada. Finals mode wins over resistance,
            ' resistance wins over summary-only, and the plain finals scoring is the fallback.
            If modoFinales Then
                lPuntos = nK.puntuarFinalesIndividuales(puntuación, puntoPorPole, puntosPorVRK)
            ElseIf modoR Then
                ' modoR is only set to True when lkO is given, so lkO(posKedada) exists here.
                lPuntos = nK.puntuarResistencia(lkO(posKedada)(2))
            ElseIf mcSoloResumen Then
                lPuntos = nK.noPuntuarResumenes
            Else
                lPuntos = nK.puntuarFinales(puntuación, puntoPorPole, puntosPorVRK)
            End If
            For j = 1 To nPilotos
                ' An annulled kedada shows X for every pilot. A kedada with no race detail,
                ' outside finals mode, leaves its cells empty, and SUM then treats them as zero.
                If nK.anulada Then
                    oSheet.Cells(filaCom + j, K) = "X"
                Else
                    If Not nK.detalleCarrera Is Nothing Or modoFinales Then
                        Dim piloto As String
                        piloto = oSheet.Cells(filaCom + j, colCom).Value
                        oSheet.Cells(filaCom + j, K) = buscaPuntosDelPiloto(lPuntos, piloto)
                    End If
                End If
            Next
            K += 1
            posKedada += 1
        Next
        modoFinales = modoFinalesInicial
        Dim lClasProMK As List(Of Object)
        ' The positions string is taken from listaDePosiciones and cut to pilotosPorCarrera-1
        ' characters, so with 4 pilots per race the first 3 characters are kept. The leading
        ' apostrophe makes Excel store it as text.
        If modoFinales Then
            K = colCom + numMangas + 3
            lClasProMK = competición.listaDePosiciones(numMangas)
            For j = 1 To nPilotos
                Dim piloto As String = oSheet.Cells(filaCom + j, colCom).Value
                Dim clasProMK As String = CStr(buscaClasificaciónDelPiloto(lClasProMK, piloto))
                oSheet.Cells(filaCom + j, K) = "'" & clasProMK.Substring(0, competición.getConfig.pilotosPorCarrera - 1)
            Next
        End If
        ' TOTAL is a live SUM across the manga columns of the same row, so later edits to those
        ' cells change the total.
        With oSheet.Range(Columna(colCom + numMangas + 1) & (filaCom + 1).ToString, Columna(colCom + numMangas + 1) & (filaCom + 1).ToString).Resize(nPilotos)
            .Formula = "=SUM(" & Columna(colCom + 1) & (filaCom + 1).ToString & ":" & Columna(colCom + numMangas) & (filaCom + 1).ToString & ")"
        End With

        With oSheet.Range(Columna(colCom + numMangas + 2) & (filaCom + 1).ToString, Columna(colCom + numMangas + 2) & (filaCom + 1).ToString).Resize(nPilotos)
            .Formula = "=" & Columna(colCom + numMangas + 1) & (filaCom + 1).ToString & "-$" & Columna(colCom + numMangas + 1) & "$" & (filaCom + 1).ToString
        End With

        ' This sort on the positions column, key numMangas+4 from colCom, runs before the TOTAL
        ' sort. Excel keeps the existing order of equal rows, so pilots tied on TOTAL stay in
        ' position-string order.
        If modoFinales Then
            With oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + numMangas + 3) & (filaCom + nPilotos).ToString, System.Reflection.Missing.Value)
                .Sort(.Columns(numMangas + 4), Excel.XlSortOrder.xlDescending, , , Excel.XlSortOrder.xlAscending, , Excel.XlSortOrder.xlAscending, Excel.XlYesNoGuess.xlYes)
            End With
        End If
        ' Key numMangas+2 is the TOTAL column, sorted highest first. This makes the first data row
        ' the leader that DIF. measures against.
        With oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + numMangas + 3) & (filaCom + nPilotos).ToString, System.Reflection.Missing.Value)
            .Sort(.Columns(numMangas + 2), Excel.XlSortOrder.xlDescending, , , Excel.XlSortOrder.xlAscending, , Excel.XlSortOrder.xlAscending, Excel.XlYesNoGuess.xlYes)
        End With

        coloresDatos(nPilotos, filaCom + 1, oSheet, Columna(colCom - 1), Columna(colCom + numMangas + 2), True)
        bordesMarco(oSheet, Columna(colCom - 1) & filaCom.ToString & ":" & Columna(colCom + numMangas + 2) & filaCom.ToString,
                    Columna(colCom - 1) & (filaCom + 1).ToString & ":" & Columna(colCom + numMangas + 2) & (filaCom + nPilotos).ToString)
        ' Rows are sorted by now, so each pilot name is read back from the sheet rather than taken
        ' from lPilotos. That keeps the colour aligned with the row that now holds that pilot.
        nPilotos = competición.nPilotos
        K = colCom + 1
        Dim pilotoFila As String
        Dim color As Integer
        For Each nK In competición.dias
            If Not nK.detalleCarrera Is Nothing And Not nK.anulada Then
                For j = 1 To nPilotos
                    pilotoFila = oSheet.Cells(filaCom + j, colCom).Value
                    color = 0
                    ' Pole plus race win gives victoriaYSuperPole, pole alone gives superPole, and
                    ' a win alone gives victoria. A granChelem match overrides all three, and a
                    ' colour of 0 leaves the cell unfilled.
                    If Not nK.detallePole Is Nothing Then
                        If nK.detallePole.corredor.piloto.CompareTo(pilotoFila) = 0 Then
                            If nK.detalleCarrera.corredor.piloto.CompareTo(pilotoFila) = 0 Then
                                color = colorE.victoriaYSuperPole
                            Else
                                color = colorE.superPole
                            End If
                        ElseIf nK.detalleCarrera.corredor.piloto.CompareTo(pilotoFila) = 0 Then
                            color = colorE.victoria
                        End If
                    ElseIf nK.detalleCarrera.corredor.piloto.CompareTo(pilotoFila) = 0 Then
                        color = colorE.victoria
                    End If
                    If nK.granChelem = pilotoFila Then
                        color = colorE.granChelem()
                    End If
                    If color <> 0 Then
                        oSheet.Cells(filaCom + j, K).interior.Color = color
                    End If
                Next
            End If
            K += 1
        Next
    End Sub
    'Aquí ponemos un titilo a la tabla con la suma de vueltas.
    Private Sub mostrarTotalVueltas(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)
        ' The heading sits two rows above filaCom, so filaCom must be at least 3 for a valid row.
        ' The heading is merged across six columns starting at colCom.
        oSheet.Cells(filaCom - 2, colCom) = "TOTAL VUELTAS DE LOS PILOTOS"
        oSheet.Cells(filaCom - 2, colCom).Font.Bold = True
        oSheet.Range(Columna(colCom) & (filaCom - 2).ToString & ":" &
                     Columna(colCom + 5) & (filaCom - 2).ToString, System.Reflection.Missing.Value).Merge()
        mostrarTablaVueltas(oSheet, filaCom, colCom)
    End Sub
    Private Sub mostrarTotalParticipaciones(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)
        ' The heading goes one row above the table, so filaCom must be at least 2. Like the lap
        ' title, it is merged across colCom to colCom+5 before the table is drawn.
        oSheet.Cells(filaCom - 1, colCom) = "PARTICIPACIONES DE LOS PILOTOS"
        oSheet.Cells(filaCom - 1, colCom).Font.Bold = True
        oSheet.Range(Columna(colCom) & (filaCom - 1).ToString & ":" &
                     Columna(colCom + 5) & (filaCom - 1).ToString, System.Reflection.Missing.Value).Merge()
        mostrarTablaParticipaciones(oSheet, filaCom, colCom)
    End Sub


End Class
