<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimpleIGU
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SimpleIGU))
        Me.gCarrera = New System.Windows.Forms.DataGridView()
        Me.PilotoSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VueltasSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VRCSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PromedioSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PenalizacionSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GasolinaSemi = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.bSiguiente = New System.Windows.Forms.Button()
        Me.lDescripción = New System.Windows.Forms.Label()
        Me.bAnterior = New System.Windows.Forms.Button()
        CType(Me.gCarrera, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gCarrera
        '
        Me.gCarrera.AllowUserToAddRows = False
        Me.gCarrera.AllowUserToDeleteRows = False
        Me.gCarrera.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gCarrera.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gCarrera.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PilotoSemi, Me.VueltasSemi, Me.VRCSemi, Me.PromedioSemi, Me.PenalizacionSemi, Me.GasolinaSemi})
        Me.gCarrera.GridColor = System.Drawing.SystemColors.Control
        Me.gCarrera.Location = New System.Drawing.Point(13, 69)
        Me.gCarrera.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.gCarrera.Name = "gCarrera"
        Me.gCarrera.Size = New System.Drawing.Size(598, 314)
        Me.gCarrera.TabIndex = 16
        '
        'PilotoSemi
        '
        Me.PilotoSemi.FillWeight = 90.0!
        Me.PilotoSemi.HeaderText = "Piloto"
        Me.PilotoSemi.Name = "PilotoSemi"
        Me.PilotoSemi.ReadOnly = True
        Me.PilotoSemi.ToolTipText = "Nombre del piloto"
        Me.PilotoSemi.Width = 150
        '
        'VueltasSemi
        '
        Me.VueltasSemi.FillWeight = 45.0!
        Me.VueltasSemi.HeaderText = "Vueltas"
        Me.VueltasSemi.Name = "VueltasSemi"
        Me.VueltasSemi.ToolTipText = "Total de vueltas realizadas"
        Me.VueltasSemi.Width = 65
        '
        'VRCSemi
        '
        Me.VRCSemi.FillWeight = 45.0!
        Me.VRCSemi.HeaderText = "VRC"
        Me.VRCSemi.Name = "VRCSemi"
        Me.VRCSemi.ToolTipText = "Vuelta rápida en carrera"
        Me.VRCSemi.Width = 80
        '
        'PromedioSemi
        '
        Me.PromedioSemi.FillWeight = 90.0!
        Me.PromedioSemi.HeaderText = "Promedio"
        Me.PromedioSemi.Name = "PromedioSemi"
        Me.PromedioSemi.ToolTipText = "Tiempo promedio por vuelta"
        Me.PromedioSemi.Width = 90
        '
        'PenalizacionSemi
        '
        Me.PenalizacionSemi.FillWeight = 90.0!
        Me.PenalizacionSemi.HeaderText = "Penalización"
        Me.PenalizacionSemi.Name = "PenalizacionSemi"
        Me.PenalizacionSemi.ToolTipText = "Penalizaciones aplicadas: -100X, -8888, -9999"
        Me.PenalizacionSemi.Width = 80
        '
        'GasolinaSemi
        '
        Me.GasolinaSemi.FillWeight = 110.0!
        Me.GasolinaSemi.HeaderText = "Gasolina"
        Me.GasolinaSemi.Name = "GasolinaSemi"
        Me.GasolinaSemi.Width = 90
        '
        'bSiguiente
        '
        Me.bSiguiente.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSiguiente.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bSiguiente.Location = New System.Drawing.Point(110, 391)
        Me.bSiguiente.Name = "bSiguiente"
        Me.bSiguiente.Size = New System.Drawing.Size(501, 38)
        Me.bSiguiente.TabIndex = 17
        Me.bSiguiente.Text = "Siguiente"
        Me.bSiguiente.UseVisualStyleBackColor = True
        '
        'lDescripción
        '
        Me.lDescripción.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lDescripción.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lDescripción.Location = New System.Drawing.Point(12, 9)
        Me.lDescripción.Name = "lDescripción"
        Me.lDescripción.Size = New System.Drawing.Size(599, 55)
        Me.lDescripción.TabIndex = 18
        Me.lDescripción.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bAnterior
        '
        Me.bAnterior.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bAnterior.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bAnterior.Image = CType(resources.GetObject("bAnterior.Image"), System.Drawing.Image)
        Me.bAnterior.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.bAnterior.Location = New System.Drawing.Point(13, 391)
        Me.bAnterior.Name = "bAnterior"
        Me.bAnterior.Size = New System.Drawing.Size(91, 38)
        Me.bAnterior.TabIndex = 19
        Me.bAnterior.Text = "Anterior"
        Me.bAnterior.UseVisualStyleBackColor = True
        '
        'SimpleIGU
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me.bAnterior)
        Me.Controls.Add(Me.lDescripción)
        Me.Controls.Add(Me.bSiguiente)
        Me.Controls.Add(Me.gCarrera)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "SimpleIGU"
        Me.Text = "SimpleIGU"
        CType(Me.gCarrera, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gCarrera As System.Windows.Forms.DataGridView
    Friend WithEvents bSiguiente As System.Windows.Forms.Button
    Friend WithEvents lDescripción As System.Windows.Forms.Label
    Friend WithEvents PilotoSemi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VueltasSemi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VRCSemi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PromedioSemi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PenalizacionSemi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GasolinaSemi As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents bAnterior As System.Windows.Forms.Button
End Class
