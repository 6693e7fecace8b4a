<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fAnalizadorDeCarreras
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Class-level Dim makes these fields Private, yet every Partial declaration of
    ''' fAnalizadorDeCarreras can reach them; InitializeComponent does not set any of them.
    ''' </summary>
    Dim conexión As OleDb.OleDbConnection
    Dim rutaPCLC As String
    Dim carreraAMostrar As clCarreraSlot.logica.Carrera
    Dim comp As clCarreraSlot.logica.Competicion
    Dim ds As DataSet
    Dim directorioASalvar As String
    Dim nombreArchivoSalvado As String

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' disposing is False on a finalizer call, so the container is only touched on an
            ' explicit Dispose; the Nothing check covers Dispose before InitializeComponent runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base Form still disposes even if the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAnalizadorDeCarreras))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dbgCarreras = New System.Windows.Forms.DataGridView()
        Me.dbgVueltas = New System.Windows.Forms.DataGridView()
        Me.dbgDetalles = New System.Windows.Forms.DataGridView()
        Me.bSalir = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.bRegaladas = New System.Windows.Forms.Button()
        Me.bDemasiadoRápidas = New System.Windows.Forms.Button()
        Me.bEstadísticas = New System.Windows.Forms.Button()
        Me.bTiempoPosición = New System.Windows.Forms.Button()
        Me.bPosiciones = New System.Windows.Forms.Button()
        Me.bTiemposConPit = New System.Windows.Forms.Button()
        Me.bTiemposSinPit = New System.Windows.Forms.Button()
        Me.bRápidas = New System.Windows.Forms.Button()
        Me.bSospechosas = New System.Windows.Forms.Button()
        Me.DifTiempos = New System.Windows.Forms.Button()
        Me.bReplicador = New System.Windows.Forms.Button()
        Me.bJuntarTiempoTotal = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.bJuntarCarreras = New System.Windows.Forms.Button()
        Me.bTodo = New System.Windows.Forms.Button()
        Me.bRepostajes2 = New System.Windows.Forms.Button()
        Me.bRepostajes1 = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dbgCarreras, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbgVueltas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbgDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dbgCarreras)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dbgVueltas)
        Me.SplitContainer1.Panel2.Controls.Add(Me.dbgDetalles)
        Me.SplitContainer1.Size = New System.Drawing.Size(1177, 676)
        Me.SplitContainer1.SplitterDistance = 356
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 5
        '
        'dbgCarreras
        '
        Me.dbgCarreras.AllowUserToAddRows = False
        Me.dbgCarreras.AllowUserToDeleteRows = False
        Me.dbgCarreras.AllowUserToResizeColumns = False
        Me.dbgCarreras.AllowUserToResizeRows = False
        Me.dbgCarreras.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dbgCarreras.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dbgCarreras.Location = New System.Drawing.Point(0, 0)
        Me.dbgCarreras.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dbgCarreras.Name = "dbgCarreras"
        Me.dbgCarreras.ReadOnly = True
        Me.dbgCarreras.Size = New System.Drawing.Size(356, 676)
        Me.dbgCarreras.TabIndex = 2
        '
        'dbgVueltas
        '
        Me.dbgVueltas.AllowUserToAddRows = False
        Me.dbgVueltas.AllowUserToDeleteRows = False
        Me.dbgVueltas.AllowUserToResizeColumns = False
        Me.dbgVueltas.AllowUserToResizeRows = False
        Me.dbgVueltas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dbgVueltas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dbgVueltas.Location = New System.Drawing.Point(3, 298)
        Me.dbgVueltas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dbgVueltas.Name = "dbgVueltas"
        Me.dbgVueltas.ReadOnly = True
        Me.dbgVueltas.Size = New System.Drawing.Size(806, 378)
        Me.dbgVueltas.TabIndex = 7
        '
        'dbgDetalles
        '
        Me.dbgDetalles.AllowUserToAddRows = False
        Me.dbgDetalles.AllowUserToDeleteRows = False
        Me.dbgDetalles.AllowUserToResizeColumns = False
        Me.dbgDetalles.AllowUserToResizeRows = False
        Me.dbgDetalles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dbgDetalles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dbgDetalles.Location = New System.Drawing.Point(3, 5)
        Me.dbgDetalles.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.dbgDetalles.Name = "dbgDetalles"
        Me.dbgDetalles.ReadOnly = True
        Me.dbgDetalles.Size = New System.Drawing.Size(806, 285)
        Me.dbgDetalles.TabIndex = 5
        '
        'bSalir
        '
        Me.bSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSalir.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bSalir.Location = New System.Drawing.Point(1187, 626)
        Me.bSalir.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bSalir.Name = "bSalir"
        Me.bSalir.Size = New System.Drawing.Size(141, 35)
        Me.bSalir.TabIndex = 4
        Me.bSalir.Text = "Salir"
        Me.ToolTip1.SetToolTip(Me.bSalir, "¿Tu qué crees?")
        Me.bSalir.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(1185, 317)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(141, 35)
        Me.Button1.TabIndex = 35
        Me.Button1.Text = "Tiempo Total"
        Me.ToolTip1.SetToolTip(Me.Button1, "Gráfico del total de tiempo por vuelta")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'bRegaladas
        '
        Me.bRegaladas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bRegaladas.Location = New System.Drawing.Point(1185, 183)
        Me.bRegaladas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bRegaladas.Name = "bRegaladas"
        Me.bRegaladas.Size = New System.Drawing.Size(141, 35)
        Me.bRegaladas.TabIndex = 34
        Me.bRegaladas.Text = "No contadas?"
        Me.ToolTip1.SetToolTip(Me.bRegaladas, "Busca las vueltas muy lentas (tiempo > media*2)")
        Me.bRegaladas.UseVisualStyleBackColor = True
        '
        'bDemasiadoRápidas
        '
        Me.bDemasiadoRápidas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bDemasiadoRápidas.Location = New System.Drawing.Point(1185, 49)
        Me.bDemasiadoRápidas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bDemasiadoRápidas.Name = "bDemasiadoRápidas"
        Me.bDemasiadoRápidas.Size = New System.Drawing.Size(141, 35)
        Me.bDemasiadoRápidas.TabIndex = 33
        Me.bDemasiadoRápidas.Text = "D.Rápidas"
        Me.ToolTip1.SetToolTip(Me.bDemasiadoRápidas, "Busca la vueltas demasiado rápidas (tiempo < media - desviación estándar)")
        Me.bDemasiadoRápidas.UseVisualStyleBackColor = True
        '
        'bEstadísticas
        '
        Me.bEstadísticas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bEstadísticas.Location = New System.Drawing.Point(1187, 5)
        Me.bEstadísticas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bEstadísticas.Name = "bEstadísticas"
        Me.bEstadísticas.Size = New System.Drawing.Size(140, 35)
        Me.bEstadísticas.TabIndex = 32
        Me.bEstadísticas.Text = "Estadísticas"
        Me.ToolTip1.SetToolTip(Me.bEstadísticas, "Cálculo de información estadística de la carrera seleccionada")
        Me.bEstadísticas.UseVisualStyleBackColor = True
        '
        'bTiempoPosición
        '
        Me.bTiempoPosición.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bTiempoPosición.Location = New System.Drawing.Point(1187, 447)
        Me.bTiempoPosición.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bTiempoPosición.Name = "bTiempoPosición"
        Me.bTiempoPosición.Size = New System.Drawing.Size(140, 35)
        Me.bTiempoPosición.TabIndex = 31
        Me.bTiempoPosición.Text = "Posición-Tiempo"
        Me.ToolTip1.SetToolTip(Me.bTiempoPosición, "Gráfico de la posición y el tiempo en cada vuelta")
        Me.bTiempoPosición.UseVisualStyleBackColor = True
        '
        'bPosiciones
        '
        Me.bPosiciones.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bPosiciones.Location = New System.Drawing.Point(1185, 402)
        Me.bPosiciones.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bPosiciones.Name = "bPosiciones"
        Me.bPosiciones.Size = New System.Drawing.Size(141, 35)
        Me.bPosiciones.TabIndex = 30
        Me.bPosiciones.Text = "Posiciones"
        Me.ToolTip1.SetToolTip(Me.bPosiciones, "Gráfico de las posiciones en cada vuelta")
        Me.bPosiciones.UseVisualStyleBackColor = True
        '
        'bTiemposConPit
        '
        Me.bTiemposConPit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bTiemposConPit.Location = New System.Drawing.Point(1185, 272)
        Me.bTiemposConPit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bTiemposConPit.Name = "bTiemposConPit"
        Me.bTiemposConPit.Size = New System.Drawing.Size(141, 35)
        Me.bTiemposConPit.TabIndex = 29
        Me.bTiemposConPit.Text = "Tiempos con Pit"
        Me.ToolTip1.SetToolTip(Me.bTiemposConPit, "Gráfico de tiempos")
        Me.bTiemposConPit.UseVisualStyleBackColor = True
        '
        'bTiemposSinPit
        '
        Me.bTiemposSinPit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bTiemposSinPit.Location = New System.Drawing.Point(1185, 228)
        Me.bTiemposSinPit.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bTiemposSinPit.Name = "bTiemposSinPit"
        Me.bTiemposSinPit.Size = New System.Drawing.Size(141, 35)
        Me.bTiemposSinPit.TabIndex = 28
        Me.bTiemposSinPit.Text = "Tiempos sin Pit"
        Me.ToolTip1.SetToolTip(Me.bTiemposSinPit, "Gráfico de tiempos eliminando el tiempo perdido en el pitlane")
        Me.bTiemposSinPit.UseVisualStyleBackColor = True
        '
        'bRápidas
        '
        Me.bRápidas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bRápidas.Location = New System.Drawing.Point(1185, 94)
        Me.bRápidas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bRápidas.Name = "bRápidas"
        Me.bRápidas.Size = New System.Drawing.Size(141, 35)
        Me.bRápidas.TabIndex = 27
        Me.bRápidas.Text = "Rápidas"
        Me.ToolTip1.SetToolTip(Me.bRápidas, "Busca las vueltas rápidas de los pilotos (BestLap=1)")
        Me.bRápidas.UseVisualStyleBackColor = True
        '
        'bSospechosas
        '
        Me.bSospechosas.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSospechosas.Location = New System.Drawing.Point(1185, 138)
        Me.bSospechosas.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bSospechosas.Name = "bSospechosas"
        Me.bSospechosas.Size = New System.Drawing.Size(141, 35)
        Me.bSospechosas.TabIndex = 26
        Me.bSospechosas.Text = "Sospechosas"
        Me.ToolTip1.SetToolTip(Me.bSospechosas, "Busca las vueltas sospechosas según el PCLAP (BestLap=3)")
        Me.bSospechosas.UseVisualStyleBackColor = True
        '
        'DifTiempos
        '
        Me.DifTiempos.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DifTiempos.Location = New System.Drawing.Point(1187, 360)
        Me.DifTiempos.Name = "DifTiempos"
        Me.DifTiempos.Size = New System.Drawing.Size(139, 34)
        Me.DifTiempos.TabIndex = 43
        Me.DifTiempos.Text = "Diferencia tº"
        Me.DifTiempos.UseVisualStyleBackColor = True
        '
        'bReplicador
        '
        Me.bReplicador.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bReplicador.Location = New System.Drawing.Point(1187, 578)
        Me.bReplicador.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bReplicador.Name = "bReplicador"
        Me.bReplicador.Size = New System.Drawing.Size(140, 35)
        Me.bReplicador.TabIndex = 42
        Me.bReplicador.Text = "Visor"
        Me.bReplicador.UseVisualStyleBackColor = True
        '
        'bJuntarTiempoTotal
        '
        Me.bJuntarTiempoTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bJuntarTiempoTotal.Location = New System.Drawing.Point(1326, 317)
        Me.bJuntarTiempoTotal.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bJuntarTiempoTotal.Name = "bJuntarTiempoTotal"
        Me.bJuntarTiempoTotal.Size = New System.Drawing.Size(36, 35)
        Me.bJuntarTiempoTotal.TabIndex = 41
        Me.bJuntarTiempoTotal.Text = "Juntar carreras"
        Me.bJuntarTiempoTotal.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(1326, 533)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(36, 35)
        Me.Button2.TabIndex = 40
        Me.Button2.Text = "Juntar carreras"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'bJuntarCarreras
        '
        Me.bJuntarCarreras.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bJuntarCarreras.Location = New System.Drawing.Point(1326, 402)
        Me.bJuntarCarreras.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bJuntarCarreras.Name = "bJuntarCarreras"
        Me.bJuntarCarreras.Size = New System.Drawing.Size(36, 35)
        Me.bJuntarCarreras.TabIndex = 39
        Me.bJuntarCarreras.Text = "Juntar carreras"
        Me.bJuntarCarreras.UseVisualStyleBackColor = True
        '
        'bTodo
        '
        Me.bTodo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bTodo.Location = New System.Drawing.Point(1187, 533)
        Me.bTodo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bTodo.Name = "bTodo"
        Me.bTodo.Size = New System.Drawing.Size(140, 35)
        Me.bTodo.TabIndex = 38
        Me.bTodo.Text = "Todo"
        Me.bTodo.UseVisualStyleBackColor = True
        '
        'bRepostajes2
        '
        Me.bRepostajes2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bRepostajes2.Location = New System.Drawing.Point(1254, 491)
        Me.bRepostajes2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bRepostajes2.Name = "bRepostajes2"
        Me.bRepostajes2.Size = New System.Drawing.Size(72, 32)
        Me.bRepostajes2.TabIndex = 37
        Me.bRepostajes2.Text = "Fuel"
        Me.bRepostajes2.UseVisualStyleBackColor = True
        '
        'bRepostajes1
        '
        Me.bRepostajes1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bRepostajes1.Location = New System.Drawing.Point(1185, 491)
        Me.bRepostajes1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.bRepostajes1.Name = "bRepostajes1"
        Me.bRepostajes1.Size = New System.Drawing.Size(72, 32)
        Me.bRepostajes1.TabIndex = 36
        Me.bRepostajes1.Text = "Repos"
        Me.bRepostajes1.UseVisualStyleBackColor = True
        '
        'fAnalizadorDeCarreras
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1370, 675)
        Me.Controls.Add(Me.DifTiempos)
        Me.Controls.Add(Me.bReplicador)
        Me.Controls.Add(Me.bSalir)
        Me.Controls.Add(Me.bJuntarTiempoTotal)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.bJuntarCarreras)
        Me.Controls.Add(Me.bTodo)
        Me.Controls.Add(Me.bRepostajes2)
        Me.Controls.Add(Me.bRepostajes1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.bRegaladas)
        Me.Controls.Add(Me.bDemasiadoRápidas)
        Me.Controls.Add(Me.bEstadísticas)
        Me.Controls.Add(Me.bTiempoPosición)
        Me.Controls.Add(Me.bPosiciones)
        Me.Controls.Add(Me.bTiemposConPit)
        Me.Controls.Add(Me.bTiemposSinPit)
        Me.Controls.Add(Me.bRápidas)
        Me.Controls.Add(Me.bSospechosas)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "fAnalizadorDeCarreras"
        Me.Text = "Analizador de Carreras"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dbgCarreras, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbgVueltas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbgDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these fields, and assigning a new instance moves
    ''' those handlers to it.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' Docked Fill inside Panel1, so its width tracks the splitter; SplitterDistance 356 matches
    ''' its initial width of 356.
    ''' </summary>
    Friend WithEvents dbgCarreras As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Anchored only top, left and right, so it keeps its 285-pixel height when the form grows,
    ''' leaving the extra height to dbgVueltas.
    ''' </summary>
    Friend WithEvents dbgDetalles As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' With DialogResult OK, clicking this button closes the form and returns OK when it is shown
    ''' through ShowDialog, with no Click handler needed.
    ''' </summary>
    Friend WithEvents bSalir As System.Windows.Forms.Button
    ''' <summary>
    ''' Placed at y 298, just below dbgDetalles (5 + 285). It is anchored on all four sides, so it
    ''' stretches both ways with Panel2.
    ''' </summary>
    Friend WithEvents dbgVueltas As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Created with Me.components as its container, so components.Dispose releases it; the other
    ''' controls are released through the form's Controls collection.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents DifTiempos As System.Windows.Forms.Button
    Friend WithEvents bReplicador As System.Windows.Forms.Button
    ''' <summary>
    ''' This and the next two 36-pixel buttons sit at x 1326, on the same rows as Button1 (317),
    ''' bTodo (533) and bPosiciones (402).
    ''' </summary>
    Friend WithEvents bJuntarTiempoTotal As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents bJuntarCarreras As System.Windows.Forms.Button
    Friend WithEvents bTodo As System.Windows.Forms.Button
    ''' <summary>
    ''' Shares row 491 with bRepostajes1. Each is 72 pixels wide, together spanning the column the
    ''' other buttons use.
    ''' </summary>
    Friend WithEvents bRepostajes2 As System.Windows.Forms.Button
    Friend WithEvents bRepostajes1 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents bRegaladas As System.Windows.Forms.Button
    Friend WithEvents bDemasiadoRápidas As System.Windows.Forms.Button
    Friend WithEvents bEstadísticas As System.Windows.Forms.Button
    Friend WithEvents bTiempoPosición As System.Windows.Forms.Button
    Friend WithEvents bPosiciones As System.Windows.Forms.Button
    Friend WithEvents bTiemposConPit As System.Windows.Forms.Button
    Friend WithEvents bTiemposSinPit As System.Windows.Forms.Button
    Friend WithEvents bRápidas As System.Windows.Forms.Button
    Friend WithEvents bSospechosas As System.Windows.Forms.Button

End Class
