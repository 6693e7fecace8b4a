' Exports race results to a new, visible Excel workbook through COM automation, in two flows: a
' meta-competition made of lettered kedadas, and a single championship. Each public entry point
' starts Excel, loads the colour palette into colorE, builds its sheets and then hands Excel to
' the user. Any exception, including the null-input check, is caught and shown in a message box
' rather than passed to the caller. The helpers share state through the class fields, so
' competición must be assigned before any mostrar helper runs, because those helpers read pilot
' counts, kedada lists and section sizes from it. Each section's starting row is computed from the
' sizes of the sections drawn above it.
Imports clCarreraSlot.logica
Imports System.Collections.Generic
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic
Imports System.Windows.Forms


Partial Public Class CarreraSlotExcel

#Region "VARIABLES GLOBALES"
    ''' <summary>
    ''' Each entry point reloads this palette from ColoresExcel.cargarColoresExcel before drawing,
    ''' so this initial instance is replaced.
    ''' </summary>
    Dim colorE As ColoresExcel = New ColoresExcel
    ''' <summary>
    ''' Shared competition read by the drawing helpers; the meta flow builds a fresh one from its
    ''' kedadas, while the championship flow assigns the object passed in.
    ''' </summary>
    Dim competición As Competicion
    Dim cuantosPilotosEnPole As Integer
    Dim campeonato As Boolean = False
    Dim modoFinales As Boolean = False
    ''' <summary>
    ''' Set only by resultadosCAMPEONATO, as the inverse of the championship's sinCoches; the meta
    ''' flow leaves it unchanged.
    ''' </summary>
    Dim conCoches As Boolean = True
    ''' <summary>
    ''' Copied from mc.mostrarResumen. When True, the poles block, the per-kedada fast laps and the
    ''' non-combined adjusted table are not drawn, but combined mode still draws its adjusted table.
    ''' </summary>
    Dim mcSoloResumen As Boolean = False
    Sub New()

    End Sub
#End Region

