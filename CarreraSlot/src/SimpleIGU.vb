' Walks one meeting (Kedada) of a competition through its phases one heat at a time: poles, then
' semifinals, then finals. The grid gCarrera shows the current heat's results. The caption of
' bSiguiente is the state. Each click reads it, performs that step (prepare a phase, export a heat
' to the PCLAP, import its results, advance, close) and writes the caption of the step after it.
' bAnterior undoes the last step using antAccion and the saved ant* indexes, and
' queAnteriorTocaAhora rebuilds antAccion from whatever caption bSiguiente shows. Edits made in
' the grid are written straight back into the selected Carrera.
Imports clCarreraSlot.logica

Public Class SimpleIGU
    Private fPrinc As fCarreraSlot
    Private ked As Kedada
    ''' <summary>
    ''' Phase code read by every method: -1 nothing prepared, 0 poles, 1 semifinals, 2 finals.
    ''' </summary>
    Private quetipoDeCarreraToca As Integer
    ''' <summary>
    ''' Holds a reference to the Kedada's poles, semis or finales list, so changes made through it
    ''' reach the meeting; Nothing when no phase exists.
    ''' </summary>
    Private listaDeCarreras As List(Of Carrera)
    ''' <summary>
    ''' Index of the current heat in listaDeCarreras; heats run from the last index down to 0, so
    ''' heat 0 closes a phase.
    ''' </summary>
    Private carreraQueToca As Integer
    ''' <summary>
    ''' Caption shown by bAnterior and the step its click undoes; the ant* fields below hold the
    ''' heat and phase to return to.
    ''' </summary>
    Private antAccion As String
    Private antQueTipoDeCarreraToca As Integer
    Private antCarreraQueToca As Integer


    ''' <summary>
    ''' kedada is an index into the competition's dias list; the window title shows ked.nKedada
    ''' instead.
    ''' </summary>
    Public Sub New(fprincipal As fCarreraSlot, kedada As Integer)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        fPrinc = fprincipal
        ked = fPrinc.competición.dias(kedada)

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        mostrarDatosEnPantalla()
    End Sub
    Private Sub mostrarDatosEnPantalla()

        Text = fPrinc.competición.nombre + " Kedada nº " + CStr(ked.nKedada)
        ' Order matters: actualizarDatosPantalla sets bSiguiente's caption, which
        ' queAnteriorTocaAhora reads to derive antAccion. bAnterior is set again afterwards
        ' because actualizaBotón wrote the old antAccion.
        queTocaAhora()
        actualizarDatosPantalla()
        queAnteriorTocaAhora()
        bAnterior.Text = antAccion


    End Sub


    Private Sub queTocaAhora()

        ' The latest phase that has heats wins, so once finals exist the poles and semis are no
        ' longer shown.
        If ked.finales.Count > 0 Then
            quetipoDeCarreraToca = 2
            listaDeCarreras = ked.finales
            carreraQueToca = queCarreraToca(listaDeCarreras)
        ElseIf ked.semis.Count > 0 Then
            quetipoDeCarreraToca = 1
            listaDeCarreras = ked.semis
            carreraQueToca = queCarreraToca(listaDeCarreras)
        ElseIf ked.poles.Count > 0 Then
            quetipoDeCarreraToca = 0
            listaDeCarreras = ked.poles
            carreraQueToca = queCarreraToca(listaDeCarreras)
        Else
            quetipoDeCarreraToca = -1
            listaDeCarreras = Nothing
            carreraQueToca = 0

        End If

    End Sub
    ''' <summary>
    ''' Scans from the end for the highest index not yet run; run flags False, False, True give 1.
    ''' When every heat has run it returns 0, which actualizaBotón reads as a finished phase.
    ''' </summary>
    Private Function queCarreraToca(carreras As List(Of Carrera)) As Integer
        For i As Integer = carreras.Count - 1 To 0 Step -1
            If Not carreras(i).yaCorrida Then
                Return i
            End If
        Next
        Return 0
    End Function


    Private Sub actualizarDatosPantalla()
        If Not IsNothing(listaDeCarreras) Then
            actualizaDatosCarrera(listaDeCarreras(carreraQueToca))
            actualizaEtiqueta()
        End If

        actualizaBotón()
    End Sub

    Private Sub actualizaDatosCarrera(p As Carrera)
        Dim unDetalle As Detalle
        gCarrera.Rows.Clear()
        If IsNothing(p) Then Return
        For Each unDetalle In p.detalles
            ' Laps show two decimals only when fractional: 12.5 gives 12.50, 7 gives 07. Cells go
            ' pilot, laps, time, average, penalty, fuel, matching the column indexes
            ' gCarrera_CellEndEdit switches on.
            gCarrera.Rows.Add(unDetalle.corredor.pilotoyDorsal, Format(unDetalle.vueltas, IIf(unDetalle.vueltas - Math.Truncate(unDetalle.vueltas) > 0, "00.00", "00")),
                              Format(unDetalle.tiempo, "00.000"), Format(unDetalle.promedio, "00.000"),
                              unDetalle.penalizacion, Format(unDetalle.gasolina, "00.00"))
        Next
    End Sub

    Private Sub actualizaEtiqueta()
        Dim descripcion As String
        descripcion = ""
        If Not IsNothing(listaDeCarreras) Then
            descripcion = descripcion + listaDeCarreras(carreraQueToca).nombre
        End If
        lDescripción.Text = descripcion
    End Sub

    Private Sub actualizaBotón()
        Dim etiqueta As String
        etiqueta = ""
        ' Once heat 0 has run, the next phase is offered, or closing after finals; any other state
        ' offers the export of the current heat.
        If quetipoDeCarreraToca = -1 Then
            etiqueta = "Preparar Poles"
        ElseIf quetipoDeCarreraToca = 2 And carreraQueToca = 0 And listaDeCarreras(carreraQueToca).yaCorrida Then
            etiqueta = "Cerrar"
        ElseIf quetipoDeCarreraToca = 1 And carreraQueToca = 0 And listaDeCarreras(carreraQueToca).yaCorrida Then
            etiqueta = "Preparar Finales"
        ElseIf quetipoDeCarreraToca = 0 And carreraQueToca = 0 And listaDeCarreras(carreraQueToca).yaCorrida Then
            etiqueta = "Preparar Semifinales"
        Else
            etiqueta = "Exportar al PCLAP"
        End If

        bSiguiente.Text = etiqueta
        bAnterior.Text = antAccion
    End Sub

    Private Sub bSiguiente_Click(sender As Object, e As EventArgs) Handles bSiguiente.Click
        Dim accion As String
        ' The caption decides the step; by the end accion holds the caption of the following step
        ' and antAccion the step bAnterior would undo.
        accion = bSiguiente.Text
        Try
            If accion = "Cerrar" Then
                Me.Close()
            ElseIf accion = "Importar del PCLAP" Then
                If quetipoDeCarreraToca = 0 Then
                    fPrinc.importarPoles(ked.nKedada, listaDeCarreras(carreraQueToca))
                ElseIf quetipoDeCarreraToca = 1 Then
                    fPrinc.importarSemis(ked.nKedada, listaDeCarreras(carreraQueToca))
                Else
                    fPrinc.importarFinales(ked.nKedada, listaDeCarreras(carreraQueToca), carreraQueToca, ked)
                End If
                ' Success is detected only through the main form's status text; otherwise the
                ' caption stays on import so the step can be repeated.
                If fPrinc.status.Text = "Datos importados" Then
                    accion = "Siguiente"
                    antAccion = "Importar del PCLAP"
                End If

            ElseIf accion = "Siguiente" Then
                ' Heat 0 is the last of a phase, so advancing from it leads to preparing the next
                ' phase; otherwise the next heat is the one at the index below.
                If carreraQueToca = 0 Then
                    If quetipoDeCarreraToca = 0 Then 'Si estábamos en las poles, le toca a las semis
                        ' listaDeCarreras still points at the old phase until the preparation step
                        ' calls queTocaAhora.
                        quetipoDeCarreraToca = 1
                        accion = "Preparar Semifinales"
                        antAccion = "Siguiente"
                        antQueTipoDeCarreraToca = 0
                    ElseIf quetipoDeCarreraToca = 1 Then 'Si estábamos en las semis, le toca a las finales
                        quetipoDeCarreraToca = 2
                        accion = "Preparar Finales"
                        antAccion = "Siguiente"
                        antQueTipoDeCarreraToca = 1
                    Else
                        accion = "Cerrar"
                        antAccion = "Siguiente"
                    End If
                Else
                    carreraQueToca = carreraQueToca - 1
                    accion = "Exportar al PCLAP"
                    antAccion = "Siguiente"
                    antCarreraQueToca = carreraQueToca + 1
                End If

            ElseIf accion = "Exportar al PCLAP" Then
                fPrinc.exportarAlPCLAP(listaDeCarreras(carreraQueToca))
                If fPrinc.status.Text = "Exportación realizada" Then
                    accion = "Importar del PCLAP"
                    antAccion = "Exportar al PCLAP"
                    antCarreraQueToca = carreraQueToca
                    antQueTipoDeCarreraToca = quetipoDeCarreraToca
                End If


            ElseIf accion = "Preparar Finales" Then
                ' Passes the configuration's pilots per heat and two of its flags; queTocaAhora
                ' then selects the new finals at their highest unrun index.
                ked.preparaFinales(fPrinc.competición.getConfig.pilotosPorCarrera, fPrinc.competición.getConfig.pasarPorVueltas,
                                   fPrinc.competición.getConfig.ordenarFinalesPorVueltasEnSemi)
                fPrinc.actualizaDatosKedada(ked)
                antAccion = "Preparar Finales"
                queTocaAhora()
                accion = "Exportar al PCLAP"

                'Preparamos la linea de las semifinales
            ElseIf accion = "Preparar Semifinales" Then
                ' Only pilots per heat and one configuration flag are passed; the other two
                ' arguments are fixed at False.
                ked.preparaSemis(fPrinc.competición.getConfig.pilotosPorCarrera, False, fPrinc.competición.getConfig.ultimosAlParedonSemis, False)
                fPrinc.actualizaDatosKedada(ked)
                antAccion = "Preparar Semifinales"
                queTocaAhora()
                accion = "Exportar al PCLAP"


            ElseIf accion = "Preparar Poles" Then
                fPrinc.PrepararPoles(ked)
                queTocaAhora()
                accion = "Exportar al PCLAP"
                antAccion = "Preparar Poles"
            End If
            ' The refresh runs after every branch, including after Me.Close.
            actualizaEtiqueta()
            actualizaDatosCarrera(listaDeCarreras(carreraQueToca))
            bSiguiente.Text = accion
            bAnterior.Text = antAccion

        Catch ex As Exception
            ' Any exception is reported before the captions are rewritten, so both buttons keep
            ' their previous text.
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub gCarrera_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles gCarrera.CellEndEdit
        Dim p As Carrera
        p = listaDeCarreras(carreraQueToca)
        Dim piloto As String
        Dim nuevoTiempo, nuevaVuelta, nuevoPromedio, promedio, vueltas, nuevaPenalización, nuevaGasolina As Double

        Try
            ' Column 0 holds pilot and number together; the main form extracts the pilot key used
            ' by every Carrera call.
            piloto = fPrinc.extraerPilotoDePilotoYDorsal(gCarrera.Rows(e.RowIndex).Cells(0).Value)
            Select Case e.ColumnIndex
                Case 2
                    ' The typed dot becomes a comma before the implicit conversion to Double,
                    ' which parses with the current culture.
                    nuevoTiempo = gCarrera.Rows(e.RowIndex).Cells(2).Value.Replace(".", ",")
                    p.cambiaTiempoEnCarrera(piloto, nuevoTiempo)
                Case 1
                    ' Old laps and average are read before the change so the average can be
                    ' rescaled from them.
                    vueltas = p.buscarVueltasEnCarrera(piloto)
                    promedio = p.buscarPromedioEnCarrera(piloto)
                    nuevaVuelta = gCarrera.Rows(e.RowIndex).Cells(1).Value.Replace(".", ",")
                    p.cambiaVueltasEnCarrera(piloto, nuevaVuelta)

                    ' Keeps laps times average constant: 10 laps at 5.000 edited to 12.5 gives 50
                    ' / 12.5 = 4.000. A new value of 0 yields an infinite Double rather than an
                    ' exception.
                    nuevoPromedio = Math.Round(vueltas * promedio / nuevaVuelta, 3)
                    p.cambiaPromedioEnCarrera(piloto, nuevoPromedio)
                    gCarrera.Rows(e.RowIndex).Cells(3).Value = Format(nuevoPromedio, "00.000")
                Case 4
                    nuevaPenalización = CStr(gCarrera.Rows(e.RowIndex).Cells(4).Value).Replace(".", ",")
                    ' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
                    p.cambiaPenalizaciónEnCarrera(piloto, CInt(nuevaPenalización))
                Case 3
                    nuevoPromedio = gCarrera.Rows(e.RowIndex).Cells(3).Value.Replace(".", ",")
                    p.cambiaPromedioEnCarrera(piloto, nuevoPromedio)
                Case 5
                    nuevaGasolina = gCarrera.Rows(e.RowIndex).Cells(5).Value.Replace(".", ",")
                    p.cambiaGasolinaEnCarrera(piloto, nuevaGasolina)
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub bAnterior_Click(sender As Object, e As EventArgs) Handles bAnterior.Click
        Dim cancelamos As Boolean
        ' An empty caption means there is nothing to undo.
        If bAnterior.Text = "" Then Return
        ' Undoing a prepared phase deletes its heats from the meeting and refreshes the main form
        ' before the state is recomputed.
        If antAccion = "Preparar Poles" Then
            If ked.poles.Count > 0 Then
                cancelamos = True
                If cancelamos Then
                    ked.borrarPoles()
                End If
                fPrinc.actualizaDatosKedada(ked)
                lDescripción.Text = ""
                gCarrera.Rows.Clear()

            End If
            ' With poles gone no phase remains, so the state is reset by hand instead of through
            ' queTocaAhora.
            quetipoDeCarreraToca = -1
            listaDeCarreras = Nothing
            carreraQueToca = 0
        ElseIf antAccion = "Preparar Semifinales" Then
            If ked.semis.Count > 0 Then
                cancelamos = True
                If cancelamos Then
                    ked.borrarSemis()
                End If
                fPrinc.actualizaDatosKedada(ked)
            End If
            queTocaAhora()

        ElseIf antAccion = "Preparar Finales" Then
            If ked.finales.Count > 0 Then
                cancelamos = True
                If cancelamos Then
                    ked.borrarFinales()
                End If
                fPrinc.actualizaDatosKedada(ked)
            End If
            queTocaAhora()
        Else
            ' Steps between heats are undone by restoring the heat index and phase saved when the
            ' step ran.
            carreraQueToca = antCarreraQueToca
            quetipoDeCarreraToca = antQueTipoDeCarreraToca

        End If
        If Not IsNothing(listaDeCarreras) Then
            actualizaEtiqueta()
            actualizaDatosCarrera(listaDeCarreras(carreraQueToca))
        End If
        ' The undone step becomes the next caption, and queAnteriorTocaAhora then derives the step
        ' before it.
        bSiguiente.Text = antAccion
        queAnteriorTocaAhora()
        bAnterior.Text = antAccion
    End Sub

    Private Sub bAnterior_TextChanged(sender As Object, e As EventArgs) Handles bAnterior.TextChanged
        ' Hidden whenever there is nothing to undo.
        bAnterior.Visible = (bAnterior.Text <> "")
    End Sub

    ''' <summary>
    ''' Maps the current bSiguiente caption to the step that led to it and to the heat and phase to
    ''' restore, so it must run after that caption is final.
    ''' </summary>
    Private Sub queAnteriorTocaAhora()
        Dim etiqueta As String
        etiqueta = bSiguiente.Text
        If etiqueta = "Preparar Poles" Then
            antAccion = ""
        ElseIf etiqueta = "Exportar al PCLAP" Then
            ' At the last heat index of the phase shown undo removes the prepared phase; otherwise
            ' it returns to heat carreraQueToca + 1, which ran before this one.
            If carreraQueToca = listaDeCarreras.Count - 1 Then
                If quetipoDeCarreraToca = 0 Then
                    antAccion = "Preparar Poles"
                ElseIf quetipoDeCarreraToca = 1 Then
                    antAccion = "Preparar Semifinales"
                Else
                    antAccion = "Preparar Finales"
                End If
            Else
                antAccion = "Siguiente"
                antCarreraQueToca = carreraQueToca + 1
            End If
        ElseIf etiqueta = "Importar del PCLAP" Then
            antAccion = "Exportar al PCLAP"
        ElseIf etiqueta = "Siguiente" Then
            antAccion = "Importar del PCLAP"
        ElseIf etiqueta = "Preparar Semifinales" Then
            ' Each next-phase caption follows advancing from heat 0 of the previous phase, so undo
            ' returns to that heat and phase.
            antAccion = "Siguiente"
            antCarreraQueToca = 0
            antQueTipoDeCarreraToca = 0
        ElseIf etiqueta = "Preparar Finales" Then
            antAccion = "Siguiente"
            antCarreraQueToca = 0
            antQueTipoDeCarreraToca = 1
        ElseIf etiqueta = "Cerrar" Then
            antAccion = "Siguiente"
            antCarreraQueToca = 0
            antQueTipoDeCarreraToca = 2
        End If

    End Sub
End Class
