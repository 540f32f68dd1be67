Public Class WindowLayout
    Public Const HWND_BOTTOM As Long = 1
    Public Const HWND_NOTOPMOST As Long = -2
    Public Const HWND_TOP As Long = 0
    Public Const HWND_TOPMOST As Long = -1
    ' bottom of z-order

    ' above all non-topmost windows (default)

    ' at top in z-order

    ' above all non-topmost windows
    Public Const SWP_NOSIZE As Long = &H1
    Public Const SWP_NOMOVE As Long = &H2
    Public Const SWP_NOZORDER As Long = &H4
    Public Const SWP_NOREDRAW As Long = &H8
    Public Const SWP_NOACTIVATE As Long = &H10
    Public Const SWP_FRAMECHANGED As Long = &H20
    ' The frame changed: send WM_NCCALCSIZE
    Public Const SWP_SHOWWINDOW As Long = &H40
    Public Const SWP_HIDEWINDOW As Long = &H80
    Public Const SWP_NOCOPYBITS As Long = &H100
    Public Const SWP_NOOWNERZORDER As Long = &H200
    ' Don't do owner Z Order adjustment
    Public Const SWP_NOSENDCHANGING As Long = &H400
    ' Don't send WM_WINDOWPOSCHANGING
    Public Declare Function SetWindowPos Lib "user32.dll" Alias "SetWindowPos" (ByVal hWnd As IntPtr,
                                        ByVal hWndInsertAfter As IntPtr, ByVal X As Integer,
                                        ByVal Y As Integer, ByVal cx As Integer,
                                        ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
    ''' <summary>
    ''' Reading formOnTop.Handle creates the window handle if the form has none yet.
    ''' </summary>
    Public Shared Sub WindowBringToTopAbsoluteNoActivate(ByVal formOnTop As Form)
        ' The current Left, Top, Width and Height are passed back so only the z-order changes.
        ' SWP_NOACTIVATE leaves keyboard focus where it was, and HWND_TOPMOST (-1) keeps the form
        ' above non-topmost windows even after they are activated.
        SetWindowPos(formOnTop.Handle, New IntPtr(HWND_TOPMOST), formOnTop.Left, formOnTop.Top, formOnTop.Width, formOnTop.Height, SWP_SHOWWINDOW Or SWP_FRAMECHANGED Or SWP_NOACTIVATE)
    End Sub
End Class

Public Class vertex
    Public X As Double
    Public Y As Double
    Public Z As Double
End Class

Public Class Triangle
    ''' <summary>
    ''' V1 to V3 hold vertex indices, not coordinates.
    ''' </summary>
    Public V1 As Integer ' Indiquent sur quel vertex est définit le triangle
    Public V2 As Integer
    Public V3 As Integer
End Class
