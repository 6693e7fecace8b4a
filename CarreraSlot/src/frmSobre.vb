' Shows an about box with the running program's file version and, when built from a Competicion,
' captions buttons with the mode each would switch to. The constructor chosen decides which: the
' parameterless one leaves noPreguntar True, so Load hides the mode buttons. The Competicion one
' copies four mode flags and clears noPreguntar, so Load captions each button from its flag. The
' version properties read rutaEjecutable, which Load assigns before building the caption.
Imports clCarreraSlot
Imports clCarreraSlot.logica

Public Class frmSobre
    Dim rutaEjecutable As String
    Dim campeonato As Boolean
    Dim modoFinales As Boolean
    Dim modoBomilcar As Boolean
    Dim modoResis As Boolean
    Dim comp As logica.Competicion
    ''' <summary>
    ''' Only the Competicion constructor clears this; Load reads it to decide whether the mode
    ''' buttons are shown.
    ''' </summary>
    Dim noPreguntar As Boolean = True

    Private Sub frmSobre_Load(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles MyBase.Load
        ' Every version property below reads this path, so it must be set before the caption is
        ' built.
        rutaEjecutable = _
             System.Reflection.Assembly.GetExecutingAssembly.Location
        ' A build number above zero becomes a lowercase letter via Chr(96 + n): file version 2.3.1
        ' shows "Versión 2.3a", and 2.3.0 shows "Versión 2.3".
        lVersion.Text = ("Versión " & CStr(FileMajorPart) & "." & CStr(FileMinorPart)) & _
                         IIf(FileBuildPart > 0, Chr(96 + FileBuildPart), "")

        If (noPreguntar) Then
            Me.bCampeonato.Visible = False
            Me.bModoFinales.Visible = False
            Me.bModoBomilcar.Visible = False
            Me.bResistDiscont.Visible = False
        Else
            ' The designer makes bCampeonato the cancel button; Esc closes the box as OK does,
            ' without switching championship mode.
            Me.CancelButton = Me.btnOk
            ' Each caption names the mode the button would switch to, chosen from the flag copied
            ' in the constructor.
            If (campeonato) Then
                Me.bCampeonato.Text = "Modo competición"
            Else
                Me.bCampeonato.Text = "Modo campeonato"
                Me.bModoBomilcar.Text = "Ferrant's way"
            End If
            If (modoFinales) Then
                Me.bModoFinales.Text = "Modo normal"
            Else
                Me.bModoFinales.Text = "Modo finales"
                Me.bModoBomilcar.Text = "Ferrant's way"
            End If
            ' This block runs after the two above, so the Bomilcar button's final caption depends
            ' on modoBomilcar alone.
            If (modoBomilcar) Then
                Me.bModoBomilcar.Text = "Modo normal"
            Else
                Me.bModoBomilcar.Text = "Ferrant's way"
            End If
            If (modoResis) Then
                Me.bResistDiscont.Text = "Modo normal"
            Else
                Me.bResistDiscont.Text = "Resist. discontinua"
            End If
        End If
    End Sub

    Private ReadOnly Property FileMajorPart() As Integer
        Get
            ' Each property calls FileVersionInfo again on every read; nothing is cached.
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileMajorPart
        End Get
    End Property
    Private ReadOnly Property FileMinorPart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileMinorPart
        End Get
    End Property
    Private ReadOnly Property FileBuildPart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileBuildPart
        End Get
    End Property
    Private ReadOnly Property FilePrivatePart() As Integer
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FilePrivatePart
        End Get
    End Property
    Private ReadOnly Property FileVersion() As String
        Get
            Return FileVersionInfo.GetVersionInfo(rutaEjecutable).FileVersion
        End Get
    End Property
    Private ReadOnly Property EXEName() As String
        Get
            Return System.IO.Path.GetFileName(rutaEjecutable)
        End Get
    End Property

#Region "overload"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        noPreguntar = True
    End Sub
    Public Sub New(ByVal comp As logica.Competicion)
        MyBase.New()
        InitializeComponent()
        Me.comp = comp

        ' Flags are copied once, so the captions reflect the competition's state when the form was
        ' built.
        Me.campeonato = comp.modoCampeonato
        Me.modoFinales = comp.modofinales
        Me.modoBomilcar = comp.modoBomilcar
        Me.modoResis = comp.modoResitenciaDiscont

        noPreguntar = False
    End Sub

    ''' <summary>
    ''' The button is visible only when a Competicion was passed, so comp is set here. With
    ''' discontinuous resistance on, both counters on the getConfig result are set to zero;
    ''' otherwise nothing changes.
    ''' </summary>
    Private Sub bResistDiscont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bResistDiscont.Click
        Dim config As Configuracion = comp.getConfig
        If (comp.modoResitenciaDiscont) Then
            config.kedadasAntesDeAplicarPeores = 0
            config.resultadosAQuitar = 0
        End If

    End Sub
#End Region

End Class
