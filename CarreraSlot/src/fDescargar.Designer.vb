<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDescargar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fDescargar))
        Me.rtb = New System.Windows.Forms.RichTextBox()
        Me.bDescargar = New System.Windows.Forms.Button()
        Me.bSalir = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rtb
        '
        Me.rtb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtb.Location = New System.Drawing.Point(12, 12)
        Me.rtb.Name = "rtb"
        Me.rtb.ReadOnly = True
        Me.rtb.Size = New System.Drawing.Size(304, 238)
        Me.rtb.TabIndex = 0
        Me.rtb.Text = ""
        '
        'bDescargar
        '
        Me.bDescargar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bDescargar.Location = New System.Drawing.Point(322, 12)
        Me.bDescargar.Name = "bDescargar"
        Me.bDescargar.Size = New System.Drawing.Size(75, 23)
        Me.bDescargar.TabIndex = 1
        Me.bDescargar.Text = "Descargar"
        Me.bDescargar.UseVisualStyleBackColor = True
        '
        'bSalir
        '
        Me.bSalir.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bSalir.Location = New System.Drawing.Point(322, 41)
        Me.bSalir.Name = "bSalir"
        Me.bSalir.Size = New System.Drawing.Size(75, 23)
        Me.bSalir.TabIndex = 2
        Me.bSalir.Text = "Salir"
        Me.bSalir.UseVisualStyleBackColor = True
        '
        'fDescargar
        '
        Me.AcceptButton = Me.bDescargar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bSalir
        Me.ClientSize = New System.Drawing.Size(409, 262)
        Me.Controls.Add(Me.bSalir)
        Me.Controls.Add(Me.bDescargar)
        Me.Controls.Add(Me.rtb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fDescargar"
        Me.Text = "Nueva versión del CarreraSlot"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtb As System.Windows.Forms.RichTextBox
    Friend WithEvents bDescargar As System.Windows.Forms.Button
    Friend WithEvents bSalir As System.Windows.Forms.Button
End Class
