''' <summary>
''' Declares coredll entry points for finding a top-level window by class or title and for moving or
''' resizing it.
''' </summary>
Module Win32API
    Public Declare Unicode Function FindWindowW Lib "coredll.dll" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    Public Declare Function MoveWindow Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Integer) As Integer
End Module
