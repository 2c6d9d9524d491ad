Imports System.IO
Imports Xunit

''' <summary>
''' Runs the built program, one run at a time: unattended as "CopyChangedFiles.exe PROFILE.xml",
''' or as a second copy beside one that is open.
''' </summary>
Public Class CopyJobTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own random temp folder,
    ''' which also serves as HOME for the program it starts.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' Only a path: the source folder comes into being when MakeFile first writes under it.
    ''' </summary>
    Private ReadOnly source As String = Path.Combine(folder, "src")
    Private ReadOnly destination As String = Directory.CreateDirectory(Path.Combine(folder, "dst")).FullName
    ''' <summary>
    ''' Read once when the instance is built; the date tests expect this year-month-day text as the
    ''' folder name or the file-name prefix.
    ''' </summary>
    Private ReadOnly today As String = Date.Now.ToString("yyyy-MM-dd")

    ''' <summary>
    ''' Creates the parent folders first, so nested paths such as sub/b.txt work, and returns the
    ''' full path so a caller can change the file's timestamp.
    ''' </summary>
    Private Function MakeFile(ByVal relativePath As String, ByVal content As String) As String
        Dim filePath As String = Path.Combine(source, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(filePath))
        File.WriteAllText(filePath, content)
        Return filePath
    End Function

    Private Sub MakeTree()
        MakeFile("a.txt", "a")
        MakeFile(Path.Combine("sub", "b.txt"), "b")
        ' old.txt is given an early write time, so the date tests expect only a.txt and sub/b.txt,
        ' while the checksum test also sees old.txt.
        File.SetLastWriteTime(MakeFile("old.txt", "old"), New Date(2020, 1, 1))
    End Sub

    ''' <summary>
    ''' Writes a profile from key/value pairs and runs the program with it until it closes.
    ''' </summary>
    Private Function RunProfile(ByVal name As String, ByVal ParamArray settings As String()) As String
        ' The profile path is returned so a test can reload the profile afterwards and read what
        ' the program stored in it.
        Return Run(WriteProfile(name, settings))
    End Function

    ''' <summary>
    ''' Runs the program with a profile until it closes, answering its "Error during copy" box with
    ''' Enter when one is expected, as a user clicks OK.
    ''' </summary>
    Private Function Run(ByVal profile As String, Optional ByVal answerErrorBox As Boolean = False) As String
        ' Polls once a second for up to a minute; a program that has not exited is killed at the
        ' end so it does not outlive the test.
        Using program As Process = StartProgram(profile)
            For second As Integer = 1 To 60
                If program.WaitForExit(1000) Then Return profile
                ' Each second without exit, this sends Return to a window whose title is exactly
                ' "Error during copy"; waiting for the sender keeps the key presses from piling
                ' up.
                If answerErrorBox Then Process.Start(New ProcessStartInfo("xdotool", "search --name ""^Error during copy$"" key --window %1 Return") With {.UseShellExecute = False}).WaitForExit()
            Next
            program.Kill()
            ' Assert.True(False, ...) throws, so the Return below is reached only by the path
            ' analysis that needs every path to return.
            Assert.True(False, "The program did not close after its run.")
        End Using
        Return profile
    End Function

    ''' <summary>
    ''' TextBoxFrom and TextBoxTo always come first; settings is read as name, value, name, value,
    ''' so its length must be even, and values go in without XML escaping.
    ''' </summary>
    Private Function WriteProfile(ByVal name As String, ByVal settings As String()) As String
        Dim profile As String = Path.Combine(folder, name & ".xml")
        Dim xml As New Text.StringBuilder("<Settings>")
        xml.AppendFormat("<TextBoxFrom>{0}</TextBoxFrom><TextBoxTo>{1}</TextBoxTo>", source, destination)
        For i As Integer = 0 To settings.Length - 1 Step 2
            xml.AppendFormat("<{0}>{1}</{0}>", settings(i), settings(i + 1))
        Next
        ' There is no XML declaration; XMLSettingsFile loads such a file all the same.
        File.WriteAllText(profile, xml.Append("</Settings>").ToString)
        Return profile
    End Function

    ''' <summary>
    ''' Starts the built program as the README does: through stubs/CopyChangedFiles, the copy of
    ''' the Mono binary under which every copy of the program has its own process name.
    ''' </summary>
    Private Function StartProgram(ByVal ParamArray arguments As String()) As Process
        ' BaseDirectory ends in a separator, so the first GetDirectoryName only removes that
        ' separator; later passes climb one folder at a time until one holds stubs.
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Dim program As String = Path.Combine(root, "CopyChangedFiles.exe")
        While Not Directory.Exists(Path.Combine(root, "stubs"))
            root = Path.GetDirectoryName(root)
        End While
        ' Every argument is wrapped in double quotes and joined with spaces, program path first;
        ' with no arguments the program starts without a profile.
        Dim start As New ProcessStartInfo(Path.Combine(root, "stubs", "CopyChangedFiles"), String.Join(" ", arguments.Prepend(program).Select(Function(a) """" & a & """")))
        start.UseShellExecute = False
        ' MONO_IOMAP=all asks Mono to map Windows-style paths onto the file system; LD_PRELOAD
        ' loads the shared library from stubs into the process before any other.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("LD_PRELOAD") = Path.Combine(root, "stubs", "kernel32.so")
        ' The registry, where the program remembers the profile used last, lives under HOME.
        start.EnvironmentVariables("HOME") = folder
        ' The caller owns the returned Process and disposes it.
        Return Process.Start(start)
    End Function

    Private Function CopiedFiles() As String()
        ' Cutting destination.Length + 1 characters removes the destination path and its
        ' separator; ordinal order puts "README" before "b.txt" and, since '-' sorts below '.',
        ' "b-2.txt" before "b.txt". Folders are not listed.
        Return Directory.GetFiles(destination, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(destination.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub DateModeCopiesTheChangedFilesIntoAStampedFolder()
        MakeTree()

        RunProfile("Docs", "CheckBoxAppendDate", "True", "RadioButton_AppendToDir", "True")

        Assert.Equal({Path.Combine(today, "a.txt"), Path.Combine(today, "sub", "b.txt")}, CopiedFiles())
        ' Checks the content as well as the name, so an empty file at the right path does not
        ' pass.
        Assert.Equal("b", File.ReadAllText(Path.Combine(destination, today, "sub", "b.txt")))
    End Sub

    <Fact>
    Public Sub TheStampGoesOnTheFileNames()
        MakeTree()

        RunProfile("Docs", "CheckBoxAppendDate", "True", "RadioButton_AppendToFilename", "True")

        ' Only the file names get the stamp and an underscore; the sub folder keeps its name.
        Assert.Equal({today & "_a.txt", Path.Combine("sub", today & "_b.txt")}, CopiedFiles())
    End Sub

    <Fact>
    Public Sub AZipNamedAfterTheProfileHoldsTheChangedFilesUnderTheirFolders()
        MakeTree()

        RunProfile("Docs", "RadioButton_AppendToZIP", "True")

        ' The archive is named after the profile file without its extension; its entry names are
        ' relative to the source folder and use forward slashes.
        Assert.Equal({"Docs.zip"}, CopiedFiles())
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(Path.Combine(destination, "Docs.zip"))
            Assert.Equal({"a.txt", "sub/b.txt"}, zip.Entries.Select(Function(e) e.FileName).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
        End Using

        ' A profile file without an extension, and a source folder ending in a separator.
        Dim archiveProfile As String = Path.Combine(folder, "Archive")
        ' Written by hand because WriteProfile always adds .xml and cannot add the separator after
        ' the source folder; Archive.zip is still expected, and entry names without a leading
        ' slash.
        File.WriteAllText(archiveProfile, String.Format("<Settings><TextBoxFrom>{0}/</TextBoxFrom><TextBoxTo>{1}</TextBoxTo><RadioButton_AppendToZIP>True</RadioButton_AppendToZIP></Settings>", source, destination))
        Run(archiveProfile)
        Assert.Equal({"Archive.zip", "Docs.zip"}, CopiedFiles())
        Using zip As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(Path.Combine(destination, "Archive.zip"))
            Assert.Equal({"a.txt", "sub/b.txt"}, zip.Entries.Select(Function(e) e.FileName).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ChecksumModeCopiesOnlyFilesWhoseContentChanged()
        MakeTree()
        ' The first run also copies old.txt, so checksum mode pays no attention to write times.
        RunProfile("Docs", "RadioButton_CompareBinary", "True")
        Assert.Equal({"a.txt", "old.txt", Path.Combine("sub", "b.txt")}, CopiedFiles())

        ' The destination is emptied, so the second run cannot compare against copies there; only
        ' sub/b.txt, whose content changed, is expected.
        Directory.Delete(destination, True)
        Directory.CreateDirectory(destination)
        MakeFile(Path.Combine("sub", "b.txt"), "b changed")
        RunProfile("Docs", "RadioButton_CompareBinary", "True")

        Assert.Equal({Path.Combine("sub", "b.txt")}, CopiedFiles())
    End Sub

    <Fact>
    Public Sub ChecksumModeCopiesAFailedFileAgainAndGoesOnPastAFileItCannotRead()
        MakeFile("a.txt", "a")
        MakeFile(Path.Combine("sub", "b.txt"), "b")
        ' A link to a target that does not exist cannot be read, and a folder named a.txt in the
        ' destination makes copying a.txt fail, which raises the error box that Run answers.
        Process.Start("ln", "-s nothing " & Path.Combine(source, "gone.txt")).WaitForExit()
        Directory.CreateDirectory(Path.Combine(destination, "a.txt"))

        Run(WriteProfile("Docs", {"RadioButton_CompareBinary", "True"}), True)
        Assert.Equal({Path.Combine("sub", "b.txt")}, CopiedFiles())

        Directory.Delete(Path.Combine(destination, "a.txt"))
        File.Delete(Path.Combine(source, "gone.txt"))
        RunProfile("Docs", "RadioButton_CompareBinary", "True")

        ' After the obstacles are removed a.txt is copied, although its content never changed, so
        ' a failed copy is not kept as done.
        Assert.Equal({"a.txt", Path.Combine("sub", "b.txt")}, CopiedFiles())
    End Sub

    <Fact>
    Public Sub FileTypesExclusionsAndTheSizeLimitKeepFilesOut()
        MakeFile("a.txt", "a")
        MakeFile("c.doc", "c")
        MakeFile("d.log", "d")
        MakeFile("skip-me.txt", "s")
        ' 200 bytes: over the limit of 100, while the one-byte files stay under it.
        MakeFile("big.txt", New String("x"c, 200))

        RunProfile("Docs", "TextBoxFileTypes", "*.txt;*.doc", "TextBoxExcludedFiles", "skip*", "TextBox_SkipIfFileIsLargerThan", "100")

        ' d.log fails the type list and skip-me.txt matches the exclusion.
        Assert.Equal({"a.txt", "c.doc"}, CopiedFiles())
    End Sub

    <Fact>
    Public Sub AnExistingDestinationFileGetsANumberOrIsSkipped()
        MakeFile("b.txt", "new")
        MakeFile("README", "new")
        File.WriteAllText(Path.Combine(destination, "b.txt"), "old")
        File.WriteAllText(Path.Combine(destination, "README"), "old")

        RunProfile("Docs", "RadioButtonAppendNumberToDestination", "True")
        ' The number goes before the extension, and a name without one just gets "-2"; the old
        ' copies stay untouched.
        Assert.Equal({"README", "README-2", "b-2.txt", "b.txt"}, CopiedFiles())
        Assert.Equal("new", File.ReadAllText(Path.Combine(destination, "b-2.txt")))

        RunProfile("Docs", "RadioButton_SkipFile", "True")
        RunProfile("Docs", "RadioButton_SkipFile", "True", "RadioButton_CompareBinary", "True")
        ' Skip mode adds nothing, with or without checksum comparison, and b.txt keeps its old
        ' content.
        Assert.Equal({"README", "README-2", "b-2.txt", "b.txt"}, CopiedFiles())
        Assert.Equal("old", File.ReadAllText(Path.Combine(destination, "b.txt")))
    End Sub

    <Fact>
    Public Sub ATestRunWritesNothingAndLeavesTheDate()
        MakeTree()

        Dim profile As String = RunProfile("Docs", "CheckBoxAppendDate", "True", "CheckBox_TestRun", "True", "CheckBox_UpdateAfterRun", "True", "CheckBox_SaveTime", "True", "DateTimePickerChangedAfterDate", "2019-01-01 00:00:00", "AutoSave", "True")

        Assert.Empty(CopiedFiles())
        ' A date folder would show here even when empty, since CopiedFiles lists files only.
        Assert.Empty(Directory.GetDirectories(destination))
        Assert.Equal(New Date(2019, 1, 1), Convert.ToDateTime(New XMLSettingsFile(profile).getValueSTRING("DateTimePickerChangedAfterDate")))
    End Sub

    <Fact>
    Public Sub SetToNowAfterEachRunStoresTheNewDateInTheProfileOnceNoCopyFailed()
        MakeTree()
        Dim settings As String() = {"CheckBox_UpdateAfterRun", "True", "CheckBox_SaveTime", "True", "DateTimePickerChangedAfterDate", "2019-01-01 00:00:00", "AutoSave", "True"}
        Directory.CreateDirectory(Path.Combine(destination, "a.txt"))

        Dim profile As String = Run(WriteProfile("Docs", settings), True)
        ' The first run fails on a.txt, so the stored date stays as written.
        Assert.Equal(New Date(2019, 1, 1), Convert.ToDateTime(New XMLSettingsFile(profile).getValueSTRING("DateTimePickerChangedAfterDate")))

        Directory.Delete(Path.Combine(destination, "a.txt"))
        ' One second of slack covers a stored time that loses its fractions of a second.
        Dim started As Date = Date.Now.AddSeconds(-1)
        RunProfile("Docs", settings)

        ' All three files are copied because the stored cut-off comes before old.txt's write time.
        Assert.Equal(3, CopiedFiles().Length)
        Assert.True(Convert.ToDateTime(New XMLSettingsFile(profile).getValueSTRING("DateTimePickerChangedAfterDate")) >= started)
    End Sub

    <Fact>
    Public Sub ASecondCopyCopiesNothingAndWaitsAtItsAlreadyOpenedBox()
        MakeTree()

        ' The first copy starts with no profile; the second, given one, must wait at a box and
        ' copy nothing.
        Using first As Process = StartProgram(), second As Process = StartProgram(WriteProfile("Docs", {}))
            Dim closedByItself As Boolean = second.WaitForExit(5000)
            first.Kill()
            If Not closedByItself Then second.Kill()
            first.WaitForExit()
            second.WaitForExit()

            ' Both processes are killed and waited for before asserting, so a failed assertion
            ' leaves none running.
            Assert.False(closedByItself, "The second copy closed by itself.")
            Assert.Empty(CopiedFiles())
        End Using
    End Sub

End Class
