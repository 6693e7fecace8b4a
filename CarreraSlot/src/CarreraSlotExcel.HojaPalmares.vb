' Builds the "Palmarés" worksheet of the Excel export through Office interop, and also writes a
' meetup's race-by-race result tables. Each hojaPalmares overload adds the sheet, writes a merged
' title over B2:H2, and fills its tables through mostrarResultadosPalmarés and mostrarPalmarés.
' For a meta competition it also writes a combined summary row. It then autofits the columns and
' places an optional logo below the last table. Tables are placed from fixed start rows and column
' numbers. Shading, borders and A1 addresses come from the shared helpers coloresDatos,
' bordesMarco and Columna.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports clCarreraSlot
Partial Public Class CarreraSlotExcel

    ''' <summary>
    ''' Writes one table per race starting at row 4, column 7, with semifinal races first and final
    ''' races after. Each list is walked from its last item to its first, so later races appear
    ''' above earlier ones. Each table takes a header row, one row per entry and a blank row. The
    ''' two loops differ only in the list they read.
    ''' </summary>
    Private Sub mostrarCarrerasKedada(ByVal oSheet As Excel.Worksheet, ByVal k As logica.Kedada)
        Dim inicioFilas As Integer
        Dim nDatos As Integer
        Dim filaCarrera As Integer = 4
        Dim colCarrera As Integer = 7


        For i As Integer = k.semis.Count - 1 To 0 Step -1
            Dim c As logica.Carrera = k.semis(i)
            oSheet.Cells(filaCarrera, colCarrera) = c.nombre
            oSheet.Cells(filaCarrera, colCarrera + 1) = "PILOTO"
            oSheet.Cells(filaCarrera, colCarrera + 2) = "V.R.C."
            oSheet.Cells(filaCarrera, colCarrera + 3) = "VUELTAS"
            oSheet.Cells(filaCarrera, colCarrera + 4) = "DIF."
            oSheet.Cells(filaCarrera, colCarrera + 5) = "PEN."

            Dim pos As Integer = 1
            ' Entries rank by most laps, and ties go to the lower time, so the first row is the
            ' leader. The position label comes from this order, not from any stored value.
            Dim detallesSemi = From d In c.detalles Order By d.vueltas Descending, d.tiempo Select d
            For Each det As logica.Detalle In detallesSemi
                oSheet.Cells(filaCarrera + pos, colCarrera) = pos.ToString & "º"
                oSheet.Cells(filaCarrera + pos, colCarrera + 1) = det.corredor.piloto
                oSheet.Cells(filaCarrera + pos, colCarrera + 2) = det.tiempo
                oSheet.Cells(filaCarrera + pos, colCarrera + 2).NumberFormat = "0.00"
                oSheet.Cells(filaCarrera + pos, colCarrera + 3) = det.vueltas
                oSheet.Cells(filaCarrera + pos, colCarrera + 3).NumberFormat = "0.0"
                ' DIF. is a live formula: the leader's laps cell minus this row's laps cell. The
                ' leader shows 0, and 42.5 against 40 laps shows 2.5. It stays correct if the laps
                ' cells are edited later.
                oSheet.Cells(filaCarrera + pos, colCarrera + 4) = "=" & Columna(colCarrera + 3) & (filaCarrera + 1).ToString & "-" & Columna(colCarrera + 3) & (filaCarrera + pos).ToString
                oSheet.Cells(filaCarrera + pos, colCarrera + 4).NumberFormat = "0.0"
                oSheet.Cells(filaCarrera + pos, colCarrera + 5) = mostrarPenalización(det.penalizacion)
                pos += 1
            Next
            nDatos = pos - 1
            coloresDatos(nDatos, filaCarrera + 1, oSheet, Columna(colCarrera), Columna(colCarrera + 5), True)
            bordesMarco(oSheet, Columna(colCarrera) & filaCarrera.ToString & ":" & Columna(colCarrera + 5) & filaCarrera.ToString, _
                        Columna(colCarrera) & (filaCarrera + 1).ToString & ":" & Columna(colCarrera + 5) & (filaCarrera + nDatos).ToString)

            ' Moves down by pos + 1, which is the header, the entries and one blank row. Starting
            ' at row 4 with 3 entries, pos ends at 4, so the next header lands on row 9 and row 8
            ' stays empty. A race without entries still moves down by 2.
            filaCarrera = filaCarrera + (pos + 1)
        Next

        For i As Integer = k.finales.Count - 1 To 0 Step -1
            Dim c As logica.Carrera = k.finales(i)
            oSheet.Cells(filaCarrera, colCarrera) = c.nombre
            oSheet.Cells(filaCarrera, colCarrera + 1) = "PILOTO"
            oSheet.Cells(filaCarrera, colCarrera + 2) = "V.R.C."
            oSheet.Cells(filaCarrera, colCarrera + 3) = "VUELTAS"
            oSheet.Cells(filaCarrera, colCarrera + 4) = "DIF."
            oSheet.Cells(filaCarrera, colCarrera + 5) = "PEN."

            Dim pos As Integer = 1
            Dim detallesFinal = From d In c.detalles Order By d.vueltas Descending, d.tiempo Select d
            For Each det As logica.Detalle In detallesFinal
                oSheet.Cells(filaCarrera + pos, colCarrera) = pos.ToString & "º"
                oSheet.Cells(filaCarrera + pos, colCarrera + 1) = det.corredor.piloto
                oSheet.Cells(filaCarrera + pos, colCarrera + 2) = det.tiempo
                oSheet.Cells(filaCarrera + pos, colCarrera + 2).NumberFormat = "0.00"
                oSheet.Cells(filaCarrera + pos, colCarrera + 3) = det.vueltas
                oSheet.Cells(filaCarrera + pos, colCarrera + 3).NumberFormat = "0.0"
                oSheet.Cells(filaCarrera + pos, colCarrera + 4) = "=" & Columna(colCarrera + 3) & (filaCarrera + 1).ToString & "-" & Columna(colCarrera + 3) & (filaCarrera + pos).ToString
                oSheet.Cells(filaCarrera + pos, colCarrera + 4).NumberFormat = "0.0"
                oSheet.Cells(filaCarrera + pos, colCarrera + 5) = mostrarPenalización(det.penalizacion)
                pos += 1
            Next
            nDatos = pos - 1
            coloresDatos(nDatos, filaCarrera + 1, oSheet, Columna(colCarrera), Columna(colCarrera + 5), True)
            bordesMarco(oSheet, Columna(colCarrera) & filaCarrera.ToString & ":" & Columna(colCarrera + 5) & filaCarrera.ToString, _
                        Columna(colCarrera) & (filaCarrera + 1).ToString & ":" & Columna(colCarrera + 5) & (filaCarrera + nDatos).ToString)

            filaCarrera = filaCarrera + (pos + 1)
        Next

    End Sub

    ''' <summary>
    ''' Turns a stored penalty code into display text. Values strictly between -1999 and -1000
    ''' encode a position penalty, so -1003 gives "-3 pos.". The codes -9999, -8888 and -8889 map to
    ''' fixed words. Any other value, zero included, is shown as the plain number.
    ''' </summary>
    Public Function mostrarPenalización(ByVal p As Integer) As String
        If p < -1000 And p > -1999 Then
            Return (p + 1000).ToString & " pos."
        ElseIf p = -9999 Then
            Return "último"
        ElseIf p = -8888 Then
            Return "abandono"
        ElseIf p = -8889 Then
            Return "malaleche"
        End If

        Return CStr(p)
    End Function

    ''' <summary>
    ''' Palmarés sheet for a meta competition covering several competitions. The summary block goes
    ''' at row 4 only when the config does not treat the meta competition as a combined one. The
    ''' per-competition results always start at row 7, and the palmarés list follows them.
    ''' </summary>
    Private Sub hojaPalmares(ByVal oWB As Excel.Workbook, ByVal ruta As String, ByVal mc As logica.MetaCompeticion)
        Dim oSheet As Excel.Worksheet
        oSheet = CType(oWB.Worksheets.Add, Excel.Worksheet)
        oSheet.Name = "Palmarés"

        ' The title uses the class field competición, not mc.nombre.
        oSheet.Cells(2, 2) = "PALMARÉS " & competición.nombre
        With oSheet.Range("B2:H2")
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThick, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With
        Dim filaCompeticiones As Integer
        Dim colCompeticiones As Integer
        Dim competiciones As List(Of logica.Competicion) = mc.listaDeCompeticiones
        If mc.getConfig.metaCompComoCompCombinada = False Then
            filaCompeticiones = 4
            colCompeticiones = 3
            Me.mostrarResultadosPalmarésMeta(oSheet, filaCompeticiones, colCompeticiones, competiciones, mc)
        End If
        filaCompeticiones = 7
        colCompeticiones = 3
        Me.mostrarResultadosPalmarés(oSheet, filaCompeticiones, colCompeticiones, competiciones)

        Dim palm As New List(Of Object)
        ' The start row depends on the competition count: with 3 competitions it is 4 + 3 + 3 + 2
        ' = 12.
        Dim fila As Integer = 4 + competiciones.Count + 3 + 2
        Dim col As Integer = 3
        ' In summary-only mode palm stays an empty list, so the logo placement below counts zero
        ' list rows.
        If Me.mcSoloResumen = False Then palm = Me.mostrarPalmarés(oSheet, fila, col, competiciones)

        ' Autofits every column from A to IV after all tables are written, so the widths match the
        ' final contents.
        oSheet.Range("A1:IV65536").EntireColumn.AutoFit()
        Dim fichero As String = ruta & "\" & "logo.jpg"
        ' The logo is optional: if logo.jpg is not in ruta, nothing is inserted. The picture is
        ' embedded rather than linked and measures 132 by 48 points. Its left edge is at column
        ' col + 1, and its top is at row fila + 1 + palm.Count + 1, one row below the last
        ' palmarés row.
        If My.Computer.FileSystem.FileExists(fichero) Then
            oSheet.Shapes.AddPicture(fichero, Microsoft.Office.Core.MsoTriState.msoFalse, _
                                 Microsoft.Office.Core.MsoTriState.msoTrue, oSheet.Columns(col + 1).Left, oSheet.Rows(fila + 1 + palm.Count + 1).Top, 132, 48)
        End If

    End Sub

    Private Sub mostrarResultadosPalmarésMeta(ByVal oSheet As Excel.Worksheet, _
                                        ByVal filaCom As Integer, _
                                        ByVal colCom As Integer, _
                                        ByVal listaCompeticiones As List(Of logica.Competicion), _
                                        ByVal mc As logica.MetaCompeticion)

        Dim n As Integer = listaCompeticiones.Count
        If n = 0 Then Throw New Exception("No hay competiciones a mostrar")


        Dim lin As Integer

        ' n is reused as the number of data rows, which is always one here; the shading, borders
        ' and alignment below all use it.
        n = 1
        oSheet.Cells(filaCom, colCom) = "COMPETICIÓN"
        ' The column label follows the first mode that is set: finals mode, then championship
        ' mode, then summary-only mode, otherwise KEDADAS.
        oSheet.Cells(filaCom, colCom + 2) = IIf(Me.competición.modofinales, "MANGAS", _
                                                IIf(Me.competición.modoCampeonato, "RONDAS", _
                                                IIf(Me.mcSoloResumen, "COMPETICIONES", "KEDADAS")))
        oSheet.Cells(filaCom, colCom + 3) = "1r CLASIFICADO"
        oSheet.Cells(filaCom, colCom + 4) = "2o CLASIFICADO"
        oSheet.Cells(filaCom, colCom + 5) = "3r CLASIFICADO"
        'datos
        Dim palm As List(Of Object)
        ' Summary-only mode accumulates points over the passed list. Otherwise the call on mc
        ' takes no arguments.
        If Me.mcSoloResumen = True Then
            palm = mc.listaAcumuladoDePuntos(listaCompeticiones)
        Else
            palm = mc.listaAcumuladoDePuntos()
        End If
        lin = 1
        oSheet.Cells(filaCom + lin, colCom) = mc.nombre
        oSheet.Cells(filaCom + lin, colCom + 1) = "TODOS"
        Dim nKedadas As Integer = 0
        For Each co As logica.Competicion In listaCompeticiones
            ' A discontinuous-resistance competition counts as one. Any other competition counts
            ' its meetups minus the annulled ones, so 5 meetups with 1 annulled plus one
            ' resistance competition gives 5.
            nKedadas += IIf(co.modoResitenciaDiscont, 1, (co.nKedadas - co.nKedadasAnuladas))
        Next
        oSheet.Cells(filaCom + lin, colCom + 2) = nKedadas
        ' palm holds entries of (name, points); with fewer than three the missing places stay empty.
        If palm.Count > 0 Then oSheet.Cells(filaCom + lin, colCom + 3) = palm(0)(0) & " (" & palm(0)(1).ToString & ")"
        If palm.Count > 1 Then oSheet.Cells(filaCom + lin, colCom + 4) = palm(1)(0) & " (" & palm(1)(1).ToString & ")"
        If palm.Count > 2 Then oSheet.Cells(filaCom + lin, colCom + 5) = palm(2)(0) & " (" & palm(2)(1).ToString & ")"

        'formatos
        coloresDatos(n, filaCom + 1, oSheet, Columna(colCom - 1), Columna(colCom + 5), True)

        bordesMarco(oSheet, _
                   Columna(colCom - 1) & filaCom.ToString & ":" & Columna(colCom + 5) & filaCom.ToString, _
                   Columna(colCom - 1) & (filaCom + 1).ToString & ":" & Columna(colCom + 5) & (filaCom + n).ToString)

        With oSheet.Range(Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + 5) & (filaCom + n).ToString)
            .HorizontalAlignment = Excel.XlVAlign.xlVAlignCenter
        End With

    End Sub

    ''' <summary>
    ''' Palmarés sheet for a single competition, built from the class field competición wrapped in a
    ''' one-item list so the shared table writers can take it.
    ''' </summary>
    Private Sub hojaPalmares(ByVal oWB As Excel.Workbook, ByVal ruta As String)

        'Si el campeonato esta por mangas no se muestra
        If competición.modofinales = True Then Exit Sub
        ' The sheet is also skipped for discontinuous resistance, and when the counted meetups do
        ' not exceed the results to discard. For example, 5 meetups with 1 annulled and
        ' resultadosAQuitar 4 gives 4 ≤ 4, so no sheet is added.
        If competición.modoResitenciaDiscont = True Then Exit Sub
        If (competición.nKedadas - competición.nKedadasAnuladas) <= competición.getConfig.resultadosAQuitar Then Exit Sub

        Dim oSheet As Excel.Worksheet
        oSheet = CType(oWB.Worksheets.Add, Excel.Worksheet)
        oSheet.Name = "Palmarés"

        oSheet.Cells(2, 2) = "PALMARÉS " & competición.nombre
        With oSheet.Range("B2:H2")
            .Merge()
            .Font.Bold = True
            .Font.Size = 16
            .HorizontalAlignment = Excel.XlVAlign.xlVAlignCenter
            .Interior.Color = colorE.resaltado
            .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThick, Excel.XlColorIndex.xlColorIndexAutomatic)
        End With

        Dim filaCom As Integer = 4
        Dim colCom As Integer = 3
        Dim competiciones As New List(Of logica.Competicion)
        competiciones.Add(competición)

        Me.mostrarResultadosPalmarés(oSheet, filaCom, colCom, competiciones)

        Dim palm As List(Of Object)
        ' With a single competition the palmarés list starts at row 4 + 1 + 2 = 7.
        Dim fila As Integer = 4 + competiciones.Count + 2
        Dim col As Integer = 3
        palm = Me.mostrarPalmarés(oSheet, fila, col, competiciones)

        oSheet.Range("A1:IV65536").EntireColumn.AutoFit()
        Dim fichero As String = ruta & "\" & "logo.jpg"
        If My.Computer.FileSystem.FileExists(fichero) Then
            oSheet.Shapes.AddPicture(fichero, Microsoft.Office.Core.MsoTriState.msoFalse, _
                                 Microsoft.Office.Core.MsoTriState.msoTrue, oSheet.Columns(col + 1).Left, oSheet.Rows(fila + 1 + palm.Count + 1).Top, 132, 48)
        End If
    End Sub

End Class