#Region "Exportar METACOMPETICIÓN a EXCEL"
    Public Sub resultadosMETACOMPETICIÓN(ByVal mc As MetaCompeticion, ByVal ruta As String)
        Try
            If mc Is Nothing Then
                ' The exception is raised inside the Try, so a missing meta-competition ends in
                ' the error message box.
                Throw New Exception("No hay ninguna metaCompetición.")
            End If

            Dim oXL As Microsoft.Office.Interop.Excel.Application
            Dim oWB As Microsoft.Office.Interop.Excel.Workbook

            ' Late-bound creation of a new Excel instance, where the empty server name means the
            ' local machine; making it visible at once lets the user watch the sheets fill.
            oXL = CType(CreateObject("Excel.Application", ""), Microsoft.Office.Interop.Excel.Application)
            oXL.Visible = True
            oWB = oXL.Workbooks.Add

            ' The palette must be loaded before any sheet is drawn, because every fill colour
            ' below is read from colorE.
            colorE = ColoresExcel.cargarColoresExcel

            ' The results sheet is built first, then the palmares sheet; ruta is the folder where
            ' hojaResultadosMeta looks for logo.jpg.
            hojaResultadosMeta(oWB, ruta, mc)
            hojaPalmares(oWB, ruta, mc)


            ' Leaves Excel open under the user's control after this method returns, instead of
            ' tying its lifetime to this automation reference.
            oXL.UserControl = True

        Catch ex As Exception
            ' The inner exception's message is appended with no separator, so both texts run
            ' together in the box.
            Dim mensajeExtra As String = ""
            If ex.InnerException IsNot Nothing Then
                mensajeExtra = ex.InnerException.Message
            End If
            MessageBox.Show(ex.Message + mensajeExtra, "ERROR")
        End Try
    End Sub

    Private Sub hojaResultadosMeta(ByVal oWB As Microsoft.Office.Interop.Excel.Workbook, ByVal ruta As String, ByVal mc As MetaCompeticion)
        Dim oRng As Microsoft.Office.Interop.Excel.Range
        ' Worksheets.Add with every argument missing inserts one sheet before the active sheet;
        ' naming it Resultados requires that no other sheet in the workbook has that name.
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(oWB.Worksheets.Add(Type.Missing, Type.Missing, Type.Missing, Type.Missing), Microsoft.Office.Interop.Excel.Worksheet)
        oSheet.Name = "Resultados"

        '---------------------------------------------------
        '--preparamos las kedadas para los resultados
        Dim lk As List(Of Object) = mc.prepararParaResultados()
        ' Each item of lk is read by position: (0) is the Kedada, (1) is a number that becomes its
        ' letter, and (2) is the sub-competition the kedada belongs to, as used in
        ' mostrarResultadosMetaMenosPeores.
        mcSoloResumen = mc.mostrarResumen
        '--añadimos las kedadas al objeto Competicion
        Dim numColumna As Integer
        Dim letra, letra2 As String
        Dim itemKedada As Object


        oSheet.Cells(2, 2).Value = mc.nombre
        ' The title row spans from B to the column Columna gives for 5 + the number of kedadas,
        ' which is the same right edge the legend uses.
        oRng = oSheet.Range("B2:" + Columna(5 + lk.Count) + "2")
        With oRng
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous,
                              Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick,
                              Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic,
                              Type.Missing)
        End With

        Dim lk2 As List(Of String) = New List(Of String)
        ' competición is replaced by a fresh Competicion holding just these kedadas and the
        ' meta-competition's configuration; every later helper in this method reads from it.
        competición = New Competicion(mc.nombre, False)
        For Each itemKedada In lk
            competición.dias.Add(itemKedada(0))
            ' The number in item(1) plus 64 is an ASCII code, so 1 gives "A" and 2 gives "B",
            ' matching the letters in mostrarLeyendaMeta.
            lk2.Add(Chr(CInt(itemKedada(1) + 64)))
        Next
        competición.setConfig(mc.getConfig)


        Dim fila As Integer = 4
        Dim col As Integer = 2
        ' The legend goes at row 4, column B; the kedada letters go on row 5, and the results
        ' table starts at row 6, column C.
        mostrarLeyendaMeta(oSheet, fila, col, mc, lk.Count)

        'ponemos las letras de las kedadas
        fila = 6
        col = 3
        numColumna = 1
        For Each letra In lk2
            ' Letters start one column to the right of col (column D for the first kedada),
            ' because column col holds the pilot names.
            oSheet.Cells(fila - 1, col + numColumna).Font.Bold = True
            oSheet.Cells(fila - 1, col + numColumna) = letra
            numColumna += 1

        Next
        mostrarResultadosCompetición(oSheet, fila, col, lk)


        ' Sections stack down from the results: victories start at 6 + nPilotos + 3, and each
        ' later section starts two rows past the previous list's length. For example, 10 pilots
        ' and 4 victories put victories at row 19 and poles at row 25.
        mostrarVictorias(oSheet, 6 + competición.nPilotos + 3)
        '-----------
        If Not mcSoloResumen Then
            mostrarPoles(oSheet, 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2)

            mostrarVRKedadas(oSheet, 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2)
        End If

        '---------------------------------------------------

        'Ponemos el total de vueltas y participaciones
        If competición.nKedadas < 128 Then
            ' With fewer than 128 kedadas the laps table sits beside the results, five columns
            ' past the last kedada column (6 kedadas give row 6, column 14); otherwise it moves
            ' below every section.
            fila = 6
            col = 3 + competición.nKedadas + 5
        Else
            fila = 6 + (competición.nPilotos + 3) * 2 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 2 + 5
            col = 3
        End If

        'ponemos las letras de las kedadas
        numColumna = 1
        For Each letra2 In lk2
            oSheet.Cells(fila - 1, col + numColumna).Font.Bold = True
            oSheet.Cells(fila - 1, col + numColumna) = letra2
            numColumna += 1

        Next
        mostrarTotalVueltas(oSheet, fila, col)

        ' This row adds up every left-hand section plus 4, in the same column as the side laps
        ' table. The offsets count poles and fast laps even when mcSoloResumen leaves them
        ' undrawn, so rows stay the same either way.
        fila = 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 4
        col = 3 + competición.nKedadas + 5

        If competición.nKedadas < 128 Then
            mostrarTotalParticipaciones(oSheet, fila, col)
        End If

        '----------

        oSheet.Range("A1:IV65536").EntireColumn.AutoFit()

        '-----------------------------------------
        'Ponemos el resultado de la metaCompeticion combinada

        If mc.getConfig.metaCompComoCompCombinada = True Then
            'tenemos que mostrar puntosMenosPeores

            fila = 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 2
            ' Combined mode draws a second legend two rows under the fast-lap section, with the
            ' adjusted table three rows below it, whatever mcSoloResumen says.
            col = 2
            mostrarLeyendaMeta(oSheet, fila, col, mc, lk.Count)

            fila = 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 3 + 2
            col = 3
            numColumna = 1
            For Each letra In lk2
                oSheet.Cells(fila - 1, col + numColumna).Font.Bold = True
                oSheet.Cells(fila - 1, col + numColumna) = letra
                numColumna += 1

            Next
            mostrarResultadosCompetiMenosPeores(oSheet, fila, col, lk)

        Else
            If Not mcSoloResumen Then
                'ponemos los resultadosCompeMenoresPeores
                fila = 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 2
                ' In non-combined mode the adjusted table is drawn only for full output, and it
                ' starts two rows below its legend instead of three.
                col = 2
                mostrarLeyendaMeta(oSheet, fila, col, mc, lk.Count)
                fila = 6 + competición.nPilotos + 3 + competición.listaVictorias.Count + 2 + competición.listaPoles.Count + 2 + competición.listaVRKedadas.Count + 2 + 2
                col = 3
                numColumna = 1
                For Each letra In lk2
                    oSheet.Cells(fila - 1, col + numColumna).Font.Bold = True
                    oSheet.Cells(fila - 1, col + numColumna) = letra
                    numColumna += 1

                Next
                mostrarResultadosMetaMenosPeores(oSheet, fila, col, lk)
            End If

        End If



        ' The optional logo is embedded, not linked, at column 7, eight rows below the last pilot
        ' row, and sized to 132 by 48 points.
        Dim rutalogo As String = ruta + "\logo.jpg"
        If My.Computer.FileSystem.FileExists(rutalogo) Then
            fila = 6 + competición.nPilotos + 3 + 5
            col = 7
            oSheet.Shapes.AddPicture(rutalogo, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, oSheet.Columns(col, Type.Missing).Left, oSheet.Rows(fila, Type.Missing).Top, 132, 48)
        End If


    End Sub


    ''' <summary>
    ''' Draws the normal results table, then rewrites it. Cells flagged against each
    ''' sub-competition's points list become ".", the table is sorted on its total column, winners
    ''' and poles are coloured, and the flagged cells are finally painted as worst results and
    ''' emptied.
    ''' </summary>
    Private Sub mostrarResultadosMetaMenosPeores(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer, ByVal lkO As List(Of Object))

        'se mostrarían los resultados de la competición pero dejando los puntos de los menos peores resultados y convertidos en PUNTOS 
        Me.mostrarResultadosCompetición(oSheet, filaCom, colCom, lkO)

        'con lista resultados ordenados por puntos.... buscar los menosPeores en cada kedadas....
        Dim nPilotos As Integer = competición.nPilotos()
        ' Kedada columns start right after the pilot-name column colCom and follow the order of
        ' competición.dias.
        Dim colCompFCkedadas As Integer = colCom + 1
        Dim nkedadas As Integer = competición.nKedadas

        '--------
        Dim filaC As Integer = filaCom + 1
        ' Row filaCom is the header; the pilot rows are the nPilotos rows below it.
        Dim filaF As Integer = filaCom + nPilotos
        For fila As Integer = filaC To filaF
            For col As Integer = colCompFCkedadas To colCompFCkedadas + nkedadas - 1
                ' Annulled kedadas and non-numeric cells, such as blanks, are left untouched.
                If competición.dias(col - colCompFCkedadas).anulada = False AndAlso IsNumeric(oSheet.Cells(fila, col).Value) Then
                    'si no ha sido anulada comprobar si ha menos peores estos
                    Dim kedadaMeta As Kedada, compeCascada As Competicion

                    Dim posKedada As Integer = col - colCompFCkedadas

                    kedadaMeta = lkO(posKedada)(0)
                    ' lkO has the same order as competición.dias, so one column offset indexes
                    ' both.
                    compeCascada = lkO(posKedada)(2)

                    'comprobamos ahora si la kedada tiene menosPeores.... si no es así salimos pues hemos terminado....
                    If compeCascada.modoResitenciaDiscont Then
                        ' Exit For leaves only the column loop, so this pilot's later kedada
                        ' columns are skipped once a discontinuous-resistance sub-competition is
                        ' met; the next pilot row starts over.
                        Exit For
                    Else

                        ' The list is rebuilt for every cell from the sub-competition's own
                        ' scoring, pole points, resultadosAQuitar and kedada count.
                        Dim lp As List(Of Object) = compeCascada.listaDePuntosMenosPeores(compeCascada.dameLaPuntuación, compeCascada.getConfig.puntosPorPole, _
                                                                                      compeCascada.getConfig.resultadosAQuitar, compeCascada.nKedadas)

                        'la posiciónDeKedada
                        posKedada = compeCascada.dias.IndexOf(kedadaMeta)

                        'ahora buscamos el piloto menosPeor de esa Kedada....
                        Dim nombrePiloto As String = CStr(oSheet.Cells(fila, colCom).Value)
                        Dim puntos As Integer = oSheet.Cells(fila, col).value
                        ' The position now refers to the kedada's index inside the
                        ' sub-competition's dias, because lp is laid out by that competition's
                        ' days.
                        Dim resultado As Integer = buscaPuntosEnLP(lp, nombrePiloto, posKedada)

                        ' Only a stored value of -777 flags the cell; a pilot missing from lp
                        ' makes the lookup return -1, and the points stay in the cell.
                        If resultado = -777 Then
                            'no lo ha encontrado en la lista
                            oSheet.Cells(fila, col).value = "."
                        End If
                    End If

                End If


            Next

        Next

        ' The sort covers the header row through the last pilot, from column colCom to colCom +
        ' nkedadas + 2. With colCom 3 and 4 kedadas that is columns 3 to 9, sorted descending on
        ' absolute column 8, and the first row is kept as the header.
        Dim rangoOrden As Microsoft.Office.Interop.Excel.Range = oSheet.Range(Columna(colCom) + filaCom.ToString + ":" + Columna(colCom + nkedadas + 2) + (filaCom + nPilotos).ToString)
        rangoOrden.Sort(Key1:=rangoOrden.Columns(nkedadas + 2), Order1:=Microsoft.Office.Interop.Excel.XlSortOrder.xlDescending, Header:=Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes)


        ' The shading spans from one column left of the names to the last sorted column, starting
        ' at the first pilot row.
        Call coloresDatos(nPilotos, filaCom + 1, oSheet, Columna(colCom - 1), Columna(colCom + nkedadas + 2), True)


        'Ponemos los colores a las Kedadas
        Dim filaC1, filaF1 As Integer, letra, piloto As String, colorCelda As Integer, kedadaDia As Kedada
        ' Colours are applied after sorting, so each row's pilot is read back from the names
        ' column instead of being taken from the original order.
        For Each kedadaDia In competición.dias
            If kedadaDia.detalleCarrera IsNot Nothing And Not kedadaDia.anulada Then
                For filaC1 = 1 To nPilotos
                    piloto = oSheet.Cells(filaCom + filaC1, colCom).Value

                    ' Priority: pole plus win gives victoriaYSuperPole, pole alone gives
                    ' superPole, and a win alone gives victoria. A gran chelem overrides all
                    ' three, and 0 means the cell gets no fill.
                    colorCelda = 0
                    If kedadaDia.detallePole IsNot Nothing Then
                        If kedadaDia.detallePole.corredor.piloto.CompareTo(piloto) = 0 Then
                            'es piloto en pole
                            If kedadaDia.detalleCarrera.corredor.piloto.CompareTo(piloto) = 0 Then
                                'es piloto en la VICTORIA
                                colorCelda = colorE.victoriaYSuperPole
                            Else
                                colorCelda = colorE.superPole
                            End If
                        Else
                            If kedadaDia.detalleCarrera.corredor.piloto.CompareTo(piloto) = 0 Then
                                'es piloto en la VICTORIA
                                colorCelda = colorE.victoria
                            End If
                        End If
                    Else
                        If kedadaDia.detalleCarrera.corredor.piloto.CompareTo(piloto) = 0 Then
                            'es piloto en la VICTORIA
                            colorCelda = colorE.victoria
                        End If
                    End If

                    ' granChelem() is compared with the pilot's name, so only an equal name string
                    ' marks the cell.
                    If kedadaDia.granChelem() = piloto Then
                        'es gran chelem
                        colorCelda = colorE.granChelem
                    End If

                    If colorCelda <> 0 Then
                        'poner color
                        oSheet.Cells(filaCom + filaC1, colCompFCkedadas).interior.Color = colorCelda
                    End If
                Next
                'FIN DE ENCONTRAR VICTORIAS O POLES
            End If

            ' The column advances for every kedada, including annulled ones and those without a
            ' race detail, which keeps the columns aligned with dias.
            colCompFCkedadas += 1
        Next

        '-----------------------------------------------------------------
        'Buscar si tiene el piloto peor resultados y marcarlos
        nPilotos = competición.nPilotos()
        colCompFCkedadas = colCom + 1
        nkedadas = competición.nKedadas

        ' Marking happens only when there are more kedadas than kedadasAntesDeAplicarPeores. For
        ' example, a setting of 5 with exactly 5 kedadas leaves the "." markers visible.
        If nkedadas > competición.getConfig.kedadasAntesDeAplicarPeores Then
            Dim resultado As String
            '--------
            'si se han disputado menos kedadas que el parámetro de MENOS PEORES, no hacemos nada... 
            filaC = filaCom + 1
            filaF = filaCom + nPilotos
            For fila As Integer = filaC To filaF
                Dim contador As Integer = 0
                For col As Integer = colCompFCkedadas To colCompFCkedadas + nkedadas - 1
                    If competición.dias(col - colCompFCkedadas).anulada = False Then
                        'si no ha sido anulada comprobar si ha menos peores estos

                        Dim valor As Integer
                        ' Assigning a numeric cell to a String turns it into text, so only cells
                        ' holding exactly "." match.
                        resultado = oSheet.Cells(fila, col).Value

                        If resultado IsNot Nothing AndAlso resultado.CompareTo(".") = 0 Then
                            'tiene un peor
                            oSheet.Cells(fila, col).Interior.Color = colorE.peorResultado
                            ' Each flagged cell keeps only the worst-result fill and loses its
                            ' marker text.
                            oSheet.Cells(fila, col).Value = ""
                        End If
                    End If


                Next

            Next

        End If

    End Sub

    ''' <summary>
    ''' Finds the first lp entry whose (0) name compares equal to piloto, and returns the value at
    ''' poskedada in that entry's (1) list; returns -1 when no entry matches.
    ''' </summary>
    Private Function buscaPuntosEnLP(ByVal lp As List(Of Object), ByVal piloto As String, ByVal poskedada As Integer) As Integer
        Dim puntos As Integer = -1
        Dim pil As String

        For Each lp2 In lp
            pil = lp2(0)
            If piloto.CompareTo(pil) = 0 Then
                'lo encontramos
                puntos = lp2(1)(poskedada)
                Exit For
            End If
        Next
        Return puntos

    End Function


    ''' <summary>
    ''' Joins each name in mc.listaNombres with the letter Chr(64 + position), so two names give " A
    ''' = first  B = second ", and merges the text from colCom to the column for 5 + nkedadas.
    ''' </summary>
    Private Sub mostrarLeyendaMeta(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer, ByVal mc As MetaCompeticion, ByVal nkedadas As Integer)
        Dim oRng As Microsoft.Office.Interop.Excel.Range
        Dim numColumna As Integer = 1
        Dim leyenda As String = ""
        For Each str As String In mc.listaNombres
            leyenda += " " + Chr(64 + numColumna) + " = " + str + " "
            numColumna += 1
        Next

        oSheet.Cells(filaCom, colCom).Value = leyenda
        oRng = oSheet.Range(Columna(colCom) + filaCom.ToString + ":" + Columna(5 + nkedadas) + filaCom.ToString)

        With oRng
            .Merge()
            .Font.Bold = True
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.linea1()
        End With
    End Sub
