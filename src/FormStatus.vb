''' <summary>
''' Shows progress for one EbookOnline job, with the target path in the label and ISBN and surname
''' in the title. SetStatus fills the bar, ShowEvent switches it to marquee, and Cancel uses that
''' style to choose which operation to stop.
''' </summary>
Public Class FormStatus

    Private m_EbookOnline As EbookOnline

    Public Sub New(ByVal clsEbookOnline As EbookOnline)
        InitializeComponent()
        m_EbookOnline = clsEbookOnline
        lblText.Text = m_EbookOnline.ZielPfad
        Text = "ISBN " & m_EbookOnline.Isbn & " - " & m_EbookOnline.Surname
    End Sub

    Public Sub SetStatus(ByVal p As Integer)
        ' The bar's default range is 0 to 100, so p outside Minimum..Maximum throws.
        ProgressBar1.Value = p
        lblRest.Text = CStr(p) & "%"
    End Sub

    Public Sub ShowEvent()
        ProgressBar1.Style = ProgressBarStyle.Marquee
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        If m_EbookOnline IsNot Nothing Then
            ' Only ShowEvent sets Marquee, so that style marks the generate phase; otherwise the
            ' download is cancelled.
            If ProgressBar1.Style = ProgressBarStyle.Marquee Then
                m_EbookOnline.CancelGenerate()
            Else
                m_EbookOnline.CancelDownload()
            End If
        End If
    End Sub

End Class
