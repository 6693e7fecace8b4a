Partial Class fCarreraSlot
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fCarreraSlot))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.CompeticiónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuevaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbrirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvarComoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConfigurarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResultadosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MostrarestadísticasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SalirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NuevoDíaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiarFechaToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BorrarToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnularKedadaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AleatorioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CargarPilotosDeLaKedadaAnteriorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CargarPilotosDeOtraCompeticiónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.CargarfinalesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalvarGráficosDeLaKedadaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PruebasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PCLAPCounterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocalizarBaseDeDatosPCLAPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PantallaImportaciónPCLAPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnalizadorDeCarrerasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MetaCompeticiónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PilotosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CochesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PuntuaciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcercaDeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lbKedadas = New System.Windows.Forms.ListBox()
        Me.cmsKedadas = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CambiarFechaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BorrarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnularKedadaToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.bSimpleIGU = New System.Windows.Forms.Button()
        Me.gTodasPoles = New System.Windows.Forms.DataGridView()
        Me.OrdenTP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PilotoTP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VRCTP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.panelFinales = New System.Windows.Forms.Panel()
        Me.bFinalesGrafico = New System.Windows.Forms.Button()
        Me.gFinales = New System.Windows.Forms.DataGridView()
        Me.PilotoFinal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VueltasFinal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VRCFinal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PromedioFinal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PenalizacionFinal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Gasolina = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsCarFinales = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.bRellenarFinales = New System.Windows.Forms.Button()
        Me.cbFinales = New System.Windows.Forms.ComboBox()
        Me.bEliminarFinales = New System.Windows.Forms.Button()
        Me.bImportarFinales = New System.Windows.Forms.Button()
        Me.bExportarFinales = New System.Windows.Forms.Button()
        Me.panelSemis = New System.Windows.Forms.Panel()
        Me.bSemisGrafico = New System.Windows.Forms.Button()
        Me.bRellenarSemis = New System.Windows.Forms.Button()
        Me.bExportarSemis = New System.Windows.Forms.Button()
        Me.bImportarSemis = New System.Windows.Forms.Button()
        Me.bEliminarSemis = New System.Windows.Forms.Button()
        Me.bPrepararFinales = New System.Windows.Forms.Button()
        Me.gSemis = New System.Windows.Forms.DataGridView()
        Me.PilotoSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VueltasSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VRCSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PromedioSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PenalizacionSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GasolinaSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsCarrSemis = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cbSemis = New System.Windows.Forms.ComboBox()
        Me.panelPoles = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.bExportarPoles = New System.Windows.Forms.Button()
        Me.bImportarPoles = New System.Windows.Forms.Button()
        Me.bEliminarPoles = New System.Windows.Forms.Button()
        Me.bPrepararSemis = New System.Windows.Forms.Button()
        Me.cbPoles = New System.Windows.Forms.ComboBox()
        Me.gPoles = New System.Windows.Forms.DataGridView()
        Me.PilotoPole = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VRCPole = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.panelPilotos = New System.Windows.Forms.Panel()
        Me.bBajarPiloto = New System.Windows.Forms.Button()
        Me.bSubirPiloto = New System.Windows.Forms.Button()
        Me.bAñadirCorreCon = New System.Windows.Forms.Button()
        Me.cbCoche = New System.Windows.Forms.ComboBox()
        Me.cbPiloto = New System.Windows.Forms.ComboBox()
        Me.lPilotos = New System.Windows.Forms.Label()
        Me.bPrepararPoles = New System.Windows.Forms.Button()
        Me.gCorreCon = New System.Windows.Forms.DataGridView()
        Me.Piloto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Coche = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmsPilotos = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CambiarNombreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiarCocheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiarDorsalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbKedada = New System.Windows.Forms.TextBox()
        Me.lNombreKedada = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CargartodaLaListaDePilotosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.cmsKedadas.SuspendLayout()
        CType(Me.gTodasPoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelFinales.SuspendLayout()
        CType(Me.gFinales, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelSemis.SuspendLayout()
        CType(Me.gSemis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelPoles.SuspendLayout()
        CType(Me.gPoles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelPilotos.SuspendLayout()
        CType(Me.gCorreCon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsPilotos.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CompeticiónToolStripMenuItem, Me.DiasToolStripMenuItem, Me.PCLAPCounterToolStripMenuItem, Me.MetaCompeticiónToolStripMenuItem, Me.ListasToolStripMenuItem, Me.AcercaDeToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(9, 3, 0, 3)
        Me.MenuStrip1.Size = New System.Drawing.Size(1512, 35)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'CompeticiónToolStripMenuItem
        '
        Me.CompeticiónToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevaToolStripMenuItem, Me.AbrirToolStripMenuItem, Me.SalvarToolStripMenuItem, Me.SalvarComoToolStripMenuItem, Me.ToolStripMenuItem1, Me.ConfigurarToolStripMenuItem, Me.ToolStripSeparator1, Me.ResultadosToolStripMenuItem, Me.MostrarestadísticasToolStripMenuItem, Me.ToolStripMenuItem9, Me.ToolStripMenuItem8, Me.ToolStripMenuItem2, Me.SalirToolStripMenuItem})
        Me.CompeticiónToolStripMenuItem.Name = "CompeticiónToolStripMenuItem"
        Me.CompeticiónToolStripMenuItem.Size = New System.Drawing.Size(125, 29)
        Me.CompeticiónToolStripMenuItem.Text = "&Competición"
        '
        'NuevaToolStripMenuItem
        '
        Me.NuevaToolStripMenuItem.Name = "NuevaToolStripMenuItem"
        Me.NuevaToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NuevaToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.NuevaToolStripMenuItem.Text = "&Nueva..."
        '
        'AbrirToolStripMenuItem
        '
        Me.AbrirToolStripMenuItem.Name = "AbrirToolStripMenuItem"
        Me.AbrirToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.AbrirToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.AbrirToolStripMenuItem.Text = "&Abrir..."
        '
        'SalvarToolStripMenuItem
        '
        Me.SalvarToolStripMenuItem.Name = "SalvarToolStripMenuItem"
        Me.SalvarToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.SalvarToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.SalvarToolStripMenuItem.Text = "&Guardar"
        '
        'SalvarComoToolStripMenuItem
        '
        Me.SalvarComoToolStripMenuItem.Name = "SalvarComoToolStripMenuItem"
        Me.SalvarComoToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.SalvarComoToolStripMenuItem.Text = "Guar&dar como..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(298, 6)
        '
        'ConfigurarToolStripMenuItem
        '
        Me.ConfigurarToolStripMenuItem.Name = "ConfigurarToolStripMenuItem"
        Me.ConfigurarToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.ConfigurarToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.ConfigurarToolStripMenuItem.Text = "Con&figurar..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(298, 6)
        '
        'ResultadosToolStripMenuItem
        '
        Me.ResultadosToolStripMenuItem.Name = "ResultadosToolStripMenuItem"
        Me.ResultadosToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.ResultadosToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.ResultadosToolStripMenuItem.Text = "Mostrar &resultados"
        '
        'MostrarestadísticasToolStripMenuItem
        '
        Me.MostrarestadísticasToolStripMenuItem.Name = "MostrarestadísticasToolStripMenuItem"
        Me.MostrarestadísticasToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.MostrarestadísticasToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.MostrarestadísticasToolStripMenuItem.Text = "Mostrar &estadísticas"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(298, 6)
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(301, 30)
        Me.ToolStripMenuItem8.Text = "Generar competición"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(298, 6)
        '
        'SalirToolStripMenuItem
        '
        Me.SalirToolStripMenuItem.Name = "SalirToolStripMenuItem"
        Me.SalirToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.SalirToolStripMenuItem.Size = New System.Drawing.Size(301, 30)
        Me.SalirToolStripMenuItem.Text = "&Salir"
        '
        'DiasToolStripMenuItem
        '
        Me.DiasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NuevoDíaToolStripMenuItem, Me.CambiarFechaToolStripMenuItem1, Me.BorrarToolStripMenuItem1, Me.AnularKedadaToolStripMenuItem, Me.AleatorioToolStripMenuItem, Me.ToolStripMenuItem6, Me.CargarPilotosDeLaKedadaAnteriorToolStripMenuItem, Me.ToolStripMenuItem3, Me.CargartodaLaListaDePilotosToolStripMenuItem, Me.ToolStripMenuItem10, Me.CargarPilotosDeOtraCompeticiónToolStripMenuItem, Me.ToolStripMenuItem5, Me.CargarfinalesToolStripMenuItem, Me.SalvarGráficosDeLaKedadaToolStripMenuItem, Me.PruebasToolStripMenuItem})
        Me.DiasToolStripMenuItem.Name = "DiasToolStripMenuItem"
        Me.DiasToolStripMenuItem.Size = New System.Drawing.Size(83, 29)
        Me.DiasToolStripMenuItem.Text = "&Kedada"
        '
        'NuevoDíaToolStripMenuItem
        '
        Me.NuevoDíaToolStripMenuItem.Name = "NuevoDíaToolStripMenuItem"
        Me.NuevoDíaToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.NuevoDíaToolStripMenuItem.Text = "&Nueva..."
        '
        'CambiarFechaToolStripMenuItem1
        '
        Me.CambiarFechaToolStripMenuItem1.Name = "CambiarFechaToolStripMenuItem1"
        Me.CambiarFechaToolStripMenuItem1.Size = New System.Drawing.Size(439, 30)
        Me.CambiarFechaToolStripMenuItem1.Text = "&Cambiar fecha..."
        '
        'BorrarToolStripMenuItem1
        '
        Me.BorrarToolStripMenuItem1.Name = "BorrarToolStripMenuItem1"
        Me.BorrarToolStripMenuItem1.Size = New System.Drawing.Size(439, 30)
        Me.BorrarToolStripMenuItem1.Text = "&Borrar"
        '
        'AnularKedadaToolStripMenuItem
        '
        Me.AnularKedadaToolStripMenuItem.Name = "AnularKedadaToolStripMenuItem"
        Me.AnularKedadaToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.AnularKedadaToolStripMenuItem.Text = "&Anular"
        '
        'AleatorioToolStripMenuItem
        '
        Me.AleatorioToolStripMenuItem.Name = "AleatorioToolStripMenuItem"
        Me.AleatorioToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.AleatorioToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.AleatorioToolStripMenuItem.Text = "Botones rellenar a&leatorio"
        Me.AleatorioToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(436, 6)
        '
        'CargarPilotosDeLaKedadaAnteriorToolStripMenuItem
        '
        Me.CargarPilotosDeLaKedadaAnteriorToolStripMenuItem.Name = "CargarPilotosDeLaKedadaAnteriorToolStripMenuItem"
        Me.CargarPilotosDeLaKedadaAnteriorToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.CargarPilotosDeLaKedadaAnteriorToolStripMenuItem.Text = "Cargar &pilotos de la kedada anterior"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(436, 6)
        '
        'CargarPilotosDeOtraCompeticiónToolStripMenuItem
        '
        Me.CargarPilotosDeOtraCompeticiónToolStripMenuItem.Name = "CargarPilotosDeOtraCompeticiónToolStripMenuItem"
        Me.CargarPilotosDeOtraCompeticiónToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.CargarPilotosDeOtraCompeticiónToolStripMenuItem.Text = "Cargar pilotos de &otra competición..."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(436, 6)
        '
        'CargarfinalesToolStripMenuItem
        '
        Me.CargarfinalesToolStripMenuItem.Name = "CargarfinalesToolStripMenuItem"
        Me.CargarfinalesToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.CargarfinalesToolStripMenuItem.Text = "Cargar &finales..."
        '
        'SalvarGráficosDeLaKedadaToolStripMenuItem
        '
        Me.SalvarGráficosDeLaKedadaToolStripMenuItem.Name = "SalvarGráficosDeLaKedadaToolStripMenuItem"
        Me.SalvarGráficosDeLaKedadaToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.SalvarGráficosDeLaKedadaToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.SalvarGráficosDeLaKedadaToolStripMenuItem.Text = "Generar &web y gráficos de la kedada"
        '
        'PruebasToolStripMenuItem
        '
        Me.PruebasToolStripMenuItem.Name = "PruebasToolStripMenuItem"
        Me.PruebasToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.PruebasToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.PruebasToolStripMenuItem.Text = "Pruebas"
        Me.PruebasToolStripMenuItem.Visible = False
        '
        'PCLAPCounterToolStripMenuItem
        '
        Me.PCLAPCounterToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LocalizarBaseDeDatosPCLAPToolStripMenuItem, Me.LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem, Me.LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem, Me.ToolStripMenuItem4, Me.LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem, Me.PantallaImportaciónPCLAPToolStripMenuItem, Me.ToolStripMenuItem7, Me.AnalizadorDeCarrerasToolStripMenuItem})
        Me.PCLAPCounterToolStripMenuItem.Name = "PCLAPCounterToolStripMenuItem"
        Me.PCLAPCounterToolStripMenuItem.Size = New System.Drawing.Size(119, 29)
        Me.PCLAPCounterToolStripMenuItem.Text = "&Importar de"
        '
        'LocalizarBaseDeDatosPCLAPToolStripMenuItem
        '
        Me.LocalizarBaseDeDatosPCLAPToolStripMenuItem.Name = "LocalizarBaseDeDatosPCLAPToolStripMenuItem"
        Me.LocalizarBaseDeDatosPCLAPToolStripMenuItem.Size = New System.Drawing.Size(463, 30)
        Me.LocalizarBaseDeDatosPCLAPToolStripMenuItem.Text = "Localizar base de datos de &PCLAP..."
        '
        'LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem
        '
        Me.LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem.Name = "LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem"
        Me.LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem.Size = New System.Drawing.Size(463, 30)
        Me.LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem.Text = "Localizar archivo intercambio de &MAARDS..."
        '
        'LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem
        '
        Me.LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem.Name = "LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem"
        Me.LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem.Size = New System.Drawing.Size(463, 30)
        Me.LocalizarBaseDeDatosDelUltimateRacingToolStripMenuItem.Text = "Localizar base de datos del UR30..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(460, 6)
        '
        'LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem
        '
        Me.LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem.Name = "LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem"
        Me.LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem.Size = New System.Drawing.Size(463, 30)
        Me.LocalizarArchivoParaExportarAlPCLAPToolStripMenuItem.Text = "Localizar archivo para exportar al PCLAP"
        '
        'PantallaImportaciónPCLAPToolStripMenuItem
        '
        Me.PantallaImportaciónPCLAPToolStripMenuItem.Name = "PantallaImportaciónPCLAPToolStripMenuItem"
        Me.PantallaImportaciónPCLAPToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.PantallaImportaciónPCLAPToolStripMenuItem.Size = New System.Drawing.Size(463, 30)
        Me.PantallaImportaciónPCLAPToolStripMenuItem.Text = "Ver la pantalla de &Importación del PCLAP"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(460, 6)
        '
        'AnalizadorDeCarrerasToolStripMenuItem
        '
        Me.AnalizadorDeCarrerasToolStripMenuItem.Name = "AnalizadorDeCarrerasToolStripMenuItem"
        Me.AnalizadorDeCarrerasToolStripMenuItem.Size = New System.Drawing.Size(463, 30)
        Me.AnalizadorDeCarrerasToolStripMenuItem.Text = "Analizador de carreras..."
        '
        'MetaCompeticiónToolStripMenuItem
        '
        Me.MetaCompeticiónToolStripMenuItem.Name = "MetaCompeticiónToolStripMenuItem"
        Me.MetaCompeticiónToolStripMenuItem.Size = New System.Drawing.Size(177, 29)
        Me.MetaCompeticiónToolStripMenuItem.Text = "&MetaCompetición..."
        '
        'ListasToolStripMenuItem
        '
        Me.ListasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PilotosToolStripMenuItem, Me.CochesToolStripMenuItem, Me.PuntuaciónToolStripMenuItem})
        Me.ListasToolStripMenuItem.Name = "ListasToolStripMenuItem"
        Me.ListasToolStripMenuItem.Size = New System.Drawing.Size(67, 29)
        Me.ListasToolStripMenuItem.Text = "&Listas"
        '
        'PilotosToolStripMenuItem
        '
        Me.PilotosToolStripMenuItem.Name = "PilotosToolStripMenuItem"
        Me.PilotosToolStripMenuItem.Size = New System.Drawing.Size(184, 30)
        Me.PilotosToolStripMenuItem.Text = "&Pilotos..."
        '
        'CochesToolStripMenuItem
        '
        Me.CochesToolStripMenuItem.Name = "CochesToolStripMenuItem"
        Me.CochesToolStripMenuItem.Size = New System.Drawing.Size(184, 30)
        Me.CochesToolStripMenuItem.Text = "&Coches..."
        '
        'PuntuaciónToolStripMenuItem
        '
        Me.PuntuaciónToolStripMenuItem.Name = "PuntuaciónToolStripMenuItem"
        Me.PuntuaciónToolStripMenuItem.Size = New System.Drawing.Size(184, 30)
        Me.PuntuaciónToolStripMenuItem.Text = "P&untuación..."
        '
        'AcercaDeToolStripMenuItem
        '
        Me.AcercaDeToolStripMenuItem.Name = "AcercaDeToolStripMenuItem"
        Me.AcercaDeToolStripMenuItem.Size = New System.Drawing.Size(193, 29)
        Me.AcercaDeToolStripMenuItem.Text = "&Acerca de CarreraSlot"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.status})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 881)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(2, 0, 21, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1512, 30)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'status
        '
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(190, 25)
        Me.status.Text = "Cargando aplicación ..."
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 35)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbKedadas)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.AutoScroll = True
        Me.SplitContainer1.Panel2.Controls.Add(Me.bSimpleIGU)
        Me.SplitContainer1.Panel2.Controls.Add(Me.gTodasPoles)
        Me.SplitContainer1.Panel2.Controls.Add(Me.panelFinales)
        Me.SplitContainer1.Panel2.Controls.Add(Me.panelSemis)
        Me.SplitContainer1.Panel2.Controls.Add(Me.panelPoles)
        Me.SplitContainer1.Panel2.Controls.Add(Me.panelPilotos)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbKedada)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lNombreKedada)
        Me.SplitContainer1.Size = New System.Drawing.Size(1512, 846)
        Me.SplitContainer1.SplitterDistance = 117
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 6
        '
        'lbKedadas
        '
        Me.lbKedadas.ContextMenuStrip = Me.cmsKedadas
        Me.lbKedadas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbKedadas.FormattingEnabled = True
        Me.lbKedadas.ItemHeight = 20
        Me.lbKedadas.Location = New System.Drawing.Point(0, 0)
        Me.lbKedadas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lbKedadas.Name = "lbKedadas"
        Me.lbKedadas.Size = New System.Drawing.Size(117, 846)
        Me.lbKedadas.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.lbKedadas, "Lista de Kedadas")
        '
        'cmsKedadas
        '
        Me.cmsKedadas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CambiarFechaToolStripMenuItem, Me.BorrarToolStripMenuItem, Me.AnularKedadaToolStripMenuItem1})
        Me.cmsKedadas.Name = "ContextMenuStrip1"
        Me.cmsKedadas.Size = New System.Drawing.Size(210, 94)
        '
        'CambiarFechaToolStripMenuItem
        '
        Me.CambiarFechaToolStripMenuItem.Name = "CambiarFechaToolStripMenuItem"
        Me.CambiarFechaToolStripMenuItem.Size = New System.Drawing.Size(209, 30)
        Me.CambiarFechaToolStripMenuItem.Text = "Cambiar fecha..."
        '
        'BorrarToolStripMenuItem
        '
        Me.BorrarToolStripMenuItem.Name = "BorrarToolStripMenuItem"
        Me.BorrarToolStripMenuItem.Size = New System.Drawing.Size(209, 30)
        Me.BorrarToolStripMenuItem.Text = "Borrar kedada"
        '
        'AnularKedadaToolStripMenuItem1
        '
        Me.AnularKedadaToolStripMenuItem1.Name = "AnularKedadaToolStripMenuItem1"
        Me.AnularKedadaToolStripMenuItem1.Size = New System.Drawing.Size(209, 30)
        Me.AnularKedadaToolStripMenuItem1.Text = "Anular"
        '
        'bSimpleIGU
        '
        Me.bSimpleIGU.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSimpleIGU.BackColor = System.Drawing.SystemColors.Control
        Me.bSimpleIGU.Location = New System.Drawing.Point(402, 20)
        Me.bSimpleIGU.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bSimpleIGU.Name = "bSimpleIGU"
        Me.bSimpleIGU.Size = New System.Drawing.Size(972, 35)
        Me.bSimpleIGU.TabIndex = 54
        Me.bSimpleIGU.Text = "Interfaz simple"
        Me.bSimpleIGU.UseVisualStyleBackColor = False
        '
        'gTodasPoles
        '
        Me.gTodasPoles.AllowUserToAddRows = False
        Me.gTodasPoles.AllowUserToDeleteRows = False
        Me.gTodasPoles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gTodasPoles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gTodasPoles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OrdenTP, Me.PilotoTP, Me.VRCTP})
        Me.gTodasPoles.GridColor = System.Drawing.SystemColors.Control
        Me.gTodasPoles.Location = New System.Drawing.Point(398, 520)
        Me.gTodasPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gTodasPoles.Name = "gTodasPoles"
        Me.gTodasPoles.ReadOnly = True
        Me.gTodasPoles.Size = New System.Drawing.Size(366, 314)
        Me.gTodasPoles.TabIndex = 45
        Me.ToolTip1.SetToolTip(Me.gTodasPoles, "Las poles ordenadas por tiempo")
        '
        'OrdenTP
        '
        Me.OrdenTP.HeaderText = "Orden"
        Me.OrdenTP.Name = "OrdenTP"
        Me.OrdenTP.ReadOnly = True
        Me.OrdenTP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.OrdenTP.ToolTipText = "Posición"
        Me.OrdenTP.Width = 40
        '
        'PilotoTP
        '
        Me.PilotoTP.HeaderText = "Piloto"
        Me.PilotoTP.Name = "PilotoTP"
        Me.PilotoTP.ReadOnly = True
        Me.PilotoTP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PilotoTP.ToolTipText = "Nombre del piloto"
        '
        'VRCTP
        '
        Me.VRCTP.HeaderText = "Tiempo"
        Me.VRCTP.Name = "VRCTP"
        Me.VRCTP.ReadOnly = True
        Me.VRCTP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.VRCTP.ToolTipText = "Vuelta rápida"
        Me.VRCTP.Width = 60
        '
        'panelFinales
        '
        Me.panelFinales.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelFinales.BackColor = System.Drawing.SystemColors.Control
        Me.panelFinales.Controls.Add(Me.bFinalesGrafico)
        Me.panelFinales.Controls.Add(Me.gFinales)
        Me.panelFinales.Controls.Add(Me.bRellenarFinales)
        Me.panelFinales.Controls.Add(Me.cbFinales)
        Me.panelFinales.Controls.Add(Me.bEliminarFinales)
        Me.panelFinales.Controls.Add(Me.bImportarFinales)
        Me.panelFinales.Controls.Add(Me.bExportarFinales)
        Me.panelFinales.Location = New System.Drawing.Point(770, 478)
        Me.panelFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.panelFinales.Name = "panelFinales"
        Me.panelFinales.Size = New System.Drawing.Size(616, 366)
        Me.panelFinales.TabIndex = 53
        '
        'bFinalesGrafico
        '
        Me.bFinalesGrafico.Image = CType(resources.GetObject("bFinalesGrafico.Image"), System.Drawing.Image)
        Me.bFinalesGrafico.Location = New System.Drawing.Point(195, 6)
        Me.bFinalesGrafico.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bFinalesGrafico.Name = "bFinalesGrafico"
        Me.bFinalesGrafico.Size = New System.Drawing.Size(50, 35)
        Me.bFinalesGrafico.TabIndex = 48
        Me.ToolTip1.SetToolTip(Me.bFinalesGrafico, "Analizador de finales")
        Me.bFinalesGrafico.UseVisualStyleBackColor = True
        '
        'gFinales
        '
        Me.gFinales.AllowUserToAddRows = False
        Me.gFinales.AllowUserToDeleteRows = False
        Me.gFinales.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gFinales.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gFinales.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PilotoFinal, Me.VueltasFinal, Me.VRCFinal, Me.PromedioFinal, Me.PenalizacionFinal, Me.Gasolina})
        Me.gFinales.ContextMenuStrip = Me.cmsCarFinales
        Me.gFinales.GridColor = System.Drawing.SystemColors.Control
        Me.gFinales.Location = New System.Drawing.Point(3, 43)
        Me.gFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gFinales.Name = "gFinales"
        Me.gFinales.Size = New System.Drawing.Size(604, 314)
        Me.gFinales.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.gFinales, "Final")
        '
        'PilotoFinal
        '
        Me.PilotoFinal.FillWeight = 90.0!
        Me.PilotoFinal.HeaderText = "Piloto"
        Me.PilotoFinal.Name = "PilotoFinal"
        Me.PilotoFinal.ReadOnly = True
        Me.PilotoFinal.ToolTipText = "Nombre del piloto"
        Me.PilotoFinal.Width = 90
        '
        'VueltasFinal
        '
        Me.VueltasFinal.FillWeight = 45.0!
        Me.VueltasFinal.HeaderText = "Vueltas"
        Me.VueltasFinal.Name = "VueltasFinal"
        Me.VueltasFinal.ToolTipText = "Total de vueltas realizadas"
        Me.VueltasFinal.Width = 45
        '
        'VRCFinal
        '
        Me.VRCFinal.FillWeight = 45.0!
        Me.VRCFinal.HeaderText = "VRC"
        Me.VRCFinal.Name = "VRCFinal"
        Me.VRCFinal.ToolTipText = "Vuelta rápida en carrera"
        Me.VRCFinal.Width = 45
        '
        'PromedioFinal
        '
        Me.PromedioFinal.FillWeight = 55.0!
        Me.PromedioFinal.HeaderText = "Promedio"
        Me.PromedioFinal.Name = "PromedioFinal"
        Me.PromedioFinal.ToolTipText = "Tiempo promedio por vuelta"
        Me.PromedioFinal.Width = 55
        '
        'PenalizacionFinal
        '
        Me.PenalizacionFinal.FillWeight = 70.0!
        Me.PenalizacionFinal.HeaderText = "Penalización"
        Me.PenalizacionFinal.Name = "PenalizacionFinal"
        Me.PenalizacionFinal.ToolTipText = "Penalizaciones aplicadas: -100X, -8888, -9999"
        Me.PenalizacionFinal.Width = 70
        '
        'Gasolina
        '
        Me.Gasolina.FillWeight = 55.0!
        Me.Gasolina.HeaderText = "Gasolina"
        Me.Gasolina.Name = "Gasolina"
        Me.Gasolina.Width = 55
        '
        'cmsCarFinales
        '
        Me.cmsCarFinales.Name = "cmsCarFinales"
        Me.cmsCarFinales.Size = New System.Drawing.Size(61, 4)
        '
        'bRellenarFinales
        '
        Me.bRellenarFinales.Location = New System.Drawing.Point(254, 5)
        Me.bRellenarFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bRellenarFinales.Name = "bRellenarFinales"
        Me.bRellenarFinales.Size = New System.Drawing.Size(87, 35)
        Me.bRellenarFinales.TabIndex = 46
        Me.bRellenarFinales.Text = "Aleatorio"
        Me.bRellenarFinales.UseVisualStyleBackColor = True
        Me.bRellenarFinales.Visible = False
        '
        'cbFinales
        '
        Me.cbFinales.FormattingEnabled = True
        Me.cbFinales.Location = New System.Drawing.Point(3, 5)
        Me.cbFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbFinales.Name = "cbFinales"
        Me.cbFinales.Size = New System.Drawing.Size(180, 28)
        Me.cbFinales.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me.cbFinales, "Selecciona la final")
        '
        'bEliminarFinales
        '
        Me.bEliminarFinales.Image = CType(resources.GetObject("bEliminarFinales.Image"), System.Drawing.Image)
        Me.bEliminarFinales.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.bEliminarFinales.Location = New System.Drawing.Point(548, 5)
        Me.bEliminarFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bEliminarFinales.Name = "bEliminarFinales"
        Me.bEliminarFinales.Size = New System.Drawing.Size(54, 35)
        Me.bEliminarFinales.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.bEliminarFinales, "Borra las finales")
        Me.bEliminarFinales.UseVisualStyleBackColor = True
        '
        'bImportarFinales
        '
        Me.bImportarFinales.Location = New System.Drawing.Point(453, 5)
        Me.bImportarFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bImportarFinales.Name = "bImportarFinales"
        Me.bImportarFinales.Size = New System.Drawing.Size(86, 35)
        Me.bImportarFinales.TabIndex = 32
        Me.bImportarFinales.Text = "Importar"
        Me.ToolTip1.SetToolTip(Me.bImportarFinales, "Importa los datos de los tiempos y vueltas para esta final")
        Me.bImportarFinales.UseVisualStyleBackColor = True
        '
        'bExportarFinales
        '
        Me.bExportarFinales.Location = New System.Drawing.Point(399, 5)
        Me.bExportarFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bExportarFinales.Name = "bExportarFinales"
        Me.bExportarFinales.Size = New System.Drawing.Size(45, 35)
        Me.bExportarFinales.TabIndex = 38
        Me.bExportarFinales.Text = "E"
        Me.ToolTip1.SetToolTip(Me.bExportarFinales, "Exporta los datos de esta final al PCLAP")
        Me.bExportarFinales.UseVisualStyleBackColor = True
        '
        'panelSemis
        '
        Me.panelSemis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panelSemis.BackColor = System.Drawing.SystemColors.Control
        Me.panelSemis.Controls.Add(Me.bSemisGrafico)
        Me.panelSemis.Controls.Add(Me.bRellenarSemis)
        Me.panelSemis.Controls.Add(Me.bExportarSemis)
        Me.panelSemis.Controls.Add(Me.bImportarSemis)
        Me.panelSemis.Controls.Add(Me.bEliminarSemis)
        Me.panelSemis.Controls.Add(Me.bPrepararFinales)
        Me.panelSemis.Controls.Add(Me.gSemis)
        Me.panelSemis.Controls.Add(Me.cbSemis)
        Me.panelSemis.Location = New System.Drawing.Point(770, 66)
        Me.panelSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.panelSemis.Name = "panelSemis"
        Me.panelSemis.Size = New System.Drawing.Size(616, 412)
        Me.panelSemis.TabIndex = 52
        '
        'bSemisGrafico
        '
        Me.bSemisGrafico.Image = CType(resources.GetObject("bSemisGrafico.Image"), System.Drawing.Image)
        Me.bSemisGrafico.Location = New System.Drawing.Point(195, 8)
        Me.bSemisGrafico.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bSemisGrafico.Name = "bSemisGrafico"
        Me.bSemisGrafico.Size = New System.Drawing.Size(50, 35)
        Me.bSemisGrafico.TabIndex = 49
        Me.ToolTip1.SetToolTip(Me.bSemisGrafico, "Analizador de semis")
        Me.bSemisGrafico.UseVisualStyleBackColor = True
        '
        'bRellenarSemis
        '
        Me.bRellenarSemis.Location = New System.Drawing.Point(254, 9)
        Me.bRellenarSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bRellenarSemis.Name = "bRellenarSemis"
        Me.bRellenarSemis.Size = New System.Drawing.Size(84, 35)
        Me.bRellenarSemis.TabIndex = 43
        Me.bRellenarSemis.Text = "Aleatorio"
        Me.bRellenarSemis.UseVisualStyleBackColor = True
        Me.bRellenarSemis.Visible = False
        '
        'bExportarSemis
        '
        Me.bExportarSemis.Location = New System.Drawing.Point(402, 9)
        Me.bExportarSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bExportarSemis.Name = "bExportarSemis"
        Me.bExportarSemis.Size = New System.Drawing.Size(45, 35)
        Me.bExportarSemis.TabIndex = 37
        Me.bExportarSemis.Text = "E"
        Me.ToolTip1.SetToolTip(Me.bExportarSemis, "Exporta los datos de esta semifinal al PCLAP")
        Me.bExportarSemis.UseVisualStyleBackColor = True
        '
        'bImportarSemis
        '
        Me.bImportarSemis.Location = New System.Drawing.Point(456, 9)
        Me.bImportarSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bImportarSemis.Name = "bImportarSemis"
        Me.bImportarSemis.Size = New System.Drawing.Size(86, 35)
        Me.bImportarSemis.TabIndex = 31
        Me.bImportarSemis.Text = "Importar"
        Me.ToolTip1.SetToolTip(Me.bImportarSemis, "Importa los datos de los tiempos y vueltas para esta semifinal")
        Me.bImportarSemis.UseVisualStyleBackColor = True
        '
        'bEliminarSemis
        '
        Me.bEliminarSemis.Image = CType(resources.GetObject("bEliminarSemis.Image"), System.Drawing.Image)
        Me.bEliminarSemis.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.bEliminarSemis.Location = New System.Drawing.Point(550, 9)
        Me.bEliminarSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bEliminarSemis.Name = "bEliminarSemis"
        Me.bEliminarSemis.Size = New System.Drawing.Size(54, 35)
        Me.bEliminarSemis.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.bEliminarSemis, "Borra las semifinales")
        Me.bEliminarSemis.UseVisualStyleBackColor = True
        '
        'bPrepararFinales
        '
        Me.bPrepararFinales.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bPrepararFinales.Location = New System.Drawing.Point(3, 369)
        Me.bPrepararFinales.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bPrepararFinales.Name = "bPrepararFinales"
        Me.bPrepararFinales.Size = New System.Drawing.Size(604, 35)
        Me.bPrepararFinales.TabIndex = 16
        Me.bPrepararFinales.Text = "Preparar Finales"
        Me.ToolTip1.SetToolTip(Me.bPrepararFinales, "Pulsa para preparar las finales a partir de los datos de las semifinales")
        Me.bPrepararFinales.UseVisualStyleBackColor = True
        '
        'gSemis
        '
        Me.gSemis.AllowUserToAddRows = False
        Me.gSemis.AllowUserToDeleteRows = False
        Me.gSemis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gSemis.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gSemis.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PilotoSemi, Me.VueltasSemi, Me.VRCSemi, Me.PromedioSemi, Me.PenalizacionSemi, Me.GasolinaSemi})
        Me.gSemis.ContextMenuStrip = Me.cmsCarrSemis
        Me.gSemis.GridColor = System.Drawing.SystemColors.Control
        Me.gSemis.Location = New System.Drawing.Point(3, 51)
        Me.gSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gSemis.Name = "gSemis"
        Me.gSemis.Size = New System.Drawing.Size(604, 314)
        Me.gSemis.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.gSemis, "Semifinal")
        '
        'PilotoSemi
        '
        Me.PilotoSemi.FillWeight = 90.0!
        Me.PilotoSemi.HeaderText = "Piloto"
        Me.PilotoSemi.Name = "PilotoSemi"
        Me.PilotoSemi.ReadOnly = True
        Me.PilotoSemi.ToolTipText = "Nombre del piloto"
        Me.PilotoSemi.Width = 90
        '
        'VueltasSemi
        '
        Me.VueltasSemi.FillWeight = 45.0!
        Me.VueltasSemi.HeaderText = "Vueltas"
        Me.VueltasSemi.Name = "VueltasSemi"
        Me.VueltasSemi.ToolTipText = "Total de vueltas realizadas"
        Me.VueltasSemi.Width = 45
        '
        'VRCSemi
        '
        Me.VRCSemi.FillWeight = 45.0!
        Me.VRCSemi.HeaderText = "VRC"
        Me.VRCSemi.Name = "VRCSemi"
        Me.VRCSemi.ToolTipText = "Vuelta rápida en carrera"
        Me.VRCSemi.Width = 45
        '
        'PromedioSemi
        '
        Me.PromedioSemi.FillWeight = 55.0!
        Me.PromedioSemi.HeaderText = "Promedio"
        Me.PromedioSemi.Name = "PromedioSemi"
        Me.PromedioSemi.ToolTipText = "Tiempo promedio por vuelta"
        Me.PromedioSemi.Width = 55
        '
        'PenalizacionSemi
        '
        Me.PenalizacionSemi.FillWeight = 70.0!
        Me.PenalizacionSemi.HeaderText = "Penalización"
        Me.PenalizacionSemi.Name = "PenalizacionSemi"
        Me.PenalizacionSemi.ToolTipText = "Penalizaciones aplicadas: -100X, -8888, -9999"
        Me.PenalizacionSemi.Width = 70
        '
        'GasolinaSemi
        '
        Me.GasolinaSemi.FillWeight = 55.0!
        Me.GasolinaSemi.HeaderText = "Gasolina"
        Me.GasolinaSemi.Name = "GasolinaSemi"
        Me.GasolinaSemi.Width = 55
        '
        'cmsCarrSemis
        '
        Me.cmsCarrSemis.Name = "cmsCarreras"
        Me.cmsCarrSemis.Size = New System.Drawing.Size(61, 4)
        '
        'cbSemis
        '
        Me.cbSemis.FormattingEnabled = True
        Me.cbSemis.Location = New System.Drawing.Point(3, 9)
        Me.cbSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbSemis.Name = "cbSemis"
        Me.cbSemis.Size = New System.Drawing.Size(180, 28)
        Me.cbSemis.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.cbSemis, "Selecciona la semifinal")
        '
        'panelPoles
        '
        Me.panelPoles.BackColor = System.Drawing.SystemColors.Control
        Me.panelPoles.Controls.Add(Me.Button1)
        Me.panelPoles.Controls.Add(Me.bExportarPoles)
        Me.panelPoles.Controls.Add(Me.bImportarPoles)
        Me.panelPoles.Controls.Add(Me.bEliminarPoles)
        Me.panelPoles.Controls.Add(Me.bPrepararSemis)
        Me.panelPoles.Controls.Add(Me.cbPoles)
        Me.panelPoles.Controls.Add(Me.gPoles)
        Me.panelPoles.Location = New System.Drawing.Point(394, 66)
        Me.panelPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.panelPoles.Name = "panelPoles"
        Me.panelPoles.Size = New System.Drawing.Size(374, 414)
        Me.panelPoles.TabIndex = 51
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(111, 9)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 35)
        Me.Button1.TabIndex = 50
        Me.ToolTip1.SetToolTip(Me.Button1, "Analizador de semis")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'bExportarPoles
        '
        Me.bExportarPoles.Location = New System.Drawing.Point(170, 9)
        Me.bExportarPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bExportarPoles.Name = "bExportarPoles"
        Me.bExportarPoles.Size = New System.Drawing.Size(45, 35)
        Me.bExportarPoles.TabIndex = 36
        Me.bExportarPoles.Text = "E"
        Me.ToolTip1.SetToolTip(Me.bExportarPoles, "Exporta los datos de esta pole al PCLAP")
        Me.bExportarPoles.UseVisualStyleBackColor = True
        '
        'bImportarPoles
        '
        Me.bImportarPoles.Location = New System.Drawing.Point(220, 9)
        Me.bImportarPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bImportarPoles.Name = "bImportarPoles"
        Me.bImportarPoles.Size = New System.Drawing.Size(86, 35)
        Me.bImportarPoles.TabIndex = 30
        Me.bImportarPoles.Text = "Importar"
        Me.ToolTip1.SetToolTip(Me.bImportarPoles, "Importa los datos de los tiempos y vueltas para esta pole")
        Me.bImportarPoles.UseVisualStyleBackColor = True
        '
        'bEliminarPoles
        '
        Me.bEliminarPoles.Image = CType(resources.GetObject("bEliminarPoles.Image"), System.Drawing.Image)
        Me.bEliminarPoles.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.bEliminarPoles.Location = New System.Drawing.Point(315, 9)
        Me.bEliminarPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bEliminarPoles.Name = "bEliminarPoles"
        Me.bEliminarPoles.Size = New System.Drawing.Size(52, 35)
        Me.bEliminarPoles.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me.bEliminarPoles, "Borra las poles")
        Me.bEliminarPoles.UseVisualStyleBackColor = True
        '
        'bPrepararSemis
        '
        Me.bPrepararSemis.Location = New System.Drawing.Point(3, 368)
        Me.bPrepararSemis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bPrepararSemis.Name = "bPrepararSemis"
        Me.bPrepararSemis.Size = New System.Drawing.Size(364, 35)
        Me.bPrepararSemis.TabIndex = 13
        Me.bPrepararSemis.Text = "Preparar Semis"
        Me.ToolTip1.SetToolTip(Me.bPrepararSemis, "Pulsa para preparar las semifinales a partir de los datos de las poles o directam" & _
                "ente de la lista de corredores")
        Me.bPrepararSemis.UseVisualStyleBackColor = True
        '
        'cbPoles
        '
        Me.cbPoles.FormattingEnabled = True
        Me.cbPoles.Location = New System.Drawing.Point(4, 9)
        Me.cbPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbPoles.Name = "cbPoles"
        Me.cbPoles.Size = New System.Drawing.Size(100, 28)
        Me.cbPoles.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.cbPoles, "Selecciona la pole")
        '
        'gPoles
        '
        Me.gPoles.AllowUserToAddRows = False
        Me.gPoles.AllowUserToDeleteRows = False
        Me.gPoles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gPoles.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PilotoPole, Me.VRCPole})
        Me.gPoles.GridColor = System.Drawing.SystemColors.Control
        Me.gPoles.Location = New System.Drawing.Point(3, 51)
        Me.gPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gPoles.Name = "gPoles"
        Me.gPoles.Size = New System.Drawing.Size(366, 314)
        Me.gPoles.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.gPoles, "Pole")
        '
        'PilotoPole
        '
        Me.PilotoPole.HeaderText = "Piloto"
        Me.PilotoPole.Name = "PilotoPole"
        Me.PilotoPole.ReadOnly = True
        Me.PilotoPole.ToolTipText = "Nombre del piloto"
        '
        'VRCPole
        '
        Me.VRCPole.HeaderText = "Vuelta ràpida"
        Me.VRCPole.Name = "VRCPole"
        Me.VRCPole.ToolTipText = "Vuelta ràpida"
        '
        'panelPilotos
        '
        Me.panelPilotos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.panelPilotos.BackColor = System.Drawing.SystemColors.Control
        Me.panelPilotos.Controls.Add(Me.bBajarPiloto)
        Me.panelPilotos.Controls.Add(Me.bSubirPiloto)
        Me.panelPilotos.Controls.Add(Me.bAñadirCorreCon)
        Me.panelPilotos.Controls.Add(Me.cbCoche)
        Me.panelPilotos.Controls.Add(Me.cbPiloto)
        Me.panelPilotos.Controls.Add(Me.lPilotos)
        Me.panelPilotos.Controls.Add(Me.bPrepararPoles)
        Me.panelPilotos.Controls.Add(Me.gCorreCon)
        Me.panelPilotos.Location = New System.Drawing.Point(0, 66)
        Me.panelPilotos.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.panelPilotos.Name = "panelPilotos"
        Me.panelPilotos.Size = New System.Drawing.Size(394, 768)
        Me.panelPilotos.TabIndex = 50
        '
        'bBajarPiloto
        '
        Me.bBajarPiloto.Location = New System.Drawing.Point(368, 291)
        Me.bBajarPiloto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bBajarPiloto.Name = "bBajarPiloto"
        Me.bBajarPiloto.Size = New System.Drawing.Size(26, 229)
        Me.bBajarPiloto.TabIndex = 40
        Me.bBajarPiloto.Text = "˅"
        Me.ToolTip1.SetToolTip(Me.bBajarPiloto, "Baja el piloto seleccionado en la lista de pilotos")
        Me.bBajarPiloto.UseVisualStyleBackColor = True
        '
        'bSubirPiloto
        '
        Me.bSubirPiloto.Location = New System.Drawing.Point(368, 58)
        Me.bSubirPiloto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bSubirPiloto.Name = "bSubirPiloto"
        Me.bSubirPiloto.Size = New System.Drawing.Size(26, 229)
        Me.bSubirPiloto.TabIndex = 39
        Me.bSubirPiloto.Text = "˄"
        Me.ToolTip1.SetToolTip(Me.bSubirPiloto, "Sube el piloto seleccionado en la lista de pilotos")
        Me.bSubirPiloto.UseVisualStyleBackColor = True
        '
        'bAñadirCorreCon
        '
        Me.bAñadirCorreCon.Enabled = False
        Me.bAñadirCorreCon.Location = New System.Drawing.Point(3, 9)
        Me.bAñadirCorreCon.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bAñadirCorreCon.Name = "bAñadirCorreCon"
        Me.bAñadirCorreCon.Size = New System.Drawing.Size(51, 35)
        Me.bAñadirCorreCon.TabIndex = 26
        Me.bAñadirCorreCon.Text = "+"
        Me.ToolTip1.SetToolTip(Me.bAñadirCorreCon, "Pulsa para añadir el piloto con el coche a la lista de corredores")
        Me.bAñadirCorreCon.UseVisualStyleBackColor = True
        '
        'cbCoche
        '
        Me.cbCoche.FormattingEnabled = True
        Me.cbCoche.Location = New System.Drawing.Point(228, 9)
        Me.cbCoche.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbCoche.Name = "cbCoche"
        Me.cbCoche.Size = New System.Drawing.Size(136, 28)
        Me.cbCoche.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.cbCoche, "Escoge el coche con el que va a correr el piloto")
        '
        'cbPiloto
        '
        Me.cbPiloto.FormattingEnabled = True
        Me.cbPiloto.Location = New System.Drawing.Point(63, 9)
        Me.cbPiloto.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbPiloto.Name = "cbPiloto"
        Me.cbPiloto.Size = New System.Drawing.Size(154, 28)
        Me.cbPiloto.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.cbPiloto, "Escoge el piloto que va a a correr. Dorsal O2 separado por coma. Ejemplo: RAYO,8")
        '
        'lPilotos
        '
        Me.lPilotos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lPilotos.Location = New System.Drawing.Point(0, 703)
        Me.lPilotos.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lPilotos.Name = "lPilotos"
        Me.lPilotos.Size = New System.Drawing.Size(394, 29)
        Me.lPilotos.TabIndex = 41
        Me.lPilotos.Text = "0 pilotos"
        Me.lPilotos.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bPrepararPoles
        '
        Me.bPrepararPoles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bPrepararPoles.Location = New System.Drawing.Point(0, 732)
        Me.bPrepararPoles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bPrepararPoles.Name = "bPrepararPoles"
        Me.bPrepararPoles.Size = New System.Drawing.Size(394, 35)
        Me.bPrepararPoles.TabIndex = 10
        Me.bPrepararPoles.Text = "Preparar Poles"
        Me.ToolTip1.SetToolTip(Me.bPrepararPoles, "Pulsa para preparar las poles a partir de la lista de pilotos")
        Me.bPrepararPoles.UseVisualStyleBackColor = True
        '
        'gCorreCon
        '
        Me.gCorreCon.AllowUserToAddRows = False
        Me.gCorreCon.AllowUserToDeleteRows = False
        Me.gCorreCon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gCorreCon.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gCorreCon.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Piloto, Me.Coche})
        Me.gCorreCon.ContextMenuStrip = Me.cmsPilotos
        Me.gCorreCon.GridColor = System.Drawing.SystemColors.Control
        Me.gCorreCon.Location = New System.Drawing.Point(3, 51)
        Me.gCorreCon.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gCorreCon.MultiSelect = False
        Me.gCorreCon.Name = "gCorreCon"
        Me.gCorreCon.ReadOnly = True
        Me.gCorreCon.Size = New System.Drawing.Size(364, 641)
        Me.gCorreCon.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.gCorreCon, "Corredores de la kedada con sus coches")
        '
        'Piloto
        '
        Me.Piloto.HeaderText = "Piloto"
        Me.Piloto.Name = "Piloto"
        Me.Piloto.ReadOnly = True
        Me.Piloto.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Piloto.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Piloto.ToolTipText = "Nombre del piloto"
        '
        'Coche
        '
        Me.Coche.HeaderText = "Coche"
        Me.Coche.Name = "Coche"
        Me.Coche.ReadOnly = True
        Me.Coche.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Coche.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Coche.ToolTipText = "Nombre del coche"
        '
        'cmsPilotos
        '
        Me.cmsPilotos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CambiarNombreToolStripMenuItem, Me.CambiarCocheToolStripMenuItem, Me.CambiarDorsalToolStripMenuItem})
        Me.cmsPilotos.Name = "cmsPilotos"
        Me.cmsPilotos.Size = New System.Drawing.Size(222, 94)
        '
        'CambiarNombreToolStripMenuItem
        '
        Me.CambiarNombreToolStripMenuItem.Name = "CambiarNombreToolStripMenuItem"
        Me.CambiarNombreToolStripMenuItem.Size = New System.Drawing.Size(221, 30)
        Me.CambiarNombreToolStripMenuItem.Text = "Cambiar &Nombre"
        '
        'CambiarCocheToolStripMenuItem
        '
        Me.CambiarCocheToolStripMenuItem.Name = "CambiarCocheToolStripMenuItem"
        Me.CambiarCocheToolStripMenuItem.Size = New System.Drawing.Size(221, 30)
        Me.CambiarCocheToolStripMenuItem.Text = "Cambiar &Coche"
        '
        'CambiarDorsalToolStripMenuItem
        '
        Me.CambiarDorsalToolStripMenuItem.Name = "CambiarDorsalToolStripMenuItem"
        Me.CambiarDorsalToolStripMenuItem.Size = New System.Drawing.Size(221, 30)
        Me.CambiarDorsalToolStripMenuItem.Text = "Cambiar &Dorsal"
        '
        'tbKedada
        '
        Me.tbKedada.BackColor = System.Drawing.SystemColors.Window
        Me.tbKedada.Location = New System.Drawing.Point(4, 23)
        Me.tbKedada.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.tbKedada.Name = "tbKedada"
        Me.tbKedada.Size = New System.Drawing.Size(50, 26)
        Me.tbKedada.TabIndex = 23
        Me.tbKedada.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.tbKedada, "Número de kedada")
        '
        'lNombreKedada
        '
        Me.lNombreKedada.AutoSize = True
        Me.lNombreKedada.Location = New System.Drawing.Point(51, 26)
        Me.lNombreKedada.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lNombreKedada.Name = "lNombreKedada"
        Me.lNombreKedada.Size = New System.Drawing.Size(269, 20)
        Me.lNombreKedada.TabIndex = 8
        Me.lNombreKedada.Text = "ª KEDADA - por Rayo -  04/06/2010"
        '
        'CargartodaLaListaDePilotosToolStripMenuItem
        '
        Me.CargartodaLaListaDePilotosToolStripMenuItem.Name = "CargartodaLaListaDePilotosToolStripMenuItem"
        Me.CargartodaLaListaDePilotosToolStripMenuItem.Size = New System.Drawing.Size(439, 30)
        Me.CargartodaLaListaDePilotosToolStripMenuItem.Text = "Cargar &toda la lista de pilotos"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(436, 6)
        '
        'fCarreraSlot
        '
        Me.AcceptButton = Me.bAñadirCorreCon
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1512, 911)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "fCarreraSlot"
        Me.Text = "CarreraSlot -"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.cmsKedadas.ResumeLayout(False)
        CType(Me.gTodasPoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelFinales.ResumeLayout(False)
        CType(Me.gFinales, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelSemis.ResumeLayout(False)
        CType(Me.gSemis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelPoles.ResumeLayout(False)
        CType(Me.gPoles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelPilotos.ResumeLayout(False)
        CType(Me.gCorreCon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsPilotos.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
