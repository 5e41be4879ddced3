' Groups platform-invoke Declare statements, which are shared by nature, for kernel32 library
' loading and last-error lookup and for the native tdxmoem request, release and text calls, while
' the private constructor and NotInheritable prevent instantiation and derivation.
Partial Friend NotInheritable Class NativeMethods
    Private Sub New()

    End Sub

    '*******************************************
    ' KERNEL
    '*******************************************
    Public Declare Auto Function LoadLibrary Lib "kernel32" (ByRef libFileName As String) As IntPtr

    Public Declare Function GetLastError Lib "kernel32" () As Integer

    '*****************************************
    'OEM
    '****************************************
    Public Declare Function OEM_Request Lib "tdxmoem" (ByRef checkBuffer As OemInfo.INBUFFER) As Integer

    Public Declare Sub OEM_Release Lib "tdxmoem" ()

    Public Declare Function OEM_GetText Lib "tdxmoem" (ByVal textId As Integer, ByVal buffer As String, ByVal bufferSize As Integer) As Integer

End Class
