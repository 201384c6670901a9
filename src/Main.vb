Imports System.ComponentModel
Imports LANBETEC.Guestbook.Utilities.Crypt
Imports System.Data.SqlClient
Imports Guestbook
Imports Guestbook.DataAccess
Imports System.Threading
Imports Guestbook.Types
''' <summary>
''' Wizard host form: the pages are MDI children, and finishing runs the conversion.
''' </summary>
Public Class Main
    ''' <summary>
    ''' Raised only by btnNext_Click, when Next is clicked while the last page is shown.
    ''' Main_DoFinish handles it through Handles Me.DoFinish, so the whole conversion runs on the UI
    ''' thread inside that click.
    ''' </summary>
    Public Event DoFinish As EventHandler
    ''' <summary>
    ''' Holds the wizard pages in display order. Main_Load fills it, and btnNext_Click and
    ''' btnPrevious_Click walk it only through llNode's Next and Previous links.
    ''' </summary>
    Private llForms As LinkedList(Of Form)
    ''' <summary>
    ''' The node of the page now shown. Every move changes it after the neighbour page is shown, so
    ''' its Next and Previous always describe the current page's neighbours.
    ''' </summary>
    Private llNode As LinkedListNode(Of Form)
    ''' <summary>
    ''' Zero-based index of the shown page, kept in step with llNode: 0 on frmInfo, 1 on
    ''' frmAccessData, 2 on frmSelection.
    ''' </summary>
    Private CurrentPosition As Integer = 0
    ''' <summary>
    ''' Created in Main_Load. Main_DoFinish reads AccessPath for the connection string, and the
    ''' Fields, Settings, Searches and VisitInfo flags decide which Access tables are read and
    ''' converted.
    ''' </summary>
    Public Converter As ConvertToSQL


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel ends the application without converting anything.
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Next shows the following page as an MDI child filling the form. On the last page its caption
    ''' becomes "Fullfør", and the next click raises DoFinish instead of moving.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ' Moves forward only when there is a later page. On the last page the Else branch raises
        ' DoFinish instead.
        If llNode.Next IsNot Nothing Then
            ' Each page becomes a child of this form before it is shown, so the docking below
            ' fills this form's client area rather than a separate window.
            llNode.Next.Value.MdiParent = Me
            llNode.Next.Value.Dock = DockStyle.Fill
            llNode.Next.Value.Show()
            ' Activate brings the page to the front, because the earlier pages stay open as MDI
            ' children behind it.
            llNode.Next.Value.Activate()
            ' The position and llNode advance together. The caption check below must come after
            ' llNode moves, because it tests the new node's Next.
            CurrentPosition += 1
            llNode = llNode.Next
            If llNode.Next Is Nothing Then
                btnNext.Text = "Fullfør"
            End If
            ' After moving forward the old node is always the Previous of the new one, so this
            ' test always passes here and Previous becomes usable from the second page on.
            If llNode.Previous IsNot Nothing Then
                btnPrevious.Enabled = True
            End If
        Else
            ' The click's own sender and arguments are passed on. Main_DoFinish later forwards
            ' sender to frmLanguage.HideButton.
            RaiseEvent DoFinish(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole conversion. It reads every selected part of the Access file into lists,
    ''' writes them to SQL Server in one transaction, then writes the remaining options to
    ''' Settings.ini. Companies, languages, barcodes and labels all come from the Settings table, so
    ''' they are converted only when Settings is selected.
    ''' </summary>
    Private Sub Main_DoFinish(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoFinish
        ' These lists hold everything read from Access before any write begins.
        Dim lstAccessCompanys As New List(Of Company)
        Dim lstAccessFields As New List(Of Field)
        Dim lstAccessLanguages As New List(Of Language)
        Dim lstAccessFieldText As New List(Of FieldText)
        Dim lstAccessSearches As New List(Of Search)
        Dim lstAccessBarcode As New List(Of Barcodes)
        Dim lstAccessLabelSetup As New List(Of LabelSetting)
        Dim lstAccessLabelLines As New List(Of LabelLines)
        Dim lstAccessSettings As New List(Of Settings)
        ' Each list is filled in the read phase and written in the matching block of the write
        ' phase. A list left empty skips its write block.
        Dim lstAccessEntrys As New List(Of Entry)
        ' The Jet 4.0 OLE DB provider exists only as 32-bit, so the process must run as 32-bit for
        ' this connection to open.
        Dim strAccessConnection As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Converter.AccessPath & ";Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
        ' The connection is only built here. Every block below opens it and closes it again, so
        ' this one object serves every Access read.
        Dim sqlAccessConnection As New OleDb.OleDbConnection(strAccessConnection)
        Dim sqlAccessCommand As OleDb.OleDbCommand

        ' One counter and one total drive the progress bar in both phases. They are reset before
        ' the SQL Server writes begin.
        Dim intRecCounter As Integer = 0
        Dim intTotalRecsFromAccess As Integer = 0
        ' Percent from 0 to 100, recomputed after each step as intRecCounter /
        ' intTotalRecsFromAccess * 100.
        Dim intProgress As Integer = 0
        Dim strVisitComment As String = ""

        ' This command serves the version query and the three count queries, and it is disposed in
        ' the Finally below.
        sqlAccessCommand = New OleDb.OleDbCommand()
        sqlAccessCommand.Connection = sqlAccessConnection
        Try
            sqlAccessConnection.Open()

            sqlAccessCommand.CommandText = "Select Max(Version) from DBVersion"
            ' IIf evaluates both of its branches, so ExecuteScalar runs twice here. An empty
            ' DBVersion table makes Max return DBNull, which gives 0 and fails the version check
            ' below.
            Dim intAccessDBVersion As Integer = IIf((sqlAccessCommand.ExecuteScalar Is DBNull.Value), 0, sqlAccessCommand.ExecuteScalar)
            ' Only database version 7 is accepted. Application.Exit does not end this method, so
            ' the Exit Sub after it is needed.
            If intAccessDBVersion <> 7 Then
                MsgBox("Feil database versjon." & Environment.NewLine & "Din versjon: " & intAccessDBVersion & _
                    Environment.NewLine & "Tillatt versjon: 7" & Environment.NewLine & Environment.NewLine & _
                    "Vennligst oppgrader din gamle versjon av BRAVEBEX Gjestebok til " & Environment.NewLine & _
                    "versjon 2.7.257, start programmet for så å avslutte. " & Environment.NewLine & _
                    "Gå så til programmappe og kjør GuestbookConverter.exe manuelt!", MsgBoxStyle.Exclamation)
                Application.Exit()
                Exit Sub
            End If

            ' Only selected parts count toward the total. For example, 10 fields, settings (7), 3
            ' searches and 80 visits give a total of 100, so each step is one percent.
            If Converter.Fields = True Then
                sqlAccessCommand.CommandText = "Select Count(*) from Fields"
                ' Progress total: one step per field row, seven for settings, one per search and
                ' one per visit.
                intTotalRecsFromAccess += sqlAccessCommand.ExecuteScalar
            End If
            If Converter.Settings = True Then
                ' Seven is the number of progress steps the settings block below takes: settings
                ' read, two languages, general settings, companies, barcodes and labels. Adding or
                ' removing a step there means changing this count, or the bar stops short of or
                ' runs past 100.
                intTotalRecsFromAccess += 7
            End If
            If Converter.Searches = True Then
                sqlAccessCommand.CommandText = "Select count(*) from Searches"
                ' ExecuteScalar returns the count as an object. The += converts it to Integer
                ' late-bound, and that works because Option Strict is not in force.
                intTotalRecsFromAccess += sqlAccessCommand.ExecuteScalar
            End If
            If Converter.VisitInfo = True Then
                sqlAccessCommand.CommandText = "Select count(*) from Visits"
                intTotalRecsFromAccess += sqlAccessCommand.ExecuteScalar
            End If

        Catch ex As OleDb.OleDbException
            ' Both catches do the same thing: show the message and end the program. The Finally
            ' still runs after Exit Sub, so the connection is closed either way.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Application.Exit()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Application.Exit()
            Exit Sub
        Finally
            ' Each read below reopens this same connection and closes it in its own Finally, so
            ' every block must open it itself.
            sqlAccessConnection.Close()
            ' Only the command is disposed. The connection object is kept and reopened by the
            ' language read below.
            sqlAccessCommand.Dispose()
        End Try

        ' Both stay empty if no matching Settings row exists. The culture lookup below then
        ' receives an empty name.
        Dim DefaultLanguage As String = ""
        Dim AlternativeLanguage As String = ""
        ' A second command on the same connection. It is disposed in this block's Finally, like
        ' the first.
        Dim LanguageCommand As New OleDb.OleDbCommand
        LanguageCommand.Connection = sqlAccessConnection

        Try
            sqlAccessConnection.Open()
            ' Text_0 names the default language culture and Text_4 the alternative. If several
            ' rows match, the last one read wins.
            LanguageCommand.CommandText = "Select Value from Settings Where Setting = 'Text_0'"
            ' The reader must be closed before the same command runs again with the Text_4 query,
            ' so the two reads stay strictly one after the other.
            Dim tmpLanguageReader As OleDb.OleDbDataReader = LanguageCommand.ExecuteReader
            While tmpLanguageReader.Read()
                ' Assigning the column to a String throws on a DBNull value. That case lands in
                ' the catch below and ends the program.
                DefaultLanguage = tmpLanguageReader(0)
            End While
            tmpLanguageReader.Close()
            LanguageCommand.CommandText = "Select Value from Settings Where Setting = 'Text_4'"
            tmpLanguageReader = LanguageCommand.ExecuteReader
            While tmpLanguageReader.Read()
                AlternativeLanguage = tmpLanguageReader(0)
            End While
            tmpLanguageReader.Close()
        Catch ex As OleDb.OleDbException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Application.Exit()
            Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Application.Exit()
            Exit Sub
        Finally
            ' Closed again here, so the field read that follows must open the connection itself.
            sqlAccessConnection.Close()
            LanguageCommand.Dispose()
        End Try

        ' One variable serves both prompts. A new frmLanguage is created for each prompt, so the
        ' second choice never sees state from the first.
        Dim frmNewL As frmLanguage

        ' These two cultures key every text row and language written later. Their Name values
        ' become FieldText.Culture and Language.ID.
        Dim DefaultCulture As Globalization.CultureInfo
        Dim AlternativeCulture As Globalization.CultureInfo

        Try
            ' GetCultureInfo throws for a name it does not know. The user then picks the culture
            ' in frmLanguage, and that choice is used for the field texts and languages.
            DefaultCulture = Globalization.CultureInfo.GetCultureInfo(DefaultLanguage, DefaultLanguage)
        Catch ex As Exception
            frmNewL = New frmLanguage
            ' The caption shows the unrecognised name read from Access, so the user can see which
            ' setting failed.
            frmNewL.Text = "Velg språk for standard språk. (" & DefaultLanguage & ")"
            frmNewL.HideButton(sender, New System.EventArgs)
            frmNewL.StartPosition = FormStartPosition.CenterScreen
            ' ShowDialog blocks until the form closes. Culture is read only after that, so the
            ' user's choice is what gets used.
            frmNewL.ShowDialog()
            DefaultCulture = frmNewL.Culture
        End Try

        Try
            ' Same lookup and fallback as the default language, but for the Text_4 value.
            AlternativeCulture = Globalization.CultureInfo.GetCultureInfo(AlternativeLanguage, AlternativeLanguage)
        Catch ex As Exception
            frmNewL = New frmLanguage
            frmNewL.Text = "Velg språk for alternativt språk. (" & AlternativeLanguage & ")"
            frmNewL.HideButton(sender, New System.EventArgs)
            frmNewL.StartPosition = FormStartPosition.CenterScreen
            frmNewL.ShowDialog()
            AlternativeCulture = frmNewL.Culture
        End Try


        ' Any error in reading or writing that is not caught inside ends the method at the
        ' outermost catch, which shows it and ends the program.
        Try
            ' Show with Me as owner does not wait, so this method keeps running while the progress
            ' form is visible. Every update comes from this same method.
            Dim frmProgress As New Progress
            frmProgress.StartPosition = FormStartPosition.CenterScreen
            frmProgress.Show(Me)
            frmProgress.UpdateStatus("Laster inn og behandler feltdata...")
            ' Starts at 0. intProgress has not moved yet at this point.
            frmProgress.UpdateProgress(intProgress)

            If Converter.Fields = True Then
                ' Each read block builds its own command but reuses the shared connection, and
                ' opens it just before use.
                Dim sqlAccessFieldsCommand As New OleDb.OleDbCommand("Select * From Fields", sqlAccessConnection)
                sqlAccessConnection.Open()
                Try
                    Dim rdrFieldsReader As OleDb.OleDbDataReader
                    rdrFieldsReader = sqlAccessFieldsCommand.ExecuteReader
                    ' With no rows the loop is skipped, and the padding loop below then adds
                    ' sixteen blank fields with StoreIndex 1 to 16.
                    If rdrFieldsReader.HasRows = True Then
                        While rdrFieldsReader.Read = True
                            Dim tmpField As New Field
                            ' Each column is read by name and converted implicitly to the
                            ' property's type. A renamed or missing column throws and lands in
                            ' this block's catch.
                            tmpField.StoreIndex = rdrFieldsReader("StoreIndex")
                            tmpField.Name = rdrFieldsReader("Name")
                            tmpField.IsInUse = rdrFieldsReader("InUse")
                            tmpField.IsObligatory = rdrFieldsReader("Obligatory")
                            tmpField.DisplayOrder = rdrFieldsReader("DisplayOrder")
                            tmpField.FieldType = rdrFieldsReader("FieldType")
                            tmpField.ListMode = rdrFieldsReader("ListMode")
                            ' Underscores in the stored list text become line breaks.
                            tmpField.ListText = Replace(rdrFieldsReader("ListText"), "_", Environment.NewLine)
                            tmpField.ListFile = rdrFieldsReader("ListFile")
                            tmpField.IsAdministration = rdrFieldsReader("Administration")
                            tmpField.IsEmployee = rdrFieldsReader("Employee")
                            ' Only the field with DisplayOrder 1 becomes the search field; all
                            ' other fields keep the default.
                            If tmpField.DisplayOrder = 1 Then
                                tmpField.IsSearchField = True
                            End If
                            tmpField.ListFileFields = rdrFieldsReader("ListFileFields")
                            tmpField.ListFileFieldSep = rdrFieldsReader("ListFileFieldSep")
                            ' An empty ListFileFieldStart is stored as 0.
                            tmpField.ListFileFieldStart = IIf(rdrFieldsReader("ListFileFieldStart") = "", 0, rdrFieldsReader("ListFileFieldStart"))

                            ' Each field yields two text rows, one per language, both keyed by the
                            ' field's StoreIndex. The second language's texts come from the Lng2
                            ' columns.
                            Dim tmpFieldText As New FieldText
                            ' The same culture names are used again when the language rows are
                            ' built in the settings block, so each text row's culture matches a
                            ' Language.ID.
                            tmpFieldText.Culture = DefaultCulture.Name
                            tmpFieldText.StoreIndex = tmpField.StoreIndex
                            tmpFieldText.Text = rdrFieldsReader("Caption")
                            tmpFieldText.HelpText = rdrFieldsReader("HelpText")
                            tmpFieldText.DefaultText = rdrFieldsReader("Default")
                            Dim tmpFieldText2 As New FieldText
                            tmpFieldText2.Culture = AlternativeCulture.Name
                            tmpFieldText2.StoreIndex = tmpField.StoreIndex
                            tmpFieldText2.Text = rdrFieldsReader("Lng2Caption")
                            tmpFieldText2.HelpText = rdrFieldsReader("Lng2HelpText")
                            tmpFieldText2.DefaultText = rdrFieldsReader("Lng2Default")

                            ' Each field counts as one progress step, even though it adds one
                            ' Field and two FieldText items. The read total was based on the field
                            ' count alone.
                            lstAccessFields.Add(tmpField)
                            lstAccessFieldText.Add(tmpFieldText)
                            lstAccessFieldText.Add(tmpFieldText2)
                            intRecCounter += 1
                            ' VB's / divides in floating point, and assigning to an Integer
                            ' rounds. For example, 3 of 8 records gives 37.5, stored as 38.
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        End While

                    End If
                    ' Closed only on success. On an exception the Finally below closes the
                    ' connection, and that also ends the reader.
                    rdrFieldsReader.Close()
                Catch ex As OleDb.OleDbException
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Finally
                    ' Closing here is what lets the settings, search and visit blocks reopen the
                    ' same connection.
                    sqlAccessConnection.Close()
                    sqlAccessFieldsCommand.Dispose()
                End Try
                ' Pads the field list to sixteen entries, one per Value1 to Value16 column that
                ' every visit carries. With 10 fields read, x runs from 10 to 15 and adds six
                ' blank fields with StoreIndex and DisplayOrder 11 to 16. Each blank field also
                ' gets an empty text row for both languages. With 16 or more fields read, nothing
                ' is added.
                For x As Integer = lstAccessFields.Count To 15 Step 1
                    Dim tmpField As New Field
                    ' Count + 1 is taken before the Add below, so each blank field continues the
                    ' numbering: with 14 fields read, the two added get StoreIndex 15 and 16.
                    tmpField.StoreIndex = lstAccessFields.Count + 1
                    tmpField.DisplayOrder = lstAccessFields.Count + 1
                    Dim tmpText As New FieldText
                    tmpText.StoreIndex = lstAccessFields.Count + 1
                    tmpText.Culture = DefaultCulture.Name
                    Dim tmpText2 As New FieldText
                    tmpText2.StoreIndex = lstAccessFields.Count + 1
                    tmpText2.Culture = AlternativeCulture.Name
                    ' A For loop's bounds are evaluated once, so growing the list inside the loop
                    ' does not lengthen it. The Count used above grows by one each pass.
                    lstAccessFields.Add(tmpField)
                    lstAccessFieldText.Add(tmpText)
                    lstAccessFieldText.Add(tmpText2)
                Next
            End If

            ' Handle settings
            frmProgress.UpdateStatus("Leser og behandler innstillinger...")
            ' Declared outside the If because the INI writing at the end reads it. It stays empty
            ' when settings are not selected, and the INI writing is then skipped.
            Dim dicSettings As New Dictionary(Of String, String)
            If Converter.Settings Then
                Dim sqlAccessSettingsCommand As New OleDb.OleDbCommand("Select * From Settings", sqlAccessConnection)
                ' Reopened for this read and closed in this block's Finally.
                sqlAccessConnection.Open()
                Try
                    Dim rdrSettingsReader As OleDb.OleDbDataReader
                    rdrSettingsReader = sqlAccessSettingsCommand.ExecuteReader
                    If rdrSettingsReader.HasRows = True Then
                        While rdrSettingsReader.Read = True

                            ' Dictionary.Add throws on a repeated Setting name, which lands in the
                            ' catch below.
                            dicSettings.Add(rdrSettingsReader("Setting"), rdrSettingsReader("Value"))
                        End While
                    End If
                    ' The whole Settings table is now in memory. All later blocks read it through
                    ' Item, and Item throws KeyNotFoundException for any absent key.
                    rdrSettingsReader.Close()
                Catch ex As OleDb.OleDbException
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Finally
                    sqlAccessConnection.Close()
                    sqlAccessSettingsCommand.Dispose()
                End Try
                ' This is the first of the seven settings steps counted in the total.
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                frmProgress.UpdateProgress(intProgress)


                ' LANGUAGES
                Dim ln As New Language
                ' The culture Name is the key matched against Culture.CultureId, a VarChar(6),
                ' when saving.
                ln.ID = DefaultCulture.Name
                ' NativeName gives the language's name as written in that language. For insert,
                ' the save step uses DisplayName instead.
                ln.Name = DefaultCulture.NativeName
                ln.IsUserdefined = True
                ln.IsInUse = True
                ' The DisplayOrder values 3 and 4 stay on these objects only. The save step
                ' computes its own order for inserted cultures and never writes this value.
                ln.DisplayOrder = 3
                ln.Language = DefaultCulture
                ln.ModifiedDate = Now
                ' A missing Text_1 key throws here. No catch inside this block handles it, so it
                ' reaches the outermost catch and ends the program.
                ln.WelcomeText = dicSettings.Item("Text_1")
                ln.WelcomeHelpText = dicSettings.Item("Text_2").Replace(";", Environment.NewLine)
                ' These two texts are fixed strings, not read from the Access file. An existing
                ' culture row gets them overwritten by the update.
                ln.Text = "Velg firma du vil besøke"
                ln.HelpText = "Bruk piltastene og trykk Enter"

                ' OnScreen_0 to OnScreen_2 hold the default language's button captions, and
                ' OnScreen_3 to OnScreen_5 hold the alternative language's.
                ln.NextButton = dicSettings.Item("OnScreen_0")
                ln.DeleteButton = dicSettings.Item("OnScreen_1")
                ln.SpaceButton = dicSettings.Item("OnScreen_2")
                ln.BackButton = dicSettings.Item("Text_3")
                ln.Message = dicSettings.Item("Text_8")

                ' Second settings step.
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                frmProgress.UpdateProgress(intProgress)

                Dim ln2 As New Language
                ln2.ID = AlternativeCulture.Name
                ln2.Name = AlternativeCulture.NativeName
                ln2.IsUserdefined = True
                ln2.IsInUse = True
                ln2.DisplayOrder = 4
                ln2.Language = AlternativeCulture
                ln2.ModifiedDate = Now
                ' Text_5 to Text_9 mirror Text_1 to Text_3 and Text_8 for the alternative
                ' language.
                ln2.WelcomeText = dicSettings.Item("Text_5")
                ln2.WelcomeHelpText = dicSettings.Item("Text_6").Replace(";", Environment.NewLine)
                ln2.Text = "Choose the company you wish to visit"
                ln2.HelpText = "Use the arrows and press Enter"
                ln2.NextButton = dicSettings.Item("OnScreen_3")
                ln2.DeleteButton = dicSettings.Item("OnScreen_4")
                ln2.SpaceButton = dicSettings.Item("OnScreen_5")
                ln2.BackButton = dicSettings.Item("Text_7")
                ln2.Message = dicSettings.Item("Text_9")

                ' Default language first. The write phase handles them in this order, so a newly
                ' inserted default culture gets the lower DisplayOrder.
                lstAccessLanguages.Add(ln)
                lstAccessLanguages.Add(ln2)


                ' Third settings step, counted before the Settings object is built.
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                frmProgress.UpdateProgress(intProgress)
                ' Only one Settings object is ever created, so the settings save loop runs once.
                Dim tmpSettings As New Settings
                ' Maps the stored list index 0 to 11 to the value the new database expects; index
                ' 4 gives 12. Any other index leaves AutoCheckoutValue unset, and the save step
                ' replaces an unset value with 12.
                Select Case CType(dicSettings.Item("AutoCheckOutInterval"), Integer)
                    ' CType from a non-numeric string throws here, which reaches the outermost
                    ' catch.
                    Case 0
                        tmpSettings.AutoCheckoutValue = 1
                    Case 1
                        tmpSettings.AutoCheckoutValue = 2
                    Case 2
                        tmpSettings.AutoCheckoutValue = 5
                    Case 3
                        tmpSettings.AutoCheckoutValue = 8
                    Case 4
                        tmpSettings.AutoCheckoutValue = 12
                    Case 5
                        tmpSettings.AutoCheckoutValue = 15
                    Case 6
                        tmpSettings.AutoCheckoutValue = 18
                    Case 7
                        tmpSettings.AutoCheckoutValue = 24
                    Case 8
                        tmpSettings.AutoCheckoutValue = 48
                    Case 9
                        tmpSettings.AutoCheckoutValue = 120
                    Case 10
                        tmpSettings.AutoCheckoutValue = 168
                    Case 11
                        tmpSettings.AutoCheckoutValue = 336
                End Select

                ' Indexes 9, 10 and 11 map to 12, 24 and 48. Every other index is shifted up by
                ' one, so 3 becomes 4.
                Select Case CType(dicSettings.Item("AutoDeleteInterval"), Integer)
                    Case 9
                        tmpSettings.AutoDeleteValue = 12
                    Case 10
                        tmpSettings.AutoDeleteValue = 24
                    Case 11
                        tmpSettings.AutoDeleteValue = 48
                    Case Else
                        ' Case Else covers the indexes 0 to 8, so for example 0 becomes 1 and 8
                        ' becomes 9.
                        tmpSettings.AutoDeleteValue = CType(dicSettings.Item("AutoDeleteInterval"), Integer) + 1
                End Select

                ' This rewrites the dictionary entry instead of a Settings property, because
                ' InUpdateInterval is only written to Settings.ini at the end. Index 3 becomes
                ' "60"; an index outside 0 to 8 is written to the INI unchanged.
                Select Case CType(dicSettings.Item("InUpdateInterval"), Integer)
                    Case 0
                        ' The dictionary holds strings, so the assigned Integer is stored as its
                        ' text, for example "5".
                        dicSettings.Item("InUpdateInterval") = 5
                    Case 1
                        dicSettings.Item("InUpdateInterval") = 10
                    Case 2
                        dicSettings.Item("InUpdateInterval") = 30
                    Case 3
                        dicSettings.Item("InUpdateInterval") = 60
                    Case 4
                        dicSettings.Item("InUpdateInterval") = 120
                    Case 5
                        dicSettings.Item("InUpdateInterval") = 300
                    Case 6
                        dicSettings.Item("InUpdateInterval") = 600
                    Case 7
                        dicSettings.Item("InUpdateInterval") = 1800
                    Case 8
                        dicSettings.Item("InUpdateInterval") = 3600
                End Select

                ' Dollar signs in the stored groups become line breaks.
                tmpSettings.Groups = dicSettings.Item("AvailableGroups").Replace("$", Environment.NewLine)
                ' The Settings Id is fixed at 1, and the save step updates only that row.
                tmpSettings.Id = 1
                ' These three values are copied as text without conversion.
                tmpSettings.EvakFilePath = dicSettings.Item("EvacuationSaveToExcelFile")
                tmpSettings.SelfServicePasswordValue = dicSettings.Item("GuestBookPwd")
                tmpSettings.PrintParkingField = dicSettings.Item("PrintThisAsCarLabel")


                ' The first pass converts each flag with CType, which accepts "True"/"False" and
                ' numbers. If a single value fails to convert, every flag in this block is
                ' recomputed in the catch, where only the exact text "Sann" counts as true and
                ' anything else becomes False.
                Try
                    tmpSettings.AutoDelete = CType(dicSettings.Item("AutoDeleteEnable"), Boolean)
                    tmpSettings.AutoCheckOut = CType(dicSettings.Item("AutoCheckOutEnable"), Boolean)

                    tmpSettings.PrintIfField = CType(dicSettings.Item("UsePrintThisAsCarLabel"), Boolean)
                    tmpSettings.PrintLabel = CType(dicSettings.Item("UserPrintLabel"), Boolean)
                    tmpSettings.PrintParking = CType(dicSettings.Item("UserPrintCarLabel"), Boolean)
                    tmpSettings.TouchScreen = CType(dicSettings.Item("UsePressureScreen"), Boolean)
                    tmpSettings.Recognition = CType(dicSettings.Item("UserAutoGetVisitor"), Boolean)
                    tmpSettings.SelfServicePassword = CType(dicSettings.Item("UseGuestBookPwd"), Boolean)
                    ' The startup language is stored as the fixed codes "en" or "no", not as the
                    ' cultures chosen above.
                    tmpSettings.SelfServiceStartupLng = IIf(CType(dicSettings.Item("StartupUsingSecondaryLanguage"), Boolean), "en", "no")
                Catch ex As Exception
                    ' try the "Yes" / "No" handle
                    tmpSettings.AutoDelete = IIf(dicSettings.Item("AutoDeleteEnable") = "Sann", True, False)
                    tmpSettings.AutoCheckOut = IIf(dicSettings.Item("AutoCheckOutEnable") = "Sann", True, False)

                    tmpSettings.PrintIfField = IIf(dicSettings.Item("UsePrintThisAsCarLabel") = "Sann", True, False)
                    tmpSettings.PrintLabel = IIf(dicSettings.Item("UserPrintLabel") = "Sann", True, False)
                    tmpSettings.PrintParking = IIf(dicSettings.Item("UserPrintCarLabel") = "Sann", True, False)
                    tmpSettings.TouchScreen = IIf(dicSettings.Item("UsePressureScreen") = "Sann", True, False)
                    tmpSettings.Recognition = IIf(dicSettings.Item("UserAutoGetVisitor") = "Sann", True, False)
                    tmpSettings.SelfServicePassword = IIf(dicSettings.Item("UseGuestBookPwd") = "Sann", True, False)
                    ' In this fallback "Sann" selects "en". Any other text, including "True",
                    ' selects "no".
                    tmpSettings.SelfServiceStartupLng = IIf(dicSettings.Item("StartupUsingSecondaryLanguage") = "Sann", "en", "no")
                End Try


                ' Fourth settings step follows.
                lstAccessSettings.Add(tmpSettings)
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                frmProgress.UpdateProgress(intProgress)

                ' Lage en identitet håndtering..

                For X As Integer = 1 To 999
                    If dicSettings.ContainsKey("Identity_" & X) Then
                        Dim tmpComp As New Company
                        ' Each Identity value is split on ";" and needs at least thirteen parts,
                        ' because index 12 is read. Fewer parts throw and reach the outermost
                        ' catch.
                        tmpComp.ID = dicSettings.Item("Identity_" & X).Split(";")(0)
                        tmpComp.Name = dicSettings.Item("Identity_" & X).Split(";")(1)
                        tmpComp.LogoSelfService = dicSettings.Item("Identity_" & X).Split(";")(5)
                        tmpComp.LogoLabel = dicSettings.Item("Identity_" & X).Split(";")(8)
                        tmpComp.LogoParking = dicSettings.Item("Identity_" & X).Split(";")(10)
                        tmpComp.EmployeePath = dicSettings.Item("Identity_" & X).Split(";")(12)

                        lstAccessCompanys.Add(tmpComp)
                    Else
                        Exit For
                    End If
                Next
                ' Fifth settings step. The bar is updated after the blank line below.
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100

                frmProgress.UpdateProgress(intProgress)
                ' One barcode row holds the six actions from Barcode_Action_0 to Barcode_Action_5,
                ' admin actions first.
                Dim tmpBarcode As New Barcodes
                ' Each Barcode_Action value is converted implicitly from text to the property's
                ' type. A missing key throws.
                tmpBarcode.AdminCheckIn = dicSettings.Item("Barcode_Action_0")
                tmpBarcode.AdminCheckOut = dicSettings.Item("Barcode_Action_1")
                tmpBarcode.AdminPreChecked = dicSettings.Item("Barcode_Action_2")
                tmpBarcode.SelfCheckIn = dicSettings.Item("Barcode_Action_3")
                tmpBarcode.SelfCheckOut = dicSettings.Item("Barcode_Action_4")
                tmpBarcode.SelfPreChecked = dicSettings.Item("Barcode_Action_5")

                lstAccessBarcode.Add(tmpBarcode)

                ' Sixth settings step.
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                frmProgress.UpdateProgress(intProgress)

                ' Label type 0 and type 1 each get one setup row and six lines, numbered 0 to 5.
                ' That gives two setups and twelve lines in all.
                Dim tmpLabelSetup As New LabelSetting
                tmpLabelSetup.Type = 0
                tmpLabelSetup.ImagePath = dicSettings.Item("Label(0)_ImagePath")
                ' ImageAlignment is converted implicitly from the stored text. The save step sends
                ' it as a TinyInt.
                tmpLabelSetup.ImageAlignment = dicSettings.Item("Label(0)_ImageAlignment")
                lstAccessLabelSetup.Add(tmpLabelSetup)

                For X As Integer = 0 To 5
                    Dim tmpLabelLines As New LabelLines
                    tmpLabelLines.Type = 0
                    tmpLabelLines.LineNo = X
                    ' Each line setting is split on ";": part 0 is the value, 1 the text, 2 the
                    ' font size, 3 the bold flag and 4 the prefix flag. The value must fit a Short
                    ' and the size must be numeric; otherwise the conversion stops.
                    tmpLabelLines.Value = CShort(dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(0))
                    tmpLabelLines.Text = dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(1)
                    Try
                        ' If the text does not convert, the catch retries and only "Sann" counts
                        ' as true.
                        tmpLabelLines.Prefix = dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(4)
                    Catch ex As Exception
                        ' try the "Yes" / "No" handle
                        tmpLabelLines.Prefix = IIf(dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(4) = "Sann", True, False)
                    End Try
                    Try
                        ' The font is always Arial; only the size and bold come from the old file.
                        ' IIf with a string condition converts "True"/"False"; any other text
                        ' throws, and the catch retries with "Sann" as the only true value.
                        tmpLabelLines.Font = New Font("Arial", CInt(dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(2)), CType(IIf(dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(3), FontStyle.Bold, FontStyle.Regular), FontStyle))
                    Catch ex As Exception
                        ' This retry still converts part 2 with CInt. A non-numeric size throws
                        ' out of the catch and ends the conversion.
                        tmpLabelLines.Font = New Font("Arial", CInt(dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(2)), CType(IIf(dicSettings.Item("Label(0)_Line(" & X & ")").Split(";")(3) = "Sann", FontStyle.Bold, FontStyle.Regular), FontStyle))
                    End Try
                    ' Line X of type 0 is added in LineNo order, 0 to 5.
                    lstAccessLabelLines.Add(tmpLabelLines)
                Next

                ' Same as type 0, but read from the Label(1) keys.
                Dim tmpLabelSetup2 As New LabelSetting
                tmpLabelSetup2.Type = 1
                tmpLabelSetup2.ImagePath = dicSettings.Item("Label(1)_ImagePath")
                tmpLabelSetup2.ImageAlignment = dicSettings.Item("Label(1)_ImageAlignment")
                lstAccessLabelSetup.Add(tmpLabelSetup2)

                For X As Integer = 0 To 5
                    Dim tmpLabelLines2 As New LabelLines
                    tmpLabelLines2.Type = 1
                    tmpLabelLines2.LineNo = X
                    ' Part 0 must fit a Short, as for type 0.
                    tmpLabelLines2.Value = CShort(dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(0))
                    tmpLabelLines2.Text = dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(1)
                    Try
                        ' Part 4 is assigned directly and converted implicitly. The catch retries
                        ' only when that conversion throws.
                        tmpLabelLines2.Prefix = dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(4)
                    Catch ex As Exception
                        ' try the "Yes" / "No" handle
                        tmpLabelLines2.Prefix = IIf(dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(4) = "Sann", True, False)

                    End Try
                    Try
                        ' Font size comes from part 2 and bold from part 3, with the same "Sann"
                        ' fallback as type 0.
                        tmpLabelLines2.Font = New Font("Arial", CInt(dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(2)), CType(IIf(dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(3), FontStyle.Bold, FontStyle.Regular), FontStyle))
                    Catch ex As Exception
                        tmpLabelLines2.Font = New Font("Arial", CInt(dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(2)), CType(IIf(dicSettings.Item("Label(1)_Line(" & X & ")").Split(";")(3) = "Sann", FontStyle.Bold, FontStyle.Regular), FontStyle))
                    End Try
                    lstAccessLabelLines.Add(tmpLabelLines2)
                Next
                ' Seventh and last settings step. This brings the total to the seven counted
                ' earlier.
                intRecCounter += 1
                intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                frmProgress.UpdateProgress(intProgress)
            End If
            ' Handle searches..
            frmProgress.UpdateStatus("Leser og behandler søk...")
            ' Searches count one progress step per row, which matches the count query.
            If Converter.Searches Then
                Dim sqlAccessSearchesCommand As New OleDb.OleDbCommand("Select * From Searches", sqlAccessConnection)
                sqlAccessConnection.Open()
                Try
                    Dim rdrSearchReader As OleDb.OleDbDataReader
                    rdrSearchReader = sqlAccessSearchesCommand.ExecuteReader
                    If rdrSearchReader.HasRows = True Then
                        While rdrSearchReader.Read = True
                            Dim tmpSearch As New Search
                            ' Id and Name are copied as they are. The write phase sends an unset
                            ' Id or Name as NULL.
                            tmpSearch.Id = rdrSearchReader("Id")
                            tmpSearch.Name = rdrSearchReader("Name")
                            ' The raw SearchOptions text is handed to the Search object. The write
                            ' phase stores whatever OptionsToString returns for it.
                            tmpSearch.OptionsFromOldString(rdrSearchReader("SearchOptions"))
                            lstAccessSearches.Add(tmpSearch)
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        End While
                    End If
                    rdrSearchReader.Close()
                Catch ex As OleDb.OleDbException
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Finally
                    sqlAccessConnection.Close()
                    sqlAccessSearchesCommand.Dispose()
                End Try
            End If

            frmProgress.UpdateStatus("Leser og behandler besøk...")

            ' Visits count one progress step per row.
            If Converter.VisitInfo Then
                Dim sqlAccessVisitsCommand As New OleDb.OleDbCommand("Select * From Visits", sqlAccessConnection)
                sqlAccessConnection.Open()
                Try
                    Dim rdrVisitsReader As OleDb.OleDbDataReader
                    rdrVisitsReader = sqlAccessVisitsCommand.ExecuteReader
                    If rdrVisitsReader.HasRows = True Then
                        While rdrVisitsReader.Read = True
                            Dim tmpEntry As New Entry

                            ' A DBNull Id, GroupId or Identity becomes an empty string.
                            tmpEntry.Id = IIf(rdrVisitsReader("Id") Is DBNull.Value, "", rdrVisitsReader("Id"))
                            ' Each imported visit gets a newly generated barcode; no barcode is
                            ' carried over from Access.
                            tmpEntry.Barcode = Barcodes.CreateBarCodeID()
                            tmpEntry.GroupId = IIf(rdrVisitsReader("GroupId") Is DBNull.Value, "", rdrVisitsReader("GroupId"))
                            ' Arrangement and VisitStatus are copied without a DBNull check,
                            ' unlike Id, GroupId and Identity.
                            tmpEntry.VisitArrangement = rdrVisitsReader("Arrangement")
                            ' The old Identity value is kept in CompanyId for now. The write phase
                            ' replaces it with the Id of the company whose Name matches it.
                            tmpEntry.CompanyId = IIf(rdrVisitsReader("Identity") Is DBNull.Value, "", rdrVisitsReader("Identity"))
                            ' RegDate is assigned directly. A default date is sent as NULL at save
                            ' time.
                            tmpEntry.RegDate = rdrVisitsReader("Registered")
                            ' A null date, or one equal to the DateTime default, stays unset and
                            ' goes to SQL Server as NULL.
                            tmpEntry.InDate = If(rdrVisitsReader("InDate") Is DBNull.Value OrElse CDate(rdrVisitsReader("InDate")) = Nothing, Nothing, CDate(rdrVisitsReader("InDate")))
                            ' DateDiff with DateInterval.Year counts calendar-year boundaries, so
                            ' an out-date more than ten calendar years before now is dropped and
                            ' later stored as NULL.
                            tmpEntry.OutDate = If(rdrVisitsReader("OutDate") Is DBNull.Value OrElse CDate(rdrVisitsReader("OutDate")) = Nothing OrElse DateDiff(DateInterval.Year, CDate(rdrVisitsReader("OutDate")), Now) > 10, Nothing, CDate(rdrVisitsReader("OutDate")))
                            ' CInt throws on a DBNull status, which lands in this block's catch.
                            tmpEntry.VisitStatus = CInt(rdrVisitsReader("VisitStatus"))

                            ' The Fields column holds the sixteen values separated by "$". If
                            ' there are fewer parts, the first missing index throws and the empty
                            ' catch keeps the values already assigned. With 10 parts, Value1 to
                            ' Value10 are filled and the rest stay unset, and unset values are
                            ' stored as NULL.
                            Try
                                ' The Fields column is read and split again for each value. All
                                ' sixteen use the same source text.
                                tmpEntry.Value1 = CStr(rdrVisitsReader("Fields")).Split("$")(0)
                                tmpEntry.Value2 = CStr(rdrVisitsReader("Fields")).Split("$")(1)
                                tmpEntry.Value3 = CStr(rdrVisitsReader("Fields")).Split("$")(2)
                                tmpEntry.Value4 = CStr(rdrVisitsReader("Fields")).Split("$")(3)
                                tmpEntry.Value5 = CStr(rdrVisitsReader("Fields")).Split("$")(4)
                                tmpEntry.Value6 = CStr(rdrVisitsReader("Fields")).Split("$")(5)
                                tmpEntry.Value7 = CStr(rdrVisitsReader("Fields")).Split("$")(6)
                                tmpEntry.Value8 = CStr(rdrVisitsReader("Fields")).Split("$")(7)
                                tmpEntry.Value9 = CStr(rdrVisitsReader("Fields")).Split("$")(8)
                                tmpEntry.Value10 = CStr(rdrVisitsReader("Fields")).Split("$")(9)
                                tmpEntry.Value11 = CStr(rdrVisitsReader("Fields")).Split("$")(10)
                                tmpEntry.Value12 = CStr(rdrVisitsReader("Fields")).Split("$")(11)
                                tmpEntry.Value13 = CStr(rdrVisitsReader("Fields")).Split("$")(12)
                                tmpEntry.Value14 = CStr(rdrVisitsReader("Fields")).Split("$")(13)
                                tmpEntry.Value15 = CStr(rdrVisitsReader("Fields")).Split("$")(14)
                                tmpEntry.Value16 = CStr(rdrVisitsReader("Fields")).Split("$")(15)
                            Catch

                            End Try

                            ' Added whether or not all sixteen values were present.
                            lstAccessEntrys.Add(tmpEntry)
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)
                        End While
                    End If
                    ' After this no Access connection is used again. Everything still to come
                    ' writes only to SQL Server and Settings.ini.
                    rdrVisitsReader.Close()
                Catch ex As OleDb.OleDbException
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Application.Exit()
                    Exit Sub
                Finally
                    sqlAccessConnection.Close()
                    sqlAccessVisitsCommand.Dispose()
                End Try
            End If

            ' Everything above only reads the Access file. This login dialog comes before the
            ' first SQL Server connection.
            Dim frmLogin As New frmLogin
            ' Any result other than OK exits before SQL Server is touched. Everything read so far
            ' is discarded.
            If frmLogin.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                ' DoEvents lets pending window messages run before the exit calls close the forms.
                Application.DoEvents()
                Application.Exit()
                My.Application.ApplicationContext.ExitThread()
                Me.Close()
                Exit Sub
            End If


            ' Declared outside the inner Try so its Finally can close it.
            Dim sqlSqlConnection As SqlConnection
            Try

                sqlSqlConnection = Guestbook.DataAccess.ConnectionManager.GetConnection

                ' BeginTransaction needs an open connection. Nothing here calls Open, so
                ' GetConnection is relied on to return one already open.
                Dim sqlTransaction As SqlTransaction = sqlSqlConnection.BeginTransaction
                ' One command carries every write, and only its text and parameters change between
                ' blocks.
                Dim sqlSqlCommand As New SqlCommand
                ' SqlClient rejects a command on a connection with a pending transaction unless
                ' the command is enlisted in it, so this must be set before the first
                ' ExecuteNonQuery.
                sqlSqlCommand.Transaction = sqlTransaction
                sqlSqlCommand.Connection = sqlSqlConnection

                ' Reset for the write phase, so the bar restarts from 0.
                intProgress = 0
                intRecCounter = 0
                ' The bar restarts for the write phase, with one step per item across all lists;
                ' FieldText contributes two items per field.
                intTotalRecsFromAccess = lstAccessCompanys.Count + lstAccessBarcode.Count _
                                         + lstAccessLanguages.Count + lstAccessEntrys.Count + lstAccessFields.Count _
                                         + lstAccessLabelLines.Count + lstAccessLabelSetup.Count + lstAccessSearches.Count _
                                         + lstAccessSettings.Count + lstAccessFieldText.Count

                ' Shows 0 before the first write.
                frmProgress.UpdateProgress(intProgress)
                frmProgress.UpdateStatus("Lagrer data fra gammel database...")
                ' Every write below belongs to the one transaction. The catch of this Try rolls
                ' all of them back.
                Try

                    ' Companies come only from the settings block. With Settings unselected this
                    ' list is empty, and the Company table is left alone.
                    If lstAccessCompanys.Count > 0 Then
                        ' Existing companies are deleted only when the Access file yielded at
                        ' least one. With none, the old Company rows stay untouched.
                        sqlSqlCommand.CommandText = "Delete From Company"
                        ' The delete runs inside the transaction, so a later failure restores the
                        ' old companies through the rollback.
                        sqlSqlCommand.ExecuteNonQuery()
                        ' These parameters are added once, and only their values change per
                        ' company. The size and source-column arguments matter only to data
                        ' adapters; here the values are set directly.
                        sqlSqlCommand.Parameters.Add("@ID", SqlDbType.VarChar, 50, "ID")
                        sqlSqlCommand.Parameters.Add("@Name", SqlDbType.VarChar, 50, "Name")
                        sqlSqlCommand.Parameters.Add("@Logo", SqlDbType.VarChar, 100, "LogoPath")
                        sqlSqlCommand.Parameters.Add("@Label", SqlDbType.VarChar, 100, "LabelLogoPath")
                        sqlSqlCommand.Parameters.Add("@Parking", SqlDbType.VarChar, 100, "ParkingLabelLogoPath")
                        sqlSqlCommand.Parameters.Add("@Employee", SqlDbType.VarChar, 100, "EmployeeListPath")
                        sqlSqlCommand.Parameters.Add("@Listmode", SqlDbType.TinyInt, 2, "ListMode")
                        sqlSqlCommand.Parameters.Add("@SizeMode", SqlDbType.TinyInt, 2, "SizeMode")
                        sqlSqlCommand.Parameters.Add("@Login", SqlDbType.Bit, 2, "ADLogin")
                        sqlSqlCommand.Parameters.Add("@UserName", SqlDbType.VarChar, 50, "ADUserName")
                        sqlSqlCommand.Parameters.Add("@Password", SqlDbType.VarChar, 50, "ADPassword")
                        sqlSqlCommand.Parameters.Add("@Schema", SqlDbType.Bit, 2, "ADSchema")
                        sqlSqlCommand.Parameters.Add("@SchemaPath", SqlDbType.VarChar, 150, "ADSchemaPath")
                        sqlSqlCommand.Parameters.Add("@ObjectCategory", SqlDbType.Bit, 2, "ADCategory")
                        sqlSqlCommand.Parameters.Add("@ObjectCategoryName", SqlDbType.VarChar, 50, "ADCategoryName")
                        sqlSqlCommand.Parameters.Add("@TimeOut", SqlDbType.Bit, 2, "ADTimeOut")
                        sqlSqlCommand.Parameters.Add("@TimeOutSec", SqlDbType.Int, 8, "ADTimeOutSec")
                        sqlSqlCommand.Parameters.Add("@Installation", SqlDbType.VarChar, 8, "MAGInstallationNo")
                        sqlSqlCommand.Parameters.Add("@Card", SqlDbType.VarChar, 8, "MAGCardNo")
                        sqlSqlCommand.Parameters.Add("@Version", SqlDbType.VarChar, 4, "MAGVersionNo")
                        sqlSqlCommand.Parameters.Add("@Sep", SqlDbType.Char, 1, "MAGSeparator")

                        For Each entCompany As Company In lstAccessCompanys
                            ' The ID is taken from the first part of the Identity setting.
                            sqlSqlCommand.Parameters("@ID").Value = entCompany.ID
                            ' In VB, Nothing compares equal to "", so an unset name is sent as an
                            ' empty string rather than NULL. The other text fields follow the same
                            ' pattern.
                            sqlSqlCommand.Parameters("@Name").Value = IIf(entCompany.Name = "", "", entCompany.Name)
                            sqlSqlCommand.Parameters("@Logo").Value = IIf(entCompany.LogoSelfService = "", "", entCompany.LogoSelfService)
                            sqlSqlCommand.Parameters("@Label").Value = IIf(entCompany.LogoLabel = "", "", entCompany.LogoLabel)
                            sqlSqlCommand.Parameters("@Parking").Value = IIf(entCompany.LogoParking = "", "", entCompany.LogoParking)
                            sqlSqlCommand.Parameters("@Employee").Value = IIf(entCompany.EmployeePath = "", "", entCompany.EmployeePath)
                            ' A non-numeric ListMode or SizeMode is stored as 1.
                            sqlSqlCommand.Parameters("@Listmode").Value = IIf(IsNumeric(entCompany.ListMode), entCompany.ListMode, 1)
                            sqlSqlCommand.Parameters("@SizeMode").Value = IIf(IsNumeric(entCompany.SizeMode), entCompany.SizeMode, 1)
                            ' Both branches give the same value, so the flag is sent as it is.
                            sqlSqlCommand.Parameters("@Login").Value = IIf(entCompany.Login = False, False, entCompany.Login)
                            sqlSqlCommand.Parameters("@UserName").Value = IIf(entCompany.UserName = "", "", entCompany.UserName)

                            ' An empty password is stored as NULL; any other password is encrypted
                            ' with Crypto.Encrypt first.
                            If entCompany.Password = "" Then
                                sqlSqlCommand.Parameters("@Password").Value = DBNull.Value
                            Else
                                ' Only the encrypted text is stored.
                                sqlSqlCommand.Parameters("@Password").Value = LANBETEC.Guestbook.Utilities.Crypt.Crypto.Encrypt(entCompany.Password)
                            End If
                            sqlSqlCommand.Parameters("@Schema").Value = IIf(entCompany.Schema = False, False, entCompany.Schema)
                            sqlSqlCommand.Parameters("@SchemaPath").Value = IIf(entCompany.SchemaPath = "", "", entCompany.SchemaPath)
                            sqlSqlCommand.Parameters("@ObjectCategory").Value = IIf(entCompany.ObjectCategory = False, False, entCompany.ObjectCategory)
                            sqlSqlCommand.Parameters("@ObjectCategoryName").Value = IIf(entCompany.ObjectCategoryName = "", "", entCompany.ObjectCategoryName)
                            sqlSqlCommand.Parameters("@TimeOut").Value = IIf(entCompany.TimeOut = False, False, entCompany.TimeOut)
                            ' A timeout of 0 seconds is stored as 120.
                            sqlSqlCommand.Parameters("@TimeOutSec").Value = IIf(entCompany.TimeOutSec = Nothing, 120, entCompany.TimeOutSec)
                            ' = Nothing on a string is also true for "", so an empty Installation
                            ' is sent as NULL.
                            sqlSqlCommand.Parameters("@Installation").Value = IIf(entCompany.Installation = Nothing, DBNull.Value, entCompany.Installation)
                            ' Is Nothing matches only a null reference, so an empty Card or
                            ' Version is sent as an empty string, not NULL.
                            sqlSqlCommand.Parameters("@Card").Value = IIf(entCompany.Card Is Nothing, DBNull.Value, entCompany.Card)
                            sqlSqlCommand.Parameters("@Version").Value = IIf(entCompany.Version Is Nothing, DBNull.Value, entCompany.Version)
                            sqlSqlCommand.Parameters("@Sep").Value = IIf(entCompany.Separator = Nothing, DBNull.Value, entCompany.Separator)

                            ' The insert text is reassigned on every pass with the same value.
                            ' Each @ name in it must match one of the parameters added above.
                            sqlSqlCommand.CommandText = "Insert into Company (ID,Name,LogoPath,SizeMode,LabelLogoPath," & _
                            "ParkingLabelLogoPath,EmployeeListPath,ListMode,ADLogin,ADUserName, ADPassword," & _
                            "ADSchema,ADSchemaPath,ADTimeOut,ADTimeOutSec,ADCategory,ADCategoryName,MAGInstallationNo,MAGCardNo,MAGVersionNo,MAGSeparator" & _
                            ") values (@ID,@Name,@Logo,@SizeMode,@Label,@Parking,@Employee,@Listmode,@Login,@Username,@Password,@Schema,@SchemaPath" & _
                            ",@Timeout,@TimeOutSec,@ObjectCategory,@ObjectCategoryName,@Installation,@Card,@Version,@Sep)"
                            ' One row per company. A duplicate ID fails here if the table enforces
                            ' a key, and the failure rolls everything back.
                            sqlSqlCommand.ExecuteNonQuery()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100

                            ' Each company counts one write step.
                            frmProgress.UpdateProgress(intProgress)
                        Next
                        ' The parameters must be cleared before later blocks add their own @Name,
                        ' @ID and @Employee to the same command. A second parameter with the same
                        ' name would make the statement fail.
                        sqlSqlCommand.Parameters.Clear()
                    End If

                    ' update fields
                    If lstAccessFields.Count > 0 Then

                        ' Fields are only updated by StoreIndex, never inserted, so a field with
                        ' no matching row changes nothing. Parameters are rebuilt on each pass and
                        ' cleared after the statement runs.
                        For Each tmpField As Field In lstAccessFields
                            ' Empty or unset strings are sent as NULL; flags and numbers as they are.
                            sqlSqlCommand.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = IIf(tmpField.Name = Nothing, DBNull.Value, tmpField.Name)
                            ' Each parameter is created fresh on every pass and cleared after the
                            ' statement runs, so names like @Name and @Employee can be reused by
                            ' later blocks.
                            sqlSqlCommand.Parameters.Add("@FieldType", SqlDbType.TinyInt).Value = tmpField.FieldType
                            sqlSqlCommand.Parameters.Add("@InUse", SqlDbType.Bit).Value = tmpField.IsInUse
                            sqlSqlCommand.Parameters.Add("@Obligatory", SqlDbType.Bit).Value = tmpField.IsObligatory
                            sqlSqlCommand.Parameters.Add("@Administration", SqlDbType.Bit).Value = tmpField.IsAdministration
                            sqlSqlCommand.Parameters.Add("@Searchfield", SqlDbType.Bit).Value = tmpField.IsSearchField
                            sqlSqlCommand.Parameters.Add("@Employee", SqlDbType.Bit).Value = tmpField.IsEmployee
                            sqlSqlCommand.Parameters.Add("@DisplayOrder", SqlDbType.Int).Value = tmpField.DisplayOrder
                            sqlSqlCommand.Parameters.Add("@ListMode", SqlDbType.TinyInt).Value = tmpField.ListMode
                            ' The list text is sent as SQL text type, so it has no length limit
                            ' here.
                            sqlSqlCommand.Parameters.Add("@ListText", SqlDbType.Text).Value = IIf(tmpField.ListText = Nothing, DBNull.Value, tmpField.ListText)
                            sqlSqlCommand.Parameters.Add("@ListFile", SqlDbType.VarChar, 512).Value = IIf(tmpField.ListFile = Nothing, DBNull.Value, tmpField.ListFile)
                            sqlSqlCommand.Parameters.Add("@ListFields", SqlDbType.VarChar, 50).Value = IIf(tmpField.ListFileFields = Nothing, DBNull.Value, tmpField.ListFileFields)
                            sqlSqlCommand.Parameters.Add("@ListSep", SqlDbType.VarChar, 1).Value = IIf(tmpField.ListFileFieldSep = Nothing, DBNull.Value, tmpField.ListFileFieldSep)
                            ' ListFileFieldStart is sent as SmallInt. It is 0 when the Access
                            ' value was empty.
                            sqlSqlCommand.Parameters.Add("@ListStart", SqlDbType.SmallInt).Value = tmpField.ListFileFieldStart
                            sqlSqlCommand.Parameters.Add("@StoreIndex", SqlDbType.Int).Value = tmpField.StoreIndex
                            ' Only existing StoreIndex rows change. With 16 padded fields, rows 1
                            ' to 16 are all updated.
                            sqlSqlCommand.CommandText = "Update fields Set Name = @Name,FieldType = @FieldType,InUse = @InUse,Obligatory = @Obligatory,Administration = @Administration,SearchField = @SearchField," & _
                            "Employee = @Employee,DisplayOrder = @DisplayOrder,ListMode = @ListMode,ListText = @ListText,ListFile = @ListFile,ListFileFields = @ListFields,ListFileFieldSep = @ListSep,ListFileFieldStart = @ListStart Where StoreIndex = @StoreIndex"
                            ' Progress advances before the update executes, so a failing update
                            ' leaves the bar one step ahead.
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100

                            frmProgress.UpdateProgress(intProgress)
                            ' The returned row count is ignored here, so a missing StoreIndex row
                            ' is skipped silently.
                            sqlSqlCommand.ExecuteNonQuery()
                            sqlSqlCommand.Parameters.Clear()
                        Next
                    End If

                    ' Languages importasjon
                    If lstAccessLanguages.Count > 0 Then
                        ' At most two languages, the default one first.
                        For Each tmpLanguage As Language In lstAccessLanguages

                            ' Texts longer than the declared VarChar sizes make the statement
                            ' fail, and the failure rolls back the transaction.
                            sqlSqlCommand.Parameters.Add("@Welcome", SqlDbType.VarChar, 200).Value = IIf(tmpLanguage.WelcomeText = Nothing, DBNull.Value, tmpLanguage.WelcomeText)
                            sqlSqlCommand.Parameters.Add("@WelcomeHelp", SqlDbType.VarChar, 200).Value = IIf(tmpLanguage.WelcomeHelpText = Nothing, DBNull.Value, tmpLanguage.WelcomeHelpText)
                            sqlSqlCommand.Parameters.Add("@Text", SqlDbType.VarChar, 200).Value = IIf(tmpLanguage.Text = Nothing, DBNull.Value, tmpLanguage.Text)
                            sqlSqlCommand.Parameters.Add("@HelpText", SqlDbType.VarChar, 200).Value = IIf(tmpLanguage.HelpText = Nothing, DBNull.Value, tmpLanguage.HelpText)
                            sqlSqlCommand.Parameters.Add("@Message", SqlDbType.VarChar, 200).Value = IIf(tmpLanguage.Message = Nothing, DBNull.Value, tmpLanguage.Message)
                            sqlSqlCommand.Parameters.Add("@NextButton", SqlDbType.VarChar, 20).Value = IIf(tmpLanguage.NextButton = Nothing, DBNull.Value, tmpLanguage.NextButton)
                            sqlSqlCommand.Parameters.Add("@BackButton", SqlDbType.VarChar, 20).Value = IIf(tmpLanguage.BackButton = Nothing, DBNull.Value, tmpLanguage.BackButton)
                            sqlSqlCommand.Parameters.Add("@SpaceButton", SqlDbType.VarChar, 20).Value = IIf(tmpLanguage.SpaceButton = Nothing, DBNull.Value, tmpLanguage.SpaceButton)
                            sqlSqlCommand.Parameters.Add("@DeleteButton", SqlDbType.VarChar, 20).Value = IIf(tmpLanguage.DeleteButton = Nothing, DBNull.Value, tmpLanguage.DeleteButton)
                            ' The key is the culture Name, which must fit six characters.
                            sqlSqlCommand.Parameters.Add("@ID", SqlDbType.VarChar, 6).Value = tmpLanguage.ID
                            ' LastModified is set by the server with GETDATE(), not by
                            ' ModifiedDate.
                            sqlSqlCommand.CommandText = "Update Culture Set LastModified = GETDATE(), WelcomeText = @Welcome,WelcomeHelpText = @WelcomeHelp,Text = @Text,HelpText = @HelpText,Message = @Message,NextButton = @NextButton,BackButton = @BackButton,SpaceButton = @SpaceButton,DeleteButton = @DeleteButton Where CultureId = @ID"
                            ' Update first by CultureId. ExecuteNonQuery returns the number of
                            ' rows updated, and zero means the culture is new, so it is inserted
                            ' with the same parameters plus DisplayOrder, Name, UserDef and InUse.
                            If sqlSqlCommand.ExecuteNonQuery() <= 0 Then
                                sqlSqlCommand.CommandText = "Select MAX(DisplayOrder) From Culture"
                                ' On an empty Culture table MAX returns NULL. Converting that
                                ' DBNull to Integer throws, which rolls the whole transaction
                                ' back.
                                Dim intdisplayorder As Integer = sqlSqlCommand.ExecuteScalar
                                ' A new culture goes after the highest existing order; a maximum
                                ' of 4 gives 5.
                                sqlSqlCommand.Parameters.Add("@DisplayOrder", SqlDbType.Int).Value = intdisplayorder + 1
                                ' DisplayName is looked up again from the ID. For a name the
                                ' framework does not know, GetCultureInfo throws.
                                sqlSqlCommand.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = Globalization.CultureInfo.GetCultureInfo(tmpLanguage.ID).DisplayName
                                ' Only "no" and "en" are stored as built-in; any other culture id
                                ' is marked user-defined.
                                If tmpLanguage.ID = "no" Or tmpLanguage.ID = "en" Then
                                    sqlSqlCommand.Parameters.Add("@UserDef", SqlDbType.Bit).Value = False
                                Else
                                    sqlSqlCommand.Parameters.Add("@UserDef", SqlDbType.Bit).Value = True
                                End If

                                ' An inserted culture is always marked in use.
                                sqlSqlCommand.Parameters.Add("@InUse", SqlDbType.Bit).Value = True

                                ' The insert reuses the update's parameters plus the four just
                                ' added, so every value above is written once.
                                sqlSqlCommand.CommandText = "Insert into Culture (CultureId,Name,LastModified,UserDefined, DisplayOrder,InUse," & _
                                "WelcomeText,WelcomeHelpText,Text,HelpText,Message,NextButton,BackButton,SpaceButton,DeleteButton) " & _
                                "Values (@ID,@Name,GETDATE(),@UserDef,@DisplayOrder,@InUse,@Welcome,@WelcomeHelp,@Text,@HelpText,@Message,@NextButton,@BackButton,@SpaceButton,@DeleteButton)"
                                sqlSqlCommand.ExecuteNonQuery()
                            End If
                            ' Parameters are cleared whether the row was updated or inserted.
                            sqlSqlCommand.Parameters.Clear()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If

                    If lstAccessFieldText.Count > 0 Then
                        ' Two rows per field, one per language, so 16 fields give 32 text rows.
                        For Each tmpField As FieldText In lstAccessFieldText
                            sqlSqlCommand.Parameters.Add("@Text", SqlDbType.VarChar, 200).Value = IIf(tmpField.Text = Nothing, DBNull.Value, tmpField.Text)
                            sqlSqlCommand.Parameters.Add("@Default", SqlDbType.VarChar, 200).Value = IIf(tmpField.DefaultText = Nothing, DBNull.Value, tmpField.DefaultText)
                            sqlSqlCommand.Parameters.Add("@Help", SqlDbType.VarChar, 200).Value = IIf(tmpField.HelpText = Nothing, DBNull.Value, tmpField.HelpText)
                            ' YesButton and NoButton are not assigned in this method. Whatever
                            ' FieldText holds for them by default is sent, and an unset value
                            ' becomes NULL.
                            sqlSqlCommand.Parameters.Add("@Yes", SqlDbType.VarChar, 20).Value = IIf(tmpField.YesButton = Nothing, DBNull.Value, tmpField.YesButton)
                            sqlSqlCommand.Parameters.Add("@No", SqlDbType.VarChar, 20).Value = IIf(tmpField.NoButton = Nothing, DBNull.Value, tmpField.NoButton)
                            sqlSqlCommand.Parameters.Add("@StoreIndex", SqlDbType.Int).Value = tmpField.StoreIndex
                            ' Culture and StoreIndex together identify the row.
                            sqlSqlCommand.Parameters.Add("@Culture", SqlDbType.VarChar, 6).Value = tmpField.Culture
                            sqlSqlCommand.CommandText = "Update FieldText Set Text = @Text, [Default] = @Default, HelpText = @Help, YesButton = @Yes, NoButton = @No Where StoreIndex = @StoreIndex And Culture = @Culture"
                            ' Same update-then-insert pattern, keyed on StoreIndex and Culture
                            ' together.
                            If sqlSqlCommand.ExecuteNonQuery() <= 0 Then
                                ' The insert names no columns, so the values must follow the
                                ' FieldText column order exactly.
                                sqlSqlCommand.CommandText = "Insert into FieldText Values(@Culture,@StoreIndex,@Text,@Default,@Help,@Yes,@No)"
                                sqlSqlCommand.ExecuteNonQuery()
                            End If
                            sqlSqlCommand.Parameters.Clear()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If


                    If lstAccessSearches.Count > 0 Then
                        ' Searches are replaced wholesale, but only when the Access file held at
                        ' least one.
                        sqlSqlCommand.CommandText = "Delete from Searches"
                        sqlSqlCommand.ExecuteNonQuery()
                        For Each tmpSearch As Search In lstAccessSearches
                            ' Each search is inserted with its own Id, after the delete above.
                            sqlSqlCommand.Parameters.Add("@Id", SqlDbType.VarChar, 50).Value = IIf(tmpSearch.Id = Nothing, DBNull.Value, tmpSearch.Id)
                            sqlSqlCommand.Parameters.Add("@Name", SqlDbType.VarChar, 50).Value = IIf(tmpSearch.Name = Nothing, DBNull.Value, tmpSearch.Name)
                            ' OptionsToString supplies the stored options, the counterpart of
                            ' OptionsFromOldString in the read phase.
                            sqlSqlCommand.Parameters.Add("@Options", SqlDbType.Text).Value = tmpSearch.OptionsToString()
                            sqlSqlCommand.Parameters.Add("@Command", SqlDbType.Text).Value = IIf(tmpSearch.SQLCommandText = Nothing, DBNull.Value, tmpSearch.SQLCommandText)
                            ' Positional insert: Id, Name, Options and Command must match the
                            ' Searches column order.
                            sqlSqlCommand.CommandText = "insert into SEARCHES  values(@Id,@Name,@Options,@Command)"
                            sqlSqlCommand.ExecuteNonQuery()
                            sqlSqlCommand.Parameters.Clear()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If

                    ' The settings block adds exactly one barcode row.
                    If lstAccessBarcode.Count > 0 Then
                        For Each tmpBarcode As Barcodes In lstAccessBarcode
                            ' Zero maps to zero, so each action value is sent unchanged.
                            sqlSqlCommand.Parameters.Add("@SelfIn", SqlDbType.TinyInt).Value = IIf(tmpBarcode.SelfCheckIn = 0, 0, tmpBarcode.SelfCheckIn)
                            sqlSqlCommand.Parameters.Add("@SelfOut", SqlDbType.TinyInt).Value = IIf(tmpBarcode.SelfCheckOut = 0, 0, tmpBarcode.SelfCheckOut)
                            sqlSqlCommand.Parameters.Add("@SelfPre", SqlDbType.TinyInt).Value = IIf(tmpBarcode.SelfPreChecked = 0, 0, tmpBarcode.SelfPreChecked)
                            sqlSqlCommand.Parameters.Add("@AdminIn", SqlDbType.TinyInt).Value = IIf(tmpBarcode.AdminCheckIn = 0, 0, tmpBarcode.AdminCheckIn)
                            sqlSqlCommand.Parameters.Add("@AdminOut", SqlDbType.TinyInt).Value = IIf(tmpBarcode.AdminCheckOut = 0, 0, tmpBarcode.AdminCheckOut)
                            sqlSqlCommand.Parameters.Add("@AdminPre", SqlDbType.TinyInt).Value = IIf(tmpBarcode.AdminPreChecked = 0, 0, tmpBarcode.AdminPreChecked)
                            ' ID is not assigned in this method, so the update matches whatever ID
                            ' the Barcodes object defaults to.
                            sqlSqlCommand.Parameters.Add("@ID", SqlDbType.Int).Value = tmpBarcode.ID
                            sqlSqlCommand.CommandText = "Update Barcode Set SelfCheckIn=@SelfIn,SelfCheckOut=@SelfOut,SelfPre=@SelfPre,AdminCheckin=@AdminIn,AdminCheckout=@AdminOut,AdminPre=@AdminPre Where ID = @ID"
                            ' The update is tried first by ID, and a new row is inserted only when
                            ' no row matched.
                            If sqlSqlCommand.ExecuteNonQuery() <= 0 Then
                                ' Positional insert: the values must follow the Barcode table's
                                ' column order.
                                sqlSqlCommand.CommandText = "Insert into Barcode Values (@SelfIn,@SelfOut,@SelfPre,@AdminIn,@AdminOut,@AdminPre)"
                                sqlSqlCommand.ExecuteNonQuery()
                            End If
                            sqlSqlCommand.Parameters.Clear()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next

                    End If

                    ' Two setups, types 0 and 1, each updated or inserted by Type.
                    If lstAccessLabelSetup.Count > 0 Then
                        For Each tmpLabelSetup As LabelSetting In lstAccessLabelSetup
                            sqlSqlCommand.Parameters.Add("@Path", SqlDbType.VarChar, 500).Value = IIf(tmpLabelSetup.ImagePath = Nothing, DBNull.Value, tmpLabelSetup.ImagePath)
                            ' ImageAlignment is sent as a TinyInt, so it must be 0 to 255.
                            sqlSqlCommand.Parameters.Add("@Align", SqlDbType.TinyInt).Value = tmpLabelSetup.ImageAlignment
                            sqlSqlCommand.Parameters.Add("@Type", SqlDbType.TinyInt).Value = tmpLabelSetup.Type
                            sqlSqlCommand.CommandText = "Update LabelSetup Set ImagePath=@Path, ImageAlign=@Align Where Type = @Type"
                            If sqlSqlCommand.ExecuteNonQuery() <= 0 Then
                                ' Positional insert in the order Type, ImagePath, ImageAlign.
                                sqlSqlCommand.CommandText = "Insert Into LabelSetup Values(@Type,@Path,@Align)"
                                sqlSqlCommand.ExecuteNonQuery()
                            End If
                            sqlSqlCommand.Parameters.Clear()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If

                    ' Twelve lines, keyed by Type and LineNo.
                    If lstAccessLabelLines.Count > 0 Then
                        For Each tmpLabelLines As LabelLines In lstAccessLabelLines
                            ' The Short value is widened to Int, so any read value fits.
                            sqlSqlCommand.Parameters.Add("@Value", SqlDbType.Int).Value = tmpLabelLines.Value
                            sqlSqlCommand.Parameters.Add("@Text", SqlDbType.VarChar, 100).Value = IIf(tmpLabelLines.Text = Nothing, DBNull.Value, tmpLabelLines.Text)
                            ' A False prefix also compares equal to Nothing, so either way False
                            ' is sent.
                            sqlSqlCommand.Parameters.Add("@Pre", SqlDbType.Bit).Value = IIf(tmpLabelLines.Prefix = Nothing, False, tmpLabelLines.Prefix)
                            ' The font name is always Arial here, because every Font was built
                            ' with that name.
                            sqlSqlCommand.Parameters.Add("@FontName", SqlDbType.VarChar, 50).Value = IIf(tmpLabelLines.Font.Name = Nothing, "Arial", tmpLabelLines.Font.Name)
                            ' Font.Size is a Single that goes into a TinyInt, so a size of 10 is
                            ' sent as 10.
                            sqlSqlCommand.Parameters.Add("@FontSize", SqlDbType.TinyInt).Value = IIf(tmpLabelLines.Font.Size = Nothing, 10, tmpLabelLines.Font.Size)
                            ' FontStyle.Regular is 0 and Bold is 1, so the stored style is 0 or 1.
                            sqlSqlCommand.Parameters.Add("@FontStyle", SqlDbType.TinyInt).Value = IIf(tmpLabelLines.Font.Style = Nothing, 0, tmpLabelLines.Font.Style)
                            sqlSqlCommand.Parameters.Add("@Type", SqlDbType.TinyInt).Value = tmpLabelLines.Type
                            ' LineNo is a reserved word in SQL Server, so the statement puts
                            ' brackets around it.
                            sqlSqlCommand.Parameters.Add("@LineNo", SqlDbType.TinyInt).Value = tmpLabelLines.LineNo
                            sqlSqlCommand.CommandText = "Update LabelLines Set Value = @Value, Text = @Text,Prefix = @Pre, Fontname = @FontName, FontSize = @FontSize, FontStyle = @FontStyle  Where (Type = @Type and [LineNo] = @LineNo)"
                            If sqlSqlCommand.ExecuteNonQuery() <= 0 Then
                                ' The values list must follow the LabelLines column order. It puts
                                ' FontStyle before FontSize, the reverse of the update above, so
                                ' keep the two lists separate when editing.
                                sqlSqlCommand.CommandText = "Insert into LabelLines Values(@Type,@LineNo,@Value,@Text,@Pre,@FontName,@FontStyle,@FontSize)"
                                sqlSqlCommand.ExecuteNonQuery()
                            End If
                            sqlSqlCommand.Parameters.Clear()
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If


                    ' One settings row, updated in place.
                    If lstAccessSettings.Count > 0 Then
                        For Each tmpSettings As Settings In lstAccessSettings
                            sqlSqlCommand.Parameters.Add("@Recognize", SqlDbType.Bit).Value = IIf(tmpSettings.Recognition = False, False, tmpSettings.Recognition)
                            sqlSqlCommand.Parameters.Add("@Checkout", SqlDbType.Bit).Value = IIf(tmpSettings.AutoCheckOut = Nothing, False, tmpSettings.AutoCheckOut)
                            ' An unset AutoCheckoutValue is 0, which equals Nothing, so 12 is
                            ' sent. That is the case when the old interval index is outside 0 to
                            ' 11.
                            sqlSqlCommand.Parameters.Add("@CheckOutVal", SqlDbType.Int).Value = IIf(tmpSettings.AutoCheckoutValue = Nothing, 12, tmpSettings.AutoCheckoutValue)
                            sqlSqlCommand.Parameters.Add("@Delete", SqlDbType.Bit).Value = IIf(tmpSettings.AutoDelete = Nothing, False, tmpSettings.AutoDelete)
                            ' Only an old index of -1 gives 0 here, and it is then sent as 6.
                            sqlSqlCommand.Parameters.Add("@DeleteVal", SqlDbType.Int).Value = IIf(tmpSettings.AutoDeleteValue = Nothing, 6, tmpSettings.AutoDeleteValue)
                            sqlSqlCommand.Parameters.Add("@PrintLabel", SqlDbType.Bit).Value = IIf(tmpSettings.PrintLabel = Nothing, False, tmpSettings.PrintLabel)
                            sqlSqlCommand.Parameters.Add("@PrintParking", SqlDbType.Bit).Value = IIf(tmpSettings.PrintParking = Nothing, False, tmpSettings.PrintParking)
                            sqlSqlCommand.Parameters.Add("@PrintIfField", SqlDbType.Bit).Value = IIf(tmpSettings.PrintIfField = Nothing, False, tmpSettings.PrintIfField)
                            sqlSqlCommand.Parameters.Add("@PrintParkingField", SqlDbType.VarChar, 50).Value = IIf(tmpSettings.PrintParkingField = Nothing, DBNull.Value, tmpSettings.PrintParkingField)
                            sqlSqlCommand.Parameters.Add("@EvakFilePath", SqlDbType.Text).Value = IIf(tmpSettings.EvakFilePath = Nothing, DBNull.Value, tmpSettings.EvakFilePath)
                            sqlSqlCommand.Parameters.Add("@TouchScreen", SqlDbType.Bit).Value = IIf(tmpSettings.TouchScreen = Nothing, False, tmpSettings.TouchScreen)
                            ' The three self-service image values are not set in this method, so
                            ' their defaults are sent: False, NULL and 0.
                            sqlSqlCommand.Parameters.Add("@SelfServiceImage", SqlDbType.Bit).Value = IIf(tmpSettings.SelfServiceImage = Nothing, False, tmpSettings.SelfServiceImage)
                            sqlSqlCommand.Parameters.Add("@SelfServiceImagePath", SqlDbType.Text).Value = IIf(tmpSettings.SelfServiceImagePath = Nothing, DBNull.Value, tmpSettings.SelfServiceImagePath)
                            sqlSqlCommand.Parameters.Add("@SelfServiceImageSize", SqlDbType.TinyInt).Value = IIf(tmpSettings.SelfServiceImageSize = Nothing, 0, tmpSettings.SelfServiceImageSize)
                            sqlSqlCommand.Parameters.Add("@Groups", SqlDbType.Text).Value = IIf(tmpSettings.Groups = Nothing, DBNull.Value, tmpSettings.Groups)
                            ' Always 1, from the read phase.
                            sqlSqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = tmpSettings.Id
                            sqlSqlCommand.Parameters.Add("@SelfPWD", SqlDbType.Bit).Value = IIf(tmpSettings.SelfServicePassword = Nothing, False, tmpSettings.SelfServicePassword)
                            sqlSqlCommand.Parameters.Add("SelfPWDValue", SqlDbType.VarChar, 50).Value = IIf(tmpSettings.SelfServicePasswordValue = Nothing, DBNull.Value, tmpSettings.SelfServicePasswordValue)

                            ' Update only, with no insert fallback. If no Settings row has id 1,
                            ' nothing is written and no error is raised.
                            sqlSqlCommand.CommandText = "Update Settings Set Recognize=@Recognize, AutoCheckOut=@CheckOut, AutoCheckOutValue=@CheckoutVal" & _
                            ", AutoDelete=@Delete, AutoDeleteValue=@DeleteVal, PrintLabel=@PrintLabel, PrintParking=@PrintParking, PrintIfField=@PrintIfField, PrintParkingField=@PrintParkingField" & _
                            ", EvakFilePath=@EvakFilePath, TouchScreen=@TouchScreen, SelfServiceImg=@SelfServiceImage, SelfServiceImgPath=@SelfServiceImagePath" & _
                            ", SelfServiceImgSize=@SelfServiceImageSize, Groups=@Groups, SelfServicePassword=@SelfPWD, SelfServicePasswordValue=@SelfPWDValue Where id = @Id"
                            sqlSqlCommand.ExecuteNonQuery()
                            ' Cleared so the visit block's parameters start from an empty
                            ' collection.
                            sqlSqlCommand.Parameters.Clear()


                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If

                    ' Each visit is looked up and then inserted, within the same transaction.
                    If lstAccessEntrys.Count > 0 Then
                        For Each tmpEntry As Entry In lstAccessEntrys
                            ' At this point CompanyId holds the old Identity text, and it is
                            ' matched against Company.Name.
                            sqlSqlCommand.Parameters.Add("@CompName", SqlDbType.VarChar).Value = tmpEntry.CompanyId
                            sqlSqlCommand.CommandText = "SELECT DISTINCT Id FROM Company WHERE (Name = @CompName)"
                            ' ExecuteScalar returns the first matching Id, or Nothing when no name
                            ' matches. Nothing equals "" below, so the visit then gets a NULL
                            ' CompanyId.
                            tmpEntry.CompanyId = sqlSqlCommand.ExecuteScalar
                            ' The lookup parameter must go before the insert parameters are added.
                            sqlSqlCommand.Parameters.Clear()
                            ' The size and source-column arguments are ignored here, because the
                            ' values are set directly below.
                            sqlSqlCommand.Parameters.Add("@Id", SqlDbType.VarChar, 50, "Id")
                            sqlSqlCommand.Parameters.Add("@Status", SqlDbType.TinyInt, 2, "Status")
                            sqlSqlCommand.Parameters.Add("@RegDate", SqlDbType.DateTime, 8, "RegDate")
                            sqlSqlCommand.Parameters.Add("@InDate", SqlDbType.DateTime, 8, "InDate")
                            sqlSqlCommand.Parameters.Add("@OutDate", SqlDbType.DateTime, 8, "OutDate")
                            sqlSqlCommand.Parameters.Add("@GroupId", SqlDbType.VarChar, 50, "GroupId")
                            sqlSqlCommand.Parameters.Add("@Arrangement", SqlDbType.VarChar, 100, "Arrangement")
                            sqlSqlCommand.Parameters.Add("@EmployeeId", SqlDbType.VarChar, 50, "EmployeeId")
                            sqlSqlCommand.Parameters.Add("@Val1", SqlDbType.Text, 30000, "Value1")
                            sqlSqlCommand.Parameters.Add("@Val2", SqlDbType.Text, 30000, "Value2")
                            sqlSqlCommand.Parameters.Add("@Val3", SqlDbType.Text, 30000, "Value3")
                            sqlSqlCommand.Parameters.Add("@Val4", SqlDbType.Text, 30000, "Value4")
                            sqlSqlCommand.Parameters.Add("@Val5", SqlDbType.Text, 30000, "Value5")
                            sqlSqlCommand.Parameters.Add("@Val6", SqlDbType.Text, 30000, "Value6")
                            sqlSqlCommand.Parameters.Add("@Val7", SqlDbType.Text, 30000, "Value7")
                            sqlSqlCommand.Parameters.Add("@Val8", SqlDbType.Text, 30000, "Value8")
                            sqlSqlCommand.Parameters.Add("@Val9", SqlDbType.Text, 30000, "Value9")
                            sqlSqlCommand.Parameters.Add("@Val10", SqlDbType.Text, 30000, "Value10")
                            sqlSqlCommand.Parameters.Add("@Val11", SqlDbType.Text, 30000, "Value11")
                            sqlSqlCommand.Parameters.Add("@Val12", SqlDbType.Text, 30000, "Value12")
                            sqlSqlCommand.Parameters.Add("@Val13", SqlDbType.Text, 30000, "Value13")
                            sqlSqlCommand.Parameters.Add("@Val14", SqlDbType.Text, 30000, "Value14")
                            sqlSqlCommand.Parameters.Add("@Val15", SqlDbType.Text, 30000, "Value15")
                            sqlSqlCommand.Parameters.Add("@Val16", SqlDbType.Text, 30000, "Value16")
                            sqlSqlCommand.Parameters.Add("@Barcode", SqlDbType.VarChar, 50, "BarCode")
                            sqlSqlCommand.Parameters.Add("@Magnet", SqlDbType.VarChar, 50, "MagnetCode")
                            sqlSqlCommand.Parameters.Add("@CompanyId", SqlDbType.VarChar, 50, "CompanyId")
                            sqlSqlCommand.Parameters.Item("@Id").Value = tmpEntry.Id
                            sqlSqlCommand.Parameters.Item("@Status").Value = tmpEntry.VisitStatus
                            ' A default date is sent as NULL.
                            sqlSqlCommand.Parameters.Item("@RegDate").Value = IIf(tmpEntry.RegDate = Nothing, DBNull.Value, tmpEntry.RegDate)
                            sqlSqlCommand.Parameters.Item("@InDate").Value = IIf(tmpEntry.InDate = Nothing, DBNull.Value, tmpEntry.InDate)
                            sqlSqlCommand.Parameters.Item("@OutDate").Value = IIf(tmpEntry.OutDate = Nothing, DBNull.Value, tmpEntry.OutDate)
                            sqlSqlCommand.Parameters.Item("@GroupId").Value = tmpEntry.GroupId
                            sqlSqlCommand.Parameters.Item("@Arrangement").Value = tmpEntry.VisitArrangement
                            ' EmployeeId and MagnetCode are always NULL for converted visits.
                            sqlSqlCommand.Parameters.Item("@EmployeeId").Value = DBNull.Value

                            ' Empty and unset values both compare equal to "", so both are sent as
                            ' NULL.
                            sqlSqlCommand.Parameters.Item("@Val1").Value = IIf(tmpEntry.Value1 = "", DBNull.Value, tmpEntry.Value1)
                            sqlSqlCommand.Parameters.Item("@Val2").Value = IIf(tmpEntry.Value2 = "", DBNull.Value, tmpEntry.Value2)
                            sqlSqlCommand.Parameters.Item("@Val3").Value = IIf(tmpEntry.Value3 = "", DBNull.Value, tmpEntry.Value3)
                            sqlSqlCommand.Parameters.Item("@Val4").Value = IIf(tmpEntry.Value4 = "", DBNull.Value, tmpEntry.Value4)
                            sqlSqlCommand.Parameters.Item("@Val5").Value = IIf(tmpEntry.Value5 = "", DBNull.Value, tmpEntry.Value5)
                            sqlSqlCommand.Parameters.Item("@Val6").Value = IIf(tmpEntry.Value6 = "", DBNull.Value, tmpEntry.Value6)
                            sqlSqlCommand.Parameters.Item("@Val7").Value = IIf(tmpEntry.Value7 = "", DBNull.Value, tmpEntry.Value7)
                            sqlSqlCommand.Parameters.Item("@Val8").Value = IIf(tmpEntry.Value8 = "", DBNull.Value, tmpEntry.Value8)
                            sqlSqlCommand.Parameters.Item("@Val9").Value = IIf(tmpEntry.Value9 = "", DBNull.Value, tmpEntry.Value9)
                            sqlSqlCommand.Parameters.Item("@Val10").Value = IIf(tmpEntry.Value10 = "", DBNull.Value, tmpEntry.Value10)
                            sqlSqlCommand.Parameters.Item("@Val11").Value = IIf(tmpEntry.Value11 = "", DBNull.Value, tmpEntry.Value11)
                            sqlSqlCommand.Parameters.Item("@Val12").Value = IIf(tmpEntry.Value12 = "", DBNull.Value, tmpEntry.Value12)
                            sqlSqlCommand.Parameters.Item("@Val13").Value = IIf(tmpEntry.Value13 = "", DBNull.Value, tmpEntry.Value13)
                            sqlSqlCommand.Parameters.Item("@Val14").Value = IIf(tmpEntry.Value14 = "", DBNull.Value, tmpEntry.Value14)
                            sqlSqlCommand.Parameters.Item("@Val15").Value = IIf(tmpEntry.Value15 = "", DBNull.Value, tmpEntry.Value15)
                            sqlSqlCommand.Parameters.Item("@Val16").Value = IIf(tmpEntry.Value16 = "", DBNull.Value, tmpEntry.Value16)
                            ' The barcode generated at read time.
                            sqlSqlCommand.Parameters.Item("@Barcode").Value = tmpEntry.Barcode
                            sqlSqlCommand.Parameters.Item("@Magnet").Value = DBNull.Value
                            sqlSqlCommand.Parameters.Item("@CompanyId").Value = IIf(tmpEntry.CompanyId = "", DBNull.Value, tmpEntry.CompanyId)
                            ' Positional insert of 27 values; the list must match the VISITINFO
                            ' column order.
                            sqlSqlCommand.CommandText = "insert into VISITINFO values(@Id,@Status,@RegDate,@InDate,@OutDate," & _
                            " @GroupId,@Arrangement,@Barcode,@Magnet,@CompanyId,@EmployeeId,@Val1,@Val2,@Val3,@Val4,@Val5,@Val6," & _
                            "@Val7,@Val8,@Val9,@Val10,@Val11,@Val12,@Val13,@Val14,@Val15,@Val16)"
                            ' An insert failure, such as a duplicate visit Id, rolls back every
                            ' block, including companies and fields.
                            sqlSqlCommand.ExecuteNonQuery()
                            sqlSqlCommand.Parameters.Clear()
                            ' Visits are the last write step. When all writes succeed the bar ends
                            ' at 100.
                            intRecCounter += 1
                            intProgress = (intRecCounter / intTotalRecsFromAccess) * 100
                            frmProgress.UpdateProgress(intProgress)

                        Next
                    End If
                    ' Commit is reached only if every block above ran without throwing. Any error
                    ' in any block jumps to the catch, and none of the writes are kept.
                    sqlTransaction.Commit()
                    ' Shown only after Commit succeeds.
                    MsgBox("Konvertering av database fullført!")
                Catch ex As Exception
                    ' The status text replaces the saving message before the bar counts down.
                    frmProgress.UpdateStatus("Noe gikk feil! Start programmet og sett opp innstillinger manuelt!")
                    ' Counts the bar down from its current value to zero at 5 ms per step. A
                    ' failure at 80 percent pauses about 0.4 s before the rollback runs.
                    For X As Integer = intProgress To 0 Step -1
                        Thread.Sleep(5)
                        frmProgress.UpdateProgress(X)
                    Next
                    ' Rolls back everything done in this transaction, including the Company and
                    ' Searches deletes, so a failed run leaves the SQL Server data as it was.
                    sqlTransaction.Rollback()
                    ' The exception message follows the failure notice.
                    MsgBox("Konvertering av database feilet!" & Environment.NewLine & ex.Message)
                Finally
                    ' Runs after either commit or rollback, and closes the connection that
                    ' GetConnection returned.
                    sqlSqlConnection.Close()
                    sqlSqlCommand.Dispose()
                    ' Disposed after the rollback or commit, so no uncommitted work remains.
                    sqlTransaction.Dispose()
                End Try

                ' The INI file is written after the transaction whatever its outcome, and only
                ' when settings were converted. A missing key throws and skips the remaining
                ' writes; the catch shows the error.
                Try
                    ' Settings.ini is written only when the settings block ran.
                    If lstAccessSettings.Count > 0 Then
                        ' File.Create returns an open stream; disposing it at once releases the
                        ' file so WriteIni can open it.
                        If IO.File.Exists(My.Application.Info.DirectoryPath & "\Settings.ini") = False Then
                            IO.File.Create(My.Application.Info.DirectoryPath & "\Settings.ini").Dispose()
                        End If

                        ' Most values are copied as raw text from the Access Settings table,
                        ' unconverted.
                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Update", dicSettings.Item("InUpdateEnable"))

                        ' This holds the converted interval from the mapping above, not the stored
                        ' index.
                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "UpdateValue", dicSettings.Item("InUpdateInterval"))

                        ' AskForPrint through Log_optFontSize are copied unchanged. Each needs its
                        ' key to exist in the dictionary.
                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "AskForPrint", dicSettings.Item("AskForPrint"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "EvacuationSaveToExcel", dicSettings.Item("EvacuationSaveToExcel"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Printer_MarginLeft", dicSettings.Item("Printer_MarginLeft"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Printer_MarginTop", dicSettings.Item("Printer_MarginTop"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Printer_Name", dicSettings.Item("Printer_Name"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Printer_Parking_MarginLeft", dicSettings.Item("Printer_Parking_MarginLeft"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Printer_Parking_MarginTop", dicSettings.Item("Printer_Parking_MarginTop"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Printer_Parking_Name", dicSettings.Item("Printer_Parking_Name"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Barcode_SoundFile_Fail", dicSettings.Item("Barcode_SoundFile_Fail"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Barcode_SoundFile_OK", dicSettings.Item("Barcode_SoundFile_OK"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Barcode_SoundMode0", dicSettings.Item("Barcode_SoundMode0"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Barcode_SoundMode1", dicSettings.Item("Barcode_SoundMode1"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Barcode_SoundMode2", dicSettings.Item("Barcode_SoundMode2"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "In_optFontSize", dicSettings.Item("In_optFontSize"))

                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "Log_optFontSize", dicSettings.Item("Log_optFontSize"))

                        ' This writes the raw text, not the "en"/"no" code stored in the database.
                        LANBETEC.Guestbook.Utilities.Ini.WriteIni(My.Application.Info.DirectoryPath & "\Settings.ini", "Settings", "StartupUsingSecondaryLanguage", dicSettings.Item("StartupUsingSecondaryLanguage"))


                    End If
                Catch ex As Exception
                    ' An INI error is shown but does not undo the database work. The program still
                    ' exits normally below.
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
                ' The pauses keep the final progress state visible before the form closes and the
                ' application exits.
                Thread.Sleep(1000)
                ' The progress form closes before the application exits.
                frmProgress.Close()
                Thread.Sleep(1000)
                ' Ends the application after a completed run, whether or not the transaction
                ' succeeded.
                Application.Exit()
            Catch ex As Exception
                ' Reached when something between the login and the INI writing throws outside the
                ' transaction's own catch, such as a failing GetConnection. No message is shown.
                Application.DoEvents()
                frmProgress.Close()
                Application.Exit()
            End Try

        Catch ex As Exception
            ' Reached by any error in the read phase not caught inside, such as a missing setting
            ' key or a malformed Identity value.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Application.Exit()
        End Try

    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wizard pages in order are frmInfo, frmAccessData and frmSelection; llNode tracks the
        ' page being shown.
        llForms = New LinkedList(Of Form)
        ' frmInfo, frmAccessData and frmSelection are VB's default form instances. Navigation
        ' shows and hides these same objects.
        llNode = New LinkedListNode(Of Form)(frmInfo)
        llForms.AddFirst(llNode)
        ' AddAfter with the first node and AddLast give the order frmInfo, frmAccessData,
        ' frmSelection.
        llForms.AddAfter(llNode, New LinkedListNode(Of Form)(frmAccessData))
        llForms.AddLast(New LinkedListNode(Of Form)(frmSelection))
        ' The first page starts shown, and Previous stays disabled because there is no earlier
        ' page.
        If llNode.List IsNot Nothing Then
            ' Only the first page is shown at load. The others are shown by Next.
            llForms.First.Value.MdiParent = Me
            llForms.First.Value.Dock = DockStyle.Fill
            llForms.First.Value.Show()
            btnPrevious.Enabled = False
        End If
        ' Created after the pages are set up. It must exist before Main_DoFinish reads its flags.
        Converter = New ConvertToSQL
    End Sub

    ''' <summary>
    ''' Moving back restores the Next caption, which may still read "Fullfør" from the last page.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click
        ' Does nothing on the first page, but Previous is disabled there anyway.
        If llNode.Previous IsNot Nothing Then
            llNode.Previous.Value.MdiParent = Me
            llNode.Previous.Value.Dock = DockStyle.Fill
            ' The earlier page is still open, so showing and activating it brings it back in
            ' front.
            llNode.Previous.Value.Show()
            llNode.Previous.Value.Activate()
            ' Position and node move back together, the mirror of btnNext_Click.
            CurrentPosition -= 1
            llNode = llNode.Previous
            ' After moving back the old node is always Next, so this test always passes.
            If llNode.Next IsNot Nothing Then
                btnNext.Enabled = True
                btnNext.Text = "Neste >>"
            End If
            ' Reaching the first page disables Previous again.
            If llNode.Previous Is Nothing Then
                btnPrevious.Enabled = False
            End If
        End If
    End Sub


End Class
