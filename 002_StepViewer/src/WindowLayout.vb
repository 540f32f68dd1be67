' Wraps the Win32 SetWindowPos call so that a form can be raised above all non-topmost windows
' without taking the keyboard focus. The constants mirror the Win32 insert-after handles and SWP_
' flags. Callers combine the flags with Or and pass them as the Integer uFlags argument.
Imports System.Runtime.InteropServices


Public Class WindowLayout
    Public Const HWND_BOTTOM As Long = 1
    Public Const HWND_NOTOPMOST As Long = -2
    Public Const HWND_TOP As Long = 0
    Public Const HWND_TOPMOST As Long = -1
    Public Const SWP_NOSIZE As Long = &H1
    Public Const SWP_NOMOVE As Long = &H2
    Public Const SWP_NOZORDER As Long = &H4
    Public Const SWP_NOREDRAW As Long = &H8
    Public Const SWP_NOACTIVATE As Long = &H10
    Public Const SWP_FRAMECHANGED As Long = &H20
    Public Const SWP_SHOWWINDOW As Long = &H40
    Public Const SWP_HIDEWINDOW As Long = &H80
    Public Const SWP_NOCOPYBITS As Long = &H100
    Public Const SWP_NOOWNERZORDER As Long = &H200
    Public Const SWP_NOSENDCHANGING As Long = &H400

    ' BE CAREFUL: hWnd must be really the window handle of your window
    Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal _
                                                    X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal _
                                                    cy As Integer, ByVal uFlags As Integer) As Boolean
    ''' <summary>
    ''' Passes -1 (HWND_TOPMOST) as the insert-after handle to make the form topmost. The form's
    ''' current position and size are sent back unchanged, so only the z-order and frame change.
    ''' SWP_NOACTIVATE leaves the focus with the window that already had it.
    ''' </summary>
    Public Shared Sub WindowBringToTopAbsoluteNoActivate(ByVal formOnTop As Form)
        SetWindowPos(formOnTop.Handle, New IntPtr(-1), formOnTop.Left, formOnTop.Top, _
                formOnTop.Width, formOnTop.Height, WindowLayout.SWP_NOACTIVATE Or WindowLayout.SWP_FRAMECHANGED Or WindowLayout.SWP_SHOWWINDOW)

    End Sub
End Class
