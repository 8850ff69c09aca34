' Reads string and integer values from the device registry through coredll calls, returning empty
' or zero defaults instead of raising errors. Both public readers go through GetValue, which opens
' the key, asks for the value's size, fills a buffer of that size and closes any key it opened.
Imports System.Text

Public Class Registry

    ''' <summary>
    ''' These values match the predefined root handles (0x80000000 upward) and are passed straight
    ''' to RegOpenKeyEx as the parent key.
    ''' </summary>
    Public Enum RootKey As Int32
        ClassesRoot = -2147483648
        CurrentUser = -2147483647
        LocalMachine = -2147483646
        Users = -2147483645
    End Enum

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns an empty string when the key or value is missing or any error occurs; bytes are
    ''' decoded as UTF-16, less the terminating NULs that the stored size counts.
    ''' </summary>
    Public Shared Function GetString(ByVal rootKey As RootKey, ByVal keyName As String, ByVal valueName As String) As String
        Dim result As String = ""
        Try
            Dim data As Byte() = GetValue(rootKey, keyName, valueName)
            If Not data Is Nothing Then
                result = Encoding.Unicode.GetString(data, 0, data.Length).TrimEnd(Chr(0))
            End If

        Catch
        End Try

        Return result
    End Function
    ''' <summary>
    ''' Reads the first four bytes as an Int32 in the machine's byte order; a missing value, or data
    ''' shorter than four bytes that makes BitConverter throw, yields 0.
    ''' </summary>
    Public Shared Function GetInt(ByVal rootKey As RootKey, ByVal keyName As String, ByVal valueName As String) As Integer
        Dim result As Integer = 0
        Try
            Dim data As Byte() = GetValue(rootKey, keyName, valueName)
            If Not data Is Nothing Then
                result = BitConverter.ToInt32(data, 0)
            End If

        Catch
        End Try

        Return result
    End Function

    Private Shared Function GetValue(ByVal rootKey As RootKey, ByVal keyName As String, ByVal valueName As String) As Byte()
        Dim data As Byte() = Nothing
        Dim key As Integer = 0

        Try
            If WinApi.RegOpenKeyEx(rootKey, keyName, 0, 0, key) = 0 Then
                Dim length As Integer = 0
                Dim type As Integer
                ' This first call passes no buffer, so only length is filled with the value's
                ' size; the type it returns is not checked.
                WinApi.RegQueryValueEx(key, valueName, 0, type, Nothing, length)
                ' A failed open or a zero size leaves data as Nothing, which callers turn into
                ' their default.
                If length <> 0 Then
                    data = New Byte(length - 1) {}
                    WinApi.RegQueryValueEx(key, valueName, 0, type, data, length)
                End If
            End If

        Finally
            If key <> 0 Then
                WinApi.RegCloseKey(key)
            End If
        End Try

        Return data
    End Function
	Public Class WinApi
		Declare Function RegOpenKeyEx Lib "coredll.dll" (ByVal hKey As Integer, _
														 ByVal lpSubKey As String, _
														 ByVal ulOptions As Integer, _
														 ByVal samDesired As Integer, _
														 ByRef phkResult As Integer) As Integer

		Declare Function RegCloseKey Lib "coredll.dll" (ByVal hKey As Integer) As Integer

		Declare Function RegQueryValueEx Lib "coredll.dll" (ByVal hKey As Integer, _
															ByVal lpValueName As String, _
															ByVal lpReserved As Integer, _
															ByRef lpType As Integer, _
															ByVal lpData As Byte(), _
															ByRef lpcbData As Integer) As Integer
	End Class

End Class
