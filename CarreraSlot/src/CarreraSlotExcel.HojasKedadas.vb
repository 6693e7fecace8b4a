' Exports a slot-car competition to a new, visible Excel workbook through COM interop. The public
' entry point stores the competition and its mode flags in class fields, loads the colour set and
' then builds the meeting sheets, the results sheet and the palmarès sheet in that order, so every
' sheet builder reads the same shared state. The meeting sheets depend on the competition mode:
' either one combined sheet, or one sheet per non-cancelled meeting with a title banner and
' sections chosen by the campeonato and modoFinales flags. Any exception, including a missing
' competition, is caught and shown in a message box.
Imports clCarreraSlot.logica
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class CarreraSlotExcel


    ''' <summary>
    ''' Writes a six-column header at filaCom and one row per element of ldOrden below it. Each
    ''' element is indexed late-bound with r(0) to get its Detalle. posición is the first ordinal to
    ''' print, so a caller can continue numbering: posición 4 with three entries prints 4º, 5º and
    ''' 6º.
    ''' </summary>
    Private Sub mostrarListaPilotos(ByVal oSheet As Excel.Worksheet, _
                                    ByVal filaCom As Integer, ByVal colCom As Integer, _
                                    ByVal ldOrden As Object, ByVal posición As Integer)
        oSheet.Cells(filaCom, colCom) = "POSICIÓN"
        oSheet.Cells(filaCom, colCom + 1) = "PILOTO"
        oSheet.Cells(filaCom, colCom + 2) = "COCHE"
        oSheet.Cells(filaCom, colCom + 3) = "VUELTAS"
        oSheet.Cells(filaCom, colCom + 4) = "VRC"
        oSheet.Cells(filaCom, colCom + 5) = "PENALIZACIÓN"

        Dim det As Detalle
        Dim cuenta As Integer = 1
        For Each r In ldOrden
            det = r(0)
            oSheet.Cells(filaCom + cuenta, colCom) = posición & "º"
            oSheet.Cells(filaCom + cuenta, colCom + 1) = det.corredor.piloto
            oSheet.Cells(filaCom + cuenta, colCom + 2) = det.corredor.coche
            oSheet.Cells(filaCom + cuenta, colCom + 3) = det.vueltas
            oSheet.Cells(filaCom + cuenta, colCom + 3).NumberFormat = "0.0"
            oSheet.Cells(filaCom + cuenta, colCom + 4) = det.tiempo
            oSheet.Cells(filaCom + cuenta, colCom + 4).NumberFormat = "0.00"
            oSheet.Cells(filaCom + cuenta, colCom + 5) = mostrarPenalización(det.penalizacion)
            posición += 1
            cuenta += 1
        Next r

        ' After the loop, cuenta is one more than the rows written (three entries leave it at 4),
        ' so the last data row is filaCom + cuenta - 1.
        coloresDatos(cuenta, filaCom, oSheet, Columna(colCom), Columna(colCom + 5), False)

        ' Frames the header row and the data block as two separate ranges.
        bordesMarco(oSheet, Columna(colCom) & filaCom.ToString & ":" & Columna(colCom + 5) & filaCom.ToString, _
                                    Columna(colCom) & (filaCom + 1).ToString & ":" & Columna(colCom + 5) & (filaCom + cuenta - 1).ToString)

    End Sub

    Public Sub resultadosCOMPETICIÓN( _
                    ByVal c As Competicion, _
                    ByVal ruta As String)
        Try

            ' Thrown inside the Try, so a missing competition ends in the same error message box
            ' as any other failure.
            If IsNothing(c) Then
                Throw New System.Exception("No hay ninguna competición.")
            End If

            ' These fields are read by the sheet builders called below, so they must be set before
            ' any sheet is created.
            competición = c
            conCoches = Not (competición.sinCoches())
            modoFinales = competición.modofinales

            Dim excelApp As Excel.Application
            Dim workBook As Excel.Workbook

            ' Late-bound creation starts a new Excel instance. It is made visible immediately, so
            ' sheets appear while they are filled.
            excelApp = CreateObject("Excel.Application")
            excelApp.Visible = True

            workBook = excelApp.Workbooks.Add

            ' colorE must be loaded here, before any sheet builder reads its colours.
            colorE = ColoresExcel.cargarColoresExcel
            hojasKedadas(workBook)
            hojaResultadosCompetición(workBook, ruta)
            hojaPalmares(workBook, ruta)

            ' Hands the Excel instance to the user so it stays open after this method returns.
            excelApp.UserControl = True
        Catch ex As Exception
            Dim mensajeExtra As String = ""
            ' The inner message is appended directly to the outer one, with no separator.
            If ex.InnerException IsNot Nothing Then mensajeExtra = ex.InnerException.Message
            MessageBox.Show(ex.Message & mensajeExtra, "ERROR")
        End Try

    End Sub

    ''' <summary>
    ''' Adds a sheet listing colour names from KnownColor, with a swatch in column B. Only names
    ''' whose enum value is above 27 are written, and rows advance only for those, so the list has
    ''' no gaps.
    ''' </summary>
    Private Sub hojaColores(ByVal oWB As Excel.Workbook)
        Dim oSheet As Excel.Worksheet
        oSheet = oWB.Worksheets.Add()
        Dim c As Integer = 1
        For Each sName As String In System.Enum.GetNames(GetType(System.Drawing.KnownColor))
            Dim kc As KnownColor = [Enum].Parse(GetType(KnownColor), sName)
            If kc > 27 Then
                oSheet.Cells(c, 1) = sName
                oSheet.Cells(c, 2).Interior.Color = colorE.ToRGB(Color.FromName(sName))
                c += 1
            End If
        Next sName
    End Sub

    Private Sub hojaTodosLosDatos(ByVal oWB As Excel.Workbook)
        Dim oSheet As Excel.Worksheet
        oSheet = oWB.ActiveSheet
        oSheet.Name = "Todo"

        oSheet.Cells(1, 1).Value = "nKedada"
        oSheet.Cells(1, 2).Value = "Fecha kedada"
        oSheet.Cells(1, 3).Value = "Tipo C."
        oSheet.Cells(1, 4).Value = "Piloto"
        oSheet.Cells(1, 5).Value = "Coche"
        oSheet.Cells(1, 6).Value = "VRC"
        oSheet.Cells(1, 7).Value = "Vueltas"
        oSheet.Cells(1, 8).Value = "Penalización"
        oSheet.Range("A1", "H1").Font.Bold = True

        Dim f As Integer = 2
        For Each k As Kedada In competición.dias
            If Not (k.anulada) Then
                ' Pole rows fill only columns 1 to 6; laps and penalty are left blank.
                For Each c As Carrera In k.poles
                    For Each dt As Detalle In c.detalles
                        oSheet.Cells(f, 1).Value = k.nKedada
                        oSheet.Cells(f, 2).Value = k.fecha
                        oSheet.Cells(f, 3).Value = c.nombre
                        oSheet.Cells(f, 4).Value = dt.corredor.piloto
                        oSheet.Cells(f, 5).Value = dt.corredor.coche
                        oSheet.Cells(f, 6).Value = dt.tiempo
                        oSheet.Cells(f, 6).NumberFormat = "0.00"
                        f += 1
                    Next dt
                Next c
                For Each c As Carrera In k.semis
                    For Each dt As Detalle In c.detalles
                        oSheet.Cells(f, 1).Value = k.nKedada
                        oSheet.Cells(f, 2).Value = k.fecha
                        oSheet.Cells(f, 3).Value = c.nombre
                        oSheet.Cells(f, 4).Value = dt.corredor.piloto
                        oSheet.Cells(f, 5).Value = dt.corredor.coche
                        oSheet.Cells(f, 6).Value = dt.tiempo
                        oSheet.Cells(f, 6).NumberFormat = "0.00"
                        oSheet.Cells(f, 7).Value = dt.vueltas
                        oSheet.Cells(f, 7).NumberFormat = "0.0"
                        oSheet.Cells(f, 8).Value = mostrarPenalización(dt.penalizacion)
                        f += 1
                    Next dt
                Next c
                For Each c As Carrera In k.finales
                    For Each dt As Detalle In c.detalles
                        oSheet.Cells(f, 1).Value = k.nKedada
                        oSheet.Cells(f, 2).Value = k.fecha
                        oSheet.Cells(f, 3).Value = c.nombre
                        oSheet.Cells(f, 4).Value = dt.corredor.piloto
                        oSheet.Cells(f, 5).Value = dt.corredor.coche
                        oSheet.Cells(f, 6).Value = dt.tiempo
                        oSheet.Cells(f, 6).NumberFormat = "0.00"
                        oSheet.Cells(f, 7).Value = dt.vueltas
                        oSheet.Cells(f, 7).NumberFormat = "0.0"
                        oSheet.Cells(f, 8).Value = mostrarPenalización(dt.penalizacion)
                        f += 1
                    Next dt
                Next c
            End If
        Next k
    End Sub

    ''' <summary>
    ''' In discontinuous endurance mode, all meetings go to one sheet built by hojaTodasKedadas.
    ''' Otherwise each non-cancelled meeting gets its own sheet.
    ''' </summary>
    Private Sub hojasKedadas(ByVal oWB As Excel.Workbook)
        If competición.modoResitenciaDiscont = True Then
            hojaTodasKedadas(oWB)
        Else
            Dim oSheet As Excel.Worksheet
            Dim xlRng As Excel.Range
            For Each k As Kedada In competición.dias
                If Not (k.anulada) Then
                    oSheet = oWB.Worksheets.Add()
                    ' The sheet name is the two-digit meeting number plus a suffix: MANGA in
                    ' finals mode, otherwise RONDA in championship mode, otherwise KEDADA. For
                    ' example, meeting 3 in championship mode gives "03RONDA", and its title below
                    ' reads "03ª RONDA".
                    oSheet.Name = Format(k.nKedada, "00") & IIf(competición.modofinales, "MANGA", IIf(competición.modoCampeonato, "RONDA", "KEDADA"))
                    oSheet.Cells(2, 2) = competición.nombre & " - " & Format(k.nKedada, "00") & "ª " & IIf(competición.modofinales, "MANGA", IIf(competición.modoCampeonato, "RONDA", "KEDADA")) & " - " & k.fecha

                    ' B2:L2 is merged into one banner cell holding the title.
                    xlRng = oSheet.Range("B2:L2")
                    With xlRng
                        .Merge()
                        .Font.Bold = True
                        .Font.Size = 16
                        .HorizontalAlignment = Excel.XlVAlign.xlVAlignCenter
                        .Interior.Color = colorE.resaltado
                        .BorderAround(Excel.XlLineStyle.xlContinuous, Excel.XlBorderWeight.xlThick)
                    End With

                    ' Cleared for each meeting sheet before its sections are written.
                    cuantosPilotosEnPole = 0
                    ' Pole and points sections are skipped when the campeonato field is set.
                    ' Winners and Grand Chelem are also skipped in finals mode.
                    If Not (campeonato) Then
                        mostrarPoleKedada(oSheet, k, 4, 2)
                        mostrarPuntosKedada(oSheet, k)
                    End If
                    mostrarCarrerasKedada(oSheet, k)
                    If Not (campeonato) And Not (modoFinales) Then
                        mostrarGanadoresKedada(oSheet, k)
                        mostrarGranChelemEnHojaKedada(oSheet, k)
                    End If

                    ' Autofits every column in A1:IV65536 once all sections are written, so widths
                    ' match the final content.
                    oSheet.Range("A1:IV65536").EntireColumn.AutoFit()

                End If
            Next k
        End If
    End Sub

End Class
