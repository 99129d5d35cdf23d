Imports System.Runtime.InteropServices

''' <summary>
''' Windows API declarations used by the owner-drawn controls and the custom window frame.
''' </summary>
Friend NotInheritable Class NativeMethods

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NativeRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure MouseTrackInfo
        Public cbSize As Integer
        Public dwFlags As Integer
        Public hwndTrack As IntPtr
        Public dwHoverTime As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NcCalcSizeParams
        Public Rgrc0 As NativeRect
        Public Rgrc1 As NativeRect
        Public Rgrc2 As NativeRect
        Public lppos As IntPtr
    End Structure

    <DllImport("uxtheme.dll", CharSet:=CharSet.Unicode)>
    Public Shared Function SetWindowTheme(hWnd As IntPtr, pszSubAppName As String, pszSubIdList As String) As Integer
    End Function

    ''' <summary>
    ''' Makes the font in the memory block available to the process.
    ''' </summary>
    <DllImport("gdi32.dll")>
    Public Shared Function AddFontMemResourceEx(pbFont As IntPtr, cbFont As Integer, pdv As IntPtr, ByRef pcFonts As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Shows or hides the window with the effect named by the flags.
    ''' </summary>
    <DllImport("user32.dll")>
    Public Shared Function AnimateWindow(hWnd As IntPtr, dwTime As Integer, dwFlags As Integer) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindowDC(hWnd As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")>
    Public Shared Function ReleaseDC(hWnd As IntPtr, hDC As IntPtr) As Integer
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetClientRect(hWnd As IntPtr, ByRef lpRect As NativeRect) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function GetWindowRect(hWnd As IntPtr, ByRef lpRect As NativeRect) As Boolean
    End Function

    <DllImport("user32.dll")>
    Public Shared Function TrackMouseEvent(ByRef lpEventTrack As MouseTrackInfo) As Boolean
    End Function
End Class

Friend NotInheritable Class WindowThemeHelper
    <DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(hWnd As IntPtr, attribute As Integer, ByRef value As Integer, size As Integer) As Integer
    End Function

    ''' <summary>
    ''' Sets attribute 20, immersive dark mode, so the system draws the window's own parts dark.
    ''' </summary>
    Public Shared Sub ApplyImmersiveDarkMode(hWnd As IntPtr)
        Dim enabled As Integer = 1
        DwmSetWindowAttribute(hWnd, 20, enabled, 4)
    End Sub
End Class
