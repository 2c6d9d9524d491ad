Imports System.IO
Imports Xunit

Public Class XMLSettingsFileTests

    ''' <summary>
    ''' A new instance per test gives each test its own folder, so the same file names never
    ''' collide.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    <Fact>
    Public Sub LoadsAFileAndReadsItsValuesBack()
        Dim profile As String = Path.Combine(folder, "profile.xml")
        ' There is no XML declaration; the file loads all the same.
        File.WriteAllText(profile, "<Settings><TextBoxFrom>/data/src</TextBoxFrom><CheckBoxAppendDate>True</CheckBoxAppendDate></Settings>")

        Dim settings As New XMLSettingsFile(profile)

        Assert.Equal(profile, settings.CurrentlyLoadedXMLFile)
        Assert.Equal("/data/src", settings.getValueSTRING("TextBoxFrom"))
        Assert.Equal("True", settings.getValueSTRING("CheckBoxAppendDate"))
        ' An absent key reads as String.Empty, not Nothing.
        Assert.Equal(String.Empty, settings.getValueSTRING("TextBoxTo"))
        Assert.False(settings.Dirty)
    End Sub

    <Fact>
    Public Sub IgnoresWritesWhileReadOnly()
        ' No path is set and ReadOnly starts as True, so the setValue below stores nothing.
        Dim settings As New XMLSettingsFile()

        settings.setValue("TextBoxFrom", "/data/src")

        Assert.Equal(String.Empty, settings.getValueSTRING("TextBoxFrom"))
        Assert.False(settings.Dirty)
        Assert.Equal(String.Empty, settings.CurrentlyLoadedXMLFile)
    End Sub

    <Fact>
    Public Sub AChangeMakesItDirtyAndSaveWritesAndClearsIt()
        Dim profile As String = Path.Combine(folder, "profile.xml")
        File.WriteAllText(profile, "<Settings><CheckBoxAppendDate>True</CheckBoxAppendDate></Settings>")
        Dim settings As New XMLSettingsFile(profile)
        ' setValue has no effect until ReadOnly is cleared.
        settings.ReadOnly = False

        ' CStr(True) gives "True", the same text already stored, so nothing changes and Dirty
        ' stays False.
        settings.setValue("CheckBoxAppendDate", True)
        Assert.False(settings.Dirty)

        settings.setValue("CheckBoxAppendDate", False)
        ' A Long is stored as its digits; the missing key is added as a new element under the
        ' root.
        settings.setValue("TextBox_SkipIfFileIsLargerThan", 1048576L)
        Assert.True(settings.Dirty)

        settings.Save()
        Assert.False(settings.Dirty)
        ' Reloading from disk shows that Save really wrote the values.
        Dim reloaded As New XMLSettingsFile(profile)
        Assert.Equal("False", reloaded.getValueSTRING("CheckBoxAppendDate"))
        Assert.Equal("1048576", reloaded.getValueSTRING("TextBox_SkipIfFileIsLargerThan"))
    End Sub

    <Fact>
    Public Sub SaveAsWritesElsewhereAndBecomesTheCurrentFile()
        Dim profile As String = Path.Combine(folder, "profile.xml")
        Dim copy As String = Path.Combine(folder, "copy.xml")
        File.WriteAllText(profile, "<Settings><TextBoxTo>/data/dst</TextBoxTo></Settings>")
        Dim settings As New XMLSettingsFile(profile)
        settings.ReadOnly = False
        settings.setValue("TextBoxTo", "/data/other")

        settings.SaveAs(copy)

        Assert.Equal(copy, settings.CurrentlyLoadedXMLFile)
        Assert.False(settings.Dirty)
        Assert.Equal("/data/other", New XMLSettingsFile(copy).getValueSTRING("TextBoxTo"))
        ' SaveAs never writes to the previous path, so the original keeps its old value.
        Assert.Equal("/data/dst", New XMLSettingsFile(profile).getValueSTRING("TextBoxTo"))
    End Sub

    <Fact>
    Public Sub AMissingFileGivesAnEmptyProfileThatSaveCreatesAndAFileThatIsNoProfileIsLeftAlone()
        Dim profile As String = Path.Combine(folder, "missing.xml")
        Dim settings As New XMLSettingsFile(profile)

        ' A missing file keeps its path, so the later Save creates it there.
        Assert.Equal(profile, settings.CurrentlyLoadedXMLFile)
        Assert.Equal(String.Empty, settings.getValueSTRING("TextBoxFrom"))
        settings.ReadOnly = False
        settings.setValue("UpdateCheckOnAppStart", True)
        settings.Save()

        Assert.Equal("True", New XMLSettingsFile(profile).getValueSTRING("UpdateCheckOnAppStart"))

        Dim notes As String = Path.Combine(folder, "notes.txt")
        File.WriteAllText(notes, "plain text")
        ' Plain text fails to load while the file exists, so the path is cleared and the Save
        ' below writes nothing.
        Dim notAProfile As New XMLSettingsFile(notes)

        Assert.Equal(String.Empty, notAProfile.CurrentlyLoadedXMLFile)
        Assert.Equal(String.Empty, notAProfile.getValueSTRING("TextBoxFrom"))
        notAProfile.Save()
        Assert.Equal("plain text", File.ReadAllText(notes))
    End Sub

End Class
