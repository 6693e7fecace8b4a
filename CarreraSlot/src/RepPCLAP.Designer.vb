<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RepPCLAP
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dbgRep = New System.Windows.Forms.DataGridView()
        Me.cPosicion = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cImagen = New System.Windows.Forms.DataGridViewImageColumn()
        Me.cPiloto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cVuelta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cTiempoVuelta = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cVR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cPromedio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cParadas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cCombustible = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cCarril = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cPitStopTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cVueltasConSAGSinEntrar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbIntervalo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lIncremento = New System.Windows.Forms.Label()
        Me.bPlay = New System.Windows.Forms.Button()
        Me.bentre2 = New System.Windows.Forms.Button()
        Me.bpor2 = New System.Windows.Forms.Button()
        Me.lTiempo = New System.Windows.Forms.Label()
        Me.bSalir = New System.Windows.Forms.Button()
        Me.BarraTiempo = New System.Windows.Forms.HScrollBar()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dbgRep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dbgRep)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.BarraTiempo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbIntervalo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lIncremento)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bPlay)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bentre2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bpor2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lTiempo)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bSalir)
        Me.SplitContainer1.Size = New System.Drawing.Size(830, 548)
        Me.SplitContainer1.SplitterDistance = 479
        Me.SplitContainer1.TabIndex = 1
        '
        'dbgRep
        '
        Me.dbgRep.AllowUserToAddRows = False
        Me.dbgRep.AllowUserToDeleteRows = False
        Me.dbgRep.BackgroundColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.dbgRep.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dbgRep.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dbgRep.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dbgRep.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cPosicion, Me.cImagen, Me.cPiloto, Me.cVuelta, Me.cTiempoVuelta, Me.cVR, Me.cPromedio, Me.cParadas, Me.cCombustible, Me.cCarril, Me.cPitStopTime, Me.cVueltasConSAGSinEntrar})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dbgRep.DefaultCellStyle = DataGridViewCellStyle1
        Me.dbgRep.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dbgRep.GridColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.dbgRep.Location = New System.Drawing.Point(0, 0)
        Me.dbgRep.MultiSelect = False
        Me.dbgRep.Name = "dbgRep"
        Me.dbgRep.ReadOnly = True
        Me.dbgRep.RowHeadersVisible = False
        Me.dbgRep.RowTemplate.Height = 40
        Me.dbgRep.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dbgRep.ShowEditingIcon = False
        Me.dbgRep.Size = New System.Drawing.Size(830, 479)
        Me.dbgRep.TabIndex = 1
        '
        'cPosicion
        '
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.White
        Me.cPosicion.DefaultCellStyle = DataGridViewCellStyle2
        Me.cPosicion.HeaderText = "Pos"
        Me.cPosicion.Name = "cPosicion"
        Me.cPosicion.ReadOnly = True
        Me.cPosicion.Width = 50
        '
        'cImagen
        '
        Me.cImagen.HeaderText = "Coche"
        Me.cImagen.Name = "cImagen"
        Me.cImagen.ReadOnly = True
        Me.cImagen.Width = 80
        '
        'cPiloto
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.White
        Me.cPiloto.DefaultCellStyle = DataGridViewCellStyle3
        Me.cPiloto.HeaderText = "Piloto"
        Me.cPiloto.Name = "cPiloto"
        Me.cPiloto.ReadOnly = True
        Me.cPiloto.Width = 200
        '
        'cVuelta
        '
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.White
        Me.cVuelta.DefaultCellStyle = DataGridViewCellStyle4
        Me.cVuelta.HeaderText = "Vuelta"
        Me.cVuelta.Name = "cVuelta"
        Me.cVuelta.ReadOnly = True
        '
        'cTiempoVuelta
        '
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.Color.Lime
        Me.cTiempoVuelta.DefaultCellStyle = DataGridViewCellStyle5
        Me.cTiempoVuelta.HeaderText = "Tiempo por vuelta"
        Me.cTiempoVuelta.Name = "cTiempoVuelta"
        Me.cTiempoVuelta.ReadOnly = True
        '
        'cVR
        '
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.Red
        Me.cVR.DefaultCellStyle = DataGridViewCellStyle6
        Me.cVR.HeaderText = "Vuelta rápida"
        Me.cVR.Name = "cVR"
        Me.cVR.ReadOnly = True
        '
        'cPromedio
        '
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.Color.White
        Me.cPromedio.DefaultCellStyle = DataGridViewCellStyle7
        Me.cPromedio.HeaderText = "Promedio"
        Me.cPromedio.Name = "cPromedio"
        Me.cPromedio.ReadOnly = True
        Me.cPromedio.Visible = False
        '
        'cParadas
        '
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.Color.White
        Me.cParadas.DefaultCellStyle = DataGridViewCellStyle8
        Me.cParadas.HeaderText = "Nº Paradas"
        Me.cParadas.Name = "cParadas"
        Me.cParadas.ReadOnly = True
        Me.cParadas.Width = 50
        '
        'cCombustible
        '
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.Color.White
        Me.cCombustible.DefaultCellStyle = DataGridViewCellStyle9
        Me.cCombustible.HeaderText = "Combustible restante"
        Me.cCombustible.Name = "cCombustible"
        Me.cCombustible.ReadOnly = True
        '
        'cCarril
        '
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.Black
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.Color.White
        Me.cCarril.DefaultCellStyle = DataGridViewCellStyle10
        Me.cCarril.HeaderText = "Carril"
        Me.cCarril.Name = "cCarril"
        Me.cCarril.ReadOnly = True
        Me.cCarril.Width = 50
        '
        'cPitStopTime
        '
        Me.cPitStopTime.HeaderText = "Tiempo en el Pit"
        Me.cPitStopTime.Name = "cPitStopTime"
        Me.cPitStopTime.ReadOnly = True
        Me.cPitStopTime.Visible = False
        '
        'cVueltasConSAGSinEntrar
        '
        Me.cVueltasConSAGSinEntrar.HeaderText = "Vueltas con SAG sin entrar a cumplirlo"
        Me.cVueltasConSAGSinEntrar.Name = "cVueltasConSAGSinEntrar"
        Me.cVueltasConSAGSinEntrar.ReadOnly = True
        Me.cVueltasConSAGSinEntrar.Visible = False
        '
        'tbIntervalo
        '
        Me.tbIntervalo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbIntervalo.Location = New System.Drawing.Point(91, 35)
        Me.tbIntervalo.Name = "tbIntervalo"
        Me.tbIntervalo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbIntervalo.Size = New System.Drawing.Size(34, 20)
        Me.tbIntervalo.TabIndex = 5
        Me.tbIntervalo.Text = "100"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(182, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Refresco cada               milisegundos"
        '
        'lIncremento
        '
        Me.lIncremento.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lIncremento.AutoSize = True
        Me.lIncremento.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lIncremento.Location = New System.Drawing.Point(613, 30)
        Me.lIncremento.Name = "lIncremento"
        Me.lIncremento.Size = New System.Drawing.Size(32, 24)
        Me.lIncremento.TabIndex = 6
        Me.lIncremento.Text = "x4"
        '
        'bPlay
        '
        Me.bPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.bPlay.Location = New System.Drawing.Point(390, 32)
        Me.bPlay.Name = "bPlay"
        Me.bPlay.Size = New System.Drawing.Size(46, 22)
        Me.bPlay.TabIndex = 4
        Me.bPlay.Text = ">"
        Me.bPlay.UseVisualStyleBackColor = True
        '
        'bentre2
        '
        Me.bentre2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bentre2.Location = New System.Drawing.Point(561, 32)
        Me.bentre2.Name = "bentre2"
        Me.bentre2.Size = New System.Drawing.Size(46, 22)
        Me.bentre2.TabIndex = 3
        Me.bentre2.Text = "<<"
        Me.bentre2.UseVisualStyleBackColor = True
        '
        'bpor2
        '
        Me.bpor2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bpor2.Location = New System.Drawing.Point(669, 33)
        Me.bpor2.Name = "bpor2"
        Me.bpor2.Size = New System.Drawing.Size(46, 22)
        Me.bpor2.TabIndex = 2
        Me.bpor2.Text = ">>"
        Me.bpor2.UseVisualStyleBackColor = True
        '
        'lTiempo
        '
        Me.lTiempo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lTiempo.AutoSize = True
        Me.lTiempo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lTiempo.Location = New System.Drawing.Point(307, 32)
        Me.lTiempo.Name = "lTiempo"
        Me.lTiempo.Size = New System.Drawing.Size(77, 24)
        Me.lTiempo.TabIndex = 1
        Me.lTiempo.Text = "0:00:00"
        '
        'bSalir
        '
        Me.bSalir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bSalir.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bSalir.Location = New System.Drawing.Point(743, 33)
        Me.bSalir.Name = "bSalir"
        Me.bSalir.Size = New System.Drawing.Size(75, 22)
        Me.bSalir.TabIndex = 0
        Me.bSalir.Text = "Salir"
        Me.bSalir.UseVisualStyleBackColor = True
        '
        'BarraTiempo
        '
        Me.BarraTiempo.Location = New System.Drawing.Point(15, 6)
        Me.BarraTiempo.Name = "BarraTiempo"
        Me.BarraTiempo.Size = New System.Drawing.Size(803, 23)
        Me.BarraTiempo.TabIndex = 9
        '
        'RepPCLAP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(830, 548)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "RepPCLAP"
        Me.Text = "Visor"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dbgRep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dbgRep As System.Windows.Forms.DataGridView
    Friend WithEvents bSalir As System.Windows.Forms.Button
    Friend WithEvents lTiempo As System.Windows.Forms.Label
    Friend WithEvents bpor2 As System.Windows.Forms.Button
    Friend WithEvents bentre2 As System.Windows.Forms.Button
    Friend WithEvents bPlay As System.Windows.Forms.Button
    Friend WithEvents tbIntervalo As System.Windows.Forms.TextBox
    Friend WithEvents lIncremento As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cPosicion As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cImagen As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents cPiloto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cVuelta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cTiempoVuelta As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cVR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cPromedio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cParadas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cCombustible As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cCarril As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cPitStopTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cVueltasConSAGSinEntrar As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BarraTiempo As System.Windows.Forms.HScrollBar
End Class
