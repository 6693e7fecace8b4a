' Gathers the Win32 declarations the program uses for window lookup and window text, GDI drawing,
' focus, INI files, MCI multimedia and global hotkeys, plus a few helpers built on them. Most
' declarations take window handles as Integer, but GetWindowHandle returns an IntPtr, so its
' result has to be converted before it is passed to them. Leer_Ini and Grabar_Ini wrap the
' profile-string calls, and Grabar_Ini always writes to the section named after the application's
' product name.
Imports System.Text

' en este módulo están recogidas todas las llamadas necesarias a la API


Module LlamadasAPI32
    ''' <summary>
    ''' ExtTextOut option that fills the passed rectangle with the background colour set by
    ''' SetBkColor before the text is drawn.
    ''' </summary>
    Public Const ETO_OPAQUE = 2
    ''' <summary>
    ''' wFlag values for GetWindow: get the first window at the same level, step to the next
    ''' sibling, or step into the first child.
    ''' </summary>
    Public Const GW_HWNDFIRST As Long = 0
    Public Const GW_HWNDNEXT As Long = 2
    Public Const GW_CHILD As Long = 5
    ''' <summary>
    ''' Message codes sent through SendMessage; with WM_GETTEXT the wParam is the buffer size in
    ''' characters, including the terminating null.
    ''' </summary>
    Public Const WM_SETTEXT As Integer = &HC
    Public Const WM_GETTEXT As Integer = &HD
    Public Const WM_GETTEXTLENGTH As Integer = &HE


    ''' <summary>
    ''' Edit-control messages for counting and reading the lines of a multiline text box and for
    ''' replacing its selection.
    ''' </summary>
    Public Const EM_GETLINE = &HC4
    Public Const EM_GETLINECOUNT = &HBA
    Public Const EM_LINEFROMCHAR = &HC9
    Public Const EM_LINEINDEX = &HBB
    Public Const EM_LINELENGTH = &HC1
    Public Const EM_REPLACESEL = &HC2

    ''' <summary>
    ''' Index for GetWindowLong that returns a child window's control identifier.
    ''' </summary>
    Public Const GWL_ID = (-12)

    Public Const WM_HOTKEY As Integer = &H312
    ''' <summary>
    ''' Modifier flags for RegisterHotKey, combined with Or; for example MOD_CONTROL Or MOD_SHIFT
    ''' gives 6, so the hotkey fires only with both keys held, and the registering window then
    ''' receives WM_HOTKEY.
    ''' </summary>
    Public Const MOD_ALT = &H1
    Public Const MOD_CONTROL = &H2
    Public Const MOD_SHIFT = &H4
    Public Const MOD_WIN = &H8

    ''' <summary>
    ''' Mirrors the native window-class structure field by field, so the field order must match the
    ''' native layout.
    ''' </summary>
    Public Structure WNDCLASS
        Dim style As Integer
        Dim lpfnwndproc As Integer
        Dim cbClsextra As Integer
        Dim cbWndExtra As Integer
        Dim hInstance As Integer
        Dim hIcon As Integer
        Dim hCursor As Integer
        Dim hbrBackground As Integer
        Dim lpszMenuName As String
        Dim lpszClassName As String
    End Structure

    ''' <summary>
    ''' Passed by reference so that GetWindowRect can fill it with screen coordinates and FillRect
    ''' and ExtTextOut can read the area from it.
    ''' </summary>
    Public Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Declare Function FillRect Lib "user32" (ByVal hdc As Integer, ByRef lpRect As RECT, ByVal hBrush As Integer) As Integer
    Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    ''' <summary>
    ''' nCount sets how many characters of the StringBuilder are drawn.
    ''' </summary>
    Declare Function TextOut Lib "gdi32" (ByVal hdc As Integer, ByVal nXStart As Integer, ByVal nYStart As Integer, ByVal lpString As StringBuilder, ByVal nCount As Integer) As Integer
    Declare Function SetBkColor Lib "gdi32" (ByVal hdc As Integer, ByVal color As Integer) As Integer
    Declare Function ExtTextOut Lib "gdi32" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal wOptions As Integer, ByRef lpRect As RECT, ByVal lpString As StringBuilder, ByVal nCount As Integer, ByVal lpDx As Integer) As Integer

    ' Funciones para localizar, mostrar y ocultar ventanas
    Declare Function FindWindow Lib "user32" Alias "FindWindow" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Declare Function MoveWindow Lib "user32" (ByVal hWnd As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
    Declare Function IsWindowVisible Lib "user32" (ByVal hWnd As Integer) As Integer
    Declare Function GetWindowText Lib "user32" (ByVal hWnd As Integer, ByVal lpString As StringBuilder, ByVal cch As Integer) As Integer
    Declare Function SetWindowText Lib "user32" (ByVal hWnd As Integer, ByVal lpString As StringBuilder) As Integer
    Declare Function GetWindow Lib "user32" (ByVal hWnd As Integer, ByVal wFlag As Integer) As Integer
    ''' <summary>
    ''' hWnd is an IntPtr here, unlike the neighbouring declarations, so the result of
    ''' GetWindowHandle can be passed straight in.
    ''' </summary>
    Declare Function SetForegroundWindow Lib "user32" (ByVal hWnd As IntPtr) As Integer
    Declare Function GetDC Lib "user32" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' lpEnumFunc must be a delegate whose signature matches the native enumeration callback, and
    ''' it must stay referenced while the enumeration runs.
    ''' </summary>
    Declare Function EnumChildWindows Lib "user32" (ByVal hWndParent As Integer, ByVal lpEnumFunc As System.Delegate, ByVal lParam As Integer) As Boolean
    Declare Function GetDesktopWindow Lib "user32" () As Integer
    Function GetWindowTextLength(ByVal hWnd As Integer) As Integer
        ' WM_GETTEXTLENGTH gives the text length in characters without the terminating null; a
        ' buffer for WM_GETTEXT needs one more.
        GetWindowTextLength = SendMessage(hWnd, WM_GETTEXTLENGTH, 0, Nothing)
    End Function
    ''' <summary>
    ''' Scans the running processes and returns the main window handle of the first one whose main
    ''' window title contains partialTitle, ignoring case under the current culture, or IntPtr.Zero
    ''' when none matches. Process.GetProcesses has no defined order, so when several titles match,
    ''' which one is returned is not predictable.
    ''' </summary>
    Function GetWindowHandle(ByVal partialTitle As String) As IntPtr

        Dim prc As Process
        For Each prc In Process.GetProcesses
            If (prc.MainWindowTitle.IndexOf(partialTitle, 0, System.StringComparison.CurrentCultureIgnoreCase) > -1) Then
                GetWindowHandle = prc.MainWindowHandle
                Exit Function
            End If
        Next

        GetWindowHandle = IntPtr.Zero
    End Function

    ' alias de SendMessage
    Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As System.Text.StringBuilder) As Integer


    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds; on the UI thread the window
    ''' stops repainting during that time.
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" (ByVal mili As Integer)
    Declare Function SetFocusAPI Lib "user32" Alias "SetFocus" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Combined with GWL_ID, this reads a control's identifier through the ANSI entry point.
    ''' </summary>
    Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    ''' <summary>
    ''' Copies at most nMaxCount - 1 characters plus a terminator into lpClassName and returns the
    ''' number copied.
    ''' </summary>
    Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer

    ' llamadas para funciones INI
    Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' When writing, the profile function creates the INI file, section or key if they do not exist
    ''' yet.
    ''' </summary>
    Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

    ' llamadas al multimedia
    Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As UInteger, ByVal hwndCallback As IntPtr) As UInteger

    ' teclas de acceso rápido globales
    Declare Function RegisterHotKey Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Boolean
    ''' <summary>
    ''' A hotkey stays active until it is unregistered with the same window and id that were used to
    ''' register it.
    ''' </summary>
    Declare Function UnregisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean

    ''' <summary>
    ''' Reads a value into a 64K-character buffer; GetPrivateProfileString returns the number of
    ''' characters copied, and Left trims the buffer to that length. For a stored value "3", Tamaño
    ''' is 1 and "3" is returned; when nothing is copied, including a key that is present with an
    ''' empty value, defecto is returned.
    ''' </summary>
    Public Function Leer_Ini(ByVal Path_INI As String, ByVal seccion As String, ByVal etiqueta As String, ByRef defecto As String) As String
        Dim buffer As New System.Text.StringBuilder(65536)
        Dim Tamaño As Integer
        Tamaño = GetPrivateProfileString(seccion, etiqueta, defecto, buffer, buffer.Capacity, Path_INI)
        If Tamaño = 0 Then
            Leer_Ini = defecto
        Else
            Leer_Ini = Left(buffer.ToString(), Tamaño)
        End If
    End Function

    'Graba un valor en la sección de la aplicación del INI
    Public Function Grabar_Ini(ByVal Path_INI As String, ByVal Key As String, ByVal Valor As String) As String

        ' The result of WritePrivateProfileString (nonzero on success, zero on failure) is
        ' returned converted to text.
        Grabar_Ini = WritePrivateProfileString(Application.ProductName, Key, Valor, Path_INI)

    End Function


End Module
