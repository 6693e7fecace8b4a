Imports System
Imports System.IO
Imports clCarreraSlot.logica
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Threading

Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

    ''' <summary>
    ''' Changes the race number of the driver on the selected row of the final grid. The grid row
    ''' index is used directly as the index into the final's detalles list, so this assumes both are
    ''' in the same order.
    ''' </summary>
    Private Sub cambiarDorsalDelCorredorEnFinal(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer
        Dim nFinal As Integer

        Try
            ' This guard runs first so that a form with no finals reports a message instead of
            ' failing on the grid's current row or on an index of -1.
            If cbFinales.Items.Count = 0 Then
                Throw New Exception("No hay finales.")
            End If

            ndia = lbKedadas.SelectedIndex
            ' The first cell holds the driver name and race number together. The two helpers split
            ' that text, so one cell gives both the name for the prompt and the current number
            ' offered as the default.
            Dim nombrePiloto As String = extraerPilotoDePilotoYDorsal(gFinales.CurrentRow.Cells(0).Value)
            Dim dorsal As Integer = extraerDorsalDePilotoYDorsal(gFinales.CurrentRow.Cells(0).Value)
            nFinal = cbFinales.SelectedIndex

            ' Cancelling the InputBox returns an empty string, which the check below treats as "no
            ' change".
            Dim nuevoDorsal As String = InputBox("Nuevo dorsal para " & nombrePiloto, "Cambiar de dorsal", dorsal)

            If nuevoDorsal <> "" Then
                ' The repeat check runs only against the drivers of this final. A non-numeric
                ' entry makes CInt throw, and the Catch shows that error, so nothing is stored.
                If competición.dias(ndia).dorsalRepetido(competición.dias(ndia).finales(nFinal).detalles, CInt(nuevoDorsal)) Then
                    Throw New Exception("No se puede pasar. Coincidiría el dorsal " & nuevoDorsal & " en dos pilotos.")
                End If

                competición.dias(ndia).finales(nFinal).detalles(gFinales.CurrentRow.Index).corredor.dorsal = nuevoDorsal
                ' Refreshes the whole kedada, not just this final, so every view of the day shows
                ' the new number.
                actualizaDatosKedada(competición.dias(ndia))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Removes the selected driver from the whole kedada. The driver is found by the bare name
    ''' taken from the finals grid, so the removal reaches beyond this one final.
    ''' </summary>
    Private Sub eliminarCorredorDeLaKedadaFin(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer

        Try
            If cbFinales.Items.Count = 0 Then
                Throw New Exception("No hay finales.")
            End If

            ndia = lbKedadas.SelectedIndex
            Dim nombrePiloto As String = extraerPilotoDePilotoYDorsal(gFinales.CurrentRow.Cells(0).Value)

            ' The confirmation defaults to Button2 (No), so pressing Enter keeps the driver.
            If MessageBox.Show("¿Eliminar al piloto " & nombrePiloto & " de la kedada?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' The day object removes the driver by name. The grid is only read for that name
                ' and is then rebuilt by the refresh below.
                competición.dias(ndia).eliminarPilotoDeLaKedada(nombrePiloto)
                actualizaDatosKedada(competición.dias(ndia))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Handler shared by menu items whose text is the name of a final. Clicking one moves the
    ''' selected driver from the final on screen into the final with that name.
    ''' </summary>
    Private Sub moverCorredorAOtraFinal(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer
        Dim nFinalOrigen As Integer
        Dim nFinalDestino As Integer
        Dim nombrePiloto As String
        Dim dorsal As Integer

        Try
            If cbFinales.Items.Count = 0 Then
                Throw New Exception("No hay finales.")
            End If

            ndia = lbKedadas.SelectedIndex
            nombrePiloto = extraerPilotoDePilotoYDorsal(gFinales.CurrentRow.Cells(0).Value)
            dorsal = extraerDorsalDePilotoYDorsal(gFinales.CurrentRow.Cells(0).Value)
            nFinalOrigen = cbFinales.SelectedIndex

            Dim nombreCarrera As String
            Dim i As Integer
            ' Finds the destination by matching the clicked item's text against the finals combo.
            ' Example: with items "Final A" and "Final B", clicking "Final B" stops the loop at i
            ' = 1.
            For i = 0 To cbFinales.Items.Count - 1
                nombreCarrera = cbFinales.Items(i)
                If nombreCarrera.CompareTo(CType(sender, ToolStripMenuItem).Text) = 0 Then Exit For
            Next
            ' When no item matches, the For loop ends with i equal to Items.Count. The next line
            ' turns that case into an error before i is used as an index.
            nFinalDestino = i
            If i = cbFinales.Items.Count Then Throw New Exception("Cosa rara, no he encontrado la final. Malo, malo.")

            ' The race number must be free in the destination final, because two drivers in one
            ' race cannot share it.
            If competición.dias(ndia).dorsalRepetido(competición.dias(ndia).finales(nFinalDestino).detalles, dorsal) Then
                Throw New Exception("No se puede pasar. Coincidiría el dorsal " & dorsal & " en dos pilotos.")
            End If

            If MessageBox.Show("¿Mover al piloto " & nombrePiloto & " de la " & cbFinales.Items(nFinalOrigen) & " a la " & cbFinales.Items(nFinalDestino) & " ?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                ' The move is done by name between the two final indices. Only the origin final is
                ' redrawn afterwards, which is the one still selected in the combo.
                competición.dias(ndia).cambiaPilotoDeFinal(nombrePiloto, nFinalOrigen, nFinalDestino)
                actualizaDatosFinales(competición.dias(ndia).finales(nFinalOrigen))
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Imports results for one semifinal driver whose name in the import source differs from the
    ''' name shown. Both names are passed along so the import can match the entry to this driver.
    ''' </summary>
    Private Sub importarSemiConCambioNombre(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer
        Dim nSemi As Integer

        Try
            If cbSemis.Items.Count = 0 Then
                Throw New Exception("No hay semifinales.")
            End If

            ndia = lbKedadas.SelectedIndex
            Dim nombrePiloto As String = extraerPilotoDePilotoYDorsal(gSemis.CurrentRow.Cells(0).Value)
            nSemi = cbSemis.SelectedIndex

            ' SelectedIndex is -1 when the combo has items but none is selected, which the Count
            ' check above does not catch.
            If nSemi < 0 Then
                Throw New Exception("Todavía no hay semifinales.")
            End If

            Dim pilotoEnBD As String = InputBox("¿Nombre del Piloto en la BD?", "Importar datos especial")
            ' An empty answer, including a cancelled InputBox, ends the handler without importing.
            If pilotoEnBD.CompareTo("") = 0 Then : Return : End If

            ' The import gets the kedada's own number (nKedada), not the list position ndia. It
            ' also gets the race object to fill, the name shown in the grid, and the name typed by
            ' the user.
            ImportarDelPCLAP(competición.dias(ndia).nKedada, competición.dias(ndia).semis(nSemi), nombrePiloto, pilotoEnBD)

            ' The semifinal is redrawn from the model, so any values the import stored become
            ' visible.
            actualizaDatosSemis(competición.dias(ndia).semis(nSemi))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Same flow as the semifinal variant, but it works on the final selected in cbFinales and on
    ''' gFinales.
    ''' </summary>
    Private Sub importarFinalConCambioNombre(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer
        Dim nFinal As Integer

        Try
            If cbFinales.Items.Count = 0 Then
                Throw New Exception("No hay finales.")
            End If

            ndia = lbKedadas.SelectedIndex
            Dim nombrePiloto As String = extraerPilotoDePilotoYDorsal(gFinales.CurrentRow.Cells(0).Value)
            nFinal = cbFinales.SelectedIndex

            If nFinal < 0 Then
                Throw New Exception("Todavía no hay finales.")
            End If

            Dim pilotoEnBD As String = InputBox("¿Nombre del Piloto en la BD?", "Importar datos especial")
            If pilotoEnBD.CompareTo("") = 0 Then : Return : End If

            ImportarDelPCLAP(competición.dias(ndia).nKedada, competición.dias(ndia).finales(nFinal), nombrePiloto, pilotoEnBD)

            actualizaDatosFinales(competición.dias(ndia).finales(nFinal))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new driver to the selected final. The user types either "Name" or "Name,number".
    ''' Every driver added here gets the car name ".".
    ''' </summary>
    Private Sub añadirCorredorALaFinal(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer
        Dim nfinal As Integer
        Dim nomCoche As String = "."

        Try
            If cbFinales.Items.Count = 0 Then
                Throw New Exception("No hay finales.")
            End If

            ndia = lbKedadas.SelectedIndex
            nfinal = cbFinales.SelectedIndex

            If nfinal < 0 Then
                Throw New Exception("Todavía no hay finales.")
            End If

            Dim nombrePiloto As String = InputBox("¿Nombre del piloto?", "Añadir corredor")
            If nombrePiloto.CompareTo("") = 0 Then : Return : End If

            Dim dorsal As Integer
            ' Without a comma, the driver is added with race number 0 and no repeat check. With a
            ' comma, the text after the first comma is the number. Example: "Ana,12" gives the
            ' name "Ana" and the number 12.
            If nombrePiloto.IndexOf(",") < 0 Then
                competición.dias(ndia).añadirCorredorACarrera(competición.dias(ndia).finales(nfinal), nombrePiloto, nomCoche, 0)
            Else
                ' The length passed is everything after the comma. If nothing follows the comma,
                ' CInt of an empty string throws and the Catch reports it.
                dorsal = CInt(nombrePiloto.Substring(nombrePiloto.IndexOf(",") + 1, nombrePiloto.Length - nombrePiloto.IndexOf(",") - 1))
                ' The repeat check only covers drivers with an explicit number, and only within
                ' this final.
                If competición.dias(ndia).dorsalRepetido(competición.dias(ndia).finales(nfinal).detalles, dorsal) Then
                    Throw New Exception("No se puede añadir. Coincidiría el dorsal " & dorsal & " en dos pilotos.")
                End If
                competición.dias(ndia).añadirCorredorACarrera(competición.dias(ndia).finales(nfinal), nombrePiloto.Substring(0, nombrePiloto.IndexOf(",")), nomCoche, dorsal)
            End If

            actualizaDatosKedada(competición.dias(ndia))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a driver to the selected semifinal with the same "Name" or "Name,number" input as the
    ''' final version. Here the number is parsed inline and stored without a repeat check.
    ''' </summary>
    Private Sub añadirCorredorALaSemi(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ndia As Integer
        Dim nsemi As Integer
        Dim nomCoche As String = "."

        Try
            If cbSemis.Items.Count = 0 Then
                Throw New Exception("No hay semifinales.")
            End If

            ndia = lbKedadas.SelectedIndex
            nsemi = cbSemis.SelectedIndex

            If nsemi < 0 Then
                Throw New Exception("Todavía no hay semifinales.")
            End If

            Dim nombrePiloto As String = InputBox("¿Nombre del piloto?", "Añadir corredor")
            If nombrePiloto.CompareTo("") = 0 Then : Return : End If

            If nombrePiloto.IndexOf(",") < 0 Then
                competición.dias(ndia).añadirCorredorACarrera(competición.dias(ndia).semis(nsemi), nombrePiloto, nomCoche, 0)
            Else
                competición.dias(ndia).añadirCorredorACarrera(competición.dias(ndia).semis(nsemi), nombrePiloto.Substring(0, nombrePiloto.IndexOf(",")), nomCoche, CInt(nombrePiloto.Substring(nombrePiloto.IndexOf(",") + 1, nombrePiloto.Length - nombrePiloto.IndexOf(",") - 1)))
            End If

            actualizaDatosKedada(competición.dias(ndia))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shared sort rule for the semifinal and final grids. Two numeric cells are compared by value,
    ''' so "9" sorts before "10". Any other pair is compared as text.
    ''' </summary>
    Private Sub gSemis_SortCompare(sender As Object, _
        e As DataGridViewSortCompareEventArgs) _
        Handles gSemis.SortCompare, gFinales.SortCompare

        ' Intentar comparar los valores de las celda como númericos.
        If IsNumeric(e.CellValue1) And IsNumeric(e.CellValue2) Then
            ' IsNumeric has already passed, so CDbl here converts using the current culture.
            Dim value1 As Double = CDbl(e.CellValue1)
            Dim value2 As Double = CDbl(e.CellValue2)
            If value1 = value2 Then
                e.SortResult = 0
            ElseIf value1 < value2 Then
                e.SortResult = -1
            ElseIf value1 > value2 Then
                e.SortResult = 1
            End If
        Else
            ' Si los valores de las celda no son numericos, 
            ' simplemente compararlos como cadenas. 
            e.SortResult = String.Compare( _
                Convert.ToString(e.CellValue1), Convert.ToString(e.CellValue2))
        End If
        ' Setting Handled makes the grid use this SortResult instead of its own comparison.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Stores an edited pole time in the pole on screen. The first column holds the bare driver
    ''' name. A point typed as decimal mark is read with the separator of the current culture, the
    ''' one the grid shows.
    ''' </summary>
    Private Sub gPoles_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles gPoles.CellEndEdit
        Try
            ' The pole is chosen from the kedada and pole selected on screen. The edited row only
            ' provides the driver name and the new time.
            Dim p As Carrera = competición.dias(lbKedadas.SelectedIndex).poles(cbPoles.SelectedIndex)
            Dim piloto As String = CStr(gPoles.Rows(e.RowIndex).Cells(0).Value)
            Dim sep As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
            ' Example: with a comma culture, "5.25" becomes "5,25" before CDbl, so either mark
            ' gives 5.25. Text that still does not parse throws, and the Catch shows the error.
            p.cambiaTiempoEnCarrera(piloto, CDbl(CStr(gPoles.Rows(e.RowIndex).Cells(1).Value).Replace(".", sep)))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stores an edited result in the semi or final on screen, finding the driver by name as
    ''' SimpleIGU does, so a sorted grid still writes to the right driver. Columns: 0 driver, 1 laps,
    ''' 2 fast lap, 3 average, 4 penalty, 5 fuel.
    ''' </summary>
    Private Sub gSemis_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles gSemis.CellEndEdit, gFinales.CellEndEdit
        ' The handler serves both grids. The sender tells which combo selects the race being
        ' edited.
        Dim g As DataGridView = sender
        Dim p As Carrera
        Dim piloto As String
        Dim valor, vueltas, promedio, nuevoPromedio As Double
        Dim sep As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

        Try
            If g Is gSemis Then
                p = competición.dias(lbKedadas.SelectedIndex).semis(cbSemis.SelectedIndex)
            Else
                p = competición.dias(lbKedadas.SelectedIndex).finales(cbFinales.SelectedIndex)
            End If
            ' Cell 0 holds the name and race number together, while the race methods below look
            ' drivers up by bare name.
            piloto = extraerPilotoDePilotoYDorsal(CStr(g.Rows(e.RowIndex).Cells(0).Value))
            ' The edited value is read as a number once, whatever the column. Cell 0 is not
            ' handled in the Select, so edits there are parsed but not stored.
            valor = CDbl(CStr(g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value).Replace(".", sep))
            Select Case e.ColumnIndex
                Case 1
                    ' Read before the laps are overwritten. The average is rescaled so the total
                    ' time stays the same: 20 laps at 5.000 become 25 laps at 4.000.
                    vueltas = p.buscarVueltasEnCarrera(piloto)
                    promedio = p.buscarPromedioEnCarrera(piloto)
                    p.cambiaVueltasEnCarrera(piloto, valor)
                    ' The new average is the old total time divided by the new lap count, rounded
                    ' to three decimals.
                    nuevoPromedio = Math.Round(vueltas * promedio / valor, 3)
                    p.cambiaPromedioEnCarrera(piloto, nuevoPromedio)
                    ' The recalculated average is written back to cell 3 so the grid matches the
                    ' model. Example: 4 shows as "04.000".
                    g.Rows(e.RowIndex).Cells(3).Value = Format(nuevoPromedio, "00.000")
                Case 2
                    p.cambiaTiempoEnCarrera(piloto, valor)
                Case 3
                    p.cambiaPromedioEnCarrera(piloto, valor)
                Case 4
                    ' The penalty is stored as a whole number. CInt rounds halves to even, so 2.5
                    ' becomes 2.
                    p.cambiaPenalizaciónEnCarrera(piloto, CInt(valor))
                Case 5
                    p.cambiaGasolinaEnCarrera(piloto, valor)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem.Click
        ' An empty string is passed, leaving localizarExportPCLAP to pick the location without a
        ' preset.
        localizarExportPCLAP("")
    End Sub

    Private Sub PantallaImportaciónPCLAPToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PantallaImportaciónPCLAPToolStripMenuItem.Click
        ' Each click flips the mode flag between on and off.
        modoRapidoImportar = Not modoRapidoImportar
    End Sub

    ''' <summary>
    ''' Opens the race analyser without a race. If no competition is loaded, a temporary one with a
    ''' new configuration is used just to hold the path setting.
    ''' </summary>
    Private Sub AnalizadorDeCarrerasToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AnalizadorDeCarrerasToolStripMenuItem.Click
        Dim resp As DialogResult = DialogResult.Yes
        Dim competiciónTemporal As Boolean
        Dim rutaPCLAP As String
        Try
            competiciónTemporal = (competición Is Nothing)
            If competiciónTemporal Then
                competición = New Competicion()
                competición.setConfig(New Configuracion)
            End If


            ' An empty path makes the user locate the file. Only a Cancel answer from that stops
            ' the handler.
            If competición.getConfig.rutaPCLAP.CompareTo("") = 0 Then
                resp = localizarPCLC()
            End If
            If resp = DialogResult.Cancel Then : Return : End If
            rutaPCLAP = competición.getConfig.rutaPCLAP

            If My.Computer.FileSystem.FileExists(rutaPCLAP) Then
                Dim f As New fAnalizadorDeCarreras(rutaPCLAP, Nothing, Nothing)

                ' ShowDialog blocks until the analyser closes. Close then releases the form.
                f.ShowDialog()
                f.Close()
            Else
                Throw New Exception("No encuentro el archivo pclc_505.mdb")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The temporary competition is discarded in Finally, so the form has no competition
            ' again on every exit path, including errors.
            If competiciónTemporal Then : competición = Nothing : End If
        End Try
    End Sub


    ''' <summary>
    ''' Shows the charts for the selected final. The kedada and final indices are checked first,
    ''' because mostrarGráficos indexes into them directly.
    ''' </summary>
    Private Sub bFinalesGrafico_Click(sender As System.Object, e As System.EventArgs) Handles bFinalesGrafico.Click
        Dim nKedada As Integer
        Dim nFinal As Integer
        Try
            nKedada = lbKedadas.SelectedIndex
            If nKedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            nFinal = cbFinales.SelectedIndex

            If nFinal < 0 Then
                Throw New Exception("Todavía no hay finales.")
            End If

            mostrarGráficos(competición.dias(nKedada).finales(nFinal))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the analyser for one race together with the competition. It throws instead of showing
    ''' a message, so each caller's Catch reports a missing file.
    ''' </summary>
    Private Sub mostrarGráficos(ByVal c As Carrera)
        Dim resp As DialogResult = DialogResult.Yes
        Dim rutaPCLAP As String

        ' Same path rule as the analyser menu item: ask only when the stored path is empty, and
        ' stop only on Cancel.
        If competición.getConfig.rutaPCLAP.CompareTo("") = 0 Then
            resp = localizarPCLC()
        End If
        If resp = DialogResult.Cancel Then : Return : End If

        rutaPCLAP = competición.getConfig.rutaPCLAP
        If My.Computer.FileSystem.FileExists(rutaPCLAP) Then

            Dim f As New fAnalizadorDeCarreras(rutaPCLAP, c, competición)

            ' Show is non-modal, so several chart windows can stay open while the main form is
            ' used.
            f.Show()
        Else
            Throw New Exception("No encuentro el archivo pclc.mdb")
        End If
    End Sub

    ''' <summary>
    ''' Same flow as bFinalesGrafico_Click, but for the selected semifinal.
    ''' </summary>
    Private Sub bSemisGrafico_Click(sender As System.Object, e As System.EventArgs) Handles bSemisGrafico.Click
        Dim nkedada As Integer
        Dim nsemi As Integer
        Try

            nkedada = lbKedadas.SelectedIndex
            If nkedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            nsemi = cbSemis.SelectedIndex

            If nsemi < 0 Then
                Throw New Exception("Todavía no hay semifinales.")
            End If

            mostrarGráficos(competición.dias(nkedada).semis(nsemi))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new competition from the current ranking, saves it, and opens it. The current
    ''' competition is always put back in Finally once the new one has been created.
    ''' </summary>
    Private Sub GenerarCompeticiónToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Dim pilotosATotales As Integer = 0
        Dim nuevaCompeticionNombre As String
        Dim nuevaCompeticion As Competicion
        Dim totalPilotos As Integer = competición.listaPilotos.Count
        Dim pilotosAFinal As Integer = totalPilotos
        Dim competicionAnterior As Competicion = Nothing
        Dim rutaAnterior As FileInfo = rutaCompetición

        Try
            nuevaCompeticionNombre = InputBox("¿Nombre de la competición a crear?", "PREGUNTA", competición.nombre & " - derivada")

            If nuevaCompeticionNombre <> "" Then
                ' The answer is converted to Integer, so text that is not a number throws and is
                ' reported. Example: with 20 drivers the prompt shows the range [0-19].
                pilotosATotales = InputBox("¿Cuántos primeros pilotos NO pasar porque irán directamente a la final? [0-" & (totalPilotos - 1).ToString & "]", "PREGUNTA", "0")
                If pilotosATotales < totalPilotos Then

                    ' The default offered is everyone left after the direct finalists. With 20
                    ' drivers and 4 sent to the final, it offers 16.
                    pilotosAFinal = InputBox("¿Cuántos pilotos pasar a la competición?", "PREGUNTA", pilotosAFinal - pilotosATotales)

                    ' The two counts together cannot exceed the number of drivers. Otherwise
                    ' nothing is created and no message is shown.
                    If pilotosATotales + pilotosAFinal <= totalPilotos Then
                        nuevaCompeticion = competición.generarNuevaCompetición(nuevaCompeticionNombre, pilotosATotales, pilotosAFinal)
                        ' Race numbers and the configuration are copied from the current
                        ' competition.
                        nuevaCompeticion.pasarDorsalesDe(competición)
                        nuevaCompeticion.setConfig(competición.getConfig)
                        ' The derived competition is made current only so the save routines work
                        ' on it. The old one is kept here for the restore in Finally.
                        competicionAnterior = competición
                        competición = nuevaCompeticion

                        If preguntarDondeSalvarCompeticion() = Windows.Forms.DialogResult.OK Then
                            salvarCompeticion()
                            Dim proceso As New System.Diagnostics.Process()
                            ' Process.Start with the saved file's path opens it with whatever
                            ' program the system has for that file type.
                            proceso.StartInfo.FileName = rutaCompetición.FullName
                            proceso.Start()
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If competicionAnterior IsNot Nothing Then
                ' Saving the derived competition pointed the path, the folder and the lists at it.
                competición = competicionAnterior
                rutaCompetición = rutaAnterior
                If rutaCompetición IsNot Nothing Then
                    ' The working folder and the car and driver lists are reloaded for the
                    ' restored competition. This happens only when it had a saved path.
                    My.Computer.FileSystem.CurrentDirectory = rutaCompetición.DirectoryName
                    CargarListaCoches()
                    CargarListaPilotos()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Opens the web generation form for the selected kedada once the path setting is known. A
    ''' Cancel while locating the file aborts the handler.
    ''' </summary>
    Private Sub SalvarGráficosDeLaKedadaToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SalvarGráficosDeLaKedadaToolStripMenuItem.Click
        Dim resp As DialogResult = DialogResult.Yes
        Dim formulario As fGenWeb
        Dim nkedada As Integer
        Dim nfinal As Integer

        Try
            nkedada = lbKedadas.SelectedIndex
            If nkedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            If competición.getConfig.rutaPCLAP.CompareTo("") = 0 Then
                resp = localizarPCLC()
            End If
            If resp = DialogResult.Cancel Then : Return : End If

            ' The form gets the whole competition plus the kedada index and is shown modally.
            formulario = New fGenWeb(competición, nkedada, nfinal)
            formulario.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' VisibleChanged can fire many times. The flag limits the update check to the first time the
    ''' form is shown.
    ''' </summary>
    Private Sub fCarreraSlot_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        Dim threadVersión As Thread

        If esLaPrimeraVezVisible Then
            esLaPrimeraVezVisible = False
            ' The check runs on its own thread so the network calls do not block the form. It is
            ' marked STA because the download and save dialogs are opened from this thread.
            threadVersión = New Thread(New ThreadStart(AddressOf mirarNuevaVersiónEnInternet))
            threadVersión.SetApartmentState(ApartmentState.STA)
            threadVersión.Start()
        End If

    End Sub


    ''' <summary>
    ''' Downloads a text file whose first line is the latest version. The lines from the top down to
    ''' the line equal to this program's version are collected as the news shown to the user.
    ''' </summary>
    Private Sub mirarNuevaVersiónEnInternet()
        Dim versiónActual As String = ""
        ' The TEMP path is built but not used below; the file is read straight from the response
        ' stream.
        Dim rutaArchivoTemporalVersiónEnInternet As String = Environment.GetEnvironmentVariable("TEMP") & "\versionActual.txt"
        Dim versionPrograma As String = versionAplicación()
        Dim mensajesNuevaVersión As String = ""

        ' Without a network, or without a ping reply within 1000 ms, the check ends silently.
        If My.Computer.Network.IsAvailable Then
            Try
                ' si encuentro el servidor, me descargo el archivo con la información de la versión actual
                If My.Computer.Network.Ping("www.slotupdates.example", 1000) Then
                    Dim respuesta As HttpWebResponse = Nothing
                    Try
                        Dim request As WebRequest = WebRequest.Create("http://www.slotupdates.example/CS/versionActual.txt")
                        Dim flujo As Stream
                        Dim línea As String

                        ' The server asks for no credentials, so the user's are not offered.
                        request.Credentials = Nothing

                        ' Get the response.
                        respuesta = request.GetResponse()
                        flujo = respuesta.GetResponseStream()

                        Using sr As New StreamReader(flujo)
                            línea = sr.ReadLine
                            versiónActual = línea
                            ' Example: lines "3.2", "new charts", "3.1" with program version "3.1"
                            ' give versiónActual "3.2" and news "3.2" and "new charts". Reading
                            ' stops at "3.1" or at the end of the file.
                            Do While Not (línea Is Nothing) And Not (versionPrograma.CompareTo(línea) = 0)
                                mensajesNuevaVersión &= línea & vbNewLine
                                línea = sr.ReadLine
                            Loop

                            sr.Close()
                        End Using
                        flujo.Close()
                    Catch ex As Exception
                        ' no pasa nada
                    Finally
                        ' The response is closed in Finally whether reading worked or not. A
                        ' failed download leaves versiónActual empty.
                        If respuesta IsNot Nothing Then respuesta.Close()
                    End Try

                    Try
                        ' Versions are compared as strings. An empty versiónActual is never
                        ' greater, so a failed download shows no dialog.
                        If versiónActual.CompareTo(versionPrograma) > 0 Then
                            Dim fDescargar As New fDescargar(mensajesNuevaVersión)
                            Dim rDescargar As DialogResult

                            rDescargar = fDescargar.ShowDialog

                            ' Only an OK answer in the news dialog starts the download.
                            If rDescargar = Windows.Forms.DialogResult.OK Then
                                descargarNuevaVersión(versiónActual)
                            End If
                        End If
                    Catch ex As Exception
                        ' Errors from the dialog or the download are shown here. Network failures
                        ' from the ping are caught by the outer handlers.
                        MessageBox.Show("Problemas al descargar la nueva versión " & ex.Message, "ERROR", MessageBoxButtons.OK)
                    End Try

                End If
            Catch ex As PingException
                ' sin problema, me be hacer el ping, me rindo 
            Catch ex As Sockets.SocketException
                ' Mono da así el nombre que no se resuelve: también me rindo
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks where to save the new version's zip and downloads it there. This runs on the update
    ''' thread.
    ''' </summary>
    Private Sub descargarNuevaVersión(versionActual As String)
        Dim resp As DialogResult
        Dim saveFileDialog1 As SaveFileDialog
        Dim rutaDownload As String = ""
        Dim rutaFileToSave As String = ""

        'download the binary file

        saveFileDialog1 = New SaveFileDialog()
        saveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' The default name, and the file name asked of the server below, are both built from the
        ' version found.
        saveFileDialog1.FileName = "CarreraSlot" & versionActual & ".zip"

        saveFileDialog1.Filter = "Compactados (*.zip)|*.zip"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True

        resp = saveFileDialog1.ShowDialog

        If resp = DialogResult.OK Then
            rutaFileToSave = saveFileDialog1.FileName
            ' The dialog is disposed only on OK. A cancelled dialog is left for the garbage
            ' collector.
            saveFileDialog1.Dispose()

            rutaDownload = "http://www.slotupdates.example/CS/CarreraSlot" & versionActual & ".zip"
            ' This runs on the update check's thread, so the status bar is changed on the form's.
            Invoke(Sub() status.Text = "Descargando CarreraSlot" & versionActual & ".zip")

            ' borra el archivo si existe
            If My.Computer.FileSystem.FileExists(rutaFileToSave) Then
                My.Computer.FileSystem.DeleteFile(rutaFileToSave)
            End If

            ' DownloadFile blocks this background thread until the whole file is written. The form
            ' stays responsive meanwhile.
            My.Computer.Network.DownloadFile(rutaDownload, rutaFileToSave)
            Invoke(Sub() status.Text = "")

            ' MsgBox is called from the update thread, not through Invoke.
            MsgBox("CarreraSlot" & versionActual & ".zip descargado.")
        End If

    End Sub


    ''' <summary>
    ''' Renames the selected entrant of the kedada. As with the car and race number changes below,
    ''' this is allowed only before any pole, semifinal or final exists for that day.
    ''' </summary>
    Private Sub CambiarNombreToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CambiarNombreToolStripMenuItem.Click
        Try
            Dim nKedada As Integer = lbKedadas.SelectedIndex
            Dim nuevoNombre As String
            Dim nombre As String = gCorreCon.CurrentRow.Cells(0).Value

            If competición.dias(nKedada).poles.Count > 0 Then : Throw New Exception("Ya se han creado las poles.") : End If
            If competición.dias(nKedada).semis.Count > 0 Then : Throw New Exception("Ya se han creado las semis.") : End If
            If competición.dias(nKedada).finales.Count > 0 Then : Throw New Exception("Ya se han creado las finales.") : End If

            nuevoNombre = InputBox("Nuevo nombre para " & nombre, "Cambiar de nombre", nombre)
            If nuevoNombre <> "" Then


                ' Input "Name" changes only the name. Input "Name,number" changes both; for
                ' example, "Luis,7" sets the number to 7 and the name to "Luis".
                If nuevoNombre.IndexOf(",") < 0 Then
                    ' The grid row index is used as the index into corredores, so this assumes the
                    ' grid lists entrants in the same order.
                    competición.dias(nKedada).corredores(gCorreCon.CurrentRow.Index).piloto = nuevoNombre
                Else
                    competición.dias(nKedada).corredores(gCorreCon.CurrentRow.Index).dorsal = CInt(nuevoNombre.Substring(nuevoNombre.IndexOf(",") + 1, nuevoNombre.Length - nuevoNombre.IndexOf(",") - 1))
                    competición.dias(nKedada).corredores(gCorreCon.CurrentRow.Index).piloto = nuevoNombre.Substring(0, nuevoNombre.IndexOf(","))
                End If

                actualizaDatosKedada(competición.dias(nKedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Changes the car of the selected entrant, with the same pole, semifinal and final guard. The
    ''' current car is offered as the default.
    ''' </summary>
    Private Sub CambiarCocheToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CambiarCocheToolStripMenuItem.Click
        Try
            Dim nKedada As Integer = lbKedadas.SelectedIndex
            Dim nombre As String = gCorreCon.CurrentRow.Cells(0).Value
            Dim coche As String = gCorreCon.CurrentRow.Cells(1).Value
            Dim nuevoCoche As String


            If competición.dias(nKedada).poles.Count > 0 Then : Throw New Exception("Ya se han creado las poles.") : End If
            If competición.dias(nKedada).semis.Count > 0 Then : Throw New Exception("Ya se han creado las semis.") : End If
            If competición.dias(nKedada).finales.Count > 0 Then : Throw New Exception("Ya se han creado las finales.") : End If

            nuevoCoche = InputBox("Nuevo coche para " & nombre, "Cambiar de coche", coche)
            If nuevoCoche <> "" Then
                competición.dias(nKedada).corredores(gCorreCon.CurrentRow.Index).coche = nuevoCoche
                actualizaDatosKedada(competición.dias(nKedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Changes the race number of the selected entrant. Unlike the final version, there is no check
    ''' for repeated numbers here.
    ''' </summary>
    Private Sub CambiarDorsalToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CambiarDorsalToolStripMenuItem.Click
        Try
            Dim nKedada As Integer = lbKedadas.SelectedIndex
            Dim nombre As String = gCorreCon.CurrentRow.Cells(0).Value
            Dim dorsal As String = competición.dias(nKedada).corredores(gCorreCon.CurrentRow.Index).dorsal
            Dim nuevoDorsal As String

            If competición.dias(nKedada).poles.Count > 0 Then : Throw New Exception("Ya se han creado las poles.") : End If
            If competición.dias(nKedada).semis.Count > 0 Then : Throw New Exception("Ya se han creado las semis.") : End If
            If competición.dias(nKedada).finales.Count > 0 Then : Throw New Exception("Ya se han creado las finales.") : End If

            nuevoDorsal = InputBox("Nuevo dorsal para " & nombre, "Cambiar de dorsal", dorsal)
            ' An empty answer or a cancelled InputBox leaves the number unchanged.
            If nuevoDorsal <> "" Then
                competición.dias(nKedada).corredores(gCorreCon.CurrentRow.Index).dorsal = nuevoDorsal
                actualizaDatosKedada(competición.dias(nKedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the charts for the selected pole, using the same checks and window as the semifinal
    ''' and final buttons.
    ''' </summary>
    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim nKedada As Integer
        Dim nPole As Integer
        Try
            nKedada = lbKedadas.SelectedIndex
            If nKedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            nPole = cbPoles.SelectedIndex

            If nPole < 0 Then
                Throw New Exception("Todavía no hay poles.")
            End If

            mostrarGráficos(competición.dias(nKedada).poles(nPole))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


End Class
