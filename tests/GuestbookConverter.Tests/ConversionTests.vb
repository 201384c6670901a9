''' <summary>
''' One conversion of the test data with every box ticked, read by the tests of what it converts.
''' </summary>
Public Class FullConversion
    ''' <summary>
    ''' The one conversion that every fact in ConversionTests reads: xUnit builds it once for the
    ''' class, and the facts only query what it left behind.
    ''' </summary>
    Public ReadOnly Run As New WizardRun()

    Public Sub New()
        ' Reply dequeues one login each time frmLogin opens, so this single entry has to be
        ' accepted by the server that Convert starts.
        Run.Logins.Enqueue({"sa", "secret"})
        ' Convert returns only after the UI thread has run the whole wizard and been joined, so
        ' the database and Settings.ini are final before any fact runs.
        Run.Convert()
    End Sub
End Class

Public Class ConversionTests
    Implements IClassFixture(Of FullConversion)

    Private ReadOnly Run As WizardRun
    ''' <summary>
    ''' Multi-line values come back joined with the platform newline, so the expected texts are
    ''' built with it.
    ''' </summary>
    Private ReadOnly NL As String = Environment.NewLine

    Public Sub New(ByVal conversion As FullConversion)
        Run = conversion.Run
    End Sub

    <Fact>
    Public Sub UnknownLanguageIsAskedForAndNamesTheTextsAndTheCulture()
        ' Seen holds dialog titles, so this shows the language question was asked; LanguageAnswer
        ' picks nb-NO as the answer.
        Assert.Contains("Velg språk for standard språk. (Norsk)", Run.Seen)
        ' Query returns every column as text, and Order By puts en before nb-NO.
        Assert.Equal({"en", "nb-NO"}, Run.Query("Select Distinct Culture From FieldText Order By Culture").Select(Function(r) r(0)))
        Assert.Equal({"nb-NO", "3", "1", "Velkommen", "Skriv inn navn" & NL & "Trykk Enter", "Neste"}, Run.Query("Select CultureId, DisplayOrder, UserDefined, WelcomeText, WelcomeHelpText, NextButton From Culture Where CultureId = 'nb-NO'")(0))
    End Sub

    <Fact>
    Public Sub FieldsAreUpdatedAndPaddedToSixteenWithTextsInBothLanguages()
        ' Booleans come back as "1" or "0" because Query maps them that way, so all columns
        ' compare as strings.
        Assert.Equal({"2", "Firma", "1", "0", "1", "0", "Firma A" & NL & "Firma B" & NL & "Firma C", "2"}, Run.Query("Select StoreIndex, Name, FieldType, SearchField, InUse, Obligatory, ListText, DisplayOrder From Fields Where StoreIndex = 2")(0))
        Assert.Equal({"1", "0", "0", "0"}, Run.Query("Select SearchField, FieldType, ListMode, Administration From Fields Where StoreIndex = 1")(0))
        Assert.Equal({"Besøker", "1", "ansatte.txt", "1;2", ";", "2"}, Run.Query("Select Name, Employee, ListFile, ListFileFields, ListFileFieldSep, ListFileFieldStart From Fields Where StoreIndex = 3")(0))
        ' A padded field has its DisplayOrder equal to its StoreIndex and a null Name.
        Assert.Equal({"16", Nothing}, Run.Query("Select DisplayOrder, Name From Fields Where StoreIndex = 16")(0))
        ' 32 rows is 16 fields times the two cultures, en and nb-NO.
        Assert.Equal("32", Run.Scalar("Select Count(*) From FieldText"))
        Assert.Equal({"Company", "Choose company", "Firma A"}, Run.Query("Select Text, HelpText, [Default] From FieldText Where StoreIndex = 2 And Culture = 'en'")(0))
        ' The Default stays the same in both cultures; only Text and HelpText are translated.
        Assert.Equal({"Firma", "Velg firma", "Firma A"}, Run.Query("Select Text, HelpText, [Default] From FieldText Where StoreIndex = 2 And Culture = 'nb-NO'")(0))
    End Sub

    <Fact>
    Public Sub SettingsGoToTheirTablesAndToSettingsIni()
        Assert.Equal({"Welcome", "Type your name" & NL & "Press Enter", "Next", "Please wait here", "2"}, Run.Query("Select WelcomeText, WelcomeHelpText, NextButton, Message, DisplayOrder From Culture Where CultureId = 'en'")(0))
        Assert.Equal({"1", "0", "0", "12", "1", "4", "1", "0", "0", "Gruppe A" & NL & "Gruppe B", "0", "test"}, Run.Query("Select Id, Recognize, AutoCheckOut, AutoCheckOutValue, AutoDelete, AutoDeleteValue, PrintLabel, PrintParking, TouchScreen, Groups, SelfServicePassword, SelfServicePasswordValue From Settings")(0))
        Assert.Equal({"1", "Firma Nord AS", "logo1.bmp", "label1.bmp", "parking1.bmp", "ansatte1.txt", "1", "1", "120"}, Run.Query("Select ID, Name, LogoPath, LabelLogoPath, ParkingLabelLogoPath, EmployeeListPath, ListMode, SizeMode, ADTimeOutSec From Company Order By ID")(0))
        ' Two companies are converted; the Order By ID row above checks only the first one.
        Assert.Equal("2", Run.Scalar("Select Count(*) From Company"))
        Assert.Equal({"4", "5", "6", "1", "2", "3"}, Run.Query("Select SelfCheckIn, SelfCheckOut, SelfPre, AdminCheckin, AdminCheckout, AdminPre From Barcode")(0))
        ' SQLite's || joins each row into one string, so the list holds one string per LabelSetup
        ' row.
        Assert.Equal({"0 etikett.bmp 1", "1 parkering.bmp 2"}, Run.Query("Select Type || ' ' || ImagePath || ' ' || ImageAlign From LabelSetup Order By Type").Select(Function(r) r(0)))
        Assert.Equal({"1", "Navn", "0", "1", "12"}, Run.Query("Select Value, Text, Prefix, FontStyle, FontSize From LabelLines Where Type = 0 And [LineNo] = 0")(0))
        Assert.Equal({"4", "Dato", "1", "0", "8"}, Run.Query("Select Value, Text, Prefix, FontStyle, FontSize From LabelLines Where Type = 1 And [LineNo] = 5")(0))
        Assert.Equal("0", Run.Scalar("Select Value From LabelLines Where Type = 0 And [LineNo] = 3"))
        ' Twelve rows fits two label types whose LineNo runs from 0 to 5.
        Assert.Equal("12", Run.Scalar("Select Count(*) From LabelLines"))
        ' The WizardRun constructor deletes Settings.ini, so every line read here was written by
        ' this conversion.
        Dim ini As String() = IO.File.ReadAllLines(WizardRun.SettingsIni)
        Assert.Equal(19, ini.Length)
        Assert.Equal({"[Settings]", "Update=Sann", "UpdateValue=60", "AskForPrint=Usann"}, ini.Take(4))
        Assert.Equal("StartupUsingSecondaryLanguage=Usann", ini.Last())
    End Sub

    <Fact>
    Public Sub SavedSearchesAreReplacedWithOneOptionALine()
        ' In SQLite, || with a null gives null, so Ifnull keeps a search whose Command is null
        ' from dropping out.
        Assert.Equal({"1|Alle i dag|Navn" & NL & "Firma" & NL & "Dato|", "2|Per firma|Firma" & NL & "Dato|"}, Run.Query("Select Id || '|' || Name || '|' || Options || '|' || Ifnull(Command, '') From SEARCHES Order By Id").Select(Function(r) r(0)))
    End Sub

    <Fact>
    Public Sub VisitsGetNewBarcodesAndTheirCompanyByName()
        ' Column positions used below: 0 Id, 7 Value3, 8 Value4, 9 BarCode.
        Dim visits = Run.Query("Select Id, GroupId, Arrangement, CompanyId, Status, InDate, Value1, Value3, Value4, BarCode From VISITINFO Order By Id")
        ' Take(9) leaves out BarCode, which is generated and is checked by the last two asserts.
        Assert.Equal({"V1", "G1", "Møte", "1", "2", "2023-03-01 09:00:00.000", "Ola Testmann", "Kari", Nothing}, visits(0).Take(9))
        Assert.Equal({"V2", "", "Kurs", "2"}, visits(1).Take(4))
        Assert.Equal({"V3", "Kari", Nothing}, {visits(2)(0), visits(2)(7), visits(2)(8)})
        ' Query formats dates as yyyy-MM-dd HH:mm:ss.fff, so V4 keeps its InDate and has no
        ' OutDate.
        Assert.Equal({"2024-12-01 08:05:00.000", Nothing}, Run.Query("Select InDate, OutDate From VISITINFO Where Id = 'V4'")(0))
        Assert.Equal({Nothing, Nothing}, Run.Query("Select InDate, OutDate From VISITINFO Where Id = 'V5'")(0))
        ' Five distinct barcodes across the five visits means each visit got its own.
        Assert.Equal(5, visits.Select(Function(v) v(9)).Distinct().Count())
        Assert.All(visits, Sub(v) Assert.Matches("^[0-9]{14}$", v(9)))
    End Sub

    <Fact>
    Public Sub ProgressShowsTheStatusAndTheBar()
        ' Each entry is title | status | bar value; this one shows the visits were read, with the
        ' bar at 100, before the login dialog opened.
        Assert.Contains("Logg inn på ny database | Leser og behandler besøk... | 100", Run.Seen)
        Assert.EndsWith(" | Lagrer data fra gammel database... | 100", Run.Seen.Last())
        ' Exactly one message box was seen, and it was the success message.
        Assert.Equal({"Konvertering av database fullført!"}, Run.Messages)
    End Sub

End Class

''' <summary>
''' Conversions that stop (another version, Cancel at login, unreadable data, a failed write), each on data of its own.
''' </summary>
Public Class StoppedConversionTests

    <Fact>
    Public Sub AnOldDatabaseOfAnotherVersionIsRefused()
        ' This SQL runs after olddb.sql, so it changes the version that the data was built with.
        Dim run As New WizardRun("UPDATE DBVersion SET Version = 6;")
        ' No login is queued, so the test depends on the wizard stopping before frmLogin opens.
        run.Convert()
        Assert.StartsWith("Feil database versjon." & Environment.NewLine & "Din versjon: 6", run.Messages.Single())
        Assert.Empty(run.Query("Select * From Company"))
        Assert.False(IO.File.Exists(WizardRun.SettingsIni))
    End Sub

    <Fact>
    Public Sub ARefusedLoginKeepsTheDialogAndCancelWritesNothing()
        Dim run As New WizardRun()
        run.Logins.Enqueue({"sa", "feil"})
        ' Nothing makes Reply press Cancel on the second opening of the dialog.
        run.Logins.Enqueue(Nothing)
        ' By the time Cancel is pressed, the login last tried would be taken (a server that was not up yet).
        run.BeforeCancel = Sub() Guestbook.DataAccess.ConnectionManager.ConnectionString = Guestbook.DataAccess.ConnectionManager.ConnectionString.Replace("feil", "secret")
        run.Convert()
        Assert.Contains("Login failed for user 'sa'.", run.Messages.Single())
        ' After a refused OK the dialog stays visible, Reply drops it from Answered, and it is
        ' answered and recorded a second time.
        Assert.Equal(2, run.Seen.Where(Function(s) s.StartsWith("Logg inn på ny database")).Count())
        Assert.Empty(run.Query("Select * From Company"))
        ' Scalar gives Nothing when there is no row and when the value is null.
        Assert.Null(run.Scalar("Select Name From Fields Where StoreIndex = 1"))
        Assert.False(IO.File.Exists(WizardRun.SettingsIni))
    End Sub

    <Theory>
    <InlineData("DROP TABLE Searches;", "no such table: Searches")>
    <InlineData("DELETE FROM Settings WHERE Setting = 'Text_1';", "key")>
    Public Sub AnOldDatabaseThatCannotBeReadIsShownAndNothingIsWritten(ByVal oldDbSql As String, ByVal message As String)
        Dim run As New WizardRun(oldDbSql)
        run.Logins.Enqueue({"sa", "secret"})
        run.Convert()
        Assert.Contains(message, run.Messages.Single())
        Assert.StartsWith("GuestbookConverter", run.Seen.Last())
        Assert.Empty(run.Query("Select * From Company"))
        Assert.False(IO.File.Exists(WizardRun.SettingsIni))
    End Sub

    <Fact>
    Public Sub AFailedWriteRollsEverythingBack()
        Dim run As New WizardRun()
        run.Logins.Enqueue({"sa", "secret"})
        ' This runs on the new database before the wizard starts: the company row should survive,
        ' and the missing VISITINFO table makes the visit write fail.
        run.Convert("INSERT INTO Company (ID, Name) VALUES ('9', 'Gammelt firma'); DROP TABLE VISITINFO;")
        Assert.StartsWith("Konvertering av database feilet!", run.Messages.Single())
        Assert.EndsWith(" | Noe gikk feil! Start programmet og sett opp innstillinger manuelt! | 0", run.Seen.Last())
        ' Only the row that existed before remains, so the companies written by the conversion
        ' were rolled back with everything else.
        Assert.Equal({"9", "Gammelt firma"}, run.Query("Select ID, Name From Company").Single())
        Assert.Null(run.Scalar("Select Name From Fields Where StoreIndex = 1"))
        Assert.Empty(run.Query("Select * From SEARCHES"))
        Assert.Equal("2", run.Scalar("Select Count(*) From Culture"))
    End Sub

End Class
