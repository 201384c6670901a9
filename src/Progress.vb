''' <summary>
''' Shows the conversion's status and progress. The conversion runs on the UI thread, so each
''' update repaints the window at once.
''' </summary>
Public Class Progress

    Public Sub UpdateStatus(ByVal text As String)
        lblStatus.Text = text
        Refresh()
    End Sub

    ''' <summary>
    ''' Sets the bar, from 0 to 100.
    ''' </summary>
    Public Sub UpdateProgress(ByVal value As Integer)
        pbProgress.Value = value
        Refresh()
    End Sub

End Class
