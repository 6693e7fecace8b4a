' A splash form that titles itself with the application name and file version, then closes itself
' after a single three-second timer tick. The version comes from the running assembly's file
' version: the major and minor parts, plus a letter when the build part is above zero.
Public Partial Class fPresentación
	
	Dim rutaEjecutable As String
	
	Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
		
        ' Add any initialization after the InitializeComponent() call.
		
    End Sub
	
    Private Sub fPresentación_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim startTimer As Timer

		startTimer = New Timer()
		' Every version property reads the file version from this path, so it must be set before
		' the title is built.
		rutaEjecutable = Reflection.Assembly.GetExecutingAssembly.Location
		
		me.Text = nombreAplicación

		AddHandler startTimer.Tick, AddressOf TimerOnTick
		startTimer.Interval = 3000
		startTimer.Start()
    End Sub
	
    Private Sub TimerOnTick(ByVal sender As Object, ByVal e As EventArgs)
        ' One tick is all it is for: the timer is released before the splash closes.
        CType(sender, Timer).Dispose()
        Me.Close()
    End Sub
	
	private function nombreAplicación as string
		return "CarreraSlot v" + versionAplicación()
	end function
	
	private function versionAplicación as string
		' Build part 1 gives Chr(97), "a", so 2.3 build 1 shows as "2.3a"; build 0 adds nothing.
		return FileMajorPart & "." & FileMinorPart & IIf(FileBuildPart > 0, Chr(96 + FileBuildPart), "")
	end function
	
	Private ReadOnly Property FileMajorPart() As Integer
		Get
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
	
End Class
