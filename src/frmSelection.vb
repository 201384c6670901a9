''' <summary>
''' Mirrors four checkboxes into flags on Main.Converter and keeps Main.btnNext enabled only while
''' at least one box is ticked. Each checkbox handler stores its flag first, then re-evaluates the
''' button.
''' </summary>
Public Class frmSelection

    Private Sub chkVisits_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisits.CheckedChanged
        Main.Converter.VisitInfo = chkVisits.Checked
        ValidateNext()
    End Sub

    Private Sub chkSettings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSettings.CheckedChanged
        Main.Converter.Settings = chkSettings.Checked
        ValidateNext()
    End Sub

    Private Sub chkFields_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFields.CheckedChanged
        Main.Converter.Fields = chkFields.Checked
        ValidateNext()
    End Sub

    Private Sub chkSearch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSearch.CheckedChanged
        Main.Converter.Searches = chkSearch.Checked
        ValidateNext()
    End Sub

    ''' <summary>
    ''' Re-checks whenever the form comes to the front, so the button matches the boxes even when no
    ''' box changed.
    ''' </summary>
    Private Sub frmSelection_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ValidateNext()
    End Sub

    Private Sub ValidateNext()
        ' Disabled only when all four boxes are unticked; any one ticked enables Next.
        If Not (chkVisits.Checked OrElse chkSearch.Checked OrElse chkSettings.Checked OrElse chkFields.Checked) Then
            Main.btnNext.Enabled = False
        Else
            Main.btnNext.Enabled = True
        End If
    End Sub
End Class
