<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fUR30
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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dbgCarreras = New System.Windows.Forms.DataGridView()
        Me.dbgDetalles = New System.Windows.Forms.DataGridView()
        Me.bCancelar = New System.Windows.Forms.Button()
        Me.bPasarDatos = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dbgCarreras, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dbgDetalles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dbgCarreras)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dbgDetalles)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bCancelar)
        Me.SplitContainer1.Panel2.Controls.Add(Me.bPasarDatos)
        Me.SplitContainer1.Size = New System.Drawing.Size(936, 278)
        Me.SplitContainer1.SplitterDistance = 287
        Me.SplitContainer1.TabIndex = 4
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
        Me.dbgCarreras.Name = "dbgCarreras"
        Me.dbgCarreras.ReadOnly = True
        Me.dbgCarreras.Size = New System.Drawing.Size(287, 278)
        Me.dbgCarreras.TabIndex = 3
        '
        'dbgDetalles
        '
        Me.dbgDetalles.AllowUserToAddRows = False
        Me.dbgDetalles.AllowUserToDeleteRows = False
        Me.dbgDetalles.AllowUserToResizeColumns = False
        Me.dbgDetalles.AllowUserToResizeRows = False
        Me.dbgDetalles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dbgDetalles.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dbgDetalles.Location = New System.Drawing.Point(3, 3)
        Me.dbgDetalles.Name = "dbgDetalles"
        Me.dbgDetalles.ReadOnly = True
        Me.dbgDetalles.Size = New System.Drawing.Size(549, 272)
        Me.dbgDetalles.TabIndex = 6
        '
        'bCancelar
        '
        Me.bCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bCancelar.Location = New System.Drawing.Point(558, 243)
        Me.bCancelar.Name = "bCancelar"
        Me.bCancelar.Size = New System.Drawing.Size(75, 23)
        Me.bCancelar.TabIndex = 5
        Me.bCancelar.Text = "Cancelar"
        Me.bCancelar.UseVisualStyleBackColor = True
        '
        'bPasarDatos
        '
        Me.bPasarDatos.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bPasarDatos.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bPasarDatos.Location = New System.Drawing.Point(558, 12)
        Me.bPasarDatos.Name = "bPasarDatos"
        Me.bPasarDatos.Size = New System.Drawing.Size(75, 23)
        Me.bPasarDatos.TabIndex = 4
        Me.bPasarDatos.Text = "Importar"
        Me.bPasarDatos.UseVisualStyleBackColor = True
        '
        'fUR30
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCancelar
        Me.ClientSize = New System.Drawing.Size(936, 278)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "fUR30"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Extracción de datos del Ultimate Racing 3.0"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dbgCarreras, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dbgDetalles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents bCancelar As System.Windows.Forms.Button
    Friend WithEvents bPasarDatos As System.Windows.Forms.Button
    Friend WithEvents dbgCarreras As System.Windows.Forms.DataGridView
    Friend WithEvents dbgDetalles As System.Windows.Forms.DataGridView
End Class
