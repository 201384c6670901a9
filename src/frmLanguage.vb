''' <summary>
''' Asks for the culture of a language whose stored name CultureInfo does not know.
''' </summary>
Public Class frmLanguage

    ''' <summary>
    ''' The culture picked, once ShowDialog has returned OK.
    ''' </summary>
    Public Culture As Globalization.CultureInfo

    Private Sub frmLanguage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cultures As Globalization.CultureInfo() = Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.AllCultures)
        Array.Sort(cultures, Function(a, b) String.Compare(a.DisplayName, b.DisplayName))
        lstCultures.Items.AddRange(cultures)
    End Sub

    ''' <summary>
    ''' Hides Cancel, so that the dialog closes only with a culture picked.
    ''' </summary>
    Public Sub HideButton(ByVal sender As Object, ByVal e As System.EventArgs)
        btnCancel.Visible = False
    End Sub

    Private Sub lstCultures_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCultures.SelectedIndexChanged
        btnOK.Enabled = lstCultures.SelectedItem IsNot Nothing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Culture = lstCultures.SelectedItem
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
