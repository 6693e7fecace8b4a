Imports CarreraSlot.LlamadasAPI32
Imports clCarreraSlot.logica
Imports System.Reflection
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Timers

Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form

    ''Funciones que son de utilidad si hay que hacer pruebas. NO SE USAN PARA LA
    ''EJECUCIÓN DEL PROGRAMA
    Private Sub probarClases()
        Dim c As Competicion
        Dim d1 As Kedada
        Dim c1 As CorreCon

        c = New Competicion("COPA NINCO", False)
        competición = c

        'PRUEBAS DIA Nº 1
        'Pues vamos a probar, primer día de competición.
        'Serán seis los participantes
        d1 = New Kedada(CDate("10/10/2010"), 23)
        c.dias.Add(d1)
        c1 = New CorreCon("Rayo", "Ascari", 0)
        d1.corredores.Add(c1)
        d1.corredores.Add(New CorreCon("Cometa", "Megane", 0))
        d1.corredores.Add(New CorreCon("Turbo", "Mosler", 0))
        d1.corredores.Add(New CorreCon("Nitro", "Gallardo", 0))
        d1.corredores.Add(New CorreCon("Pistón", "FordGT", 0))
        d1.corredores.Add(New CorreCon("Bujía", "Megane", 0))

        'Ahora preparamos las poles
        d1.preparaPoles(competición.getConfig().pilotosPorCarrera, True, False)
        Console.Out.WriteLine("=== POLES PREPARADAS ============================")
        Console.Out.WriteLine(d1)

        'Ahora simulamos datos de la carrera
        d1.poles(0).detalles(0).tiempo = 11.51
        d1.poles(0).detalles(1).tiempo = 12.42
        d1.poles(0).detalles(2).tiempo = 11.98
        d1.poles(1).detalles(0).tiempo = 12.37
        d1.poles(1).detalles(1).tiempo = 12.06
        d1.poles(1).detalles(2).tiempo = 12.22
        Console.Out.WriteLine("=== POLES CORRIDAS CON TIEMPOS ========================")
        Console.Out.WriteLine(d1)

        'Ahora Preparamos las semis
        d1.preparaSemis(competición.getConfig().pilotosPorCarrera, False, False, False)
        Console.Out.WriteLine("=== SEMIS PREPARADAS ==================================")
        Console.Out.WriteLine(d1)

        d1.semis(0).detalles(0).tiempo = 10.51 : d1.semis(0).detalles(0).vueltas = 40.05
        d1.semis(0).detalles(1).tiempo = 11.42 : d1.semis(0).detalles(1).vueltas = 42.15
        d1.semis(0).detalles(2).tiempo = 12.98 : d1.semis(0).detalles(2).vueltas = 45.9
        d1.semis(1).detalles(0).tiempo = 11.37 : d1.semis(1).detalles(0).vueltas = 39.55
        d1.semis(1).detalles(1).tiempo = 13.06 : d1.semis(1).detalles(1).vueltas = 42.35
        d1.semis(1).detalles(2).tiempo = 10.22 : d1.semis(1).detalles(2).vueltas = 40.8
        Console.Out.WriteLine("=== SEMIS CORRIDAS CON TIEMPOS Y VUELTAS ==============")
        Console.Out.WriteLine(d1)

        'Ahora preparamos las finales 
        d1.preparaFinales(competición.getConfig().pilotosPorCarrera, competición.getConfig().pasarPorVueltas, False)
        Console.Out.WriteLine("=== FINALES PREPARADAS ================================")
        Console.Out.WriteLine(d1)

        'Ahora simulamos datos de las finales
        'SIMULACIÓN MALA... SI ECUARAN POR TIEMPO VENCERÍA EL QUE UBIERA HECHO EL MEJOR TIEMPO, PERO RECORRIENDO MENOS VUELTAS
        d1.finales(0).detalles(2).tiempo = 10.51
        d1.finales(0).detalles(1).vueltas = 40.05
        d1.finales(0).detalles(0).tiempo = 11.42
        d1.finales(0).detalles(2).vueltas = 42.15
        d1.finales(0).detalles(1).tiempo = 12.98
        d1.finales(0).detalles(0).vueltas = 45.9
        d1.finales(1).detalles(2).tiempo = 11.37
        d1.finales(1).detalles(1).vueltas = 39.55
        d1.finales(1).detalles(0).tiempo = 13.06
        d1.finales(1).detalles(2).vueltas = 42.35
        d1.finales(1).detalles(1).tiempo = 10.22
        d1.finales(1).detalles(0).vueltas = 40.8
        Console.Out.WriteLine("=== FINALES CORRIDAS CON TIEMPOS Y VUELTAS ==============")
        Console.Out.WriteLine(d1)

        'Ahora preparamos otra kedada
        d1 = New Kedada(CDate("12/10/2010"), 24)
        c.dias.Add(d1)
        c1 = New CorreCon("Rayo", "Ascari", 0)
        d1.corredores.Add(New CorreCon("Escape", "Mosler", 0))
        d1.corredores.Add(New CorreCon("Turbo", "Porsche997", 0))
        d1.corredores.Add(New CorreCon("Nitro", "Murcielago", 0))
        d1.corredores.Add(New CorreCon("Pistón", "FordGT", 0))
        d1.corredores.Add(New CorreCon("Bujía", "Megane", 0))
        d1.corredores.Add(New CorreCon("Chasis", "Mosler", 0))


    End Sub

    Private Sub SalirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        salirAplicación()
    End Sub

    Private Sub salirAplicación()
        'Dejamos de recibir eventos de teclas de acceso desde otro programas
        UnregisterHotKey(Me.Handle, 100)
        UnregisterHotKey(Me.Handle, 200)
        ' reloj can still be Nothing if exit happens before the timer exists.
        If Not reloj Is Nothing Then
            reloj.Stop()
        End If

        'Salimos
        Application.Exit()
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim res As DialogResult

        If Not competición Is Nothing Then
            res = MessageBox.Show("¿Quieres salvar los datos?", "Cerrando", MessageBoxButtons.YesNoCancel)
            ' Cancel keeps the form open. No closes without saving. Yes saves, and keeps the form
            ' open when the save did not happen. With no competition loaded the form closes
            ' without asking.
            If res = Windows.Forms.DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
            If res = Windows.Forms.DialogResult.Yes Then
                e.Cancel = Not salvarCompeticion()
                Exit Sub
            End If

        End If

    End Sub

    Private Sub NuevaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevaToolStripMenuItem.Click
        Dim res As DialogResult
        Dim nombre As String
        Dim podemosAbandonar As Boolean

        status.Text = "Creando una nueva competición"
        podemosAbandonar = True
        'Preguntamos si queremos salvar la competición actual
        If Not competición Is Nothing Then
            res = MessageBox.Show("¿Deseas salvar la " + competición.nombre + "?", "Ya hay una competición", MessageBoxButtons.YesNoCancel)
            If res = Windows.Forms.DialogResult.Cancel Then
                podemosAbandonar = False
            ElseIf res = Windows.Forms.DialogResult.Yes Then
                podemosAbandonar = salvarCompeticion()
            End If
        End If

        If podemosAbandonar Then
            ' The path is cleared before the name is asked. If no name is given, the old
            ' competition stays but the next save goes through preguntarDondeSalvarCompeticion.
            rutaCompetición = Nothing
            'preguntamos por el nombre de la competcidción
            nombre = InputBox("¿Nombre de la competición?", "Nueva competición", "COPA ")
            ' InputBox returns "" on Cancel as well as on empty input. Both keep the current
            ' competition.
            If nombre <> "" Then
                competición = New Competicion(nombre, False)
                actualizarDatosPantalla()
            End If
        End If

        status.Text = ""
    End Sub

    Private Function nombreAplicación() As String
        Return "CarreraSlot v" + versionAplicación()
    End Function

    Private Function versionAplicación() As String
        ' The build number becomes a trailing letter: major 2, minor 3, build 1 gives "2.3a",
        ' build 2 gives "2.3b", and build 0 gives "2.3".
        Return (CStr(FileMajorPart) + "." + CStr(FileMinorPart) & IIf(FileBuildPart > 0, Chr(96 + FileBuildPart), ""))
    End Function

    Private Sub actualizarDatosPantalla()
        Dim k As Kedada

        status.Text = "Actualizando datos en la pantalla"

        Text = nombreAplicación()
        If Not competición Is Nothing Then
            ' The title reads "competition name - CarreraSlot vX".
            Text = competición.nombre + " - " + Text
            lbKedadas.Items.Clear()
            tbKedada.Clear()
            If competición.dias.Count > 0 Then
                For Each k In competición.dias
                    ' The list box must stay in step with competición.dias, one item per day in
                    ' the same order, because every handler uses lbKedadas.SelectedIndex directly
                    ' as an index into dias.
                    lbKedadas.Items.Add(k.fecha)
                Next
                If lbKedadas.Items.Count > 0 Then
                    ' Selecting the last day raises SelectedIndexChanged, which fills all the day
                    ' panels through actualizaDatosKedada.
                    lbKedadas.SelectedIndex = lbKedadas.Items.Count - 1
                Else
                    lbKedadas.SelectedIndex = 0
                End If
            Else
                gCorreCon.Rows.Clear()
                bAñadirCorreCon.Enabled = False
                cbPoles.Items.Clear()
                cbPoles.Text = ""
                gPoles.Rows.Clear()
                gTodasPoles.Rows.Clear()
                cbSemis.Items.Clear()
                cbSemis.Text = ""
                gSemis.Rows.Clear()
                cbFinales.Items.Clear()
                cbFinales.Text = ""
                gFinales.Rows.Clear()
            End If
        End If

        ActualizarMenuImportar()
        actualizarIGUModo()

        status.Text = ""
    End Sub

    Public Sub actualizaDatosKedada(ByVal k As Kedada)
        Dim c As CorreCon
        Dim p As Carrera


        'primero los datos generales
        tbKedada.Text = Format(k.nKedada, "#0")
        If competición.modoCampeonato Then
            ' The label text starts with "ª" because tbKedada shows the number just before it, for
            ' example "3" + "ª RONDA - ". Campeonato wins over finales, which wins over the plain
            ' kedada label.
            lNombreKedada.Text = "ª RONDA - "
        ElseIf competición.modofinales Then
            lNombreKedada.Text = "ª MANGA - "
        Else
            lNombreKedada.Text = "ª KEDADA - "
        End If
        lNombreKedada.Text = lNombreKedada.Text + competición.nombre + " - " + CStr(k.fecha)
        If k.anulada Then
            lNombreKedada.ForeColor = Color.Red
            AnularKedadaToolStripMenuItem.Text = "&Quitar anulación"
            AnularKedadaToolStripMenuItem1.Text = "Quitar anulación"
        Else
            lNombreKedada.ForeColor = Color.Black
            AnularKedadaToolStripMenuItem.Text = "&Anular"
            AnularKedadaToolStripMenuItem1.Text = "Anular"
        End If

        'SI HAY ALGÚN CORREDOR LO AÑADIMOS
        gCorreCon.Rows.Clear()
        For Each c In k.corredores
            gCorreCon.Rows.Add(c.pilotoyDorsal(), c.coche)
        Next
        lPilotos.Text = gCorreCon.Rows.Count() & " pilotos"

        'PREPARAMOS LAS POLES SI HAY POLES
        cbPoles.Items.Clear()
        cbPoles.Text = ""
        gPoles.Rows.Clear()
        ' Once poles or semis exist, the driver list is locked so the heats keep matching it.
        If k.poles.Count > 0 Or k.semis.Count > 0 Then
            'Se ha dado a preparar las poles, yo creo que habría que deshabilitar la modificación de los corredores...
            gCorreCon.ReadOnly = True
            gCorreCon.AllowUserToDeleteRows = False
            bAñadirCorreCon.Enabled = False
            'Y ahora cargamos las poles
            If k.poles.Count > 0 Then
                For Each p In k.poles
                    cbPoles.Items.Add(p.nombre)
                Next
                ' Setting index 0 raises cbPoles_SelectedIndexChanged, which fills gPoles.
                cbPoles.SelectedIndex = 0
            End If
        Else
            'No hay ni poles y se puden añadirán corredores
            gCorreCon.ReadOnly = False
            ' Even when drivers can be edited, the Piloto column stays read-only and only the car
            ' can change (Mono keeps the column's own ReadOnly, which the designer sets).
            Piloto.ReadOnly = True
            Coche.ReadOnly = False
            gCorreCon.AllowUserToDeleteRows = True
            bAñadirCorreCon.Enabled = True
        End If

        'SI TIENEN POLES PREPARAMOS LAS SEMIS
        gTodasPoles.Rows.Clear()
        cbSemis.Items.Clear()
        cbSemis.Text = ""
        gSemis.Rows.Clear()
        If k.semis.Count > 0 Then
            'Antes de preparase las semis hay que sacar la clasificación de poles y la poles de los no clasificados
            actualizarDatosTodasPoles()

            For Each s As Carrera In k.semis
                cbSemis.Items.Add(s.nombre)
            Next
            cbSemis.SelectedIndex = 0
        Else
            gTodasPoles.Visible = False
        End If

        'SI TIENEN SEMIS PREPARAMOS LAS FINAL
        cbFinales.Items.Clear()
        cbFinales.Text = ""
        gFinales.Rows.Clear()
        If k.finales.Count > 0 Then
            ' In modoResitenciaDiscont, finals also show the overall ranking table.
            If competición.modoResitenciaDiscont Then
                actualizarDatosTodasPoles()
            End If

            For Each f As Carrera In k.finales
                cbFinales.Items.Add(f.nombre)
            Next
            ' Setting index 0 selects the first final, so one is shown as soon as finals exist.
            cbFinales.SelectedIndex = 0
        End If

        actualizarIGUModo()

        ActualizarPaneles()

    End Sub

    Private Sub CargarListaPilotos()

        'Si tiene archivo de pilotos PCLAP nos lo cargamos de él
        'Si no... tiramos de nuestro propio archivo
        If competición.getConfig().rutaPiloteIniPCLAP.CompareTo("") <> 0 Then
            cargarListaPilotosPCLAP()
        Else
            cargarListaPilotosPropia()
        End If
    End Sub

    Private Sub cargarListaPilotosPropia()
        Dim linea As String

        ' The list is cleared first, so on a read error it is left empty or holds only the lines
        ' read before the failure.
        cbPiloto.Items.Clear()

        Try
            ' This is a relative path, so it is resolved against the current directory, which is
            ' set on open and on save. Every line, blank ones included, becomes one item.
            Using input As StreamReader = New StreamReader("ListaPilotos.txt")
                linea = input.ReadLine()
                While Not linea Is Nothing
                    cbPiloto.Items.Add(linea)
                    linea = input.ReadLine()
                End While
                input.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show("Problemas al leer el archivo ListaPilotos.txt: " & ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub cargarListaPilotosPCLAP()
        Dim contenido As String
        Dim v() As String
        Dim p As String

        cbPiloto.Items.Clear()

        Try
            If Not My.Computer.FileSystem.FileExists(competición.getConfig().rutaPiloteIniPCLAP) Then
                Throw New Exception("No existe el archivo con la lista de pilotos.")
            End If
            ' Reads key PiloteList in section Config as comma-separated names. An empty value
            ' counts as no drivers.
            contenido = Leer_Ini(competición.getConfig().rutaPiloteIniPCLAP, "Config", "PiloteList", "")
            If contenido.CompareTo("") = 0 Then
                Throw New Exception("No encuentro pilotos en el archivo.")
            End If
            ' "Rayo,Turbo" gives two items. Spaces are kept and ",," gives an empty item.
            v = Split(contenido, ",")
            For Each p In v
                cbPiloto.Items.Add(p)
            Next
        Catch ex As Exception
            MessageBox.Show("Problemas al leer el archivo pilote.ini: " & ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub CargarListaCoches()

        'Si tiene archivo de coches PCLAP nos lo cargamos de él
        'Si no... tiramos de nuestro propio archivo
        If competición.getConfig().rutaCarIniPCLAP.CompareTo("") <> 0 Then
            cargarListaCochesPCLAP()
        Else
            cargarListaCochesPropia()
        End If
    End Sub

    Private Sub cargarListaCochesPropia()
        Dim linea As String

        cbCoche.Items.Clear()

        Try
            Using input As StreamReader = New StreamReader("ListaCoches.txt")
                linea = input.ReadLine()
                While Not linea Is Nothing
                    cbCoche.Items.Add(linea)
                    linea = input.ReadLine()
                End While
                input.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show("Problemas al leer el archivo ListaCoches.txt: " & ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub cargarListaCochesPCLAP()
        Dim contenido As String
        Dim v() As String
        Dim c As String

        cbCoche.Items.Clear()

        Try
            If Not My.Computer.FileSystem.FileExists(competición.getConfig().rutaCarIniPCLAP) Then
                Throw New Exception("No existe el archivo con la lista de coches.")
            End If
            ' As for drivers, but key CarList, so "Mosler,Megane" gives two cars.
            contenido = Leer_Ini(competición.getConfig().rutaCarIniPCLAP, "Config", "CarList", "")
            If contenido.CompareTo("") = 0 Then
                Throw New Exception("No encuentro coches en el archivo.")
            End If
            v = Split(contenido, ",")
            For Each c In v
                cbCoche.Items.Add(c)
            Next
        Catch ex As Exception
            MessageBox.Show("Problemas al leer el archivo car.ini: " & ex.Message, "ERROR", MessageBoxButtons.OK)
        End Try
    End Sub

    Private Sub SalvarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalvarToolStripMenuItem.Click
        If salvarCompeticion() Then
            status.Text = "Competición " + competición.nombre + " salvada a las " + CStr(Now) + "."
        End If
    End Sub

    Private Sub AbrirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirToolStripMenuItem.Click
        localizarYCargarCompetición()
        actualizarDatosPantalla()
    End Sub

    Private Sub localizarYCargarCompetición()
        Dim dlg As OpenFileDialog

        dlg = New OpenFileDialog()
        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' FilterIndex is 1-based, so 1 preselects the *.comp filter.
        dlg.Filter = "Archivos competición (*.comp)|*.comp|Todos los archivos (*.*)|*.*"
        dlg.FilterIndex = 1
        ' RestoreDirectory puts the current directory back after the dialog. The code relies on
        ' it, because relative file names are resolved against it.
        dlg.RestoreDirectory = True
        If (dlg.ShowDialog() = DialogResult.OK) Then
            'Levantar la competición
            cargarCompeticiónPilotosCochesYConfiguración(dlg.FileName)
        End If
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Loads the competition in archivo, with its configuration and scoring, and the driver and car
    ''' lists of its folder. It does not refresh the screen: CargarPilotosDeOtraCompetición loads
    ''' another competition through here and then puts its own back. When the load fails,
    ''' competición, rutaCompetición and the current directory are left as they were.
    ''' </summary>
    Private Sub cargarCompeticiónPilotosCochesYConfiguración(ByVal archivo As String)
        Dim ruta As FileInfo
        Dim directorioAnterior As String = My.Computer.FileSystem.CurrentDirectory

        Try
            ruta = My.Computer.FileSystem.GetFileInfo(archivo)
            ' The configuration, scoring and list files are read by bare name, so the competition
            ' folder must be current before anything is loaded.
            My.Computer.FileSystem.CurrentDirectory = ruta.DirectoryName
            competición = Competicion.cargarCompetición(archivo)
            rutaCompetición = ruta
            CargarListaPilotos()
            CargarListaCoches()
        Catch ex As Exception
            My.Computer.FileSystem.CurrentDirectory = directorioAnterior
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' True when the competition was written; False with no competition, when the location
    ''' dialog was cancelled or when the save failed (reported).
    ''' </summary>
    Private Function salvarCompeticion() As Boolean
        Dim res As DialogResult
        res = DialogResult.OK

        If Not competición Is Nothing Then
            Try
                If rutaCompetición Is Nothing Then
                    res = preguntarDondeSalvarCompeticion()
                End If
                ' Only an OK result saves. When no path is known yet, the user is asked for one
                ' first.
                If res = Windows.Forms.DialogResult.OK Then
                    'salvamos la competición
                    competición.nombre = rutaCompetición.Name.Substring(0, rutaCompetición.Name.LastIndexOf(".comp"))
                    ' This must run before the save, because the competition file and
                    ' coloresExcel.xml are written by bare file name and so land in the current
                    ' directory.
                    System.IO.Directory.SetCurrentDirectory(rutaCompetición.DirectoryName)
                    Competicion.salvarCompetición(competición, competición.nombre + ".comp")
                    salvarCompeticion = True
                    If Not My.Computer.FileSystem.FileExists("coloresExcel.xml") Then
                        ColoresExcel.salvarColoresExcel(New ColoresExcel())
                    End If
                    ' Reloads competition, driver and car lists and configuration from the path
                    ' just written, so the form works on what is now on disk.
                    cargarCompeticiónPilotosCochesYConfiguración(rutaCompetición.FullName)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Function

    Private Sub NuevoDíaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NuevoDíaToolStripMenuItem.Click
        Dim fecha As String
        Dim numKedada As Integer

        'Pues habre el input box para coger la fecha y me inventaré la kedada
        fecha = Today

        Try
            If Not competición Is Nothing Then
                fecha = InputBox("Fecha de la kedada", "Nueva Kedada", fecha)
                If fecha <> "" Then
                    If competición.dias.Count > 0 Then
                        ' Numbering continues from the last day's nKedada, not from the count, so
                        ' days numbered 1, 2 and 5 give 6 next.
                        numKedada = competición.dias.Last().nKedada + 1
                    Else
                        numKedada = 1
                    End If
                    ' CDate throws on text that isn't a date, and the catch below reports it. No
                    ' day is added and the list box is left untouched.
                    competición.nuevaKedada(CDate(fecha), numKedada)
                    lbKedadas.Items.Add(fecha)
                    lbKedadas.SelectedIndex = lbKedadas.Items.Count - 1
                End If
            Else
                MessageBox.Show("Antes hay que crear una competición.", "ERROR", MessageBoxButtons.OK)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub lbKedadas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbKedadas.SelectedIndexChanged
        Dim i As Integer

        Try
            i = lbKedadas.SelectedIndex
            actualizaDatosKedada(competición.dias.Item(i))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub bPrepararPoles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPrepararPoles.Click
        Dim i As Integer
        Dim k As Kedada

        Try
            i = lbKedadas.SelectedIndex
            ' Poles are prepared only once per day, never after semis or finals, and never in
            ' campeonato or Bomilcar mode.
            If i < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            ElseIf competición.modoCampeonato Then
                Throw New Exception("En el modo Campeonato no hay poles.")
            ElseIf competición.modoBomilcar Then
                Throw New Exception("En Bomilcar's way no hay poles.")
            ElseIf competición.dias.Item(i).poles.Count > 0 Then
                Throw New Exception("Las poles ya está preparadas.")
            ElseIf competición.dias.Item(i).semis.Count > 0 Then
                Throw New Exception("Las semis ya está preparadas.")
            ElseIf competición.dias.Item(i).finales.Count > 0 Then
                Throw New Exception("Las finales ya está preparadas.")
            ElseIf competición.getConfig() Is Nothing Then
                Throw New Exception("Debes de configurar el programa primero.")
            End If
            k = competición.dias.Item(i)
            PrepararPoles(k)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub PrepararPoles(ByVal k As Kedada)
        'primera pregunta, como se hacen los grupos de poles
        Dim directo As Boolean
        Dim res As DialogResult

        directo = True
        ' In modofinales the order is always direct and no question is asked.
        If Not competición.modofinales Then
            res = MessageBox.Show("¿Preparamos las poles en orden directo(Sí) o alternativamente(No)?", "Preparar Poles", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If res <> Windows.Forms.DialogResult.Yes Then
                directo = False
            End If
        Else
            directo = True
        End If

        k.preparaPoles(competición.getConfig().pilotosPorCarrera, directo, competición.modofinales)
        actualizaDatosKedada(k)

    End Sub

    ''' <summary>
    ''' Does what its caption says for the mode (actualizarIGUModo): the initial round in
    ''' championship mode, otherwise the semis (or first races) of the selected day.
    ''' </summary>
    Private Sub bPrepararSemis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPrepararSemis.Click
        Dim i As Integer
        Dim k As Kedada

        Try
            i = lbKedadas.SelectedIndex
            If i < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            ElseIf competición.modoCampeonato Then
                prepararRondaInicial()
                Return
            ElseIf competición.dias.Item(i).semis.Count > 0 Then
                Throw New Exception("Las semis ya está preparadas.")
            ElseIf competición.dias.Item(i).finales.Count > 0 Then
                Throw New Exception("Las finales ya está preparadas.")
            ElseIf competición.getConfig() Is Nothing Then
                Throw New Exception("Debes de configurar el programa primero.")
            End If
            k = competición.dias.Item(i)
            k.preparaSemis(competición.getConfig().pilotosPorCarrera, False, competición.getConfig().ultimosAlParedonSemis, competición.modofinales Or competición.modoResitenciaDiscont)
            actualizaDatosKedada(k)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Does what its caption says for the mode, with the same precedence as actualizarIGUModo:
    ''' next round, next manga, next endurance manga, Bomilcar results, or the finals of the day.
    ''' </summary>
    Private Sub bPrepararFinales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPrepararFinales.Click
        Dim i As Integer
        Dim k As Kedada

        Try
            i = lbKedadas.SelectedIndex
            If i < 0 Then
                Throw New Exception("Todavía no hay kedadas.")
            ElseIf competición.modoCampeonato Then
                pasarRonda()
            ElseIf competición.modofinales Then
                pasarManga()
            ElseIf competición.modoResitenciaDiscont Then
                pasarMangaResistencia()
            ElseIf competición.modoBomilcar Then
                calcularFinalesModoBomilcar()
            Else
                If competición.dias.Item(i).semis.Count = 0 Then
                    Throw New Exception("Todavía no hay semifinales.")
                ElseIf competición.dias.Item(i).finales.Count > 0 Then
                    Throw New Exception("Las finales ya está preparadas.")
                ElseIf competición.getConfig() Is Nothing Then
                    Throw New Exception("Debes de configurar el programa primero.")
                End If
                k = competición.dias.Item(i)
                k.preparaFinales(competición.getConfig().pilotosPorCarrera, competición.getConfig().pasarPorVueltas, competición.getConfig().ordenarFinalesPorVueltasEnSemi)
                actualizaDatosKedada(k)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cbPoles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPoles.SelectedIndexChanged

        'Cuando cambiamos de pole tenemos que actualizar los datos de la pole
        'mostrada en pantalla
        Dim i As Integer
        Dim j As Integer

        Try
            i = lbKedadas.SelectedIndex
            j = cbPoles.SelectedIndex
            ' A selection of -1 in either list makes the indexing throw, which lands in the
            ' generic message.
            actualizaDatosPole(competición.dias(i).poles(j))
        Catch ex As Exception
            MessageBox.Show("Error al actualizar los datos de la Pole.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub actualizaDatosPole(ByVal p As Carrera)
        Dim d As Detalle

        'Limpiamos la pantalla de la pole
        gPoles.Rows.Clear()

        'Ponemos los datos de la pole en pantalla
        For Each d In p.detalles
            ' Times are shown with two digits each side of the point, so 9.5 shows as "09.50".
            gPoles.Rows.Add(d.corredor.piloto, Format(d.tiempo, "00.00"))
        Next
    End Sub

    Private Sub cbSemis_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSemis.SelectedIndexChanged
        Dim i As Integer
        Dim j As Integer

        Try
            i = lbKedadas.SelectedIndex
            j = cbSemis.SelectedIndex
            ' Nothing to show while the list is being emptied.
            If j < 0 Then Return
            actualizaDatosSemis(competición.dias(i).semis(j))
            ' The context menu offers the other semis as move targets, so it follows the selection.
            actualizaMenuContextualSemis()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar los datos de la Semi.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cbFinales_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFinales.SelectedIndexChanged
        Dim i As Integer
        Dim j As Integer

        Try
            i = lbKedadas.SelectedIndex
            j = cbFinales.SelectedIndex
            If j < 0 Then Return
            actualizaDatosFinales(competición.dias(i).finales(j))
            actualizaMenuContextualFinales()
        Catch ex As Exception
            MessageBox.Show("Error al actualizar los datos de la Final.", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rows follow the order of detalles, so a row index is a detalles index until the grid is
    ''' sorted. The first cell is pilotoyDorsal, which the context menu handlers split again.
    ''' </summary>
    Private Sub actualizaDatosSemis(ByVal c As Carrera)
        Dim d As Detalle

        gSemis.Rows.Clear()
        For Each d In c.detalles
            ' Laps get two decimals only when fractional, as in SimpleIGU.
            gSemis.Rows.Add(d.corredor.pilotoyDorsal(), Format(d.vueltas, IIf(d.vueltas - Math.Truncate(d.vueltas) > 0, "00.00", "00")),
                            Format(d.tiempo, "00.000"), Format(d.promedio, "00.000"),
                            d.penalizacion, Format(d.gasolina, "00.00"))
        Next
    End Sub

    ''' <summary>
    ''' Same as actualizaDatosSemis. importarFinales reads status.Text right after this, so it must
    ''' not touch the status bar.
    ''' </summary>
    Private Sub actualizaDatosFinales(ByVal c As Carrera)
        Dim d As Detalle

        gFinales.Rows.Clear()
        For Each d In c.detalles
            gFinales.Rows.Add(d.corredor.pilotoyDorsal(), Format(d.vueltas, IIf(d.vueltas - Math.Truncate(d.vueltas) > 0, "00.00", "00")),
                              Format(d.tiempo, "00.000"), Format(d.promedio, "00.000"),
                              d.penalizacion, Format(d.gasolina, "00.00"))
        Next
    End Sub

    ''' <summary>
    ''' Builds the overall ranking for the selected day. It reads lbKedadas.SelectedIndex, not a
    ''' passed day, so callers must have that day selected. With poles it ranks by time, otherwise
    ''' by semifinal laps.
    ''' </summary>
    Private Sub actualizarDatosTodasPoles()
        Dim posicion As Integer
        Dim indKedada As Integer
        Dim cadena As String
        Dim masPoles As Boolean
        Dim clasificacion As List(Of Detalle)
        Dim mostrado As Boolean

        masPoles = True  'siempre habrá poles
        indKedada = lbKedadas.SelectedIndex
        If competición.dias(indKedada).poles.Count > 0 Then
            masPoles = True
            clasificacion = competición.dias(indKedada).polesOrdenadas()
            gTodasPoles.Columns(0).HeaderText = "Poles"
            gTodasPoles.Columns(2).HeaderText = "Tiempo (Instante)"
        Else
            masPoles = False
            clasificacion = competición.dias(indKedada).semisOrdenadas()
            gTodasPoles.Columns(0).HeaderText = "Semis"
            gTodasPoles.Columns(2).HeaderText = "Vueltas"
        End If

        'Limpiamos la pantalla de la pole
        gTodasPoles.Rows.Clear()
        ' The position counter starts at 1 and follows the order of the ranking returned by the
        ' day.
        posicion = 1
        For Each dtc As Detalle In clasificacion
            If masPoles Then
                ' For example, tiempo 11.51 and instanteVRC 3.2 show as "11.51  (03.200)".
                cadena = Format(dtc.tiempo, "00.00") + "  (" + Format(dtc.instanteVRC, "00.000") + ")"
            Else
                cadena = Format(dtc.vueltas, "00.00")
            End If
            gTodasPoles.Rows.Add(posicion, dtc.corredor.piloto, cadena)
            posicion = posicion + 1
        Next
        mostrado = True
        ' A ranking built from semis is hidden until finals exist. A ranking built from poles
        ' always stays visible.
        If Not masPoles And competición.dias(indKedada).finales.Count = 0 Then
            'No habrá más poles y todavía no hay finales, así que no mostraremos más las poles
            mostrado = False
        End If
        gTodasPoles.Visible = mostrado
        If mostrado Then
            'Lo mostramos en su sitio habitual
            gTodasPoles.Location = New System.Drawing.Point(265, 76)
            gTodasPoles.Size = gCorreCon.Size
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        rutaEjecutable = Assembly.GetExecutingAssembly.Location()

        'Si viene comando... es que quieren abrir una competición, y pueden helas 
        'aquí desde otro programa, como el pcLaps
        If My.Application.CommandLineArgs.Count > 0 Then
            Dim c As String
            Dim xt As String
            Dim ef As FileInfo

            c = My.Application.CommandLineArgs(0)
            ' GetFileInfo works on a path that doesn't exist, so the extension is read before the
            ' existence check. The match is case-sensitive, so only ".comp" and ".metaComp"
            ' exactly are recognised.
            xt = My.Computer.FileSystem.GetFileInfo(c).Extension
            If My.Computer.FileSystem.FileExists(c) Then
                ef = New FileInfo(c)
                ' Moving the current directory to the file's folder makes relative files such as
                ' ListaPilotos.txt and ListaCoches.txt resolve there.
                My.Computer.FileSystem.CurrentDirectory = ef.DirectoryName
                If xt = ".comp" Then
                    cargarCompeticiónPilotosCochesYConfiguración(c)
                End If
                If xt = ".metaComp" Then
                    'Cargamos la competicipón en modo de sólo mostrar el raking
                    Dim v As fMetaComp = New fMetaComp()
                    v.cargarMetaCompeticiónYConfiguración(c)
                    v.actualizarDatosPantalla()
                    v.ShowDialog()
                    v.Close()
                    Application.Exit()
                End If
            End If
        End If

        'Registramos los eventos de teclas de acceso de este programa
        RegisterHotKey(Me.Handle, 100, MOD_CONTROL, Keys.Z)
        RegisterHotKey(Me.Handle, 200, MOD_CONTROL, Keys.D)

        'Iniciamos el reloj de detección de otras ventanas
        reloj.Interval = 200
        reloj.Start()

        'actualizamos los datos en pantalla
        actualizarDatosPantalla()

    End Sub


End Class
