' Holds the state and control declarations of the main window used to manage a slot-car
' competition: the loaded competition, file locations, import settings, a timer and a log file
' path. The constructor calls InitializeComponent first. Until a WithEvents field is given an
' instance, handlers tied to it by Handles clauses do not fire. Dispose releases the designer's
' component container and then always hands over to the base form.
Imports clCarreraSlot
Imports clCarreraSlot.logica
Imports System.Media
Imports System.Deployment.Application
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fCarreraSlot
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Being a Const, this base address is fixed at compile time and is the same for every instance
    ''' of the form.
    ''' </summary>
    Private Const parcialWebCS = "http://www.slotclub.example/CS/"
    ''' <summary>
    ''' Starts as Nothing, so any code reading it has to allow for no competition being loaded yet;
    ''' it is Public, so other classes can read or replace it.
    ''' </summary>
    Public competición As Competicion = Nothing
    ''' <summary>
    ''' Stays Nothing until a competition file location is assigned.
    ''' </summary>
    Dim rutaCompetición As IO.FileInfo
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so string members such as Length work on it
    ''' before a folder is set.
    ''' </summary>
    Dim rutaCarreras As String = ""
    Dim rutaEjecutable As String
    Dim modoRapidoImportar As Boolean = True
    Dim esLaPrimeraVezVisible As Boolean = True
    Dim remotePenFree As String
    Dim sIGU As SimpleIGU
    ''' <summary>
    ''' Created at construction but not started, because a System.Timers.Timer is disabled by
    ''' default. It raises Elapsed on a thread-pool thread unless SynchronizingObject is set, so
    ''' handlers that touch controls must marshal back to the UI thread.
    ''' </summary>
    Private WithEvents reloj As New System.Timers.Timer
    ''' <summary>
    ''' An absolute path, so it names the same file whatever the process's working directory is.
    ''' </summary>
    Dim log_P As String = "C:\Pc Lap Counter\log_P.txt"

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, when disposing is True;
            ' the finalizer path leaves them alone. The Nothing check covers a form whose
            ' container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The WithEvents control fields are Nothing until assigned. Assigning a new instance moves any
    ''' Handles-clause handlers to that instance.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents CompeticiónToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NuevaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbrirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SalirToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DiasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NuevoDíaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lbKedadas As System.Windows.Forms.ListBox
    Friend WithEvents lNombreKedada As System.Windows.Forms.Label
    Friend WithEvents gCorreCon As System.Windows.Forms.DataGridView
    Friend WithEvents bPrepararPoles As System.Windows.Forms.Button
    Friend WithEvents cbPoles As System.Windows.Forms.ComboBox
    Friend WithEvents gPoles As System.Windows.Forms.DataGridView
    Friend WithEvents gSemis As System.Windows.Forms.DataGridView
    Friend WithEvents cbSemis As System.Windows.Forms.ComboBox
    Friend WithEvents bPrepararSemis As System.Windows.Forms.Button
    Friend WithEvents cbFinales As System.Windows.Forms.ComboBox
    Friend WithEvents bPrepararFinales As System.Windows.Forms.Button
    Friend WithEvents PilotoPole As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents VRCPole As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AcercaDeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbKedada As System.Windows.Forms.TextBox
    Friend WithEvents ResultadosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bAñadirCorreCon As System.Windows.Forms.Button
    Friend WithEvents cbCoche As System.Windows.Forms.ComboBox
    Friend WithEvents cbPiloto As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents bEliminarFinales As System.Windows.Forms.Button
    Friend WithEvents bEliminarSemis As System.Windows.Forms.Button
    Friend WithEvents bEliminarPoles As System.Windows.Forms.Button
    Friend WithEvents AnularKedadaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bImportarPoles As System.Windows.Forms.Button
    Friend WithEvents PCLAPCounterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LocalizarBaseDeDatosPCLAPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bImportarSemis As System.Windows.Forms.Button
    Friend WithEvents bImportarFinales As System.Windows.Forms.Button
    Friend WithEvents LocalizarArchivoIntercambioDeMAARDSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConfigurarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bExportarPoles As System.Windows.Forms.Button
    Friend WithEvents bExportarFinales As System.Windows.Forms.Button
    Friend WithEvents bExportarSemis As System.Windows.Forms.Button
    Friend WithEvents bSubirPiloto As System.Windows.Forms.Button
    Friend WithEvents bBajarPiloto As System.Windows.Forms.Button
    Friend WithEvents CargarPilotosDeLaKedadaAnteriorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsKedadas As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CambiarFechaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BorrarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnularKedadaToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Piloto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Coche As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
End Class
