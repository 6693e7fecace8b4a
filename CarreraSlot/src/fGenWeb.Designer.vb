<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fGenWeb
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fGenWeb))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbImposible = New System.Windows.Forms.TextBox()
        Me.tbMuyBueno = New System.Windows.Forms.TextBox()
        Me.bGenerar = New System.Windows.Forms.Button()
        Me.bSalir = New System.Windows.Forms.Button()
        Me.lbGen = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbGenerador = New System.Windows.Forms.TextBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbMuyLento = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Tiempo imposible"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Tiempo muy bueno"
        '
        'tbImposible
        '
        Me.tbImposible.Location = New System.Drawing.Point(123, 42)
        Me.tbImposible.Name = "tbImposible"
        Me.tbImposible.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbImposible.Size = New System.Drawing.Size(100, 20)
        Me.tbImposible.TabIndex = 2
        Me.tbImposible.Text = "12,5"
        '
        'tbMuyBueno
        '
        Me.tbMuyBueno.Location = New System.Drawing.Point(123, 69)
        Me.tbMuyBueno.Name = "tbMuyBueno"
        Me.tbMuyBueno.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbMuyBueno.Size = New System.Drawing.Size(100, 20)
        Me.tbMuyBueno.TabIndex = 3
        Me.tbMuyBueno.Text = "13"
        '
        'bGenerar
        '
        Me.bGenerar.Location = New System.Drawing.Point(245, 13)
        Me.bGenerar.Name = "bGenerar"
        Me.bGenerar.Size = New System.Drawing.Size(75, 23)
        Me.bGenerar.TabIndex = 5
        Me.bGenerar.Text = "Generar"
        Me.bGenerar.UseVisualStyleBackColor = True
        '
        'bSalir
        '
        Me.bSalir.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bSalir.Location = New System.Drawing.Point(245, 271)
        Me.bSalir.Name = "bSalir"
        Me.bSalir.Size = New System.Drawing.Size(75, 23)
        Me.bSalir.TabIndex = 6
        Me.bSalir.Text = "Salir"
        Me.bSalir.UseVisualStyleBackColor = True
        '
        'lbGen
        '
        Me.lbGen.FormattingEnabled = True
        Me.lbGen.HorizontalScrollbar = True
        Me.lbGen.Location = New System.Drawing.Point(15, 121)
        Me.lbGen.Name = "lbGen"
        Me.lbGen.Size = New System.Drawing.Size(208, 173)
        Me.lbGen.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Generador"
        '
        'tbGenerador
        '
        Me.tbGenerador.Location = New System.Drawing.Point(123, 16)
        Me.tbGenerador.Name = "tbGenerador"
        Me.tbGenerador.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbGenerador.Size = New System.Drawing.Size(100, 20)
        Me.tbGenerador.TabIndex = 1
        Me.tbGenerador.Text = "3"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'tbMuyLento
        '
        Me.tbMuyLento.Location = New System.Drawing.Point(123, 95)
        Me.tbMuyLento.Name = "tbMuyLento"
        Me.tbMuyLento.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbMuyLento.Size = New System.Drawing.Size(100, 20)
        Me.tbMuyLento.TabIndex = 4
        Me.tbMuyLento.Text = "26"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Tiempo muy lento"
        '
        'fGenWeb
        '
        Me.AcceptButton = Me.bGenerar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bSalir
        Me.ClientSize = New System.Drawing.Size(332, 302)
        Me.Controls.Add(Me.tbMuyLento)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbGenerador)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lbGen)
        Me.Controls.Add(Me.bSalir)
        Me.Controls.Add(Me.bGenerar)
        Me.Controls.Add(Me.tbMuyBueno)
        Me.Controls.Add(Me.tbImposible)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fGenWeb"
        Me.Text = "Generador de la página web y gráficos"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbImposible As System.Windows.Forms.TextBox
    Friend WithEvents tbMuyBueno As System.Windows.Forms.TextBox
    Friend WithEvents bGenerar As System.Windows.Forms.Button
    Friend WithEvents bSalir As System.Windows.Forms.Button
    Friend WithEvents lbGen As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbGenerador As System.Windows.Forms.TextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbMuyLento As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
