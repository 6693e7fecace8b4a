<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fConfig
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
        Me.components = New System.ComponentModel.Container()
        Me.bOk = New System.Windows.Forms.Button()
        Me.bCancel = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.rbPorVRC = New System.Windows.Forms.RadioButton()
        Me.rbPorVueltas = New System.Windows.Forms.RadioButton()
        Me.cbPilotos = New System.Windows.Forms.CheckBox()
        Me.cbCoches = New System.Windows.Forms.CheckBox()
        Me.nudResultadosAQuitar = New System.Windows.Forms.NumericUpDown()
        Me.nudKedadasPeor = New System.Windows.Forms.NumericUpDown()
        Me.nudPuntosPorPole = New System.Windows.Forms.NumericUpDown()
        Me.cbUltimosAlParedonSemis = New System.Windows.Forms.CheckBox()
        Me.nudPilotosPorManga = New System.Windows.Forms.NumericUpDown()
        Me.cbMetaCompComb = New System.Windows.Forms.CheckBox()
        Me.nudPuntosVRC = New System.Windows.Forms.NumericUpDown()
        Me.cbOrdenarFinalesPorVueltas = New System.Windows.Forms.CheckBox()
        Me.cbPromedioPCLAP = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.nudResultadosAQuitar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudKedadasPeor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPuntosPorPole, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPilotosPorManga, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPuntosVRC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'bOk
        '
        Me.bOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bOk.Location = New System.Drawing.Point(294, 12)
        Me.bOk.Name = "bOk"
        Me.bOk.Size = New System.Drawing.Size(75, 23)
        Me.bOk.TabIndex = 10
        Me.bOk.Text = "Ok"
        Me.bOk.UseVisualStyleBackColor = True
        '
        'bCancel
        '
        Me.bCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancel.Location = New System.Drawing.Point(294, 45)
        Me.bCancel.Name = "bCancel"
        Me.bCancel.Size = New System.Drawing.Size(75, 23)
        Me.bCancel.TabIndex = 11
        Me.bCancel.Text = "Cancel"
        Me.bCancel.UseVisualStyleBackColor = True
        '
        'rbPorVRC
        '
        Me.rbPorVRC.AutoSize = True
        Me.rbPorVRC.Location = New System.Drawing.Point(258, 73)
        Me.rbPorVRC.Name = "rbPorVRC"
        Me.rbPorVRC.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.rbPorVRC.Size = New System.Drawing.Size(69, 17)
        Me.rbPorVRC.TabIndex = 6
        Me.rbPorVRC.TabStop = True
        Me.rbPorVRC.Text = "Promedio"
        Me.ToolTip1.SetToolTip(Me.rbPorVRC, "Pasará el piloto que haya hecho el mejor promedio en las semifinales")
        Me.rbPorVRC.UseVisualStyleBackColor = True
        '
        'rbPorVueltas
        '
        Me.rbPorVueltas.AutoSize = True
        Me.rbPorVueltas.Location = New System.Drawing.Point(190, 73)
        Me.rbPorVueltas.Name = "rbPorVueltas"
        Me.rbPorVueltas.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.rbPorVueltas.Size = New System.Drawing.Size(60, 17)
        Me.rbPorVueltas.TabIndex = 5
        Me.rbPorVueltas.TabStop = True
        Me.rbPorVueltas.Text = "Vueltas"
        Me.ToolTip1.SetToolTip(Me.rbPorVueltas, "Pasará el piloto que haya hecho más vueltas en las semifinales")
        Me.rbPorVueltas.UseVisualStyleBackColor = True
        '
        'cbPilotos
        '
        Me.cbPilotos.AutoSize = True
        Me.cbPilotos.Location = New System.Drawing.Point(9, 12)
        Me.cbPilotos.Name = "cbPilotos"
        Me.cbPilotos.Size = New System.Drawing.Size(181, 17)
        Me.cbPilotos.TabIndex = 1
        Me.cbPilotos.Text = "Leer la lista de pilotos del PCLAP"
        Me.ToolTip1.SetToolTip(Me.cbPilotos, "Si lo seleccionas debes indicar dónde se encuentra el archivo pilote.ini del PCLA" & _
                "P")
        Me.cbPilotos.UseVisualStyleBackColor = True
        '
        'cbCoches
        '
        Me.cbCoches.AutoSize = True
        Me.cbCoches.Location = New System.Drawing.Point(8, 35)
        Me.cbCoches.Name = "cbCoches"
        Me.cbCoches.Size = New System.Drawing.Size(186, 17)
        Me.cbCoches.TabIndex = 2
        Me.cbCoches.Text = "Leer la lista de coches del PCLAP"
        Me.ToolTip1.SetToolTip(Me.cbCoches, "Si lo seleccionas deberás indicar dónde se encuentra el archivo car.ini del PCLAP" & _
                "")
        Me.cbCoches.UseVisualStyleBackColor = True
        '
        'nudResultadosAQuitar
        '
        Me.nudResultadosAQuitar.Location = New System.Drawing.Point(230, 88)
        Me.nudResultadosAQuitar.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudResultadosAQuitar.Name = "nudResultadosAQuitar"
        Me.nudResultadosAQuitar.Size = New System.Drawing.Size(42, 20)
        Me.nudResultadosAQuitar.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.nudResultadosAQuitar, "y a partir de aquí se eliminan los dos peores resultados")
        Me.nudResultadosAQuitar.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'nudKedadasPeor
        '
        Me.nudKedadasPeor.Location = New System.Drawing.Point(230, 62)
        Me.nudKedadasPeor.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudKedadasPeor.Name = "nudKedadasPeor"
        Me.nudKedadasPeor.Size = New System.Drawing.Size(44, 20)
        Me.nudKedadasPeor.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.nudKedadasPeor, "y a partir de aquí se eliminan los dos peores resultados")
        Me.nudKedadasPeor.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'nudPuntosPorPole
        '
        Me.nudPuntosPorPole.Location = New System.Drawing.Point(230, 7)
        Me.nudPuntosPorPole.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudPuntosPorPole.Name = "nudPuntosPorPole"
        Me.nudPuntosPorPole.Size = New System.Drawing.Size(44, 20)
        Me.nudPuntosPorPole.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.nudPuntosPorPole, "Puntos al piloto más rápido en la pole.")
        '
        'cbUltimosAlParedonSemis
        '
        Me.cbUltimosAlParedonSemis.AutoSize = True
        Me.cbUltimosAlParedonSemis.Location = New System.Drawing.Point(10, 39)
        Me.cbUltimosAlParedonSemis.Name = "cbUltimosAlParedonSemis"
        Me.cbUltimosAlParedonSemis.Size = New System.Drawing.Size(136, 17)
        Me.cbUltimosAlParedonSemis.TabIndex = 4
        Me.cbUltimosAlParedonSemis.Text = "Beneficios del Poleman"
        Me.ToolTip1.SetToolTip(Me.cbUltimosAlParedonSemis, "El poleman tiene ciertos beneficios en las carreras que tiene que hacer.")
        Me.cbUltimosAlParedonSemis.UseVisualStyleBackColor = True
        '
        'nudPilotosPorManga
        '
        Me.nudPilotosPorManga.Location = New System.Drawing.Point(236, 8)
        Me.nudPilotosPorManga.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudPilotosPorManga.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudPilotosPorManga.Name = "nudPilotosPorManga"
        Me.nudPilotosPorManga.Size = New System.Drawing.Size(38, 20)
        Me.nudPilotosPorManga.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.nudPilotosPorManga, "Se hacen tantas mangas como sean necesarias para que todos los pilotos compitan e" & _
                "n igualdad.")
        Me.nudPilotosPorManga.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'cbMetaCompComb
        '
        Me.cbMetaCompComb.AutoSize = True
        Me.cbMetaCompComb.Location = New System.Drawing.Point(12, 358)
        Me.cbMetaCompComb.Name = "cbMetaCompComb"
        Me.cbMetaCompComb.Size = New System.Drawing.Size(313, 17)
        Me.cbMetaCompComb.TabIndex = 102
        Me.cbMetaCompComb.Text = "Tratar la metacompetición como una competición combinada"
        Me.ToolTip1.SetToolTip(Me.cbMetaCompComb, "Cuando todavía hay pilotos por colocar en las semis pero menos que semis a correr," & _
                " estos corren las últimas semis y no las primeras para no perjudicar al piloto qu" & _
                "e ha hecho la pole.")
        Me.cbMetaCompComb.UseVisualStyleBackColor = True
        '
        'nudPuntosVRC
        '
        Me.nudPuntosVRC.Location = New System.Drawing.Point(230, 36)
        Me.nudPuntosVRC.Name = "nudPuntosVRC"
        Me.nudPuntosVRC.Size = New System.Drawing.Size(43, 20)
        Me.nudPuntosVRC.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.nudPuntosVRC, "Puntos para el piloto más rápido en carrera")
        '
        'cbOrdenarFinalesPorVueltas
        '
        Me.cbOrdenarFinalesPorVueltas.AutoSize = True
        Me.cbOrdenarFinalesPorVueltas.Location = New System.Drawing.Point(11, 103)
        Me.cbOrdenarFinalesPorVueltas.Name = "cbOrdenarFinalesPorVueltas"
        Me.cbOrdenarFinalesPorVueltas.Size = New System.Drawing.Size(342, 17)
        Me.cbOrdenarFinalesPorVueltas.TabIndex = 14
        Me.cbOrdenarFinalesPorVueltas.Text = "Ordenar los pilotos en las finales por vueltas realizadas en las semis"
        Me.ToolTip1.SetToolTip(Me.cbOrdenarFinalesPorVueltas, "En caso contrario se ordenarán por tiempo de pole")
        Me.cbOrdenarFinalesPorVueltas.UseVisualStyleBackColor = True
        '
        'cbPromedioPCLAP
        '
        Me.cbPromedioPCLAP.AutoSize = True
        Me.cbPromedioPCLAP.Location = New System.Drawing.Point(8, 58)
        Me.cbPromedioPCLAP.Name = "cbPromedioPCLAP"
        Me.cbPromedioPCLAP.Size = New System.Drawing.Size(158, 17)
        Me.cbPromedioPCLAP.TabIndex = 103
        Me.cbPromedioPCLAP.Text = "Leer el promedio del PCLAP"
        Me.ToolTip1.SetToolTip(Me.cbPromedioPCLAP, "Si lo seleccionas el promedio es el calcula el PCLAP. En caso contrario lo calcula" & _
                "rá el CarreraSlot como (DriverRaceTime/TotalLaps)")
        Me.cbPromedioPCLAP.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 17)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "En la repesca para finales pasar por:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbOrdenarFinalesPorVueltas)
        Me.Panel1.Controls.Add(Me.cbUltimosAlParedonSemis)
        Me.Panel1.Controls.Add(Me.nudPilotosPorManga)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.rbPorVueltas)
        Me.Panel1.Controls.Add(Me.rbPorVRC)
        Me.Panel1.Location = New System.Drawing.Point(8, 88)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(361, 127)
        Me.Panel1.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Máximo de pilotos por carrera:"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.nudPuntosVRC)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.nudResultadosAQuitar)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.nudKedadasPeor)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.nudPuntosPorPole)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(8, 232)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(361, 120)
        Me.Panel2.TabIndex = 101
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Puntos por VRC"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 95)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(181, 13)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Cuántos peores resultados se quitan:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 69)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(211, 13)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "Kedadas antes de quitar peores resultados:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Puntos por pole:"
        '
        'fConfig
        '
        Me.AcceptButton = Me.bOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancel
        Me.ClientSize = New System.Drawing.Size(381, 388)
        Me.Controls.Add(Me.cbPromedioPCLAP)
        Me.Controls.Add(Me.cbMetaCompComb)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.cbCoches)
        Me.Controls.Add(Me.cbPilotos)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.bCancel)
        Me.Controls.Add(Me.bOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "fConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración del CarreraSlot"
        CType(Me.nudResultadosAQuitar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudKedadasPeor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPuntosPorPole, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPilotosPorManga, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPuntosVRC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bOk As System.Windows.Forms.Button
    Friend WithEvents bCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents rbPorVRC As System.Windows.Forms.RadioButton
    Friend WithEvents rbPorVueltas As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbPilotos As System.Windows.Forms.CheckBox
    Friend WithEvents cbCoches As System.Windows.Forms.CheckBox
    Friend WithEvents cbUltimosAlParedonSemis As System.Windows.Forms.CheckBox
    Friend WithEvents nudPilotosPorManga As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents nudResultadosAQuitar As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudKedadasPeor As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudPuntosPorPole As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbMetaCompComb As System.Windows.Forms.CheckBox
    Friend WithEvents nudPuntosVRC As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbOrdenarFinalesPorVueltas As System.Windows.Forms.CheckBox
    Friend WithEvents cbPromedioPCLAP As System.Windows.Forms.CheckBox
End Class
