' Menu, button and context-menu handlers for the main form. They act on the competition held in
' `competición`, and the day they act on is the index selected in `lbKedadas`. Most handlers
' follow the same pattern: validate the selection, throw an `Exception` whose message is meant for
' the user, call into the day or competition object, then redraw with `actualizaDatosKedada`,
' `actualizarDatosPantalla` or a narrower refresh. The Catch shows the message in a `MessageBox`.
' Shared state includes `rutaCompetición` and `rutaCarreras`. Several handlers also set the
' process current directory back to the competition's folder after a dialog returns.
Imports System.IO
Imports clCarreraSlot.logica
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms.DataVisualization

Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Temporarily swaps the open competition for another one loaded through
    ''' `localizarYCargarCompetición`. It copies that competition's last day that has drivers into
    ''' the currently selected, still empty day. The Finally block then puts the original
    ''' competition and path back.
    ''' </summary>
    Private Sub CargarPilotosDeOtraCompeticiónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CargarPilotosDeOtraCompeticiónToolStripMenuItem.Click
        Dim miCompeticion As Competicion
        ' Keep a reference to the open competition, because the `competición` field is overwritten
        ' below and must be restored afterwards.
        miCompeticion = competición
        Dim numKedada As Integer
        Dim uKedadaConCorredores As Kedada
        Dim miruta As FileInfo
        ' Saved so the Finally block can restore the path, whatever the load leaves in
        ' `rutaCompetición`.
        miruta = rutaCompetición

        Try
            ' `SelectedIndex` is used directly as the index into `competición.dias`; -1 means no
            ' day is selected.
            numKedada = lbKedadas.SelectedIndex
            If numKedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If
            ' Drivers are copied only into a day that has none yet, so existing entries are never
            ' mixed with copied ones.
            If competición.dias(numKedada).corredores.Count > 0 Then
                Throw New Exception("Ya has introducido corredores.")
            End If


            ' Clearing the field first lets the check below tell whether
            ' `localizarYCargarCompetición` actually loaded a competition. If it leaves the field
            ' as `Nothing`, no copy happens.
            competición = Nothing
            localizarYCargarCompetición()

            If Not competición Is Nothing Then

                uKedadaConCorredores = competición.ultimaKedadaConCorredores


                ' The source is the day from the freshly loaded competition. The target is the
                ' selected day of the original competition captured before the swap.
                copiarPilotosDeOtraKedada(uKedadaConCorredores, miCompeticion.dias(numKedada))
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on success, on a failed load and when a validation check threw, so the form
            ' always returns to the competition it had open.
            competición = miCompeticion

            rutaCompetición = miruta
            If Not rutaCompetición Is Nothing Then
                ' Return the current directory to the original competition's folder, then reload
                ' the car and driver lists for it.
                My.Computer.FileSystem.CurrentDirectory = rutaCompetición.DirectoryName
                CargarListaCoches()
                CargarListaPilotos()
            End If
            ' Needed because `numKedada` is -1 when no day was selected; indexing `dias` with -1
            ' would fail inside the Finally.
            If Not competición Is Nothing AndAlso numKedada >= 0 Then
                actualizaDatosKedada(competición.dias(numKedada))
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shows the `fMetaComp` dialog modally. When it closes, the current directory is reset to the
    ''' saved competition's folder, if there is one.
    ''' </summary>
    Private Sub MetaCompeticiónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MetaCompeticiónToolStripMenuItem.Click
        Dim f As New fMetaComp

        f.ShowDialog()

        f.Close()
        If Not rutaCompetición Is Nothing Then
            ' Keeps later file access by bare file name pointed at the competition's folder.
            System.IO.Directory.SetCurrentDirectory(rutaCompetición.DirectoryName)
        End If


    End Sub

    ''' <summary>
    ''' Opens the list editor on `ListaPilotos.txt` and reloads the driver list once the modal
    ''' dialog returns. A competition must exist and must have been saved first.
    ''' </summary>
    Private Sub PilotosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PilotosToolStripMenuItem.Click
        Dim f As fEditarListas = Nothing
        Try
            If competición Is Nothing Then
                Throw New Exception("Antes se debe crear una competición.")
            End If
            ' The list file is passed without a folder, so a saved competition path is required
            ' before editing.
            If rutaCompetición Is Nothing Then
                Throw New Exception("Antes se debe salvar una competición.")
            End If

            f = New fEditarListas("ListaPilotos.txt")
            f.ShowDialog()
            ' Reloaded after `ShowDialog` returns, so edits made in the dialog reach the form.
            CargarListaPilotos()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        Finally
            ' `f` is still `Nothing` when one of the checks threw before construction, so `Close`
            ' is called only on a dialog that exists.
            If Not f Is Nothing Then
                f.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the driver list, using `ListaCoches.txt` and reloading the car list afterwards.
    ''' </summary>
    Private Sub CochesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CochesToolStripMenuItem.Click
        Dim f As fEditarListas = Nothing
        Try
            If competición Is Nothing Then
                Throw New Exception("Antes se debe crear una competición.")
            End If
            If rutaCompetición Is Nothing Then
                Throw New Exception("Antes se debe salvar una competición.")
            End If

            f = New fEditarListas("ListaCoches.txt")
            f.ShowDialog()
            CargarListaCoches()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        Finally
            If Not f Is Nothing Then
                f.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same flow for `puntuacion.txt`. Here the competition itself re-reads its scoring through
    ''' `cargarPuntuacion`, rather than a form list being reloaded.
    ''' </summary>
    Private Sub PuntuaciónToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PuntuaciónToolStripMenuItem.Click
        Dim f As fEditarListas = Nothing
        Try
            If competición Is Nothing Then
                Throw New Exception("Antes se debe crear una competición.")
            End If
            If rutaCompetición Is Nothing Then
                Throw New Exception("Antes se debe salvar una competición.")
            End If

            f = New fEditarListas("puntuacion.txt")
            f.ShowDialog()
            competición.cargarPuntuacion()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        Finally
            If Not f Is Nothing Then
                f.Close()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Advances the selected day to its next round. It passes the configured drivers per race, the
    ''' `pasarPorVueltas` setting and the competition itself to the day's `pasarRonda`, then redraws
    ''' the whole screen.
    ''' </summary>
    Private Sub pasarRonda()

        Try
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex

            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If
            competición.dias(kedada).pasarRonda(competición.getConfig.pilotosPorCarrera, competición.getConfig.pasarPorVueltas, competición)


            actualizarDatosPantalla()
        Catch ex As Exception
            ' The inner message is appended with no separator. An outer message "A" with inner
            ' message "B" is shown as "AB".
            Dim inner As String = ""
            If Not ex.InnerException Is Nothing Then
                inner = ex.InnerException.Message
            End If
            MessageBox.Show(ex.Message & inner, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Same pattern as `pasarRonda`, calling the day's `pasarManga` with the same configuration
    ''' values and then refreshing the whole screen.
    ''' </summary>
    Private Sub pasarManga()

        Try
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex


            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            competición.dias(kedada).pasarManga(competición.getConfig.pilotosPorCarrera, competición.getConfig.pasarPorVueltas, competición)

            actualizarDatosPantalla()
        Catch ex As Exception
            Dim inner As String = ""
            If Not ex.InnerException Is Nothing Then
                inner = ex.InnerException.Message
            End If

            MessageBox.Show(ex.Message & inner, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Same pattern again, calling the day's `pasarMangaResistencia`.
    ''' </summary>
    Private Sub pasarMangaResistencia()
        Try
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex


            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            competición.dias(kedada).pasarMangaResistencia(competición.getConfig.pilotosPorCarrera, competición.getConfig.pasarPorVueltas, competición)

            actualizarDatosPantalla()
        Catch ex As Exception
            Dim inner As String = ""
            If Not ex.InnerException Is Nothing Then
                inner = ex.InnerException.Message
            End If

            MessageBox.Show(ex.Message & inner, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Computes the selected day's results with `calcularResultadosModoBomilcar`, which takes only
    ''' the drivers per race. Only that day is redrawn, not the whole screen.
    ''' </summary>
    Private Sub calcularFinalesModoBomilcar()

        Try
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex

            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If

            competición.dias(kedada).calcularResultadosModoBomilcar(competición.getConfig.pilotosPorCarrera)
            actualizaDatosKedada(competición.dias(kedada))
        Catch ex As Exception
            Dim inner As String = ""
            If Not ex.InnerException Is Nothing Then
                inner = ex.InnerException.Message
            End If

            MessageBox.Show(ex.Message & inner, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the selected day's initial round after asking the user for the number of races. It
    ''' refuses to run when semis already exist.
    ''' </summary>
    Private Sub prepararRondaInicial()
        Try
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex


            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If


            ' A non-empty semis list means the initial round was already built, so rebuilding is
            ' refused.
            If competición.dias(kedada).semis.Count > 0 Then
                Throw New Exception("La ronda inicial semis ya está preparada.")
            End If

            Dim num As Integer

            ' The default answer is 8. An empty answer (as from Cancel) or a non-numeric one makes
            ' `CInt` throw, which lands in the Catch as an error message.
            num = CInt(InputBox("¿Cantidad de carreras? ¿2-4-8?", "Ronda Inicial", "8"))
            ' Only 2, 4 or 8 are accepted. Any other number, for example 6, is ignored silently
            ' and nothing changes.
            If num = 2 Or num = 4 Or num = 8 Then
                competición.dias(kedada).preparaRondaInicial(competición.getConfig.pilotosPorCarrera, num)
                actualizaDatosKedada(competición.dias(kedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Eventos previos"
    ''' <summary>
    ''' Fills the semi selected in `cbSemis` through its `rellenarAleatorio`, then redraws only that
    ''' semi. The combo index is used directly as the index into `semis`.
    ''' </summary>
    Private Sub bRellenarSemis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRellenarSemis.Click
        Try
            Dim kedada As Integer
            Dim numSemi As Integer

            kedada = lbKedadas.SelectedIndex

            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If
            numSemi = cbSemis.SelectedIndex
            If numSemi < 0 Then
                Throw New Exception("Todavía no hay semifinales.")
            End If

            competición.dias(kedada).semis(numSemi).rellenarAleatorio()

            actualizaDatosSemis(competición.dias(kedada).semis(numSemi))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the competition menu caption and the two stage button captions from the mode flags. The
    ''' flags are tested in a fixed priority: `modoCampeonato`, `modofinales`,
    ''' `modoResitenciaDiscont`, then `modoBomilcar`. The first true flag wins, so with
    ''' `modoCampeonato` and `modoBomilcar` both set, the Campeonato captions are shown. When no
    ''' flag is set, the plain competition captions are used.
    ''' </summary>
    Private Sub actualizarIGUModo()

        If competición Is Nothing Then
            Return
        Else
            If competición.modoCampeonato Then
                CompeticiónToolStripMenuItem.Text = "&Campeonato"
                bPrepararSemis.Text = "Preparar Ronda Inicial"
                bPrepararFinales.Text = "Pasar de Ronda"
            Else
                If competición.modofinales Then
                    CompeticiónToolStripMenuItem.Text = "&Finales"
                    bPrepararSemis.Text = "Preparar Manga Inicial"
                    bPrepararFinales.Text = "Pasar de Manga"
                Else
                    If competición.modoResitenciaDiscont Then
                        CompeticiónToolStripMenuItem.Text = "&Resistencia"
                        bPrepararSemis.Text = "Preparar Manga Inicial"
                        bPrepararFinales.Text = "Pasar de Manga"
                    Else
                        If competición.modoBomilcar Then
                            CompeticiónToolStripMenuItem.Text = "&Bomilcar's way"
                            bPrepararSemis.Text = "Preparar Carreras"
                            bPrepararFinales.Text = "Calcular Resultados"
                        Else
                            CompeticiónToolStripMenuItem.Text = "&Competición"
                            bPrepararSemis.Text = "Preparar Semis"
                            bPrepararFinales.Text = "Preparar Finales"

                        End If
                    End If
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Highlights in light blue the panel of the latest stage that holds data for the selected day:
    ''' finals, else semis, else poles, else drivers. The other panels take the background of
    ''' `SplitContainer1.Panel2`. For example, with 3 semis and 0 finals, only `panelSemis` is
    ''' highlighted.
    ''' </summary>
    Private Sub ActualizarPaneles()
        Dim kedada As Integer
        kedada = lbKedadas.SelectedIndex
        ' With no day selected or no competition open, every panel falls to the neutral colour in
        ' the Else branch.
        If kedada >= 0 And Not competición Is Nothing Then
            If competición.dias(kedada).finales.Count > 0 Then
                panelPilotos.BackColor = SplitContainer1.Panel2.BackColor
                panelPoles.BackColor = SplitContainer1.Panel2.BackColor
                panelSemis.BackColor = SplitContainer1.Panel2.BackColor
                panelFinales.BackColor = Color.LightBlue
            ElseIf competición.dias(kedada).semis.Count > 0 Then
                panelPilotos.BackColor = SplitContainer1.Panel2.BackColor
                panelPoles.BackColor = SplitContainer1.Panel2.BackColor
                panelSemis.BackColor = Color.LightBlue
                panelFinales.BackColor = SplitContainer1.Panel2.BackColor
            ElseIf competición.dias(kedada).poles.Count > 0 Then
                panelPilotos.BackColor = SplitContainer1.Panel2.BackColor
                panelPoles.BackColor = Color.LightBlue
                panelSemis.BackColor = SplitContainer1.Panel2.BackColor
                panelFinales.BackColor = SplitContainer1.Panel2.BackColor
            Else
                panelPilotos.BackColor = Color.LightBlue
                panelPoles.BackColor = SplitContainer1.Panel2.BackColor
                panelSemis.BackColor = SplitContainer1.Panel2.BackColor
                panelFinales.BackColor = SplitContainer1.Panel2.BackColor
            End If
        Else
            panelPilotos.BackColor = SplitContainer1.Panel2.BackColor
            panelPoles.BackColor = SplitContainer1.Panel2.BackColor
            panelSemis.BackColor = SplitContainer1.Panel2.BackColor
            panelFinales.BackColor = SplitContainer1.Panel2.BackColor

        End If
    End Sub

#Region "Menu Final"
    ''' <summary>
    ''' Loads finals from a file the user picks, only in `modofinales` mode and only into a day with
    ''' no drivers yet. The chosen path is left in `rutaCarreras` for the day's `cargarFinales`.
    ''' </summary>
    Private Sub CargarfinalesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CargarfinalesToolStripMenuItem.Click
        Try
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex
            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If
            If competición.dias(kedada).corredores.Count > 0 Then
                Throw New Exception("Ya has introducido corredores.")
            End If
            If competición.modofinales = False Then
                Throw New Exception("Sólo se puede utilizar en modo Finales.")
            End If
            If localizarArchivoCarreras() = Windows.Forms.DialogResult.OK Then
                competición.dias(kedada).cargarFinales(rutaCarreras)
            End If
            ' The day is redrawn even when the file dialog was cancelled.
            actualizaDatosKedada(competición.dias(kedada))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try
    End Sub

    ''' <summary>
    ''' Shows an open-file dialog for a races text file and returns its result. It starts in the
    ''' folder of the last chosen file, or in the user's Personal folder when none has been chosen.
    ''' `rutaCarreras` is updated only when the user confirms.
    ''' </summary>
    Private Function localizarArchivoCarreras() As System.Windows.Forms.DialogResult
        Dim res As Windows.Forms.DialogResult
        Dim openFileDialog As New OpenFileDialog()

        ' `rutaCarreras` compares equal to "" until a first file has been chosen.
        If rutaCarreras.CompareTo("") = 0 Then
            openFileDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        Else
            openFileDialog.InitialDirectory = Path.GetDirectoryName(rutaCarreras)
        End If

        openFileDialog.Filter = "Archivos Texto (*.txt)|*.txt|Todos los archivos (*.*)|*.*"

        openFileDialog.FilterIndex = 1

        ' `RestoreDirectory` puts the process current directory back after the dialog closes, so
        ' the competition folder that other handlers rely on stays current.
        openFileDialog.RestoreDirectory = True

        res = openFileDialog.ShowDialog()

        If res = Windows.Forms.DialogResult.OK Then

            rutaCarreras = openFileDialog.FileName
        End If

        ' The dialog is disposed before returning; its result is already held in `res`.
        openFileDialog.Dispose()
        Return res

    End Function


    ''' <summary>
    ''' Same as the semis fill button, but for the final selected in `cbFinales`, redrawing only
    ''' that final.
    ''' </summary>
    Private Sub bRellenarFinales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bRellenarFinales.Click
        Try
            Dim kedada As Integer
            Dim numFinal As Integer

            kedada = lbKedadas.SelectedIndex


            If kedada < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            End If
            numFinal = cbFinales.SelectedIndex

            If numFinal < 0 Then
                Throw New Exception("Todavía no hay finales.")
            End If

            competición.dias(kedada).finales(numFinal).rellenarAleatorio()

            actualizaDatosFinales(competición.dias(kedada).finales(numFinal))


        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region "Evento Menus"
    ''' <summary>
    ''' Toggles both random-fill buttons together. The finals button copies the semis button's new
    ''' state, so the two stay in step even if they had differed.
    ''' </summary>
    Private Sub AleatorioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AleatorioToolStripMenuItem.Click

        bRellenarSemis.Visible = Not bRellenarSemis.Visible

        bRellenarFinales.Visible = bRellenarSemis.Visible
    End Sub

    ''' <summary>
    ''' With a competition open, frmSobre also shows the four mode buttons; each closes the dialog
    ''' with its own result (frmSobre.vb) and switches that mode on or off.
    ''' </summary>
    Private Sub AcercaDeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcercaDeToolStripMenuItem.Click
        Dim f As frmSobre
        Dim r As DialogResult

        ' The constructor that takes the competition is used only when one is open.
        If competición Is Nothing Then
            f = New frmSobre()
        Else
            f = New frmSobre(competición)
        End If
        r = f.ShowDialog()
        f.Close()

        If Not competición Is Nothing Then
            ' Dialog results map to modes as follows: Ignore to championship, Retry to finals,
            ' Abort to Bomilcar, Yes to resistance. Any other result returns without redrawing the
            ' screen.
            Select Case r
                Case Windows.Forms.DialogResult.Ignore
                    competición.modoCampeonato = Not competición.modoCampeonato
                Case Windows.Forms.DialogResult.Retry
                    competición.modofinales = Not competición.modofinales
                Case Windows.Forms.DialogResult.Abort
                    competición.modoBomilcar = Not competición.modoBomilcar
                Case Windows.Forms.DialogResult.Yes
                    competición.modoResitenciaDiscont = Not competición.modoResitenciaDiscont
                Case Else
                    Return
            End Select
            actualizarDatosPantalla()
        End If
    End Sub
    ''' <summary>
    ''' Locates the UR30 database through `localizarUR30`, then refreshes the import menu so its
    ''' checks and caption reflect the new path.
    ''' </summary>
    Private Sub LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem.Click
        Try
            localizarUR30()
            ActualizarMenuImportar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks each locate-menu item whose configured path is non-empty. It then sets the import
    ''' caption with three independent Ifs, so a later match overrides an earlier one: MAARDS over
    ''' UR30 over PCLAP. With both PCLAP and MAARDS paths set, the caption reads "Importar de
    ''' (MAARDS)". With none set, the caption is left as it was.
    ''' </summary>
    Private Sub ActualizarMenuImportar()

        If Not competición Is Nothing Then
            If Not competición.getConfig Is Nothing Then
                LocalizarBaseDeDatosPCLAPToolStripMenuItem.Checked = Not competición.getConfig.rutaPCLAP.CompareTo("") = 0
                LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem.Checked = Not competición.getConfig.rutaMAARDS.CompareTo("") = 0
                LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem.Checked = Not competición.getConfig.rutaUR30.CompareTo("") = 0
                If Not competición.getConfig.rutaPCLAP.CompareTo("") = 0 Then
                    PCLAPCounterToolStripMenuItem.Text = "Importar de (PCLAP)"
                End If
                If Not competición.getConfig.rutaUR30.CompareTo("") = 0 Then
                    PCLAPCounterToolStripMenuItem.Text = "Importar de (UR30)"
                End If
                If Not competición.getConfig.rutaMAARDS.CompareTo("") = 0 Then
                    PCLAPCounterToolStripMenuItem.Text = "Importar de (MAARDS)"
                End If

            End If
        End If

    End Sub


#End Region

#Region "Evento Transversales"
    ''' <summary>
    ''' Generates the statistics workbook through `CarreraSlotEvoluciónExcel`. It writes into the
    ''' competition's folder, or passes an empty path when the competition was never saved. The
    ''' status bar text is cleared in Finally whether or not generation succeeded.
    ''' </summary>
    Private Sub MostrarestadísticasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MostrarestadísticasToolStripMenuItem.Click
        Try
            Dim excelev As CarreraSlotEvoluciónExcel
            Dim ruta As String = ""

            If competición Is Nothing Then
                Throw New Exception("Antes hay que crear una competición.")
            End If

            If Not rutaCompetición Is Nothing Then
                ruta = rutaCompetición.DirectoryName
            End If


            If competición.modoResitenciaDiscont Then
                Throw New Exception("No se pueden hacer estadisticas de competiciones de resistencia.")
            End If

            ' In championship mode this block is skipped entirely, so nothing is generated and no
            ' message appears.
            If Not competición.modoCampeonato Then
                ' The day count must exceed `kedadasAntesDeAplicarPeores`. With a setting of 3, a
                ' competition with 3 days gets the error, while one with 4 days produces the
                ' workbook.
                If competición.nKedadas <= competición.getConfig.kedadasAntesDeAplicarPeores Then
                    Throw New Exception("Todavía no hay bastantes kedadas para hacer estadisticas.")
                Else
                    excelev = New CarreraSlotEvoluciónExcel
                    status.Text = "Generando el documento Excel con las estadísticas."
                    excelev.evoluciónCOMPETICIÓN(competición, competición.getConfig, ruta)
                End If
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            status.Text = ""

        End Try

    End Sub

    ''' <summary>
    ''' Writes the results workbook, choosing the championship report when `modoCampeonato` is set
    ''' and the general report otherwise. The output folder follows the same rule as the statistics
    ''' handler.
    ''' </summary>
    Private Sub ResultadosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultadosToolStripMenuItem.Click
        Try
            Dim exc As CarreraSlotExcel
            Dim ruta As String = ""

            If competición Is Nothing Then
                Throw New Exception("Antes hay que crear una competición.")
            End If

            If Not rutaCompetición Is Nothing Then
                ruta = rutaCompetición.DirectoryName
            End If

            exc = New CarreraSlotExcel
            status.Text = "Generando el documento Excel con los resultados."
            If competición.modoCampeonato Then
                exc.resultadosCAMPEONATO(competición, ruta)
            Else
                exc.resultadosCOMPETICIÓN(competición, ruta)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            status.Text = ""
        End Try
    End Sub

#End Region

#Region "Menu Semi"
    ''' <summary>
    ''' Rebuilds the semis context menu from scratch each time it is called. There is one item per
    ''' semi name for moving the current driver, with the current semi disabled. A disabled "-" item
    ''' serves as a divider. The import, conditional insert, delete and change-number items follow.
    ''' </summary>
    Private Sub actualizaMenuContextualSemis()

        cmsCarrSemis.Items.Clear()
        Dim item As ToolStripMenuItem
        Dim s As String

        If cbSemis.Items.Count > 0 Then

            For Each s In cbSemis.Items
                item = New ToolStripMenuItem(s)
                AddHandler item.Click, AddressOf moverCorredorAOtraSemi
                ' The selected semi is disabled because moving a driver to the semi they are
                ' already in has no meaning.
                If s.CompareTo(cbSemis.Items(cbSemis.SelectedIndex)) = 0 Then
                    item.Enabled = False
                End If
                cmsCarrSemis.Items.Add(item)
            Next
        End If

        ' The divider is a disabled ordinary menu item captioned "-", not a separator control.
        item = New ToolStripMenuItem("-")
        item.Enabled = False
        cmsCarrSemis.Items.Add(item)

        item = New ToolStripMenuItem("Importar datos con cambio de nombre")
        item.Enabled = True
        AddHandler item.Click, AddressOf importarSemiConCambioNombre
        cmsCarrSemis.Items.Add(item)

        ' Inserting a driver into a semi is offered only while the day has no finals and a semi is
        ' selected.
        If competición.dias(lbKedadas.SelectedIndex).finales.Count = 0 And cbSemis.SelectedIndex >= 0 Then
            item = New ToolStripMenuItem("-")
            item.Enabled = False
            cmsCarrSemis.Items.Add(item)

            Dim sem As String
            sem = CStr(cbSemis.Items(cbSemis.SelectedIndex))
            item = New ToolStripMenuItem("Insertar corredor en la " & sem)
            item.Enabled = True
            AddHandler item.Click, AddressOf añadirCorredorALaSemi
            cmsCarrSemis.Items.Add(item)

        End If


        item = New ToolStripMenuItem("Eliminar corredor de la kedada")
        item.Enabled = True
        AddHandler item.Click, AddressOf eliminarCorredorDeLaKedadaSem
        cmsCarrSemis.Items.Add(item)

        item = New ToolStripMenuItem("Cambiar dorsal del corredor para esta carrera")
        item.Enabled = True
        AddHandler item.Click, AddressOf cambiarDorsalDelCorredorEnSemi
        cmsCarrSemis.Items.Add(item)

    End Sub

    ''' <summary>
    ''' Changes the number of the driver on the current row of `gSemis` for this semi only. The
    ''' first cell holds name and number together and is split by the two extraction helpers.
    ''' </summary>
    Private Sub cambiarDorsalDelCorredorEnSemi(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If cbSemis.Items.Count = 0 Then
                Throw New Exception("No hay semis.")
            End If


            Dim piloto As String
            Dim dorsal As Integer
            Dim kedada As Integer

            kedada = lbKedadas.SelectedIndex
            piloto = extraerPilotoDePilotoYDorsal(CStr(gSemis.CurrentRow.Cells(0).Value))
            dorsal = CInt(extraerDorsalDePilotoYDorsal(CStr(gSemis.CurrentRow.Cells(0).Value)))

            Dim s As String
            Dim nSemi As Integer

            nSemi = cbSemis.SelectedIndex
            s = InputBox("Nuevo dorsal para " & piloto, "Cambiar de dorsal", CStr(dorsal))

            ' An empty answer, as from Cancel, leaves the number unchanged. A non-numeric answer
            ' makes `CInt` throw into the Catch.
            If s <> "" Then
                ' The new number is checked against this semi's entries before assignment, so two
                ' drivers in the same race never share a number.
                If competición.dias(kedada).dorsalRepetido(competición.dias(kedada).semis(nSemi).detalles, CInt(s)) Then
                    Throw New Exception("No se puede pasar. Coincidiría el dorsal " & s & " en dos pilotos.")
                End If

                ' The grid row index is used as the index into `detalles`, so the grid must list
                ' entries in the same order as `detalles`.
                competición.dias(kedada).semis(nSemi).detalles(gSemis.CurrentRow.Index).corredor.dorsal = CInt(s)
                actualizaDatosKedada(competición.dias(kedada))

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the current row's driver from the whole day, not just this semi, after a Yes/No
    ''' confirmation that defaults to No. The full day is then redrawn.
    ''' </summary>
    Private Sub eliminarCorredorDeLaKedadaSem(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If cbSemis.Items.Count = 0 Then
                Throw New Exception("No hay semifinales.")
            End If
            Dim piloto As String
            Dim kedada As Integer
            kedada = lbKedadas.SelectedIndex
            piloto = extraerPilotoDePilotoYDorsal(CStr(gSemis.CurrentRow.Cells(0).Value))
            Dim result As DialogResult
            result = MessageBox.Show("¿Eliminar al piloto " & piloto & " de la kedada?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

            If result = Windows.Forms.DialogResult.Yes Then


                competición.dias(kedada).eliminarPilotoDeLaKedada(piloto)
                actualizaDatosKedada(competición.dias(kedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the current driver to the semi whose name matches the caption of the clicked menu item
    ''' (`sender`). Before asking for confirmation, it checks that the driver's number does not
    ''' collide with a number already in the destination semi.
    ''' </summary>
    Private Sub moverCorredorAOtraSemi(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If cbSemis.Items.Count = 0 Then
                Throw New Exception("No hay semifinales.")
            End If
            Dim piloto As String
            Dim kedada As Integer
            kedada = lbKedadas.SelectedIndex
            piloto = extraerPilotoDePilotoYDorsal(CStr(gSemis.CurrentRow.Cells(0).Value))

            Dim d As Integer
            d = CInt(extraerDorsalDePilotoYDorsal(CStr(gSemis.CurrentRow.Cells(0).Value)))


            Dim i As Integer
            Dim s As String
            Dim nSemiDestino As Integer
            Dim nSemiOrigen As Integer
            nSemiOrigen = cbSemis.SelectedIndex

            ' When no caption matches, the For loop ends with `i` equal to `Count`. With 3 semis
            ' that is 3, which the check below treats as not found.
            For i = 0 To cbSemis.Items.Count - 1
                s = CStr(cbSemis.Items(i))
                If s.CompareTo(DirectCast(sender, System.Windows.Forms.ToolStripMenuItem).Text) = 0 Then
                    Exit For
                End If
            Next
            nSemiDestino = i
            If i = cbSemis.Items.Count Then
                Throw New Exception("Cosa rara, no he encontrado la semifinal. Malo, malo.")
            End If
            If competición.dias(kedada).dorsalRepetido(competición.dias(kedada).semis(nSemiDestino).detalles, d) Then
                Throw New Exception("No se puede pasar. Coincidiría el dorsal " & CStr(d) & " en dos pilotos.")
            End If
            Dim result As DialogResult
            result = MessageBox.Show(CStr("¿Mover al piloto " & piloto & " de la " & cbSemis.Items(nSemiOrigen) & " a la " & cbSemis.Items(nSemiDestino) & " ?"), "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

            If result = Windows.Forms.DialogResult.Yes Then


                competición.dias(kedada).cambiaPilotoDeSemi(piloto, nSemiOrigen, nSemiDestino)
                ' Only the origin semi is redrawn after the move.
                actualizaDatosSemis(competición.dias(kedada).semis(nSemiOrigen))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Menu Final"
    ''' <summary>
    ''' Same layout as the semis menu, but inserting a driver is offered whenever a final is
    ''' selected, not only before a later stage exists.
    ''' </summary>
    Private Sub actualizaMenuContextualFinales()

        ' Clearing first means each rebuild starts from an empty menu, so items from earlier
        ' builds are not duplicated.
        cmsCarFinales.Items.Clear()
        Dim item As ToolStripMenuItem
        Dim s As String
        If cbFinales.Items.Count > 0 Then

            ' Each final's name becomes an item wired to `moverCorredorAOtraFinal`; the currently
            ' selected final is disabled as a target.
            For Each s In cbFinales.Items
                item = New ToolStripMenuItem(s)
                AddHandler item.Click, AddressOf moverCorredorAOtraFinal
                If s.CompareTo(cbFinales.Items(cbFinales.SelectedIndex)) = 0 Then
                    item.Enabled = False
                End If
                cmsCarFinales.Items.Add(item)
            Next
        End If
        item = New ToolStripMenuItem("-")
        item.Enabled = False
        cmsCarFinales.Items.Add(item)

        item = New ToolStripMenuItem("Importar datos con cambio de nombre")
        item.Enabled = True
        AddHandler item.Click, AddressOf importarFinalConCambioNombre
        cmsCarFinales.Items.Add(item)

        If cbFinales.SelectedIndex >= 0 Then
            item = New ToolStripMenuItem("-")
            item.Enabled = False
            cmsCarFinales.Items.Add(item)

            Dim fin As String
            fin = CStr(cbFinales.Items(cbFinales.SelectedIndex))
            item = New ToolStripMenuItem("Insertar corredor en la " & fin)
            item.Enabled = True
            AddHandler item.Click, AddressOf añadirCorredorALaFinal
            cmsCarFinales.Items.Add(item)
        End If

        ' The delete and change-number items are always added, matching the semis menu.
        item = New ToolStripMenuItem("Eliminar corredor de la kedada")
        item.Enabled = True
        AddHandler item.Click, AddressOf eliminarCorredorDeLaKedadaFin
        cmsCarFinales.Items.Add(item)

        item = New ToolStripMenuItem("Cambiar dorsal del corredor para esta carrera")
        item.Enabled = True
        AddHandler item.Click, AddressOf cambiarDorsalDelCorredorEnFinal
        cmsCarFinales.Items.Add(item)


    End Sub

#End Region


End Class