#End Region


#Region "Exportar CAMPEONATO a EXCEL"
    Public Sub resultadosCAMPEONATO(ByVal c As Competicion, ByVal ruta As String)

        Try
            If c Is Nothing Then
                Throw New Exception("No hay ningún campeonato.")
            End If
            ' competición must be set before any drawing, because hojasKedadas and the results
            ' sheet read from it; campeonato then stays True on this instance.
            competición = c
            conCoches = Not competición.sinCoches

            Dim oXL As Microsoft.Office.Interop.Excel.Application
            Dim oWB As Microsoft.Office.Interop.Excel.Workbook

            campeonato = True

            oXL = CType(CreateObject("Excel.Application", ""), Microsoft.Office.Interop.Excel.Application)
            oXL.Visible = True
            oWB = oXL.Workbooks.Add

            ' The palette is loaded before any sheet is built; the per-kedada sheets are created
            ' first and the Resultados sheet last.
            colorE = ColoresExcel.cargarColoresExcel

            'vamos a crear las hojas de las kedadas
            hojasKedadas(oWB)


            'vamos a tener que crear la hoja
            hojaResultadosCampeonato(oWB, ruta)


            'objeto Excel al usuario...
            oXL.UserControl = True

        Catch ex As Exception
            Dim mensajeExtra As String = ""
            If ex.InnerException IsNot Nothing Then
                mensajeExtra = ex.InnerException.Message
            End If
            MessageBox.Show(ex.Message + mensajeExtra, "ERROR")
        End Try

    End Sub

    Private Sub hojaResultadosCampeonato(ByVal oWB As Microsoft.Office.Interop.Excel.Workbook, ByVal ruta As String)
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oRng As Microsoft.Office.Interop.Excel.Range
        oSheet = CType(oWB.Worksheets.Add(Type.Missing, Type.Missing, Type.Missing, Type.Missing), Microsoft.Office.Interop.Excel.Worksheet)
        oSheet.Name = "Resultados"

        oSheet.Cells(2, 2) = competición.nombre


        'vamos a poner el listado del total de Puntos y Vueltas
        oRng = oSheet.Range("B2:" + Columna(11 + competición.nKedadas + 6) + "2")
        With oRng
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous,
                              Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick,
                              Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic,
                              Type.Missing)

        End With

        'ponemos el total de puntos
        Dim fila As Integer = 4
        ' The championship totals go at row 4, column B, the laps table from column 10, and the
        ' race fast laps at 11 + nKedadas + 3. With 8 kedadas, the fast laps start at column 22
        ' and the title spans to column 25.
        Dim col As Integer = 2
        mostrarResultadoCampeonato(oSheet, fila, col)
        'ponemos el total de vueltas
        fila = 4
        col = 10
        mostrarTotalVueltas(oSheet, fila, col)

        'ponemos las vueltas rápidas de carrera
        fila = 4
        col = 11 + competición.nKedadas + 3
        mostrarVRCarrera(oSheet, fila, col)

        ' AutoFit runs over the whole A1:IV65536 grid, so every column drawn above is sized to its
        ' content.
        oSheet.Range("A1:IV65536").EntireColumn.AutoFit()

        Dim rutalogo As String = ruta + "\logo.jpg"
        If My.Computer.FileSystem.FileExists(rutalogo) Then
            ' In a championship the logo goes at a fixed point offset of (380, 100) instead of
            ' being anchored to a cell.
            oSheet.Shapes.AddPicture(rutalogo, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoTrue, 380, 100, 132, 48)
        End If

    End Sub

    ''' <summary>
    ''' Walks the kedadas from last to first and passes result lists to mostrarListaPilotos for the
    ''' last kedada and for each kedada with a negative nKedada. Blocks stack downward with
    ''' positions that keep counting: a first block of 12 pilots starts the next block at position
    ''' 13, 14 rows lower.
    ''' </summary>
    Private Sub mostrarResultadoCampeonato(ByVal oSheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal filaCom As Integer, ByVal colCom As Integer)
        Dim lRes As Object
        Dim posCampeonato As Integer = 1

        'recorremos las kedadas desde la última hacia la primera
        Dim kedadaDia As Kedada
        For i As Integer = competición.dias.Count - 1 To 0 Step -1
            kedadaDia = competición.dias(i)
            If kedadaDia.nKedada < 0 Or i = competición.dias.Count - 1 Then
                lRes = kedadaDia.puntuarFinalesConjuntas(competición.dameLaPuntuación, competición.getConfig.puntosPorPole)
                mostrarListaPilotos(oSheet, filaCom, colCom, lRes, posCampeonato)
                posCampeonato += lRes.Count
                ' filaCom is passed ByVal, so moving it down here does not change the caller's
                ' row.
                filaCom += 2 + lRes.Count
            End If
        Next

    End Sub


#End Region

End Class
