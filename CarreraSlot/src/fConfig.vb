' Edits one configuration object owned either by a single competition or by a meta-competition,
' depending on which constructor is called. Each constructor sets the other owner to Nothing,
' takes the configuration from its owner, copies its values into the controls and then hides the
' controls that do not apply. The two ini-file check boxes ask for a path when ticked and clear it
' when unticked, and a flag stops that prompting while the code itself sets them. Clicking OK
' writes every control back into the configuration and saves it, and any exception is shown in a
' message box.
Imports clCarreraSlot.logica
Public Class fConfig
    ''' <summary>
    ''' Exactly one of comp and meta is set; quitarControlesParaCompetición reads comp, so it must
    ''' only run from the competition constructor.
    ''' </summary>
    Private comp As Competicion
    Private meta As clCarreraSlot.logica.MetaCompeticion
    Private conf As Configuracion

    ''' <summary>
    ''' Paths of the pilot and car ini files, where an empty string means no file; they reach the
    ''' configuration only when OK is clicked.
    ''' </summary>
    Private rutaPil As String = ""
    Private rutaCoches As String = ""
    ''' <summary>
    ''' True while code sets the path check boxes, so their CheckedChanged handlers skip the file
    ''' dialog.
    ''' </summary>
    Private modificacionPorCodigo As Boolean = False

    Sub New(ByVal comp As Competicion)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        Me.comp = comp
        meta = Nothing
        conf = comp.getConfig()
        ' Values are loaded before the visibility pass, which changes only visibility, texts and
        ' tooltips.
        inicializarDatos()
        quitarControlesParaCompetición()
    End Sub
    Sub New(ByVal metaComp As MetaCompeticion)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        comp = Nothing
        meta = metaComp
        conf = meta.getConfig()
        inicializarDatos()
        quitarControlesParaMetaCompetición()
    End Sub
    Private Sub inicializarDatos()
        nudPuntosPorPole.Value = conf.puntosPorPole
        nudPuntosVRC.Value = conf.puntosPorVRC
        nudPilotosPorManga.Value = conf.pilotosPorCarrera
        nudKedadasPeor.Value = conf.kedadasAntesDeAplicarPeores
        nudResultadosAQuitar.Value = conf.resultadosAQuitar
        rbPorVueltas.Checked = conf.pasarPorVueltas
        rbPorVRC.Checked = Not conf.pasarPorVueltas
        rutaPil = conf.rutaPiloteIniPCLAP
        rutaCoches = conf.rutaCarIniPCLAP
        ' Setting Checked raises CheckedChanged, and the flag keeps the handlers from opening a
        ' dialog for a path that was already loaded; for example, a stored pilot path ticks
        ' cbPilotos without any prompt.
        modificacionPorCodigo = True
        cbPilotos.Checked = rutaPil.CompareTo("") <> 0
        cbCoches.Checked = rutaCoches.CompareTo("") <> 0
        cbPromedioPCLAP.Checked = conf.promedioPCLAP
        cbUltimosAlParedonSemis.Checked = conf.ultimosAlParedonSemis
        cbOrdenarFinalesPorVueltas.Checked = conf.ordenarFinalesPorVueltasEnSemi
        modificacionPorCodigo = False
        ' Its handler opens no dialog, so the flag is not needed, and the next line refreshes
        ' enabling even when Checked did not change and no event fired.
        cbMetaCompComb.Checked = conf.metaCompComoCompCombinada
        habDeshabNUDRestarResultados()
    End Sub
    Private Sub quitarControlesParaMetaCompetición()
        Me.Text = "Configuración de la MetaCompetición"
        cbPilotos.Visible = False
        cbCoches.Visible = False
        cbPromedioPCLAP.Visible = False
        nudPilotosPorManga.Visible = False
        cbUltimosAlParedonSemis.Visible = False
        cbOrdenarFinalesPorVueltas.Visible = False
        rbPorVueltas.Visible = False
        rbPorVRC.Visible = False
        nudPuntosPorPole.Visible = False
        nudPuntosVRC.Visible = False
        nudKedadasPeor.Visible = True
        nudResultadosAQuitar.Visible = True
        cbMetaCompComb.Visible = True
        Label1.Visible = False
        Label6.Visible = False
        Label2.Visible = False
        Label3.Visible = False
    End Sub
    Private Sub quitarControlesParaCompetición()
        Me.Text = "Configuración de la Competición"

        cbPilotos.Visible = True
        cbCoches.Visible = True
        cbPromedioPCLAP.Visible = True
        nudPilotosPorManga.Visible = True
        cbUltimosAlParedonSemis.Visible = True
        cbOrdenarFinalesPorVueltas.Visible = True
        rbPorVueltas.Visible = True
        rbPorVRC.Visible = True
        nudPuntosPorPole.Visible = True
        nudPuntosVRC.Visible = True
        nudKedadasPeor.Visible = True
        nudResultadosAQuitar.Visible = True
        cbMetaCompComb.Visible = False
        Label1.Visible = True
        Label6.Visible = True
        Label2.Visible = True
        Label3.Visible = True
        'Carreras de resistencia
        If comp.modoResitenciaDiscont Then
            cbUltimosAlParedonSemis.Visible = False
            Label3.Text = "En el paso de manga pasar por: "
            rbPorVRC.Text = "LeMans"
            ToolTip1.SetToolTip(rbPorVueltas, "Ordenados por nº de vueltas.")
            ToolTip1.SetToolTip(rbPorVRC, "Repartidos entre todas las carreras.")
            nudKedadasPeor.Visible = False
            nudResultadosAQuitar.Visible = False
        End If
    End Sub
    Private Sub bOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bOk.Click
        Try
            ' NumericUpDown.Value is Decimal and is converted implicitly to each field's type; a
            ' failing conversion or save ends in the Catch, and any fields already assigned keep
            ' their new values.
            conf.puntosPorPole = nudPuntosPorPole.Value
            conf.puntosPorVRC = nudPuntosVRC.Value
            conf.pilotosPorCarrera = nudPilotosPorManga.Value
            ' Only rbPorVueltas is read, so ticking rbPorVRC stores pasarPorVueltas as False.
            conf.pasarPorVueltas = rbPorVueltas.Checked
            conf.kedadasAntesDeAplicarPeores = nudKedadasPeor.Value
            conf.resultadosAQuitar = nudResultadosAQuitar.Value
            conf.rutaPiloteIniPCLAP = rutaPil
            conf.rutaCarIniPCLAP = rutaCoches
            conf.ultimosAlParedonSemis = cbUltimosAlParedonSemis.Checked
            conf.ordenarFinalesPorVueltasEnSemi = cbOrdenarFinalesPorVueltas.Checked
            conf.metaCompComoCompCombinada = cbMetaCompComb.Checked
            conf.promedioPCLAP = cbPromedioPCLAP.Checked
            Configuracion.salvarConfiguracion(conf)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR")
        End Try
    End Sub

    Private Sub cbPilotos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPilotos.CheckedChanged
        If Not modificacionPorCodigo Then
            If cbPilotos.Checked Then
                Dim ofd As New OpenFileDialog()
                ofd.InitialDirectory = "C:\Pc Lap Counter\"
                ofd.Filter = "Archivos configuración (*.ini)|*.ini|Todos los archivos (*.*)|*.*"
                ofd.FilterIndex = 1
                ofd.RestoreDirectory = True

                If ofd.ShowDialog() = DialogResult.OK Then
                    rutaPil = ofd.FileName
                Else
                    ' A cancelled dialog unticks the box, and the flag stops this untick from
                    ' re-entering the handler before the path is cleared.
                    modificacionPorCodigo = True
                    cbPilotos.Checked = False
                    modificacionPorCodigo = False
                    rutaPil = ""
                End If
                ofd.Dispose()
            Else
                ' When the user unticks the box, the path is cleared without a dialog.
                rutaPil = ""
            End If
        End If
    End Sub

    Private Sub cbCoches_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCoches.CheckedChanged
        If Not modificacionPorCodigo Then
            If cbCoches.Checked Then
                Dim ofd As New OpenFileDialog()
                ofd.InitialDirectory = "C:\Pc Lap Counter\"
                ofd.Filter = "Archivos configuración (*.ini)|*.ini|Todos los archivos (*.*)|*.*"
                ofd.FilterIndex = 1
                ofd.RestoreDirectory = True

                If ofd.ShowDialog() = DialogResult.OK Then
                    rutaCoches = ofd.FileName
                Else
                    modificacionPorCodigo = True
                    ' Same rollback as for the pilot file, using the car path.
                    cbCoches.Checked = False
                    modificacionPorCodigo = False
                    rutaCoches = ""
                End If
                ofd.Dispose()
            Else
                rutaCoches = ""
            End If
        End If
    End Sub

    Private Sub cbMetaCompComb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMetaCompComb.CheckedChanged
        habDeshabNUDRestarResultados()
    End Sub
    Private Sub habDeshabNUDRestarResultados()
        Dim bEstado As Boolean = cbMetaCompComb.Checked
        ' The worst-result controls are enabled only while cbMetaCompComb is ticked; in
        ' competition mode that box is hidden, but its loaded value still decides.
        nudKedadasPeor.Enabled = bEstado
        nudResultadosAQuitar.Enabled = bEstado
    End Sub
End Class
