' Fetches from the ebook server a copy personalised for the buyer, showing FormStatus meanwhile.
Public Class EbookOnline

    Private WithEvents m_Form As FormStatus
    Private WithEvents m_Client As WebClient
    Private m_Error As Exception
    Private m_Done As Boolean

    Public Sub New(ByVal isbn As String, ByVal surname As String, ByVal zielPfad As String)
        Me.Isbn = isbn
        Me.Surname = surname
        Me.ZielPfad = zielPfad
    End Sub

    Public ReadOnly Property Isbn As String
    Public ReadOnly Property Surname As String
    Public ReadOnly Property ZielPfad As String

    ' True once the file stands at ZielPfad, False after Cancel; throws a server or network error.
    Public Function Download() As Boolean
        m_Form = New FormStatus(Me)
        m_Form.ShowDialog()
        m_Form.Dispose()
        If m_Error IsNot Nothing Then Throw m_Error
        Return m_Done
    End Function

    Public Sub CancelGenerate()
        m_Client.CancelAsync()
    End Sub

    Public Sub CancelDownload()
        m_Client.CancelAsync()
    End Sub

    ' Generation: the server answers with the download address once the file is ready.
    Private Sub m_Form_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles m_Form.Shown
        Dim iv(7) As Byte
        Dim rng As New RNGCryptoServiceProvider()
        rng.GetBytes(iv)
        Dim plainText As String = "isbn=" & Isbn & "&surname=" & PHP.phpUrlEncode(Surname) & _
            "&time=" & UnixTime.GetTimestamp(DateTime.UtcNow)
        Dim data As Byte() = PHP.phpCBCEncrypt(plainText, Encoding.ASCII.GetBytes(My.MySettings.Default.Key), iv)
        m_Form.ShowEvent()
        m_Client = New WebClient()
        m_Client.DownloadStringAsync(New Uri(My.MySettings.Default.ServerUrl & _
            "?iv=" & PHP.phpUrlEncode(Convert.ToBase64String(iv)) & _
            "&data=" & PHP.phpUrlEncode(Convert.ToBase64String(data))))
    End Sub

    Private Sub m_Client_DownloadStringCompleted(ByVal sender As Object, ByVal e As DownloadStringCompletedEventArgs) Handles m_Client.DownloadStringCompleted
        If e.Cancelled OrElse e.Error IsNot Nothing Then
            Finish(e)
        Else
            m_Form.ProgressBar1.Style = ProgressBarStyle.Blocks
            m_Client.DownloadFileAsync(New Uri(e.Result), ZielPfad)
        End If
    End Sub

    ' Also raised while the generate answer comes in: only the download feeds the bar.
    Private Sub m_Client_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles m_Client.DownloadProgressChanged
        If m_Form.ProgressBar1.Style <> ProgressBarStyle.Marquee Then m_Form.SetStatus(e.ProgressPercentage)
    End Sub

    Private Sub m_Client_DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles m_Client.DownloadFileCompleted
        m_Done = Not e.Cancelled AndAlso e.Error Is Nothing
        ' a cancelled or failed download leaves no partial file
        If Not m_Done Then File.Delete(ZielPfad)
        Finish(e)
    End Sub

    Private Sub Finish(ByVal e As AsyncCompletedEventArgs)
        If Not e.Cancelled Then m_Error = e.Error
        m_Client.Dispose()
        m_Form.Close()
    End Sub

End Class
