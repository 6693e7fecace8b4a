' Moves race results between the competition model and external timing sources, exports race
' setups, reorders and copies drivers between meet days, and saves the competition. Each import
' follows one path: a click handler checks the selected day and race, where the lbKedadas index
' also indexes competición.dias. A dispatcher then picks the configured source path, a
' source-specific helper opens that source's dialog, and the matching actualizaDatos* refresh
' runs. On OK, each localizar* picker keeps only its own source path set and blanks the other two.
' status.Text also carries state: helpers clear it first and set "Datos importados" only on OK,
' and importarFinales reads it to decide whether to score.
Option Explicit On
Imports clCarreraSlot
Imports clCarreraSlot.logica

Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form


#Region "PCLC y PCLAP"
    ''' <summary>
    ''' Imports the pole race chosen in cbPoles for the selected day. It is refused once that day
    ''' already has semis or finals.
    ''' </summary>
    Private Sub bImportarPoles_Click(sender As Object, e As EventArgs) Handles bImportarPoles.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim indPole As Integer = cbPoles.SelectedIndex
            If indPole < 0 Then Throw New Exception("Todavía no hay poles.")
            If competición.dias(indKedada).semis.Count > 0 Then Throw New Exception("Ya se han corrido las semis.")
            If competición.dias(indKedada).finales.Count > 0 Then Throw New Exception("Ya se han corrido las finales.")
            ' The last entry of lbKedadas is the most recent day. Importing into any earlier day
            ' needs the user's confirmation, and answering No exits quietly without an error box.
            If indKedada <> lbKedadas.Items.Count - 1 Then
                If MessageBox.Show("Estás importando datos de una kedada/manga que NO es la última.", "¿Es correcto?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            importarPoles(competición.dias(indKedada).nKedada, competición.dias(indKedada).poles(indPole))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the poles of the selected day, with the same locks as their import: not once semis
    ''' or finals exist.
    ''' </summary>
    Private Sub bEliminarPoles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bEliminarPoles.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If competición.dias(indKedada).poles.Count = 0 Then Throw New Exception("Todavía no hay poles.")
            If competición.dias(indKedada).semis.Count > 0 Then Throw New Exception("Ya se han corrido las semis.")
            If competición.dias(indKedada).finales.Count > 0 Then Throw New Exception("Ya se han corrido las finales.")
            ' Button2 makes No the default, so pressing Enter does not delete anything. After a
            ' deletion the whole day view is rebuilt from the model.
            If MessageBox.Show("¿Borrar las poles de la kedada?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                competición.dias(indKedada).borrarPoles()
                actualizaDatosKedada(competición.dias(indKedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Dispatcher for pole imports. A non-empty PCLAP path wins over the MAARDS path, and there is
    ''' no UR30 branch here, so a competition set up only for UR30 gets the "nothing selected"
    ''' exception for poles. actualizaDatosPole runs even when the user cancelled the source dialog,
    ''' and then it redraws unchanged data.
    ''' </summary>
    Public Sub importarPoles(ByVal nKedada As Integer, ByVal c As logica.Carrera)
        If competición.getConfig.rutaPCLAP.CompareTo("") <> 0 Then
            ImportarDelPCLAP(nKedada, c, "", "")
        ElseIf competición.getConfig.rutaMAARDS.CompareTo("") <> 0 Then
            importarDelMAARDS(c)
        Else
            Throw New Exception("No has seleccionado de dónde quieres importar.")
        End If
        actualizaDatosPole(c)
    End Sub

    ''' <summary>
    ''' The day number arrives as a String and is used twice: as the screenshot folder name and as
    ''' the file-name prefix. piloto and pilotoenBD are passed straight to fPCLAP, and every caller
    ''' in this form passes empty strings. The screenshot is taken only after the dialog returns OK.
    ''' </summary>
    Private Sub ImportarDelPCLAP(ByVal numKedada As String, ByVal c As logica.Carrera, Optional ByVal piloto As String = "", Optional ByVal pilotoenBD As String = "")
        Dim r As DialogResult = DialogResult.Yes
        ' Cleared first so that a cancelled or failed import leaves no stale "Datos importados"
        ' for importarFinales to act on.
        status.Text = ""
        ' From its callers rutaPCLAP is never empty here, but when it is, the user is asked
        ' for the database first and Cancel aborts the import.
        If competición.getConfig.rutaPCLAP.CompareTo("") = 0 Then
            r = localizarPCLC()
        End If
        If r = Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The stored path is checked on every import because it may point to a moved or deleted
        ' database. A missing file raises an exception, which the click handlers show as an error
        ' box.
        If My.Computer.FileSystem.FileExists(competición.getConfig.rutaPCLAP) Then
            Dim f As New fPCLAP(competición.getConfig.rutaPCLAP, c, piloto, pilotoenBD, competición.getConfig.promedioPCLAP)
            f.modoRapido(modoRapidoImportar)
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                status.Text = "Datos importados"
                ' For example, day 3 with a race named "Final A" gives the folder "3" and the file
                ' "3 - Final A.png".
                CapturarPantallaPCLAP(numKedada + " - " + c.nombre + ".png", numKedada)
            End If
            f.Close()
        Else
            Throw New Exception("No encuentro el archivo pclc.mdb")
        End If
    End Sub

    ''' <summary>
    ''' Looks for a top-level window by a title fragment. If none is found, nothing is captured and
    ''' no error is raised. Otherwise it brings that window to the front, lets pending messages run,
    ''' waits, grabs the primary screen, and writes a PNG into a subfolder named after the day,
    ''' relative to the current directory.
    ''' </summary>
    Private Sub CapturarPantallaPCLAP(ByVal nombre As String, ByVal numKedada As String)
        Dim hwnd As IntPtr
        hwnd = LlamadasAPI32.GetWindowHandle("Pc Lap Counter -")
        If hwnd <> IntPtr.Zero Then
            LlamadasAPI32.SetForegroundWindow(hwnd)
            Application.DoEvents()
            'si no doy tiempo el fichero guardado está negro
            LlamadasAPI32.Sleep(1000)
            Dim directorio As System.IO.DirectoryInfo
            Dim directorioAnterior As String
            Dim i As Image = TrincarImagen()
            directorioAnterior = System.IO.Directory.GetCurrentDirectory()
            ' CreateDirectory returns the existing folder when it is already there, so repeated
            ' imports for the same day collect their images in one folder.
            directorio = System.IO.Directory.CreateDirectory(numKedada)
            ' The working directory is switched so that the bare file name passed to Save lands in
            ' the day folder. It is switched back afterwards.
            System.IO.Directory.SetCurrentDirectory(directorio.FullName)
            i.Save(nombre, System.Drawing.Imaging.ImageFormat.Png)
            i.Dispose()
            If directorioAnterior IsNot Nothing Then System.IO.Directory.SetCurrentDirectory(directorioAnterior)
            ' Gives focus back to this form once the capture is written.
            LlamadasAPI32.SetForegroundWindow(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' Captures only the primary monitor, at its full bounds from its top-left corner (0,0).
    ''' Content on other monitors is not included. The caller owns the returned Bitmap and must
    ''' dispose it, as CapturarPantallaPCLAP does.
    ''' </summary>
    Private Function TrincarImagen() As Image
        Dim tamMon As Size
        Dim pantallazo As Bitmap
        tamMon = Screen.PrimaryScreen.Bounds.Size
        pantallazo = New Bitmap(tamMon.Width, tamMon.Height)
        Dim g As Graphics
        g = Graphics.FromImage(pantallazo)
        g.CopyFromScreen(0, 0, 0, 0, tamMon)
        g.Dispose()
        Return pantallazo
    End Function

    ''' <summary>
    ''' After a database is chosen, the import menu is refreshed so it matches the source that is
    ''' now active.
    ''' </summary>
    Private Sub LocalizarBaseDeDatosToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LocalizarBaseDeDatosPCLAPToolStripMenuItem.Click
        Try
            localizarPCLC()
            ActualizarMenuImportar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick the PCLAP .mdb file and makes it the active import source. If the
    ''' competition has been saved (rutaCompetición set), the database folder is stored relative to
    ''' the competition file's folder through MetaCompeticion.calculoRutaRelativa. An unsaved
    ''' competition stores the absolute folder. On OK the MAARDS and UR30 paths are blanked. The
    ''' DialogResult is returned so ImportarDelPCLAP can stop on Cancel.
    ''' </summary>
    Private Function localizarPCLC() As DialogResult
        Dim OpenFileDialog1 As New OpenFileDialog()
        If competición Is Nothing Then Throw New Exception("Antes debes crear una competición.")
        If competición.getConfig.rutaPCLAP.CompareTo("") = 0 Then
            ' With no stored path, the dialog opens in a fixed default folder.
            OpenFileDialog1.InitialDirectory = "C:\Pc Lap Counter\Database\"
        Else
            OpenFileDialog1.InitialDirectory = competición.getConfig.rutaPCLAP
        End If
        OpenFileDialog1.Filter = "Archivos Access (*.mdb)|*.mdb|Todos los archivos (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        Dim r As DialogResult = OpenFileDialog1.ShowDialog()
        If r = Windows.Forms.DialogResult.OK Then
            Dim f As System.IO.FileInfo = New System.IO.FileInfo(OpenFileDialog1.FileName)
            ' FileInfo.DirectoryName has no trailing separator, so one is appended before the
            ' relative path is computed.
            Dim rutaPCLAP As String = f.DirectoryName + "\"
            Dim rutaRelativa As String
            If rutaCompetición Is Nothing Then
                rutaRelativa = rutaPCLAP
            Else
                rutaRelativa = MetaCompeticion.calculoRutaRelativa(rutaCompetición.DirectoryName + "\", rutaPCLAP)
            End If
            competición.getConfig.rutaPCLAP = rutaRelativa + "\" + f.Name
            competición.getConfig.rutaMAARDS = ""
            competición.getConfig.rutaUR30 = ""
        End If
        OpenFileDialog1.Dispose()
        Return r
    End Function
#End Region

#Region "Semis"
    ''' <summary>
    ''' Semi imports are blocked only by existing finals. Already-imported semis do not stop a semi
    ''' from being imported again.
    ''' </summary>
    Private Sub bImportarSemis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bImportarSemis.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim indSemi As Integer = cbSemis.SelectedIndex
            If indSemi < 0 Then Throw New Exception("Todavía no hay semifinales.")
            If competición.dias(indKedada).finales.Count > 0 Then Throw New Exception("Ya se han corrido las finales.")
            If indKedada <> lbKedadas.Items.Count - 1 Then
                If MessageBox.Show("Estás importando datos de una kedada/manga que NO es la última.", "¿Es correcto?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            importarSemis(competición.dias(indKedada).nKedada, competición.dias(indKedada).semis(indSemi))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Same source order as importarPoles (PCLAP, then MAARDS), with UR30 added as the third
    ''' choice.
    ''' </summary>
    Public Sub importarSemis(ByVal nKedada As Integer, ByVal c As logica.Carrera)
        If competición.getConfig.rutaPCLAP.CompareTo("") <> 0 Then
            ImportarDelPCLAP(nKedada, c, "", "")
        ElseIf competición.getConfig.rutaMAARDS.CompareTo("") <> 0 Then
            importarDelMAARDS(c)
        ElseIf competición.getConfig.rutaUR30.CompareTo("") <> 0 Then
            importarDelUR30(c)
        Else
            Throw New Exception("No has seleccionado de dónde quieres importar.")
        End If
        actualizaDatosSemis(c)
    End Sub

    ''' <summary>
    ''' Deleting semis is refused once finals exist. The day's poles are left untouched.
    ''' </summary>
    Private Sub bEliminarSemis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bEliminarSemis.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If competición.dias(indKedada).semis.Count = 0 Then Throw New Exception("Todavía no hay semifinales.")
            If competición.dias(indKedada).finales.Count > 0 Then Throw New Exception("Ya se han corrido las finales.")
            If MessageBox.Show("¿Borrar las semifinales de la kedada?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                competición.dias(indKedada).borrarSemis()
                actualizaDatosKedada(competición.dias(indKedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Finales"
    ''' <summary>
    ''' Finals imports have no lock for later rounds. Only the selection checks and the earlier-day
    ''' warning apply. The day object is passed along so importarFinales can score it.
    ''' </summary>
    Private Sub bImportarFinales_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bImportarFinales.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim indFinal As Integer = cbFinales.SelectedIndex
            If indFinal < 0 Then Throw New Exception("Todavía no hay finales.")
            If indKedada <> lbKedadas.Items.Count - 1 Then
                If MessageBox.Show("Estás importando datos de una kedada/manga que NO es la última.", "¿Es correcto?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            importarFinales(competición.dias(indKedada).nKedada, competición.dias(indKedada).finales(indFinal), indFinal, competición.dias(indKedada))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Finals are the last round, so their deletion has no lock for later rounds, only the
    ''' confirmation.
    ''' </summary>
    Private Sub bEliminarFinales_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bEliminarFinales.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If competición.dias(indKedada).finales.Count = 0 Then Throw New Exception("Todavía no hay finales.")
            If MessageBox.Show("¿Borrar las finales de la kedada?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                competición.dias(indKedada).borrarFinales()
                actualizaDatosKedada(competición.dias(indKedada))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' After the dispatch and refresh, scoring happens only when an import really finished. The
    ''' source helpers set status.Text to "Datos importados" only when their dialog returns OK, so a
    ''' cancelled import skips the scoring.
    ''' </summary>
    Public Sub importarFinales(ByVal nKedada As Integer, ByVal c As logica.Carrera, ByVal indFinal As Integer, ByVal k As logica.Kedada)
        If competición.getConfig.rutaPCLAP.CompareTo("") <> 0 Then
            ImportarDelPCLAP(nKedada, c, "", "")
        ElseIf competición.getConfig.rutaMAARDS.CompareTo("") <> 0 Then
            importarDelMAARDS(c)
        ElseIf competición.getConfig.rutaUR30.CompareTo("") <> 0 Then
            importarDelUR30(c)
        Else
            Throw New Exception("No has seleccionado de dónde quieres importar.")
        End If
        actualizaDatosFinales(c)
        If status.Text = "Datos importados" Then
            ' The day is scored only when the first final (index 0) was imported and the finals,
            ' championship and discontinuous-endurance modes are all off. Importing final index 1,
            ' for example, never calls puntuarFinales. Points come from the competition's scoring
            ' table plus the per-pole and per-VRC bonuses in the config.
            If indFinal = 0 And competición.modofinales = False And competición.modoCampeonato = False And competición.modoResitenciaDiscont = False Then
                k.puntuarFinales(competición.dameLaPuntuación(), competición.getConfig.puntosPorPole, competición.getConfig.puntosPorVRC)
                ' When the computed winner equals a fixed name, a video file next to the
                ' executable is started through Process. If the start fails, the exception reaches
                ' the click handler's error box.
                If k.Ganador.CompareTo("ZAFIRO7") = 0 Then
                    Dim proceso As New System.Diagnostics.Process
                    With proceso
                        .StartInfo.FileName = My.Computer.FileSystem.GetFileInfo(rutaEjecutable).DirectoryName + "\yoSoyElChampion.avi"
                        .Start()
                    End With

                End If
            End If
        End If
    End Sub
#End Region

#Region "MAARDS"
    ''' <summary>
    ''' Same pattern as the PCLAP menu entry: pick the file, then refresh the import menu.
    ''' </summary>
    Private Sub LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem.Click
        Try
            localizarMAARDS()
            ActualizarMenuImportar()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the MAARDS exchange text file. Unlike the PCLAP database, the full absolute path is
    ''' stored. On OK the PCLAP and UR30 paths are blanked, which makes MAARDS the active source.
    ''' </summary>
    Private Function localizarMAARDS() As DialogResult
        Dim OpenFileDialog1 As New OpenFileDialog()
        If competición Is Nothing Then Throw New Exception("Antes debes crear una competición.")
        If competición.getConfig.rutaMAARDS.CompareTo("") = 0 Then
            OpenFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Else
            OpenFileDialog1.InitialDirectory = competición.getConfig.rutaMAARDS
        End If
        OpenFileDialog1.Filter = "Archivos Texto (*.txt)|*.txt|Todos los archivos (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        Dim r As DialogResult = OpenFileDialog1.ShowDialog()
        If r = Windows.Forms.DialogResult.OK Then
            competición.getConfig.rutaMAARDS = OpenFileDialog1.FileName
            competición.getConfig.rutaPCLAP = ""
            competición.getConfig.rutaUR30 = ""
        End If
        OpenFileDialog1.Dispose()
        Return r
    End Function

    ''' <summary>
    ''' Works like ImportarDelPCLAP but takes no screenshot. An empty path prompts for the file and
    ''' Cancel stops the import. A missing file throws, and only an OK from fMAARDS sets the success
    ''' text.
    ''' </summary>
    Private Sub importarDelMAARDS(ByVal c As logica.Carrera)
        Dim r As DialogResult = DialogResult.Yes
        status.Text = ""
        If competición.getConfig.rutaMAARDS.CompareTo("") = 0 Then
            r = localizarMAARDS()
        End If
        If r = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If My.Computer.FileSystem.FileExists(competición.getConfig.rutaMAARDS) Then
            Dim f As New fMAARDS(competición.getConfig.rutaMAARDS, c)
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                status.Text = "Datos importados"
            End If
            f.Close()
        Else
            Throw New Exception("No encuentro el archivo de intercambio.")
        End If
    End Sub
#End Region

#Region "UR30"
    ''' <summary>
    ''' Same flow for the UR30 SQLite database through fUR30. The success text appears only on OK,
    ''' and a missing file raises an exception for the caller's error box.
    ''' </summary>
    Private Sub importarDelUR30(ByVal c As logica.Carrera)
        Dim r As DialogResult = DialogResult.Yes
        status.Text = ""
        If competición.getConfig.rutaUR30.CompareTo("") = 0 Then
            r = localizarUR30()
        End If
        If r = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If My.Computer.FileSystem.FileExists(competición.getConfig.rutaUR30) Then
            Dim f As New fUR30(competición.getConfig.rutaUR30, c)
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                status.Text = "Datos importados"
            End If
            f.Close()
        Else
            Throw New Exception("No encuentro el archivo SlotCar30.db")
        End If
    End Sub

    ''' <summary>
    ''' Picks the UR30 .db file, starting in a fixed default folder when no path is stored. The
    ''' absolute path is kept, and on OK the PCLAP and MAARDS paths are blanked.
    ''' </summary>
    Private Function localizarUR30() As DialogResult
        Dim OpenFileDialog1 As New OpenFileDialog()
        If competición Is Nothing Then Throw New Exception("Antes debes crear una competición.")
        If competición.getConfig.rutaUR30.CompareTo("") = 0 Then
            OpenFileDialog1.InitialDirectory = "C:\Program Files\Racer30\Database\"
        Else
            OpenFileDialog1.InitialDirectory = competición.getConfig.rutaUR30
        End If
        OpenFileDialog1.Filter = "Archivos SQLite (*.db)|*.db|Todos los archivos (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True
        Dim r As DialogResult = OpenFileDialog1.ShowDialog()
        If r = Windows.Forms.DialogResult.OK Then
            competición.getConfig.rutaUR30 = OpenFileDialog1.FileName
            competición.getConfig.rutaPCLAP = ""
            competición.getConfig.rutaMAARDS = ""
        End If
        OpenFileDialog1.Dispose()
        Return r
    End Function
#End Region

#Region "Configuración"
    ''' <summary>
    ''' Configuration needs a competition that exists and has already been saved. On OK the car and
    ''' pilot lists are reloaded so the form matches the edited configuration. Finally closes the
    ''' dialog whether the user confirmed, cancelled or an exception was thrown.
    ''' </summary>
    Private Sub ConfigurarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConfigurarToolStripMenuItem.Click
        Dim f As fConfig = Nothing
        Try
            If competición Is Nothing Then Throw New Exception("Antes se debe crear una competición.")
            If rutaCompetición Is Nothing Then Throw New Exception("Antes se debe salvar una competición.")
            f = New fConfig(competición)
            If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
                status.Text = "Configuración cambiada"
                CargarListaCoches()
                CargarListaPilotos()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        Finally
            If f IsNot Nothing Then f.Close()
        End Try
    End Sub
#End Region

#Region "Exportar"
    ''' <summary>
    ''' The export handlers mirror the import ones: they need a selected day and race and warn about
    ''' earlier days. They have no round locks, so any race can be exported at any stage.
    ''' </summary>
    Private Sub bExportarPoles_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bExportarPoles.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim indPole As Integer = cbPoles.SelectedIndex
            If indPole < 0 Then Throw New Exception("Todavía no hay poles.")
            If indKedada <> lbKedadas.Items.Count - 1 Then
                If MessageBox.Show("Estás exportando datos de una kedada/manga que NO es la última.", "¿Es correcto?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            exportarAlPCLAP(competición.dias(indKedada).poles(indPole))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub bExportarSemis_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bExportarSemis.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim indSemi As Integer = cbSemis.SelectedIndex
            If indSemi < 0 Then Throw New Exception("Todavía no hay semis.")
            If indKedada <> lbKedadas.Items.Count - 1 Then
                If MessageBox.Show("Estás exportando datos de una kedada/manga que NO es la última.", "¿Es correcto?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            exportarAlPCLAP(competición.dias(indKedada).semis(indSemi))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same checks as the other export handlers, applied to the final chosen in cbFinales.
    ''' </summary>
    Private Sub bExportarFinales_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bExportarFinales.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim indFinal As Integer = cbFinales.SelectedIndex
            If indFinal < 0 Then Throw New Exception("Todavía no hay finales.")
            If indKedada <> lbKedadas.Items.Count - 1 Then
                If MessageBox.Show("Estás exportando datos de una kedada/manga que NO es la última.", "¿Es correcto?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
            End If
            'Aquí no puedo pasarle la final que le toca % semis porque si cambio de orden simplificado, ya no coincide el índice.
            exportarAlPCLAP(competición.dias(indKedada).finales(indFinal))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' nombre is used as the suggested file name only when no export path is stored. Otherwise the
    ''' dialog starts from the stored path. On OK the full chosen file path becomes rutaExportPCLAP,
    ''' and on Cancel the old value is kept.
    ''' </summary>
    Private Function localizarExportPCLAP(Optional ByVal nombre As String = "") As DialogResult
        Dim saveFileDialog1 As New SaveFileDialog()
        If competición.getConfig.rutaExportPCLAP.CompareTo("") = 0 Then
            saveFileDialog1.InitialDirectory = "C:\PC Lap Counter\"
            saveFileDialog1.FileName = nombre
        Else
            saveFileDialog1.InitialDirectory = competición.getConfig.rutaExportPCLAP
        End If

        saveFileDialog1.Filter = "Archivos Texto (*.txt)|*.txt|Todos los archivos (*.*)|*.*"
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True

        Dim r As DialogResult = saveFileDialog1.ShowDialog()
        If r = Windows.Forms.DialogResult.OK Then
            competición.getConfig.rutaExportPCLAP = saveFileDialog1.FileName
        End If
        saveFileDialog1.Dispose()
        Return r
    End Function

    ''' <summary>
    ''' In championship or finals mode, the stored export path is cleared and the user is asked
    ''' every time, with the race name suggested. Otherwise the dialog appears only while no export
    ''' path is stored, and later exports reuse it without asking. In those modes a Cancel leaves
    ''' rutaExportPCLAP empty. fExportPCLAP receives the path, the race and remotePenFree.
    ''' </summary>
    Public Sub exportarAlPCLAP(ByVal c As logica.Carrera)
        Dim r As DialogResult = DialogResult.Yes
        status.Text = ""
        If competición.modoCampeonato Or competición.modofinales Then
            competición.getConfig.rutaExportPCLAP = ""
            r = localizarExportPCLAP(c.nombre)
        ElseIf competición.getConfig.rutaExportPCLAP.CompareTo("") = 0 Then
            r = localizarExportPCLAP()
        End If
        ' Only Cancel stops here. The initial Yes, used when a stored path skips the dialog, goes
        ' on to the export.
        If r = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim f As New fExportPCLAP(competición.getConfig.rutaExportPCLAP, c, remotePenFree)
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            status.Text = "Exportación realizada"
        End If
        f.Close()
        Dim indFinal As Integer
        Dim indKedada As Integer
        Dim indSemi As Integer
        'Hay que actualizar esta kedada porque durante el proceso de exportación
        'se cambia el estado de los corredores.
        indKedada = lbKedadas.SelectedIndex
        ' The three combo selections are read before actualizaDatosKedada and written back after
        ' it, so the refreshed view keeps the race the user had selected.
        Dim indPole As Integer = cbPoles.SelectedIndex
        indSemi = cbSemis.SelectedIndex
        indFinal = cbFinales.SelectedIndex
        actualizaDatosKedada(competición.dias(indKedada))
        cbPoles.SelectedIndex = indPole
        cbSemis.SelectedIndex = indSemi
        cbFinales.SelectedIndex = indFinal
    End Sub
#End Region

#Region "Botones de bajar y subir pilotos"
    ''' <summary>
    ''' Drivers can be reordered only before poles and semis are prepared for the day. The grid row
    ''' index is passed to subeCorreCon, so the grid rows must follow the same order as the day's
    ''' corredores list.
    ''' </summary>
    Private Sub bSubirPiloto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSubirPiloto.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If competición.dias(indKedada).poles.Count > 0 Then Throw New Exception("Ya se han preparado las poles.")
            If competición.dias(indKedada).semis.Count > 0 Then Throw New Exception("Ya se han preparado las semifinales.")
            Dim r As DataGridViewRow
            r = gCorreCon.CurrentRow
            If r IsNot Nothing Then
                Dim ind As Integer = r.Index
                Dim nombre As String = r.Cells(0).Value
                Dim coche As String = r.Cells(1).Value
                competición.dias(indKedada).subeCorreCon(ind)
                actualizaDatosKedada(competición.dias(indKedada))
                ' The selection follows the moved driver one row up. For the top row (ind 0), the
                ' selection stays wherever the refresh left it.
                If ind > 0 Then gCorreCon.CurrentCell = gCorreCon.Rows(ind - 1).Cells(0)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub bBajarPiloto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bBajarPiloto.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If competición.dias(indKedada).poles.Count > 0 Then Throw New Exception("Ya se han preparado las poles.")
            If competición.dias(indKedada).semis.Count > 0 Then Throw New Exception("Ya se han preparado las semifinales.")
            Dim r As DataGridViewRow
            r = gCorreCon.CurrentRow
            If r IsNot Nothing Then
                Dim ind As Integer = r.Index
                Dim nombre As String = r.Cells(0).Value
                Dim coche As String = r.Cells(1).Value
                competición.dias(indKedada).bajaCorreCon(ind)
                actualizaDatosKedada(competición.dias(indKedada))
                ' The selection follows the driver one row down. For the last row, for example ind
                ' 4 of 5 rows, that same row is selected again.
                If ind < gCorreCon.Rows.Count - 1 Then
                    gCorreCon.CurrentCell = gCorreCon.Rows(ind + 1).Cells(0)
                ElseIf ind = gCorreCon.Rows.Count - 1 Then
                    gCorreCon.CurrentCell = gCorreCon.Rows(ind).Cells(0)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Cargar corredores de kedada anterior"
    ''' <summary>
    ''' Copying is allowed only into a day that is not the first and has no drivers yet. The source
    ''' is always the day just before it (indKedada - 1).
    ''' </summary>
    Private Sub CargarPilotosDeLaKedadaAnteriorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CargarPilotosDeLaKedadaAnteriorToolStripMenuItem.Click
        Try
            Dim indKedada As Integer
            indKedada = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            If indKedada = 0 Then Throw New Exception("Hace falta que se haya corrido ya una kedada.")
            If competición.dias(indKedada).corredores.Count > 0 Then Throw New Exception("Ya has introducido corredores.")
            copiarPilotosDeOtraKedada(competición.dias(indKedada - 1), competición.dias(indKedada))
            actualizaDatosKedada(competición.dias(indKedada))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The question about pole times is asked only when the earlier day has poles, and Yes is the
    ''' default. Otherwise porPoles is False. The choice goes to cargarPilotosKedadaAnterior on the
    ''' destination day.
    ''' </summary>
    Private Sub copiarPilotosDeOtraKedada(ByVal kedadaAnterior As logica.Kedada, ByVal kedadaDestino As logica.Kedada)
        Dim porPoles As Boolean
        If kedadaAnterior.poles.Count > 0 Then
            porPoles = MessageBox.Show("¿Hago la copia de pilotos por tiempos de pole?", "PREGUNTA", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes
        Else
            porPoles = False
        End If
        kedadaDestino.cargarPilotosKedadaAnterior(kedadaAnterior, porPoles)
    End Sub
#End Region

    Private Sub CambiarFechaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CambiarFechaToolStripMenuItem.Click
        cambiarFechaKedada()
    End Sub

    ''' <summary>
    ''' The current date is prefilled. InputBox returns an empty string on Cancel, so an empty
    ''' answer keeps the old date. The date is stored as free text with no format check, and the
    ''' screen is refreshed in every case.
    ''' </summary>
    Private Sub cambiarFechaKedada()
        Try
            Dim indKedada As Integer = lbKedadas.SelectedIndex
            If indKedada < 0 Then Throw New Exception("Todavía no hay kedadas.")
            Dim nFecha As String = InputBox("Nueva fecha", "Cambiar fecha de la Kedada", competición.dias(indKedada).fecha)
            If nFecha <> "" Then
                competición.dias(indKedada).fecha = nFecha
            End If
            actualizarDatosPantalla()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BorrarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BorrarToolStripMenuItem.Click
        borrarKedada()
    End Sub

    ''' <summary>
    ''' One handler serves both menu entries that annul a day.
    ''' </summary>
    Private Sub AnularKedadaToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AnularKedadaToolStripMenuItem1.Click, AnularKedadaToolStripMenuItem.Click
        anularKedada()
    End Sub

    ''' <summary>
    ''' Only column 1, the car, is written back, to the corredor at the same row index in the
    ''' selected day. Edits in other columns are not copied into the model. Failures, such as no day
    ''' being selected, are shown as an error box.
    ''' </summary>
    Private Sub gCorreCon_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gCorreCon.CellEndEdit
        Try
            Dim coche As String
            Dim indK As Integer = lbKedadas.SelectedIndex
            coche = gCorreCon.Rows(e.RowIndex).Cells(1).Value
            competición.dias(indK).corredores(e.RowIndex).coche = coche
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Second menu entry for the same date change.
    ''' </summary>
    Private Sub CambiarFechaToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CambiarFechaToolStripMenuItem1.Click
        cambiarFechaKedada()
    End Sub

    Private Sub BorrarToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BorrarToolStripMenuItem1.Click
        borrarKedada()
    End Sub

    ''' <summary>
    ''' Each of these four properties reads the version resource of rutaEjecutable again on every
    ''' access.
    ''' </summary>
    Private ReadOnly Property FileMajorPart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileMajorPart
        End Get
    End Property

    Private ReadOnly Property FileMinorPart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileMinorPart
        End Get
    End Property

    Private ReadOnly Property FileBuildPart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileBuildPart
        End Get
    End Property

    Private ReadOnly Property FilePrivatePart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FilePrivatePart
        End Get
    End Property

    ''' <summary>
    ''' Save As asks for a location first and saves only if the user confirms it.
    ''' </summary>
    Private Sub SalvarComoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SalvarComoToolStripMenuItem.Click
        If preguntarDondeSalvarCompeticion() = Windows.Forms.DialogResult.OK Then
            salvarCompeticion()
        End If
    End Sub

    ''' <summary>
    ''' With no competition, Cancel is returned without showing a dialog. The competition name is
    ''' suggested as the file name. On OK rutaCompetición is replaced. That value is the base folder
    ''' localizarPCLC uses for relative paths, and ConfigurarToolStripMenuItem_Click requires it to
    ''' be set.
    ''' </summary>
    Private Function preguntarDondeSalvarCompeticion() As DialogResult
        Dim SaveFileDialog1 As New SaveFileDialog
        If competición Is Nothing Then Return DialogResult.Cancel
        If rutaCompetición Is Nothing Then
            SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            SaveFileDialog1.FileName = competición.nombre
        Else
            SaveFileDialog1.InitialDirectory = rutaCompetición.DirectoryName
            SaveFileDialog1.FileName = competición.nombre
        End If
        SaveFileDialog1.Filter = "Archivos Competición (*.comp)|*.comp|Todos los archivos (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 1
        Dim r As DialogResult = SaveFileDialog1.ShowDialog()
        If r = Windows.Forms.DialogResult.OK Then
            rutaCompetición = My.Computer.FileSystem.GetFileInfo(SaveFileDialog1.FileName)
        End If
        SaveFileDialog1.Dispose()
        Return r
    End Function

End Class
