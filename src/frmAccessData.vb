Public Class frmAccessData

    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        If OpenDBFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtAccessPath.Text = OpenDBFileDialog.FileName
            Main.Converter.AccessPath = OpenDBFileDialog.FileName
        End If
        ValidateNext()
    End Sub

    ''' <summary>
    ''' A path typed or pasted into the box is the chosen file as much as one picked in the dialog.
    ''' </summary>
    Private Sub txtAccessPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAccessPath.TextChanged
        Main.Converter.AccessPath = txtAccessPath.Text
        ValidateNext()
    End Sub

    ''' <summary>
    ''' The Next button belongs to Main and is shared by every page, so its state is reset each time
    ''' this page becomes active.
    ''' </summary>
    Private Sub frmAccessData_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ValidateNext()
    End Sub

    ''' <summary>
    ''' Next is enabled only while the path box holds text.
    ''' </summary>
    Private Sub ValidateNext()
        If txtAccessPath.Text = "" Then
            Main.btnNext.Enabled = False
        Else
            Main.btnNext.Enabled = True
        End If
    End Sub

End Class
