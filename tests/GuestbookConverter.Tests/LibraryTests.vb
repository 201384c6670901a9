Imports Guestbook.Types
Imports LANBETEC.Guestbook.Utilities

''' <summary>
''' The library's own rules that the conversion rests on.
''' </summary>
Public Class LibraryTests

    <Fact>
    Public Sub WriteIniReplacesOrAddsTheKeyAndKeepsEveryOtherLine()
        Dim path As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(path, {"; kommentar", "[Settings]", "Update=0", "other = 1", "", "[Printer]", "Name=A"})
        ' The key is matched without regard to case, and the replacement line takes the spelling
        ' of the argument, so Update=0 becomes update=1.
        Ini.WriteIni(path, "Settings", "update", "1")
        ' A new key goes after the last line of its section, before the blank line, so other = 1
        ' keeps its spacing.
        Ini.WriteIni(path, "Settings", "AskForPrint", "Sann")
        Ini.WriteIni(path, "Printer", "Margin", "5")
        ' A section that is not in the file is added at the end, with its key under it.
        Ini.WriteIni(path, "Sound", "Mode", "2")
        Assert.Equal({"; kommentar", "[Settings]", "update=1", "other = 1", "AskForPrint=Sann", "", "[Printer]", "Name=A", "Margin=5", "[Sound]", "Mode=2"}, IO.File.ReadAllLines(path))
        IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub SearchOptionsGoFromDollarSeparatedToOneALine()
        Dim search As New Search
        ' The doubled $ gives an empty option, which stays as an empty line.
        search.OptionsFromOldString("Navn$Firma$$Dato")
        Assert.Equal(String.Join(Environment.NewLine, {"Navn", "Firma", "", "Dato"}), search.OptionsToString())
    End Sub

End Class
