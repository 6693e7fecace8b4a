Imports clCarreraSlot.logica
Imports Microsoft.Office.Interop


Partial Public Class CarreraSlotExcel
    Private Sub mostrarTablaParticipaciones(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)
        Dim i, fintabla As Integer
        Dim oRng As Excel.Range
        Dim lPilotos As List(Of String)
        ' Championship tables list only the semifinal pilots.
        If campeonato Then
            lPilotos = competición.listaPilotosSemis()
        Else
            lPilotos = competición.listaPilotos()
        End If
        Dim npilotos As Integer = lPilotos.Count
        Dim nColum As Integer = competición.nKedadas()
        oSheet.Cells(filaCom, colCom) = "PILOTO"
        oSheet.Cells(filaCom, colCom + 1) = "TOTAL"
        i = 1
        For Each p As String In lPilotos
            oSheet.Cells(filaCom + i, colCom) = p
            i += 1
        Next
        ' This is the row offset between this table and the results table on the Resultados sheet:
        ' the pilot count plus the other blocks' lengths and the gaps between them.
        fintabla = competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 4

        oRng = oSheet.Range(Columna(colCom + 1) & (filaCom + 1).ToString, Columna(colCom + 1) & (filaCom + 1).ToString).Resize(npilotos)
        ' The lookup range sits fintabla rows higher on the Resultados sheet than this table.
        ' Column nColum + 4 of that range is colCom + nColum + 3, its last column. Relative
        ' references make each row look up its own pilot name.
        oRng.Formula = "=VLOOKUP(" & Columna(colCom) & (filaCom + 1).ToString & ",Resultados!$" & Columna(colCom) & "$" & (filaCom + 1 - fintabla).ToString & ":Resultados!$" & Columna(colCom + nColum + 3) & "$" & (filaCom + npilotos - fintabla).ToString & "," & (nColum + 4).ToString & ",FALSE)"
        oRng = oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + 1) & (filaCom + npilotos).ToString)
        oRng.Sort(Key1:=oRng.Columns(2), Order1:=Excel.XlSortOrder.xlDescending, Header:=Excel.XlYesNoGuess.xlYes)

        coloresDatos(npilotos, filaCom + 1, oSheet, Columna(colCom - 1), Columna(colCom + 1), True)

        'Bordes del marco
        bordesMarco(oSheet, Columna(colCom - 1) & filaCom.ToString & ":" & (Columna(colCom + 1) & filaCom.ToString), Columna(colCom - 1) & (filaCom + 1).ToString & ":" & (Columna(colCom + 1) & (filaCom + npilotos).ToString))

    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to its letter name: 1 gives "A", 26 gives "Z", 27 gives
    ''' "AA", 53 gives "BA". Only one prefix letter is built, so it holds for 1 to 702 ("ZZ").
    ''' </summary>
    Private Shared Function Columna(ByVal c As Integer) As String
        Dim letraPrefijo As String = ""
        c = c - 1
        Dim residuo = c Mod 26
        Dim cociente = c \ 26
        If cociente > 0 Then
            letraPrefijo = Chr(Asc("A") + cociente - 1)
        End If
        Return letraPrefijo & Chr(Asc("A") + residuo)
    End Function
    Private Sub mostrarTablaVueltas(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)
        Dim i As Integer
        Dim lPilotos As List(Of String)
        If campeonato Then
            lPilotos = competición.listaPilotosSemis()
        Else
            lPilotos = competición.listaPilotos()
        End If
        Dim npilotos As Integer = lPilotos.Count
        Dim nColum As Integer = competición.nKedadas()
        For i = 1 To nColum
            If campeonato Then
                ' Championship headers show each day's own nKedada number; otherwise days are
                ' numbered 1 to n.
                oSheet.Cells(filaCom, colCom + i) = competición.dias(i - 1).nKedada
            Else
                oSheet.Cells(filaCom, colCom + i) = i
            End If
        Next

        oSheet.Cells(filaCom, colCom) = "PILOTO"
        oSheet.Cells(filaCom, colCom + nColum + 1) = "TOTAL"
        oSheet.Cells(filaCom, colCom + nColum + 2) = "DIF."
        oSheet.Cells(filaCom, colCom + nColum + 3) = "PARTI."

        i = 1
        For Each p As String In lPilotos
            oSheet.Cells(filaCom + i, colCom) = p
            i += 1
        Next

        ' rellenando columnas de cada día
        Dim col As Integer = colCom + 1
        For Each k As Kedada In competición.dias
            ' obtenemos tabla de vueltas anterior
            Dim lVueltas As List(Of Object) = k.calcularTotalVueltas(competición)
            ' bucle filas de pilotos
            For i = 1 To npilotos
                ' "X" is text, so SUM and COUNT ignore annulled days.
                If k.anulada Then
                    oSheet.Cells(filaCom + i, col) = "X"
                ElseIf k.detalleCarrera IsNot Nothing Or campeonato Or modoFinales Or mcSoloResumen Then
                    ' buscamos valor de vuelta de ese piloto y esa carrera
                    Dim pilot As String = oSheet.Cells(filaCom + i, colCom).Value
                    ' buscamos valor de vuelta de ese piloto en fila-col
                    Dim v As Double = buscaVueltasDelPiloto(lVueltas, pilot)
                    oSheet.Cells(filaCom + i, col).NumberFormat = "0.0"
                    ' Zero or missing laps stay blank so that COUNT in PARTI. does not count them.
                    If v > 0 Then
                        oSheet.Cells(filaCom + i, col) = v
                    End If
                End If
            Next
            ' This advances for every day, annulled or not, so each day stays under its own
            ' header.
            col += 1
        Next
        ' estableciendo columna total vueltas
        Dim oRng As Excel.Range

        oRng = oSheet.Range(Columna(colCom + nColum + 1) & (filaCom + 1).ToString, Columna(colCom + nColum + 1) & (filaCom + 1).ToString).Resize(npilotos)

        oRng.NumberFormat = "0.0"

        oRng.Formula = "=SUM(" & Columna(colCom + 1) & (filaCom + 1).ToString & ":" & Columna(colCom + nColum) & (filaCom + 1).ToString & ")"

        ' estableciendo columna diferencia vueltas

        oRng = oSheet.Range(Columna(colCom + nColum + 2) & (filaCom + 1).ToString, Columna(colCom + nColum + 2) & (filaCom + 1).ToString).Resize(npilotos)

        oRng.NumberFormat = "0.0"

        ' This is the difference to the first data row, held absolute. After the descending sort
        ' below, that row is the leader, so 120.5 against 110.0 gives 10.5.
        oRng.Formula = "=$" & Columna(colCom + nColum + 1) & "$" & (filaCom + 1).ToString & "-" & Columna(colCom + nColum + 1) & (filaCom + 1).ToString


        ' ordenar la tabla por la columna #total vueltas
        oRng = oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + nColum + 2) & (filaCom + npilotos).ToString)
        ' Column nColum + 2 of this range is TOTAL. PARTI. is outside the range, and its formula
        ' is written after the sort.
        oRng.Sort(Key1:=oRng.Columns(nColum + 2), Order1:=Excel.XlSortOrder.xlDescending, Header:=Excel.XlYesNoGuess.xlYes)


        ' estableciendo columna participaciones
        oRng = oSheet.Range(Columna(colCom + nColum + 3) & (filaCom + 1).ToString, Columna(colCom + nColum + 3) & (filaCom + 1).ToString).Resize(npilotos)

        ' COUNT skips "X" and blank cells, so annulled days and days with no laps are not counted
        ' as participations.
        oRng.Formula = "=COUNT(" & Columna(colCom + 1) & (filaCom + 1).ToString & ":" & Columna(colCom + nColum) & (filaCom + 1).ToString & ")"

        ' ahora coloreamos resultados
        coloresDatos(npilotos, filaCom + 1, oSheet, Columna(colCom - 1), Columna(colCom + nColum + 3), True)

        bordesMarco(oSheet, Columna(colCom - 1) & filaCom.ToString & ":" & Columna(colCom + nColum + 3) & filaCom.ToString, Columna(colCom - 1) & (filaCom + 1).ToString & ":" & (Columna(colCom + nColum + 3) & (filaCom + npilotos).ToString))

    End Sub

    ''' <summary>
    ''' Returns the second item of the first entry whose Detalle pilot matches, or 0 if none
    ''' matches.
    ''' </summary>
    Private Function buscaPuntosDelPiloto(ByVal lPuntos As List(Of Object), ByVal piloto As String)
        For Each Tuplap In lPuntos
            Dim detalle As clCarreraSlot.logica.Detalle = Tuplap(0)
            If detalle.corredor.piloto.CompareTo(piloto) = 0 Then
                ' ahora buscamos los puntos de ese piloto
                Return Tuplap(1)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the fifth item of the first entry whose first item matches, or 0 if none matches.
    ''' </summary>
    Private Function buscaClasificaciónDelPiloto(ByVal lPuntos As List(Of Object), ByVal piloto As String)

        For Each Tuplap In lPuntos
            Dim p As String = Tuplap(0)
            If p.CompareTo(piloto) = 0 Then
                ' ahora buscamos la clasificación de ese piloto
                Return Tuplap(4)
            End If
        Next
        Return 0

    End Function
    ''' <summary>
    ''' Returns 0 when the pilot is not in the list; the first matching entry wins.
    ''' </summary>
    Private Function buscaVueltasDelPiloto(ByVal lVueltas As List(Of Object), ByVal piloto As String) As Double
        Dim p As String
        Dim v As Double
        For Each Tuplap In lVueltas
            p = Tuplap(0)
            v = Tuplap(1)
            If p.CompareTo(piloto) = 0 Then
                Return v
            End If
        Next
        Return 0
    End Function

    ' si antes hay menos de 5 kedadas, no aplica los peores resultados, pués habrá que repetir carreras
    ' lkO: lista de skipedada que va a tomarse en consideracion para la clasificación
    Private Sub mostrarResultadosCompetiMenosPeores(ByVal oSheet As Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer, Optional ByVal lkO As List(Of Object) = Nothing)
        Dim colIni As Integer
        Dim p As String
        Dim coloracion As Integer
        Dim oRng As Excel.Range
        Dim elim As String = "ELIMINANDO "

        ' calculando el rango de resultados... total competiciones menos el toal de resultados a quitar
        ' caso de resistencia discontinua... en el código
        If competición.modoResitenciaDiscont Then
            ' Discontinuous resistance mode writes nothing here.
            Return
        End If
        Dim rAQuitar As Integer = competición.getConfig().resultadosAQuitar
        ' Only counts from 1 to 5 get a label; any other count leaves "ELIMINANDO " as is.
        If rAQuitar = 1 Then
            elim &= "EL PEOR RESULTADO"
        End If
        If rAQuitar = 2 Then
            elim &= "LOS DOS PEORES RESULTADOS"
        End If
        If rAQuitar = 3 Then
            elim &= "LOS TRES PEORES RESULTADOS"
        End If
        If rAQuitar = 4 Then
            elim &= "LOS CUATRO PEORES RESULTADOS"
        End If
        If rAQuitar = 5 Then
            elim &= "LOS CINCO PEORES RESULTADOS"
        End If
        ' The title goes one row above the table, so filaCom must be at least 2.
        oSheet.Cells(filaCom - 1, colCom) = elim
        oSheet.Cells(filaCom - 1, colCom).Font.Bold = True

        ' antes de los peores, mosramos los resultados de la comp... a mostrar aLL
        mostrarTablaResultados(oSheet, filaCom, colCom, lkO)

        Dim nPil = competición.nPilotos()
        colIni = colCom + 1


        Dim nKed As Integer = competición.nKedadas()


        ' bucle filas de pilotos
        ' descartar resultados para la columna pilotos
        ' si antes hay menos de 5 kedadas, no aplica los peores resultados, pués habrá que repetir carreras

        ' mostrar despues, una vez ordenada la tabla


        If nKed >= competición.getConfig().kedadasAntesDeAplicarPeores Then
            ' Each pass over a pilot row finds the lowest non-negative numeric result among
            ' non-annulled days and turns it into ".". That cell is no longer numeric, so the next
            ' pass picks the next lowest. Example: 10, 3, 0, 7 with two to drop leaves 10, ".",
            ' ".", 7.
            For i = filaCom + 1 To filaCom + nPil
                For j = 0 To competición.getConfig().resultadosAQuitar - 1
                    Dim peor As Integer = 99999
                    Dim columnaPeor As Integer = 0
                    For col = colIni To colIni + nKed - 1
                        'si es desc... o no se corrio lo ponemos ese valor y tratamos el siguiente
                        'si no es un numero, no lo evaluamos
                        If competición.dias(col - colIni).anulada = False Then


                            'o no es descartada de hecho la includimos, y si se han corrida carreras desp.. 
                            If IsNumeric(oSheet.Cells(i, col).Value) = True Then

                                ' The strict comparison keeps the leftmost of equal lowest values,
                                ' and a value of 99999 or more is never chosen.
                                If peor > oSheet.Cells(i, col).Value And oSheet.Cells(i, col).Value >= 0 Then
                                    peor = oSheet.Cells(i, col).Value
                                    columnaPeor = col

                                End If
                            End If
                        End If
                    Next
                    ' Zero means no numeric result was found in the row, so nothing is dropped.
                    If columnaPeor <> 0 Then
                        oSheet.Cells(i, columnaPeor).Value = "." 'para que luego le sume 0 a todo
                    End If
                Next
            Next
        End If

        ' sortear para subir a los mejores, al llevar este campo . o 0 no va. Después ya le sumamos el punto del valor 0
        oRng = oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + nKed + 2) & (filaCom + nPil).ToString)
        ' Sorts after the drops, by the column right after the day columns, so the order uses the
        ' reduced results. The "." cells move with their rows and are coloured afterwards.
        oRng.Sort(Key1:=oRng.Columns(nKed + 2), Order1:=Excel.XlSortOrder.xlDescending, Header:=Excel.XlYesNoGuess.xlYes)

        coloresDatos(nPil, filaCom + 1, oSheet, Columna(colCom - 1), (Columna(colCom + nKed + 2)), True)

        ' coloreando celdas de cada día.
        ' major vuelta es un color.
        ' ahora mostramos los resultados ordenados.
        colIni = colCom + 1

        For Each k As Kedada In competición.dias
            ' voy a escribir el piloto cabecera podio y super pole
            If Not k.detalleCarrera Is Nothing And Not k.anulada Then
                ' cargamos el pole de esa carrera

                For i = 1 To nPil
                    ' The name is read from the sheet after the sort so that it matches the row
                    ' being coloured.
                    p = oSheet.Cells(filaCom + i, colCom).Value
                    coloracion = 0
                    If Not k.detallePole Is Nothing Then
                        If k.detallePole.corredor.piloto.CompareTo(p) = 0 Then
                            If k.detalleCarrera.corredor.piloto.CompareTo(p) = 0 Then
                                coloracion = colorE.victoriaYSuperPole
                            Else
                                coloracion = colorE.superPole
                            End If
                        ElseIf k.detalleCarrera.corredor.piloto.CompareTo(p) = 0 Then
                            coloracion = colorE.victoria
                        End If
                    Else

                        If k.detalleCarrera.corredor.piloto.CompareTo(p) = 0 Then
                            coloracion = colorE.victoria
                        End If
                    End If

                    ' si es el gran chelem, lo puntuaremos en otro color
                    If k.granChelem = p Then
                        coloracion = colorE.granChelem
                    End If

                    ' A colour value of 0 is treated as no colour.
                    If coloracion <> 0 Then
                        oSheet.Cells(filaCom + i, colIni).interior.Color = coloracion
                    End If

                Next
            End If
            colIni += 1
        Next
        ' marcamos con el color de peor resultado las celdas descartadas
        nPil = competición.nPilotos()
        colIni = colCom + 1
        Dim sNum As Single = 0
        nKed = competición.nKedadas()
        ' This uses the same threshold as the drop loop, so only cells marked "." there are
        ' coloured and cleared.
        If nKed >= competición.getConfig().kedadasAntesDeAplicarPeores Then
            For i = filaCom + 1 To filaCom + nPil
                sNum = 0
                For j = colIni To colIni + nKed - 1
                    'si es desc... o no se corrio lo ponemos ese valor y tratamos el siguiente
                    If competición.dias(j - colIni).anulada = False Then
                        p = oSheet.Cells(i, j).Value
                        If Not p Is Nothing Then
                            'o no es descartada de hecho la incluimos, y si se han corrida carreras desp.. 
                            If p.CompareTo(".") = 0 Then ' peor ponderación
                                oSheet.Cells(i, j).Interior.Color = colorE.peorResultado()
                                oSheet.Cells(i, j).Value = ""
                            End If
                        End If
                    End If

                Next

            Next
        End If


    End Sub

End Class
