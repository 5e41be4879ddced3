Option Explicit On
Option Strict On

Imports System.Security.Cryptography
Imports System.Text

Namespace Base
''' <summary>
''' Provides encryption and decryption methods
''' </summary>
    Public NotInheritable Class MiniCrypt
        Private Sub New()
            ' hides the default constructor
        End Sub

        ' key length = 64 bit (8 byte)
        Private Shared ReadOnly bKey() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8} ' should be 8 bytes
        Private Shared ReadOnly bIV() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8} ' should be 8 bytes

        ' encryption and decryption transformations
        Private Shared m_Encrypt As ICryptoTransform = SetEncryptor()
        Private Shared m_Decrypt As ICryptoTransform = SetDecryptor()

        ''' <summary>
        ''' Creates and initialises a cryptography tranformation object for encryption
        ''' </summary>
        ''' <returns>A new encryption tranformation object.</returns>
        ''' <remarks>System.Security.Cryptography.ICryptoTransform</remarks>
        Private Shared Function SetEncryptor() As ICryptoTransform
            Dim cryptic As New DESCryptoServiceProvider()

            Return cryptic.CreateEncryptor(bKey, bIV)
        End Function


        ''' <summary>
        ''' Creates and initialises a cryptography tranformation object for decryption
        ''' </summary>
        ''' <returns>A new decryption tranformation object.</returns>
        ''' <remarks>System.Security.Cryptography.ICryptoTransform</remarks>
        Private Shared Function SetDecryptor() As ICryptoTransform
            Dim cryptic As New DESCryptoServiceProvider()

            ' must be initialized with the same encryption key
            Return cryptic.CreateDecryptor(bKey, bIV)
        End Function


        ''' <summary>
        ''' Encrypts a string
        ''' </summary>
        ''' <param name="textToEncrypt">String to encrypt</param>
        ''' <returns>Encrypted string, Base64 encoded</returns>
        Public Shared Function Encrypt(ByVal textToEncrypt As String) As String
            ' convert my input string to a byte array
            Dim inputBytes() As Byte = ConvertStringToByteArray(textToEncrypt)

            ' the encrypted data in byte format
            Dim bOut() As Byte = Transform(m_Encrypt, inputBytes)

            ' return Base64 encoded string
            Return Convert.ToBase64String(bOut)
        End Function


        ''' <summary>
        ''' Decrypts a string
        ''' </summary>
        ''' <param name="textToDecrypt">String to decrypt</param>
        ''' <returns>Decrypted string</returns>
        Public Shared Function Decrypt(ByVal textToDecrypt As String) As String
            ' convert Base64 encoded string to byte array
            Dim inputBytes() As Byte = Convert.FromBase64String(textToDecrypt)

            ' decrypted data
            Dim bOut() As Byte = Transform(m_Decrypt, inputBytes)

            ' return decrypted string
            Return ConvertByteArrayToString(bOut)
        End Function


        ''' <summary>
        ''' Redirects transformation to ALL cypher bytes
        ''' </summary>
        ''' <param name="cryptoTransform">Transformation algorithm</param>
        ''' <param name="inputByteArray">Source bytes array to be transformed</param>
        ''' <returns>Encrypted or decrypted array of bytes</returns>
        ''' <remarks>System.Security.Cryptography.ICryptoTransform</remarks>
        Private Shared Function Transform(ByVal cryptoTransform As ICryptoTransform, ByVal inputByteArray As Byte()) As Byte()
            Dim length As Integer = inputByteArray.GetLength(0)

            ' transform the specified region of bytes array to resulting bytes array
            Return cryptoTransform.TransformFinalBlock(inputByteArray, 0, length)
        End Function


        ''' <summary>
        ''' Transfers string into bytes array applying UnicodeEncoding.GetBytes method
        ''' </summary>
        ''' <param name="text">String to be transformed</param>
        ''' <returns>Transformed bytes array</returns>
        ''' <remarks>System.Text.Encoding.Unicode.UnicodeEncoding()</remarks>
        Private Shared Function ConvertStringToByteArray(ByVal text As String) As Byte()
            ' try to convert string to byte array
            Return New UnicodeEncoding().GetBytes(text)
        End Function


        ''' <summary>
        ''' Transfers bytes array into string applying UnicodeEncoding.GetString method
        ''' </summary>
        ''' <param name="byteArray">Bytes array to be transformed</param>
        ''' <returns>Decoded string</returns>
        ''' <remarks>Contains string decoding and generation.
        ''' System.Text.Encoding.Unicode.UnicodeEncoding()
        ''' </remarks>
        Private Shared Function ConvertByteArrayToString(ByVal byteArray() As Byte) As String
            ' return decoded string from unicode bytes array
            Return (New UnicodeEncoding()).GetString(byteArray)
        End Function

    End Class

End Namespace
