Imports GuestbookConverter

''' <summary>
''' The wizard's pages, through the default instance of Main.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' Walks the page order forward and back: Next goes from frmInfo to frmAccessData to
    ''' frmSelection, and Previous retraces it, with the active MDI child of Main showing which page
    ''' is current.
    ''' </summary>
    <Fact>
    Public Sub StartsOnTheWelcomePageAndMovesThroughThePages()
        Dim run As New WizardRun()
        WizardRun.OnUiThread(Sub()
                                 run.StartAnswering()
                                 ' Main and its pages are all taken from Program.Forms, so the
                                 ' Assert.Same checks compare against the very instances the
                                 ' wizard shows.
                                 Dim wizard As Main = Program.Forms.Main
                                 wizard.Show()
                                 Assert.Same(Program.Forms.frmInfo, wizard.ActiveMdiChild)
                                 Assert.False(wizard.btnPrevious.Enabled)
                                 wizard.btnNext.PerformClick()
                                 Assert.Same(Program.Forms.frmAccessData, wizard.ActiveMdiChild)
                                 Assert.True(wizard.btnPrevious.Enabled)
                                 ' Filling the path from the file button enables Next here; with
                                 ' an empty path the next click would not leave this page.
                                 Program.Forms.frmAccessData.btnOpenFile.PerformClick()
                                 wizard.btnNext.PerformClick()
                                 Assert.Same(Program.Forms.frmSelection, wizard.ActiveMdiChild)
                                 ' On the last page Next is relabelled to finish, and going back
                                 ' one page restores the "Neste >>" label.
                                 Assert.Equal("Fullfør", wizard.btnNext.Text)
                                 wizard.btnPrevious.PerformClick()
                                 Assert.Same(Program.Forms.frmAccessData, wizard.ActiveMdiChild)
                                 Assert.Equal("Neste >>", wizard.btnNext.Text)
                                 wizard.btnPrevious.PerformClick()
                                 Assert.Same(Program.Forms.frmInfo, wizard.ActiveMdiChild)
                                 Assert.False(wizard.btnPrevious.Enabled)
                                 wizard.Close()
                             End Sub)
    End Sub

    ''' <summary>
    ''' Checks that Next is enabled only when the access page has a path and when the selection page
    ''' has at least one ticked box.
    ''' </summary>
    <Fact>
    Public Sub NextWaitsForAPathAndForATickedBox()
        Dim run As New WizardRun()
        WizardRun.OnUiThread(Sub()
                                 run.StartAnswering()
                                 Dim wizard As Main = Program.Forms.Main
                                 wizard.Show()
                                 wizard.btnNext.PerformClick()
                                 ' A fresh access page has no path, so Next starts disabled.
                                 Assert.False(wizard.btnNext.Enabled)
                                 ' Typing alone enables Next and copies the text into
                                 ' Converter.AccessPath, with no button click needed.
                                 Program.Forms.frmAccessData.txtAccessPath.Text = "typed.mdb"
                                 Assert.True(wizard.btnNext.Enabled)
                                 Assert.Equal("typed.mdb", wizard.Converter.AccessPath)
                                 Program.Forms.frmAccessData.txtAccessPath.Text = ""
                                 Assert.False(wizard.btnNext.Enabled)
                                 ' The file button writes run.OldDb into the text box, and from
                                 ' there into the converter.
                                 Program.Forms.frmAccessData.btnOpenFile.PerformClick()
                                 Assert.Equal(run.OldDb, Program.Forms.frmAccessData.txtAccessPath.Text)
                                 Assert.Equal(run.OldDb, wizard.Converter.AccessPath)
                                 Assert.True(wizard.btnNext.Enabled)
                                 wizard.btnNext.PerformClick()
                                 Assert.False(wizard.btnNext.Enabled)
                                 Dim page As frmSelection = Program.Forms.frmSelection
                                 ' Boxes and converter flags are listed in the same order, so
                                 ' index i pairs each box with its flag.
                                 Dim boxes = {page.chkVisits, page.chkSettings, page.chkFields, page.chkSearch}
                                 Dim flags As Func(Of Boolean()) = Function() New Boolean() {wizard.Converter.VisitInfo, wizard.Converter.Settings, wizard.Converter.Fields, wizard.Converter.Searches}
                                 For i As Integer = 0 To 3
                                     ' The lambda below reads this per-iteration copy rather than
                                     ' the loop variable.
                                     Dim ticked As Integer = i
                                     boxes(i).Checked = True
                                     Assert.True(wizard.btnNext.Enabled)
                                     ' For i = 2 the expected flags are {False, False, True,
                                     ' False}, so ticking chkFields sets only Fields.
                                     Assert.Equal(Enumerable.Range(0, 4).Select(Function(j) j = ticked), flags())
                                     ' Clearing the only ticked box disables Next again.
                                     boxes(i).Checked = False
                                     Assert.False(wizard.btnNext.Enabled)
                                 Next
                                 wizard.Close()
                             End Sub)
    End Sub

End Class
