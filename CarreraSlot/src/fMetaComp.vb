' A window for building a championship (MetaCompeticion) out of competition files. The user can
' add, remove and reorder competitions, create, save and reopen the championship, and open its
' configuration or an Excel results view. Three fields hold the state: the open championship, the
' file it was loaded from or saved to, and an unsaved-changes flag. Editing actions set that flag
' and only a completed save clears it. Saving and loading both move the process's current
' directory to the championship's folder, because the championship is written by bare file name.
' Handlers that touch the model then call actualizarDatosPantalla to rebuild the title and the
' list.
Imports clCarreraSlot.logica

Public Class fMetaComp
    ''' <summary>
    ''' Stays Nothing until a championship is created or loaded; most handlers check it before doing
    ''' anything.
    ''' </summary>
    Private metaComp As MetaCompeticion = Nothing
    ''' <summary>
    ''' Stays Nothing until the championship is saved or loaded. While it is Nothing, saving asks
    ''' for a location, and the configuration and points menus refuse to open.
    ''' </summary>
    Private rutaMetaComp As System.IO.FileInfo = Nothing
    ''' <summary>
    ''' Set by adding, creating, deleting and reordering, and cleared only in salvarMetaCompeticion
    ''' after the file is written. Closing and Nueva read it afterwards to tell whether a save
    ''' really happened.
    ''' </summary>
    Private cambios As Boolean = False

    Private Sub AñadirToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AñadirToolStripMenuItem.Click
        Try
            ' Throwing here sends a missing championship through the same catch and message box as
            ' a failure inside añadirCompetición.
            If metaComp Is Nothing Then
                Throw New Exception("Antes hay que crear una MetaCompetición.")
            End If

            Dim openFileDialog1 As New OpenFileDialog

            openFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            openFileDialog1.Filter = "Archivos competición (*.comp)|*.comp|Archivos metacompetición (*.metaComp)|*.metaComp|Todos los archivos (*.*)|*.*"
            openFileDialog1.FilterIndex = 1
            openFileDialog1.RestoreDirectory = True


            If openFileDialog1.ShowDialog() = DialogResult.OK Then
                metaComp.añadirCompetición(openFileDialog1.FileName)
                ' Set only after añadirCompetición returns, so a file that fails to add leaves the
                ' flag as it was.
                cambios = True
            End If
            openFileDialog1.Dispose()

            ' Runs even when the dialog was cancelled, so the list is rebuilt either way.
            actualizarDatosPantalla()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR")
        End Try
    End Sub

    Private Sub VolverAtrásToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VolverAtrásToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub fMetaComp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim salir As DialogResult

        ' Only a championship with unsaved changes prompts: Cancel keeps the window open, Yes
        ' saves before closing (and keeps it open if nothing was saved), No closes without saving.
        If metaComp IsNot Nothing And cambios Then
            salir = MessageBox.Show("¿Quieres salvar los datos?", "Cerrando MetaCompetición", MessageBoxButtons.YesNoCancel)
            If salir = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
            ElseIf salir = Windows.Forms.DialogResult.Yes Then
                salvarMetaCompeticion()
                ' salvarMetaCompeticion clears cambios only after writing, so the flag itself
                ' tells whether the window may close.
                e.Cancel = cambios
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves to rutaMetaComp, asking for a location first when there is none. Does nothing without
    ''' a championship, and any error is shown with cambios left set.
    ''' </summary>
    Private Sub salvarMetaCompeticion()
        Dim continuar As DialogResult = DialogResult.OK

        If metaComp IsNot Nothing Then
            Try
                If rutaMetaComp Is Nothing Then
                    continuar = preguntarDondeSalvarMetaCompeticion()
                End If

                If continuar = DialogResult.OK Then
                    ' The stored name comes from the file name, e.g. "COPA 2.metaComp" gives "COPA
                    ' 2". A name without ".metaComp" makes LastIndexOf return -1, so Substring
                    ' throws and the catch reports it.
                    metaComp.nombre = rutaMetaComp.Name.Substring(0, rutaMetaComp.Name.LastIndexOf(".metaComp"))
                    ' Es necesario ya que los archivos se guardan con ruta relativas.
                    System.IO.Directory.SetCurrentDirectory(rutaMetaComp.DirectoryName)
                    ' Written by name only, so it lands in the directory set on the line above.
                    MetaCompeticion.salvarMetaCompetición(metaComp, metaComp.nombre & ".metaComp")
                    cambios = False
                    ' Reloads the file just written, so metaComp becomes the stored copy and the
                    ' path and current directory are set again.
                    ' cargarMetaCompeticiónYConfiguración handles its own errors.
                    cargarMetaCompeticiónYConfiguración(rutaMetaComp.FullName)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "ERROR")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Both branches give the dialog the same file name and differ only in the starting folder. The
    ''' path is stored only on OK, and the result is returned so callers can stop when the user
    ''' cancels.
    ''' </summary>
    Private Function preguntarDondeSalvarMetaCompeticion() As DialogResult
        Dim resp As DialogResult
        Dim sfd As New System.Windows.Forms.SaveFileDialog()

        ' ConfigureFileDialog.
        If rutaMetaComp Is Nothing Then
            sfd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            sfd.FileName = metaComp.nombre
        Else
            sfd.InitialDirectory = rutaMetaComp.DirectoryName
            sfd.FileName = metaComp.nombre
        End If

        sfd.Filter = "Archivos MetaCompetición (*.metaComp)|*.metaComp|Todos los archivos (*.*)|*.*"
        sfd.FilterIndex = 1


        ' VisualizeFileDialog.
        resp = sfd.ShowDialog()
        If resp = Windows.Forms.DialogResult.OK Then
            rutaMetaComp = My.Computer.FileSystem.GetFileInfo(sfd.FileName)
        End If
        sfd.Dispose()
        Return resp
    End Function

    Private Sub NuevaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NuevaToolStripMenuItem.Click
        Dim continuar As Boolean = True
        Dim salvarMC As DialogResult
        Dim nuevoNombre As String

        ' Si hay una MetaCompeticion sin salvar, se pregunta si quiere hacerlo.
        If metaComp IsNot Nothing Then
            ' The prompt comes even when nothing changed since the last save.
            salvarMC = MessageBox.Show("¿Deseas salvar la " & metaComp.nombre & "?", "Ya hay una metaCompetición", MessageBoxButtons.YesNoCancel)

            ' Cancel aborts the new championship. With Yes, creation goes on only once the
            ' championship has been saved (not when the save dialog was cancelled or the save failed).
            If salvarMC = DialogResult.Cancel Then
                continuar = False
            ElseIf salvarMC = DialogResult.Yes Then
                salvarMetaCompeticion()
                continuar = Not cambios
            End If
        End If

        ' No se ha cancelado.
        If continuar Then
            ' Cleared before the name is asked for. An empty answer creates nothing, so the
            ' current championship stays but loses its path, and its next save asks for a
            ' location.
            rutaMetaComp = Nothing
            nuevoNombre = InputBox("¿Nombre de la metaCompetición?", "Nueva MetaCompetición", "COPA ")
            If nuevoNombre <> "" Then
                metaComp = New MetaCompeticion(nuevoNombre)
                actualizarDatosPantalla()
                ' A new championship counts as unsaved, so closing or replacing it prompts.
                cambios = True
            End If
        End If
    End Sub

    Public Sub actualizarDatosPantalla()
        Dim p As String

        ' Reset on every call and then prefixed, giving a title such as "COPA 1 -
        ' MetaCompetición".
        Text = "MetaCompetición"

        If metaComp IsNot Nothing Then
            Text = metaComp.nombre & " - " & Text

            ' Cleared only when a championship exists; otherwise the list keeps whatever it
            ' showed.
            lbCompeticiones.Items.Clear()

            ' Añade las nuevas.
            If metaComp.competiciones.Count > 0 Then
                For Each p In metaComp.listaNombres()
                    lbCompeticiones.Items.Add(p)
                Next
                ' Every rebuild selects the first entry, so bajarCompetición and subirCompetición
                ' set their own selection after calling this.
                lbCompeticiones.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub GuardarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GuardarToolStripMenuItem.Click
        salvarMetaCompeticion()
        actualizarDatosPantalla()
    End Sub

    Private Sub GuardarcomoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GuardarcomoToolStripMenuItem.Click
        ' Primero la pregunta para nombrar el archivo y directorio. Without a championship there is
        ' nothing to save, as with Guardar.
        If metaComp IsNot Nothing AndAlso preguntarDondeSalvarMetaCompeticion() = DialogResult.OK Then
            ' preguntarDondeSalvarMetaCompeticion has already stored the new path, so this save
            ' skips its own dialog and writes there.
            salvarMetaCompeticion()
        End If
        actualizarDatosPantalla()
    End Sub

    Private Sub AbrirToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AbrirToolStripMenuItem.Click
        localizarYCargarMetaCompetición()
        actualizarDatosPantalla()
    End Sub

    Private Sub localizarYCargarMetaCompetición()
        Dim openFileDialog1 As New OpenFileDialog

        openFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        openFileDialog1.Filter = "Archivos MetaCompetición (*.metaComp)|*.metaComp|Todos los archivos (*.*)|*.*"
        openFileDialog1.FilterIndex = 1
        openFileDialog1.RestoreDirectory = True

        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            ' Errors are reported inside the loader. cambios is not touched here, so it keeps its
            ' earlier value.
            cargarMetaCompeticiónYConfiguración(openFileDialog1.FileName)
        End If
        openFileDialog1.Dispose()
    End Sub

    Public Sub cargarMetaCompeticiónYConfiguración(ByVal archivo As String)
        Try
            ' Carga los datos de la metaCompeticion. The path follows only once it has loaded, so a
            ' file that fails leaves the open championship and its path together.
            metaComp = MetaCompeticion.cargarMetaCompetición(archivo)
            rutaMetaComp = My.Computer.FileSystem.GetFileInfo(archivo)
            ' Posiciona el directorio de ejecución en el de la competición.
            Dim px As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(archivo)
            ' Relative file names used by the championship resolve against this folder from now
            ' on.
            My.Computer.FileSystem.CurrentDirectory = px.DirectoryName
        Catch ex As Exception
            ' On failure metaComp and rutaMetaComp keep their previous values.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub lbCompeticiones_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lbCompeticiones.KeyUp
        ' Backspace and Delete both remove the selected competition, after the same confirmation
        ' as the menu.
        If e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Then
            borrarCompetición()
        End If
    End Sub

    Private Sub borrarCompetición()
        Dim poscomp As Integer = lbCompeticiones.SelectedIndex
        Dim resp As DialogResult

        ' SelectedIndex is -1 when nothing is selected, so no question is asked.
        If poscomp >= 0 And poscomp < lbCompeticiones.Items.Count Then
            ' Button2 makes No the default answer to the warning.
            resp = MessageBox.Show("¿Estás completamente seguro que quieres borrar la competición " & metaComp.nombreComp(poscomp) & "?", _
                                   "PREGUNTA", _
                                   MessageBoxButtons.YesNo, _
                                   MessageBoxIcon.Warning, _
                                   MessageBoxDefaultButton.Button2)

            If resp = Windows.Forms.DialogResult.Yes Then
                If poscomp >= 0 Then
                    metaComp.borrarComp(poscomp)
                    cambios = True
                    actualizarDatosPantalla()
                End If
            End If
        End If
    End Sub

    Private Sub BorrarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BorrarToolStripMenuItem.Click
        borrarCompetición()
    End Sub

    Private Sub bBajarCompetición_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bBajarCompetición.Click
        bajarCompetición()
    End Sub

    Private Sub bajarCompetición()
        Dim poscomp As Integer = lbCompeticiones.SelectedIndex

        If poscomp >= 0 Then
            metaComp.bajarCompetición(poscomp)
            cambios = True
        End If
        actualizarDatosPantalla()
        ' The selection follows the moved item: from index 1 of 4 it goes to 2. The last item
        ' keeps its index.
        If poscomp < lbCompeticiones.Items.Count - 1 Then
            lbCompeticiones.SelectedIndex = poscomp + 1
        Else
            lbCompeticiones.SelectedIndex = poscomp
        End If
    End Sub

    Private Sub bSubirCompetición_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bSubirCompetición.Click
        subirCompetición()
    End Sub

    Private Sub subirCompetición()
        Dim poscomp As Integer = lbCompeticiones.SelectedIndex

        ' Index 0 cannot move up, and -1 means nothing is selected; both only refresh the list.
        If poscomp > 0 Then
            metaComp.subirCompetición(poscomp)
            cambios = True
        End If
        actualizarDatosPantalla()
        If poscomp > 0 Then
            ' The selection follows the item, e.g. from 3 to 2.
            lbCompeticiones.SelectedIndex = poscomp - 1
        End If
    End Sub

    Private Sub MostrarResultadosToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MostrarResultadosToolStripMenuItem.Click
        Dim directorio As String = ""
        Dim exc As CarreraSlotExcel

        Try
            If rutaMetaComp IsNot Nothing Then
                ' directorio keeps its initial value while the championship has never been saved
                ' or loaded.
                directorio = rutaMetaComp.DirectoryName
            End If
            exc = New CarreraSlotExcel
            exc.resultadosMETACOMPETICIÓN(metaComp, directorio)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PuntuaciónToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim f As fEditarListas = Nothing

        Try
            If metaComp Is Nothing Then
                Throw New Exception("Antes se debe crear una MetaCompetición.")
            End If
            ' A saved championship is required because only saving or loading points the current
            ' directory at its folder, where the relative "puntuacion.txt" below is looked up.
            If rutaMetaComp Is Nothing Then
                Throw New Exception("Antes se debe salvar una MetaCompetición.")
            End If

            ' Se envía el archivo relativo ya que la aplicación 
            ' le busca en la que ha sido arrancada (extraña planificación!!!).
            f = New fEditarListas("puntuacion.txt")
            f.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        Finally
            If f IsNot Nothing Then
                ' Runs after the modal dialog returns. When a guard threw, f is still Nothing and
                ' nothing is closed.
                f.Close()
            End If
        End Try
    End Sub

    Private Sub ConfiguraciónToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConfiguraciónToolStripMenuItem.Click
        Dim f As fConfig = Nothing

        Try
            If metaComp Is Nothing Then
                Throw New Exception("Antes se debe crear una MetaCompetición.")
            End If
            ' Same guards as the points editor. fConfig receives the championship object itself,
            ' not a file path.
            If rutaMetaComp Is Nothing Then
                Throw New Exception("Antes se debe salvar una MetaCompetición.")
            End If

            f = New fConfig(metaComp)
            f.ShowDialog()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK)
        Finally
            If f IsNot Nothing Then
                f.Close()
            End If
        End Try
    End Sub
End Class
