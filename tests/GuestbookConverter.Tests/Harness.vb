Imports GuestbookConverter

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the wizard as a user does, on a UI thread of its own (the default forms are per thread),
''' and answers its dialogs from a WinForms timer that finds them among the open forms.
''' </summary>
Public Class WizardRun
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "gbconv-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly OldDb As String = IO.Path.Combine(Folder, "old.mdb")
    Public ReadOnly NewDb As String = IO.Path.Combine(Folder, "new.db")
    ''' <summary>Logins tried at frmLogin in turn, as {user, password}; Nothing presses Cancel.</summary>
    Public Logins As New Queue(Of String())
    ''' <summary>Run just before Cancel is pressed at frmLogin.</summary>
    Public BeforeCancel As Action
    Public LanguageAnswer As String = "nb-NO"
    Public Messages As New List(Of String)
    ''' <summary>What each dialog saw when it opened: its title, and the Progress window's status and bar.</summary>
    Public Seen As New List(Of String)
    Public Port As Integer

    Public Shared ReadOnly ProgramFolder As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>Where Main writes Settings.ini: beside the program (not shadow-copied, see xunit.runner.json).</summary>
    Public Shared ReadOnly SettingsIni As String = IO.Path.Combine(ProgramFolder, "Settings.ini")

    ''' <summary>Makes the old database from olddb.sql with sqlite3, then runs oldDbSql on it.</summary>
    Public Sub New(Optional ByVal oldDbSql As String = "")
        IO.Directory.CreateDirectory(Folder)
        Sqlite3(OldDb, IO.File.ReadAllText(IO.Path.Combine(ProgramFolder, "olddb.sql")) & oldDbSql)
        IO.File.Delete(SettingsIni)
    End Sub

    Private Shared Sub Sqlite3(ByVal file As String, ByVal script As String)
        Dim info As New ProcessStartInfo("sqlite3", """" & file & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using p As Process = Process.Start(info)
            p.StandardInput.Write(script)
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>Starts the SQL Server stand-in on a free port, runs newDbSql on its new database,
    ''' clicks through the wizard with every box ticked and presses Fullfør.</summary>
    Public Sub Convert(Optional ByVal newDbSql As String = "")
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" sa secret {2}", IO.Path.Combine(ProgramFolder, "SqlServerStandIn.exe"), NewDb, Port)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using server As Process = Process.Start(info)
            Try
                Assert.StartsWith("listening", server.StandardOutput.ReadLine())
                If newDbSql <> "" Then Query(newDbSql)
                OnUiThread(AddressOf ClickThrough)
            Finally
                server.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>Starts the timer that answers the dialogs, on the UI thread.</summary>
    Public Sub StartAnswering()
        Dim answerer As New Timer With {.Interval = 50}
        AddHandler answerer.Tick, AddressOf Answer
        answerer.Start()
    End Sub

    Private Sub ClickThrough()
        StartAnswering()
        Dim wizard As Main = Program.Forms.Main
        wizard.Show()
        wizard.btnNext.PerformClick()
        Program.Forms.frmAccessData.btnOpenFile.PerformClick()
        wizard.btnNext.PerformClick()
        With Program.Forms.frmSelection
            .chkFields.Checked = True
            .chkSettings.Checked = True
            .chkSearch.Checked = True
            .chkVisits.Checked = True
        End With
        wizard.btnNext.PerformClick()
    End Sub

    Private ReadOnly Answered As New HashSet(Of Form)

    ''' <summary>Each new dialog is answered once, posted to the message loop, so that the timer
    ''' goes on answering the dialogs that the answer itself opens.</summary>
    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Not f.Modal OrElse Not Answered.Add(f) Then Continue For
            Dim progressWindow As Progress = Application.OpenForms.OfType(Of Progress).FirstOrDefault()
            Seen.Add(f.Text & If(progressWindow Is Nothing, "", " | " & progressWindow.lblStatus.Text & " | " & progressWindow.pbProgress.Value))
            Dim dialog As Form = f
            f.BeginInvoke(New Action(Sub() Reply(dialog)))
        Next
    End Sub

    Private Sub Reply(ByVal f As Form)
        If TypeOf f Is frmLogin Then
            Dim login As frmLogin = f
            Dim attempt As String() = Logins.Dequeue()
            If attempt Is Nothing Then
                If BeforeCancel IsNot Nothing Then BeforeCancel()
                login.btnCancel.PerformClick()
            Else
                login.txtServer.Text = "localhost," & Port
                login.txtUserName.Text = attempt(0)
                login.txtPassword.Text = attempt(1)
                login.btnOK.PerformClick()
                If login.Visible Then Answered.Remove(login)
            End If
        ElseIf TypeOf f Is frmLanguage Then
            Dim language As frmLanguage = f
            language.lstCultures.SelectedItem = Globalization.CultureInfo.GetCultureInfo(LanguageAnswer)
            language.btnOK.PerformClick()
        ElseIf f.Text = Program.Forms.frmAccessData.OpenDBFileDialog.Title Then
            Dim children As New List(Of Control)({f})
            For i As Integer = 0 To Integer.MaxValue
                If i >= children.Count Then Exit For
                children.AddRange(children(i).Controls.Cast(Of Control))
            Next
            children.OfType(Of ComboBox).First(Function(c) c.Text = "db.mdb").Text = OldDb
            children.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
        ElseIf f.GetType().Name = "MessageBoxForm" Then
            Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
            f.Close()
        End If
    End Sub

    ''' <summary>Runs SQL on the new database and gives back the rows, each as its columns' text.</summary>
    Public Function Query(ByVal sql As String) As List(Of String())
        Dim rows As New List(Of String())
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & NewDb)
            connection.Open()
            Using command As New Mono.Data.Sqlite.SqliteCommand(sql, connection), reader As Data.IDataReader = command.ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As String
                    For i As Integer = 0 To reader.FieldCount - 1
                        Dim value As Object = reader.GetValue(i)
                        If TypeOf value Is Boolean Then value = If(value, 1, 0)
                        If TypeOf value Is Date Then value = CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff")
                        row(i) = If(reader.IsDBNull(i), Nothing, System.Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                    Next
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    Public Function Scalar(ByVal sql As String) As String
        Return Query(sql).Select(Function(r) r(0)).FirstOrDefault()
    End Function

    ''' <summary>Runs body on a new STA thread and rethrows what it threw.</summary>
    Public Shared Sub OnUiThread(ByVal body As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   body()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub
End Class
