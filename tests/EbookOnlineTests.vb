' Each test starts the server's stand-in at the ServerUrl setting's default address.
Public Class EbookOnlineTests

    Private Const TestKey As String = "ebook-test-key-012345678"
    Private ReadOnly m_Path As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")

    ' Clicks Cancel on the open dialog as soon as cancelWhen holds for it.
    Private Function Download(ByVal key As String, ByVal pause As Integer, ByVal surname As String, Optional ByVal cancelWhen As Func(Of Form, Boolean) = Nothing) As Boolean
        ' The pause delays generation by that many milliseconds and each of the ten download parts
        ' by a tenth of it.
        Dim server As HttpListener = EbookServer.Start("http://localhost:8080/", key, pause)
        ' Polls every 50 ms, and only when a cancel condition is given; Tick runs on the message
        ' loop that ShowDialog keeps going.
        Dim timer As New Timer() With {.Interval = 50, .Enabled = cancelWhen IsNot Nothing}
        AddHandler timer.Tick, Sub()
                                   If Application.OpenForms.Count > 0 AndAlso cancelWhen(Application.OpenForms(0)) Then
                                       timer.Stop()
                                       CType(Application.OpenForms(0).Controls("btnCancel"), Button).PerformClick()
                                   End If
                               End Sub
        Try
            Return New EbookOnline("978-3-16-148410-0", surname, m_Path).Download()
        Finally
            timer.Dispose()
            ' Closing frees port 8080 for the next test.
            server.Close()
        End Try
    End Function

    <Fact>
    Public Sub DownloadWritesPersonalisedFile()
        Assert.True(Download(TestKey, 0, "Müller Lüdenscheid"))
        Dim text As String = File.ReadAllText(m_Path)
        File.Delete(m_Path)
        Assert.StartsWith("978-3-16-148410-0 Müller Lüdenscheid ", text)
    End Sub

    <Fact>
    Public Sub CancelDuringGenerationReturnsFalse()
        ' A 3000 ms pause keeps generation running, and Marquee shows the bar has not yet switched
        ' to the download.
        Assert.False(Download(TestKey, 3000, "Meier", Function(form) CType(form.Controls("ProgressBar1"), ProgressBar).Style = ProgressBarStyle.Marquee))
        Assert.False(File.Exists(m_Path))
    End Sub

    <Fact>
    Public Sub CancelDuringDownloadLeavesNoPartialFile()
        ' With 200 ms between parts, the download is still running once the label leaves 0%.
        Assert.False(Download(TestKey, 2000, "Meier", Function(form) form.Controls("lblRest").Text <> "0%"))
        Assert.False(File.Exists(m_Path))
    End Sub

    <Fact>
    Public Sub WrongKeyThrowsWebException()
        Assert.Throws(Of WebException)(Function() Download("other-test-key-876543210", 0, "Meier"))
    End Sub

End Class
