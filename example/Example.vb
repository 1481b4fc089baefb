' Example.exe <isbn> <surname> <target path>: fetches the personalised ebook and prints what Download returned.
Module Example

    Sub Main(ByVal args As String())
        Try
            Console.WriteLine(New EbookOnline(args(0), args(1), args(2)).Download())
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

End Module
