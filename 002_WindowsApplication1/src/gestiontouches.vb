Module gestiontouches

    Private Declare Sub keybd_event Lib "user32" _
    (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    Private Declare Function SetKeyboardState Lib "user32" (ByVal lppbKeyState As Byte) As Integer
    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer
    Private Declare Function MapVirtualKey Lib "user32" Alias "MapVirtualKeyA" _
    (ByVal wCode As Integer, ByVal wMapType As Integer) As Integer

    Private Const KEYEVENTF_EXTENDEDKEY = &H1
    Private Const KEYEVENTF_KEYUP = &H2
    Public Const VK_NUMLOCK = &H90
    Public Const VK_CAPITAL = &H14


    Public Sub SetKeyState(ByVal Key As Long, ByVal State As Boolean)
        ' MapVirtualKey with map type 0 gives the scan code. The key is pressed and released
        ' only when its toggle state differs from State. A Shift press and release is added
        ' when Caps Lock is set to off.
        If ((GetKeyState(CInt(Key)) And 1) <> 0) <> State Then
            keybd_event(Key, MapVirtualKey(Key, 0), KEYEVENTF_EXTENDEDKEY, 0)
            keybd_event(Key, MapVirtualKey(Key, 0), KEYEVENTF_EXTENDEDKEY Or KEYEVENTF_KEYUP, 0)
        End If
        If (Key = VK_CAPITAL) And Not (State) Then
            keybd_event(&H10, 0, 0, 0)
            keybd_event(&H10, 0, KEYEVENTF_KEYUP, 0)
        End If
    End Sub

    Public Property CapsLock() As Boolean
        Get
            ' The low bit of GetKeyState is the toggle state. Comparing the whole value with 1 is
            ' true only while the key is toggled and not held down.
            Dim bReturn As Boolean = (GetKeyState(VK_CAPITAL) = 1)
            Return bReturn
        End Get

        Set(ByVal Value As Boolean)
            SetKeyState(CLng(VK_CAPITAL), Value)
        End Set
    End Property

    Public Property NumLock() As Boolean
        Get
            Dim bReturn As Boolean = (GetKeyState(VK_NUMLOCK) = 1)
            Return bReturn
        End Get
        Set(ByVal Value As Boolean)
            SetKeyState(CLng(VK_NUMLOCK), Value)
        End Set
    End Property

End Module
