<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSobre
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSobre))
        Me.lblLicensedTo = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.txtLicensedTo = New System.Windows.Forms.TextBox()
        Me.lblDisclaimer = New System.Windows.Forms.Label()
        Me.bCampeonato = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.lVersion = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.bModoFinales = New System.Windows.Forms.Button()
        Me.bModoBomilcar = New System.Windows.Forms.Button()
        Me.bResistDiscont = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLicensedTo
        '
        Me.lblLicensedTo.AutoSize = True
        Me.lblLicensedTo.Location = New System.Drawing.Point(10, 62)
        Me.lblLicensedTo.Name = "lblLicensedTo"
        Me.lblLicensedTo.Size = New System.Drawing.Size(162, 13)
        Me.lblLicensedTo.TabIndex = 11
        Me.lblLicensedTo.Text = "Este producto está licencia para:"
        '
        'lblProductName
        '
        Me.lblProductName.Location = New System.Drawing.Point(10, 17)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(264, 14)
        Me.lblProductName.TabIndex = 9
        Me.lblProductName.Text = "CarreraSlot @ tmorales"
        '
        'txtLicensedTo
        '
        Me.txtLicensedTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLicensedTo.Location = New System.Drawing.Point(10, 81)
        Me.txtLicensedTo.Multiline = True
        Me.txtLicensedTo.Name = "txtLicensedTo"
        Me.txtLicensedTo.ReadOnly = True
        Me.txtLicensedTo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLicensedTo.Size = New System.Drawing.Size(264, 56)
        Me.txtLicensedTo.TabIndex = 12
        Me.txtLicensedTo.Text = "Todo el mundo que lo quiera utilizar. No se acepta ninguna responsabilidad por el " & _
            "posible mal funcionamiento del mismo."
        '
        'lblDisclaimer
        '
        Me.lblDisclaimer.Location = New System.Drawing.Point(45, 245)
        Me.lblDisclaimer.Name = "lblDisclaimer"
        Me.lblDisclaimer.Size = New System.Drawing.Size(328, 44)
        Me.lblDisclaimer.TabIndex = 10
        Me.lblDisclaimer.Text = "Aviso: Este programa de ordenador no está protegido por copyright.              La reproducción de este programa está permitida.                Si quieres agradecerlo, hazlo."
        Me.lblDisclaimer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bCampeonato
        '
        Me.bCampeonato.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.bCampeonato.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bCampeonato.Location = New System.Drawing.Point(290, 57)
        Me.bCampeonato.Name = "bCampeonato"
        Me.bCampeonato.Size = New System.Drawing.Size(112, 23)
        Me.bCampeonato.TabIndex = 8
        Me.bCampeonato.Text = "Modo campeonato"
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Location = New System.Drawing.Point(290, 25)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(112, 23)
        Me.btnOk.TabIndex = 7
        Me.btnOk.Text = "OK"
        '
        'lVersion
        '
        Me.lVersion.Location = New System.Drawing.Point(10, 34)
        Me.lVersion.Name = "lVersion"
        Me.lVersion.Size = New System.Drawing.Size(264, 14)
        Me.lVersion.TabIndex = 14
        Me.lVersion.Text = "Versión 0.0"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBox1.Location = New System.Drawing.Point(10, 170)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(378, 72)
        Me.TextBox1.TabIndex = 15
        Me.TextBox1.Text = resources.GetString("TextBox1.Text")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 154)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Agracedimientos:"
        '
        'bModoFinales
        '
        Me.bModoFinales.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.bModoFinales.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bModoFinales.Location = New System.Drawing.Point(289, 86)
        Me.bModoFinales.Name = "bModoFinales"
        Me.bModoFinales.Size = New System.Drawing.Size(112, 23)
        Me.bModoFinales.TabIndex = 17
        Me.bModoFinales.Text = "Modo finales"
        '
        'bModoBomilcar
        '
        Me.bModoBomilcar.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.bModoBomilcar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bModoBomilcar.Location = New System.Drawing.Point(289, 114)
        Me.bModoBomilcar.Name = "bModoBomilcar"
        Me.bModoBomilcar.Size = New System.Drawing.Size(112, 23)
        Me.bModoBomilcar.TabIndex = 18
        Me.bModoBomilcar.Text = "Ferrant's way"
        '
        'bResistDiscont
        '
        Me.bResistDiscont.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.bResistDiscont.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bResistDiscont.Location = New System.Drawing.Point(289, 141)
        Me.bResistDiscont.Name = "bResistDiscont"
        Me.bResistDiscont.Size = New System.Drawing.Size(112, 23)
        Me.bResistDiscont.TabIndex = 19
        Me.bResistDiscont.Text = "Resist. discontinua"
        '
        'frmSobre
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bCampeonato
        Me.ClientSize = New System.Drawing.Size(413, 294)
        Me.Controls.Add(Me.bResistDiscont)
        Me.Controls.Add(Me.bModoBomilcar)
        Me.Controls.Add(Me.bModoFinales)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.lVersion)
        Me.Controls.Add(Me.lblLicensedTo)
        Me.Controls.Add(Me.lblProductName)
        Me.Controls.Add(Me.txtLicensedTo)
        Me.Controls.Add(Me.lblDisclaimer)
        Me.Controls.Add(Me.bCampeonato)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSobre"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Acerca de ..."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLicensedTo As System.Windows.Forms.Label
    Public WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents txtLicensedTo As System.Windows.Forms.TextBox
    Friend WithEvents lblDisclaimer As System.Windows.Forms.Label
    Friend WithEvents bCampeonato As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Public WithEvents lVersion As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents bModoFinales As System.Windows.Forms.Button
    Friend WithEvents bModoBomilcar As System.Windows.Forms.Button
    Friend WithEvents bResistDiscont As System.Windows.Forms.Button
End Class
