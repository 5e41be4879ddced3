' Wraps a native OEM licensing library: OemInit asks it for the main license and caches the
' outcome and the license info text, which LicenseAvailable and LicenseInfo then return, while
' LicenseMessage queries its text each call and OemClose releases the library.
Option Explicit On
Public Module OemInfo

#Region " Type definitions (_as used by C# instead of VB.NET_) "

  Public Structure INBUFFER
    Dim CodeNumber As Integer
    Dim Buffer1 As Long
    Dim Buffer2 As Long
    Dim Buffer3 As Long
    Dim Buffer4 As Long
  End Structure

#End Region

#Region " Constants "

  Const OEMTEXT_LICENSEINFO As Integer = 8

#End Region

#Region " Property variables "

  Private fMainLicenseAvailable As Boolean
  Private sLicenseInfo As String

#End Region

#Region " Private methods "

  Private Function OEMString(ByVal TextId As Long) As String
    Dim nLen As Integer
    Dim sTemp As String

    sTemp = "".PadLeft(2000, Chr(0)) 'Erzeugt Platz für 2000 Zeichen
    nLen = NativeMethods.OEM_GetText(CInt(TextId), sTemp, 2000)
    ' Keeps only the text before the first null character the native call wrote into the buffer.
    Return Left(sTemp, InStr(sTemp, Chr(0)) - 1)
  End Function

#End Region

#Region " Public methods "

  Public Sub OemInit()
    Dim CallBuffer As INBUFFER

    CallBuffer.CodeNumber = 0

    Try
      ' A zero result from request code 0 means no main license.
      If (NativeMethods.OEM_Request(CallBuffer) = 0) Then
        fMainLicenseAvailable = False
        Return
      End If
    Catch ex As ApplicationException
      MsgBox(NativeMethods.GetLastError())
      fMainLicenseAvailable = False
      Return
    End Try

    fMainLicenseAvailable = True

    ' Fetched only after a successful request; otherwise sLicenseInfo keeps its earlier value.
    sLicenseInfo = OEMString(OEMTEXT_LICENSEINFO)
  End Sub


  Public Sub OemClose()
    NativeMethods.OEM_Release()
  End Sub


  Public Function LicenseAvailable() As Boolean
    Return fMainLicenseAvailable
  End Function


  Public Function LicenseMessage() As String
    LicenseMessage = OEMString(-1)
  End Function


  Public Function LicenseInfo() As String
    Return sLicenseInfo
  End Function

#End Region

End Module
