Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Namespace Stuff
Public Class AES
    ''' <summary>
    ''' The single TripleDES provider holds the key and IV set in the constructor, and both
    ''' Verschluesseln and Entschluesseln create their transforms from it, so text only decrypts
    ''' with an instance built from the same key string.
    ''' </summary>
    Private TripleDes As New TripleDESCryptoServiceProvider

#Region "Functions"
    ''' <summary>
    ''' SHA-1 of the UTF-16 bytes of key, cut or zero-padded to length bytes: the 20-byte hash gets
    ''' 4 trailing zero bytes for a 24-byte TripleDES key and keeps only its first 8 bytes for an
    ''' 8-byte IV.
    ''' </summary>
    Private Function TruncateHash(ByVal key As String, ByVal length As Integer) As Byte()

        Dim sha1 As New SHA1CryptoServiceProvider

        ' Hash the key 
        Dim keyBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(key)
        Dim hash() As Byte = sha1.ComputeHash(keyBytes)

        ' Truncate or pad the hash 
        ReDim Preserve hash(length - 1)
        Return hash
    End Function
#End Region

    ''' <summary>
    ''' VB runs field initializers before the body of Sub New, so key already holds its value here
    ''' even though it is declared below; the IV comes from a constant, so every instance encrypts
    ''' the same text identically.
    ''' </summary>
    Sub New()
        ' Initialize the crypto provider.
        Me.TripleDes.Key = TruncateHash(key, TripleDes.KeySize \ 8)
        Me.TripleDes.IV = TruncateHash("", TripleDes.BlockSize \ 8)
    End Sub

    Private key As String = "<ENCRYPTION_KEY>"


#Region "misc"
    ''' <summary>
    ''' UTF-16 text in, Base64 out; FlushFinalBlock writes the padded last block, without it the
    ''' output would lack the final bytes.
    ''' </summary>
    Public Function Verschluesseln(klarText As String) As String
        Dim textBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(klarText)
        Dim ms As New MemoryStream
        Dim encStream As New CryptoStream(ms, TripleDes.CreateEncryptor(), CryptoStreamMode.Write)

        encStream.Write(textBytes, 0, textBytes.Length)
        encStream.FlushFinalBlock()
        Return Convert.ToBase64String(ms.ToArray)
    End Function

    ''' <summary>
    ''' Reverses Verschluesseln; malformed Base64 or wrong padding throws to the caller.
    ''' </summary>
    Public Function Entschluesseln(verschluesselterText As String) As String
        Dim textBytes() As Byte = Convert.FromBase64String(verschluesselterText)

        Dim ms As New MemoryStream
        Dim decStream As New CryptoStream(ms, TripleDes.CreateDecryptor(), CryptoStreamMode.Write)

        decStream.Write(textBytes, 0, textBytes.Length)
        decStream.FlushFinalBlock()
        Return System.Text.Encoding.Unicode.GetString(ms.ToArray)
    End Function
#End Region

End Class
End Namespace
