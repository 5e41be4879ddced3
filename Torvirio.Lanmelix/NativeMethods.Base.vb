Imports System.Runtime.InteropServices

''' <summary>
''' The native entry points that Misc (INI files), Hdoc and Spots (the host's toolkits) call. A
''' Declare passes a ByVal String by reference, so the text written into the buffer of
''' GetPrivateProfileString comes back; the other strings go in only, and Nothing as NULL.
''' </summary>
Partial Friend Class NativeMethods

    '*******************************************
    ' KERNEL
    '*******************************************
    Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal sectionName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal keyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal defaultValue As String, ByVal returnedString As String, ByVal size As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal fileName As String) As Integer

    Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal sectionName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal keyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal value As String, <MarshalAs(UnmanagedType.LPStr)> ByVal fileName As String) As Boolean

    '*******************************************
    ' HOST TOOLKITS
    '*******************************************
    Public Declare Function BTL_Register Lib "tsltoolkit" (ByVal reserved As Integer) As Integer

    Public Declare Function BTL_UnRegister Lib "tsltoolkit" (ByVal reserved As Integer) As Integer

    Public Declare Function BTL_SetIniFileName Lib "tsltoolkit" (ByVal iniFileName As String) As Integer

    Public Declare Function BTL_SetAppName Lib "tsltoolkit" (ByVal appName As String) As Integer

    Public Declare Function BRA_Register Lib "tsltoolkit" (ByVal hInstance As IntPtr) As Integer

    Public Declare Function BRA_UnRegister Lib "tsltoolkit" (ByVal hInstance As IntPtr) As Integer

    Public Declare Function CDC_Register Lib "tsltoolkit" (ByVal hInstance As IntPtr) As Integer

    Public Declare Function CDC_UnRegister Lib "tsltoolkit" (ByVal hInstance As IntPtr) As Integer

    Public Declare Function VDB_Register Lib "tsltoolkit" (ByVal hInstance As IntPtr) As Integer

    Public Declare Function VDB_UnRegister Lib "tsltoolkit" (ByVal hInstance As IntPtr) As Integer

    Public Declare Sub VDB_SetEditionFlags Lib "tsltoolkit" (ByVal flags As UInteger)

End Class
