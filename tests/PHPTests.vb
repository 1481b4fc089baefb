''' <summary>
''' Checks the helpers that EbookOnline uses to build its request: URL encoding spelled as PHP
''' spells it, Triple DES CBC encryption that a zero-padding decryptor reads back, and seconds
''' counted from 1970.
''' </summary>
Public Class PHPTests

    <Fact>
    Public Sub UrlEncodeSpellsAsPhp()
        ' The space becomes a plus, the characters !'()* are percent-encoded, and ü is encoded as
        ' its two UTF-8 bytes; hex case is ignored.
        Assert.Equal("a+b%21%27%28%29%2A%C3%BC", PHP.phpUrlEncode("a b!'()*ü"), ignoreCase:=True)
    End Sub

    <Fact>
    Public Sub CBCEncryptDecryptsBackAndPadsWithZeros()
        Dim key As Byte() = Encoding.ASCII.GetBytes("ebook-test-key-012345678")
        Dim iv As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
        Dim tDESalg As New TripleDESCryptoServiceProvider() With {.Padding = PaddingMode.None}
        ' Ten bytes are zero-padded up to two 8-byte blocks, and sixteen bytes fill two blocks
        ' exactly, so both give 16 bytes of cipher.
        For Each text As String In {"0123456789", "0123456789abcdef"}
            Dim cipher As Byte() = PHP.phpCBCEncrypt(text, key, iv)
            Assert.Equal(16, cipher.Length)
            Dim plain As Byte() = tDESalg.CreateDecryptor(key, iv).TransformFinalBlock(cipher, 0, cipher.Length)
            Assert.Equal(text, Encoding.UTF8.GetString(plain).TrimEnd(ChrW(0)))
        Next
    End Sub

    <Fact>
    Public Sub TimestampCountsSecondsFrom1970()
        Assert.Equal(1000000000, UnixTime.GetTimestamp(New DateTime(2001, 9, 9, 1, 46, 40)))
        Assert.Equal(60, UnixTime.GetTimestamp(New DateTime(1969, 12, 31, 23, 59, 0)))
    End Sub

End Class
