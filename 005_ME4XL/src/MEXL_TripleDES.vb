Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' TripleDES (CBC, PKCS7 padding) over UTF-8 text with the key and IV it is given. Encrypt returns
''' base64 text; Decrypt takes base64 text and returns the clear text.
''' </summary>
Public Class MEXL_TripleDES
    Private ReadOnly m_key() As Byte
    Private ReadOnly m_iv() As Byte

    Public Sub New(ByVal key() As Byte, ByVal iv() As Byte)
        m_key = key
        m_iv = iv
    End Sub

    Public Function Encrypt(ByVal plainText As String) As String
        Dim input() As Byte = Encoding.UTF8.GetBytes(plainText)
        Return Convert.ToBase64String(Transform(input, True))
    End Function

    Public Function Decrypt(ByVal cipherText As String) As String
        Dim input() As Byte = Convert.FromBase64String(cipherText)
        Return Encoding.UTF8.GetString(Transform(input, False))
    End Function

    Private Function Transform(ByVal input() As Byte, ByVal encrypting As Boolean) As Byte()
        Using tdes As New TripleDESCryptoServiceProvider()
            tdes.Mode = CipherMode.CBC
            tdes.Padding = PaddingMode.PKCS7
            Dim xform As ICryptoTransform
            If encrypting Then
                xform = tdes.CreateEncryptor(m_key, m_iv)
            Else
                xform = tdes.CreateDecryptor(m_key, m_iv)
            End If
            Using xform
                Return xform.TransformFinalBlock(input, 0, input.Length)
            End Using
        End Using
    End Function
End Class
