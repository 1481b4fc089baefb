Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

Public Class PHP

    ' escape some characters that have special meanings. this function mimics
    ' the PHP urlencode() function.
    Public Shared Function phpUrlEncode(ByVal str As String) As String

        ' UrlEncode turns spaces into "+" as PHP does but leaves these five characters; replacing
        ' them afterwards keeps each added "%" from being encoded again.
        str = System.Web.HttpUtility.UrlEncode(str, System.Text.Encoding.UTF8)
        str = str.Replace("!", "%21")
        str = str.Replace("'", "%27")
        str = str.Replace("(", "%28")
        str = str.Replace(")", "%29")
        str = str.Replace("*", "%2A")
        Return str
    End Function


    '' encrypt a (UTF8) string with Triple DES CBC, padding with zeros so that
    '' the plainText is a multiple of 8 bytes.
    Public Shared Function phpCBCEncrypt(ByVal plainText As String, _
                                           ByVal key As Byte(), _
                                           ByVal iv As Byte()) As Byte()

        Dim clearBytes As Byte() = (New UTF8Encoding()).GetBytes(plainText)
        ' set up Triple DES encryption object with padding
        Dim tDESalg As New TripleDESCryptoServiceProvider()

        ' No block is added when the text is already a multiple of 8 bytes: 10 UTF-8 bytes give 16
        ' cipher bytes, 16 give 16.
        tDESalg.Padding = PaddingMode.Zeros

        ' do the encryption
        Dim encryptor As ICryptoTransform = tDESalg.CreateEncryptor(key, iv)
        ' use memory stream to connect the cryto stream
        Dim msEncrypt As New MemoryStream()
        ' add the encrypt/write connection
        Dim csEncrypt As New CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write)
        ' write the data, which fills the memory buffer
        csEncrypt.Write(clearBytes, 0, clearBytes.Length)
        ' Writes out the last block before the stream is read.
        csEncrypt.FlushFinalBlock()

        ' move the cursor of the memory stream to the beginning
        msEncrypt.Position = 0

        ' copy from memory stream to a working array
        Dim cipher As Byte() = New Byte(CInt(msEncrypt.Length - 1)) {}
        msEncrypt.Read(cipher, 0, CInt(msEncrypt.Length))

        ' This also closes the memory stream, so it must follow the read.
        csEncrypt.Close()
        ' cipher is the encrypted message
        Return cipher
    End Function

   
End Class
