' Copies files from a source folder tree to a destination when they have changed, judged either by
' last-write time against a chosen date or by a SHA-256 checksum kept per path in an XML file next
' to the executable, and writes them into a folder, as stamped files, or into a ZIP archive. Each
' control's change handler mirrors its value into an XMLSettingsFile profile, and setTargetdir
' turns those settings into the destination path shown in LabelToDirExample and kept in
' currentTargetdir. A background thread, woken through CallScan and a pair of semaphores, walks
' the source tree breadth-first into the shared filesToScan list while the UI thread shows its
' progress. The copy button handler can rescan on the UI thread, then filters, compares and copies
' each listed file, logging to a temp file and the log tab. Started with a profile path as its
' argument, the form runs one copy from a timer and closes.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports System.Globalization
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Ionic.Zip

Partial Public Class CopyChangedFilesMainForm

    ''' <summary>
    ''' Profile holding all form settings; it is replaced on Load, Open and New. While its ReadOnly
    ''' flag is set, setTargetdir and the rescans requested by input handlers are skipped, so
    ''' loading a profile does not rebuild paths or rescan once per control.
    ''' </summary>
    Private OptionsXML As New XMLSettingsFile

    ''' <summary>
    ''' True from disableSettingsOnMainTab until enableSettingsOnMainTab. The copy loop checks it
    ''' after each file, so a second click on a copy button, which clears it, stops the run.
    ''' </summary>
    Dim bCopyRunning As Boolean = False
    ''' <summary>
    ''' Destination folder that getToFile puts in front of relative paths; setTargetdir sets it
    ''' before any file name or ZIP name is added to the example label.
    ''' </summary>
    Dim currentTargetdir As String = String.Empty
    Dim copiedFileCount As Integer = 0
    ''' <summary>
    ''' Date and/or time stamp built by setTargetdir: year-month-day, hhmmss, or both joined by '_'.
    ''' In file-name mode it gets a trailing '_' so it can go in front of the file name; in ZIP
    ''' mode, when empty, it becomes the archive's base name.
    ''' </summary>
    Dim dateTimeModifier As String = String.Empty
    ''' <summary>
    ''' Set when any file fails to hash, copy or zip, and cleared at the start of each click. At the
    ''' end it triggers the error message box and keeps the changed-after date from moving forward.
    ''' </summary>
    Dim bError As Boolean = False
    ''' <summary>
    ''' Set for a command-line run. It forces a fresh scan inside the copy handler, because the
    ''' background scan is never requested in that mode.
    ''' </summary>
    Dim bSilentMode As Boolean = False

    ''' <summary>
    ''' Wakes the scan worker. Each CallScan releases it once and the worker waits on it once per
    ''' pass; extra releases only cost a pass that finds bNewScan already False.
    ''' </summary>
    Private Shared controllerSemaphore As Threading.Semaphore
    ''' <summary>
    ''' Created with a single slot, so it acts as a lock around reads and writes of bStopScan shared
    ''' by the UI thread and the worker.
    ''' </summary>
    Private Shared pauseSemaphore As Threading.Semaphore

    ''' <summary>
    ''' Full paths of the files matching the wildcards under the source folder. Either the worker
    ''' thread or the copy handler's own scan fills it. It is Nothing after the worker found no
    ''' source folder, which disables the copy buttons.
    ''' </summary>
    Public Shared filesToScan As System.Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Runs UpdateFilesToScanThreaded, which never returns; FormClosing aborts it so it does not
    ''' keep the process alive.
    ''' </summary>
    Private FilesScanThread As Threading.Thread
    Private UpdateCheckThread As Threading.Thread

    Dim XMLChecksumDocument As New XmlDocument
    Dim XMLChecksumRoot As XmlElement

    ''' <summary>
    ''' Unicode entry point of the kernel copy call, used with the '\\?\'-prefixed paths from
    ''' convertPathForSystemCall; passing False as the third argument lets it overwrite an existing
    ''' destination.
    ''' </summary>
    Public Declare Unicode Function CopyFile Lib "kernel32.dll" Alias "CopyFile" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal bFailIfExists As Boolean) As Boolean
    Public Declare Auto Function CreateDirectoryK32 Lib "kernel32.dll" (ByVal lpPathName As String, ByVal lpSecurityAttributes As SECURITY_ATTRIBUTES) As Boolean

    ''' <summary>
    ''' Set by CallScan to make a scan in progress give up. The worker clears it when it notices,
    ''' and again before starting a new walk.
    ''' </summary>
    Public Shared bStopScan As Boolean = False
    ''' <summary>
    ''' Set by CallScan to ask for a fresh scan; the worker clears it on the pass that starts
    ''' scanning.
    ''' </summary>
    Public Shared bNewScan As Boolean = True
    ''' <summary>
    ''' Set whenever an error is logged, so the log tab is selected once the copy finishes.
    ''' </summary>
    Private Shared bShowLogTab As Boolean = False

    ''' <summary>
    ''' Queue of directories still to visit. The walk takes the entry at index 0, appends its
    ''' subdirectories to the end and then removes it, so folders are visited level by level.
    ''' </summary>
    Public Shared dirsToScan As New System.Collections.ObjectModel.Collection(Of String)

    ''' <summary>
    ''' Source folder and ';'-separated wildcards, copied from the text boxes by
    ''' UpdateFilesCountStart on the UI thread, so the worker and the copy scan never read the
    ''' controls themselves.
    ''' </summary>
    Public Shared strFromDir As String = String.Empty  'Global variable used for Thread
    Public Shared strWildcards As String = String.Empty  'Global variable used for Thread

    ''' <summary>
    ''' Folder of the running executable, set in Load. The checksum file, the history file, the
    ''' update settings and the version check file all live there.
    ''' </summary>
    Public Shared ExeFilePath As String = String.Empty

    Public Structure SECURITY_ATTRIBUTES
        Public nLength As UInteger
        Public lpSecurityDescriptor As IntPtr
        Public bInheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' Parameterless callback passed to Invoke, so the worker and update threads can run UI updates
    ''' on the form's thread.
    ''' </summary>
    Public Delegate Sub UpdateUIDelegate()

#Region " Threaded loading of file lists "

    ''' <summary>
    ''' Lets the user pick the source folder, starting from the current one, stores it in the
    ''' profile and requests a rescan. Setting the text also raises TextBoxFrom_TextChanged, which
    ''' can request a scan as well; the second request just stops and restarts the first.
    ''' </summary>
    Private Sub ButtonLocateFrom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonLocateFrom.Click
        If TextBoxFrom.Text <> String.Empty Then FolderBrowserDialog.SelectedPath = TextBoxFrom.Text

        Dim retval As DialogResult = FolderBrowserDialog.ShowDialog(Me)
        If retval = Windows.Forms.DialogResult.OK Then
            TextBoxFrom.Text = FolderBrowserDialog.SelectedPath

            OptionsXML.setValue("TextBoxFrom", TextBoxFrom.Text)

            If Not OptionsXML.ReadOnly Then CallScan()
        End If
    End Sub

    ''' <summary>
    ''' Requests a new scan. bStopScan makes a walk in progress stop and empty its list, bNewScan
    ''' makes the worker's next pass start over, and releasing controllerSemaphore wakes the worker.
    ''' The flags are written before the release, so the woken worker sees them.
    ''' </summary>
    Private Sub CallScan()
        pauseSemaphore.WaitOne()
        bStopScan = True
        bNewScan = True

        pauseSemaphore.Release()
        controllerSemaphore.Release()
    End Sub

    ''' <summary>
    ''' Shows the scan result. It enables the copy buttons whenever a list exists, even an empty
    ''' one, and disables them when filesToScan is Nothing. It touches controls, so it is only
    ''' called on the UI thread.
    ''' </summary>
    Public Sub UpdateFilesCount()
        If Not filesToScan Is Nothing Then
            LabelFilesCount.Text = "Files found: " & filesToScan.Count
            EnableCopyButtons()
        Else
            LabelFilesCount.Text = "Files found: 0"
            DisableCopyButtons()
        End If
    End Sub

    ''' <summary>
    ''' Worker loop on its own thread. On each wake-up with bNewScan set, it has
    ''' UpdateFilesCountStart snapshot the settings on the UI thread, walks strFromDir breadth-first
    ''' into filesToScan, and reports through UpdateFilesCount. Between directories it polls
    ''' bStopScan; when that is set it clears the list and ends the pass, and the pending semaphore
    ''' count from the same CallScan makes it start again.
    ''' </summary>
    Public Sub UpdateFilesToScanThreaded()

        Do 'update the filestoscan when tempfile name changes..
            controllerSemaphore.WaitOne()

            ' While a profile is still loading (ReadOnly), the request stays pending in bNewScan
            ' until a later wake-up.
            If Not OptionsXML.ReadOnly And bNewScan Then
                bNewScan = False

                ' UpdateFilesCountStart has to run before the walk because it fills strFromDir and
                ' strWildcards from the text boxes; Invoke blocks until it has run on the UI
                ' thread.
                If Me.InvokeRequired Then
                    Dim d As New UpdateUIDelegate(AddressOf UpdateFilesCountStart)
                    Me.Invoke(d)
                Else
                    UpdateFilesCountStart()
                End If

                If My.Computer.FileSystem.DirectoryExists(strFromDir) Then

                    pauseSemaphore.WaitOne()
                    ' A stop request made before this point belongs to a scan that no longer runs.
                    ' It is cleared here, so only later requests stop this walk.
                    bStopScan = False
                    pauseSemaphore.Release()

                    Try
                        ' dirsToScan is created at declaration, but filesToScan may be Nothing
                        ' after a missing source folder; in that case it is created when the first
                        ' file is found.
                        If Not filesToScan Is Nothing Then filesToScan.Clear()
                        If Not dirsToScan Is Nothing Then dirsToScan.Clear()
                        dirsToScan.Add(strFromDir)

                        '-----------------------------------------------------------------
                        While dirsToScan.Count > 0

                            Dim quitScan As Boolean = False
                            pauseSemaphore.WaitOne()
                            ' The flag is copied under the lock and acted on outside it.
                            quitScan = bStopScan
                            pauseSemaphore.Release()

                            If quitScan Then
                                pauseSemaphore.WaitOne()
                                bStopScan = False
                                pauseSemaphore.Release()

                                ' The list is emptied in place, and when there is no list yet the
                                ' loop is simply left. Either way the pass ends at the count
                                ' update.
                                If filesToScan Is Nothing Then Exit While
                                filesToScan.Clear()
                                GoTo EndControllerLoop
                            End If

                            '------------Check files in subdirs
                            Try
                                ' A folder whose subfolders cannot be listed, for example for lack
                                ' of access, is passed over silently, together with everything
                                ' below it.
                                Dim subDirectories As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(dirsToScan(0))

                                Dim subDirectory As String
                                For Each subDirectory In subDirectories
                                    dirsToScan.Add(subDirectory)
                                Next
                            Catch ex As Exception
                            End Try

                            '------------Check fileextensions at this level
                            Try
                                ' Each ';'-separated wildcard is passed to GetFiles as a separate
                                ' pattern, so '*.txt;*.log' collects both kinds from this one
                                ' folder without recursing.
                                Dim filesInDirectory As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(dirsToScan(0), Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, strWildcards.Split(";"c))

                                Dim foundFile As String
                                For Each foundFile In filesInDirectory
                                    If filesToScan Is Nothing Then filesToScan = New System.Collections.ObjectModel.Collection(Of String)

                                    filesToScan.Add(foundFile)
                                Next
                            Catch ex As Exception
                            End Try

                            ' Shows the running count of files found so far on the label.
                            If Me.InvokeRequired Then
                                Dim d As New UpdateUIDelegate(AddressOf UpdateCurrentScan)
                                Me.Invoke(d)
                            Else
                                UpdateCurrentScan()
                            End If

                            ' The head is removed only after its children are queued, so the queue
                            ' stays non-empty until every level is done.
                            dirsToScan.RemoveAt(0)

                        End While '>>>while
                        '-----------------------------------------------------------------
                    Catch exp As Exception
                        ' Any failure outside the per-folder handlers discards the whole list.
                        If Not filesToScan Is Nothing Then filesToScan.Clear()
                        filesToScan = Nothing
                    End Try
                Else
                    ' A missing source folder leaves filesToScan as Nothing, which disables the
                    ' copy buttons.
                    If Not filesToScan Is Nothing Then filesToScan.Clear()
                    filesToScan = Nothing
                End If

' Reached after a full walk, a missing folder, a failure or a stop request; each case ends with
' the buttons and count refreshed.
EndControllerLoop:
                If Me.InvokeRequired Then
                    Dim d As New UpdateUIDelegate(AddressOf UpdateFilesCount)
                    Me.Invoke(d)
                Else
                    UpdateFilesCount()
                End If
            End If

        Loop

    End Sub

    Public Sub UpdateFilesToScanThreadedOld()

        While (True)
            controllerSemaphore.WaitOne()

            If Not OptionsXML.ReadOnly Then
                If Me.InvokeRequired Then
                    Dim d As New UpdateUIDelegate(AddressOf UpdateFilesCountStart)
                    Me.Invoke(d)
                Else
                    UpdateFilesCountStart()
                End If

                If My.Computer.FileSystem.DirectoryExists(strFromDir) Then
                    Try
                    Catch exp As Exception
                        If Not filesToScan Is Nothing Then filesToScan.Clear()
                    End Try
                ElseIf Not filesToScan Is Nothing Then
                    filesToScan.Clear()
                End If

                If Me.InvokeRequired Then
                    Dim d As New UpdateUIDelegate(AddressOf UpdateFilesCount)
                    Me.Invoke(d)
                Else
                    UpdateFilesCount()
                End If
            End If
        End While
    End Sub

#End Region

#Region "Controlbuttons"

    ''' <summary>
    ''' Picks the destination folder and stores it; TextBoxTo_TextChanged then rebuilds the example
    ''' path.
    ''' </summary>
    Private Sub ButtonLoateTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoateTo.Click
        If TextBoxTo.Text <> String.Empty Then FolderBrowserDialog.SelectedPath = TextBoxTo.Text

        Dim retval As DialogResult = FolderBrowserDialog.ShowDialog(Me)
        If retval = Windows.Forms.DialogResult.OK Then
            TextBoxTo.Text = FolderBrowserDialog.SelectedPath

            OptionsXML.setValue("TextBoxTo", TextBoxTo.Text)
        End If
    End Sub

    ''' <summary>
    ''' Scans the changed files and copies them, or stops a running copy.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ButtonCopyChanges_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCopyChanges.Click, ButtonCopyChanges_Logpage.Click

        ' Both copy buttons and the command-line timer call this. A click made during a run
        ' reaches it again through Application.DoEvents inside the loop. That call takes the Else
        ' branch, clears bCopyRunning so the outer loop stops after its current file, and runs the
        ' closing steps below itself.
        bError = False
        ' The comparison and copy steps change the current directory for each file, so it is
        ' restored at the end.
        Dim oldDir As String = My.Computer.FileSystem.CurrentDirectory

        ' The scan and the loop below need a list even when the worker never built one.
        If filesToScan Is Nothing Then filesToScan = New System.Collections.ObjectModel.Collection(Of String)

        ' Without a destination the click does nothing.
        If TextBoxTo.Text = String.Empty Then Exit Sub

        If Not bCopyRunning Then
            ' Rebuilds the destination so a date or time stamp reflects the start of this run.
            setTargetdir()
            disableSettingsOnMainTab()
            ListBoxLog.Items.Clear()
            bShowLogTab = False
            ' Lets the disabled controls and the cleared log repaint before the work begins.
            Application.DoEvents()

            Log(Date.Now.ToShortDateString & " " & Date.Now.ToShortTimeString)

            ''''''''''''''''''--------------- Create a ZIP file object which we use to put changed files in-----------------
            Dim myZip As New ZipFile()
            ' In ZIP mode an existing archive at the example path is opened and updated, so
            ' repeated runs add to the same file; otherwise a new archive is started. In a test
            ' run the archive is never filled or saved.
            If RadioButton_AppendToZIP.Checked And Not CheckBox_TestRun.Checked Then
                If My.Computer.FileSystem.FileExists(LabelToDirExample.Text) Then
                    myZip = Ionic.Zip.ZipFile.Read(LabelToDirExample.Text)
                Else
                    myZip = New Ionic.Zip.ZipFile()
                End If
                ' Files that fail while the archive is saved are reported to myZip_ZipError, which
                ' logs and skips them.
                AddHandler myZip.ZipError, AddressOf myZip_ZipError ' Handle bad files that don't zip
            End If

            ' Same breadth-first walk as the worker, run here on the UI thread so the list is
            ' current before copying; a command-line run always does it. It uses strFromDir and
            ' strWildcards as set earlier by UpdateFilesCountStart and does not check bStopScan.
            If CheckBoxScanBeforeCopy.Checked Or bSilentMode Then
                Log(Date.Now.ToShortDateString & " Scanning")
                ListBoxLog.SelectedIndex = ListBoxLog.Items.Count - 1

                If My.Computer.FileSystem.DirectoryExists(strFromDir) Then
                    Try
                        If Not filesToScan Is Nothing Then filesToScan.Clear()
                        If Not dirsToScan Is Nothing Then dirsToScan.Clear()
                        dirsToScan.Add(strFromDir)

                        '-----------------------------------------------------------------
                        While dirsToScan.Count > 0

                            '------------Check files in subdirs
                            Try
                                Dim subDirectories As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetDirectories(dirsToScan(0))

                                Dim subDirectory As String
                                For Each subDirectory In subDirectories
                                    dirsToScan.Add(subDirectory)
                                Next
                            Catch ex As Exception
                            End Try

                            '------------Check fileextensions at this level
                            Try
                                Dim filesInDirectory As ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(dirsToScan(0), Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, strWildcards.Split(";"c))

                                Dim foundFile As String
                                For Each foundFile In filesInDirectory
                                    filesToScan.Add(foundFile)
                                Next
                            Catch ex As Exception
                            End Try

                            ' Already on the UI thread here, so no Invoke is needed.
                            UpdateCurrentScan()
                            dirsToScan.RemoveAt(0)

                        End While '>>>while
                        '-----------------------------------------------------------------
                    Catch ex As Exception
                        If Not filesToScan Is Nothing Then filesToScan.Clear()
                    End Try
                ElseIf Not filesToScan Is Nothing Then
                    filesToScan.Clear()
                End If

                UpdateFilesCount()

                ' This count covers all files matching the wildcards, before any date or checksum
                ' check.
                Log(Date.Now.ToShortDateString & " Scanning complete. Detected " & filesToScan.Count & " changed files")

                ListBoxLog.SelectedIndex = ListBoxLog.Items.Count - 1
            End If

            ' Checksums from earlier runs are loaded from the executable's folder. When that file
            ' is missing or unreadable, a new document with a 'CheckSumList' root is built instead
            ' and written on the first save.
            If RadioButton_CompareBinary.Checked Then
                Try
                    ' With no resolver, references to external resources in the file are not
                    ' fetched while it loads.
                    XMLChecksumDocument.XmlResolver = Nothing
                    XMLChecksumDocument.Load(ExeFilePath & "\CopyChangedFilesCheckSum.xml")
                    XMLChecksumRoot = XMLChecksumDocument.Item("CheckSumList")
                Catch ex As Exception
                    Dim checksumDeclaration As XmlDeclaration = XMLChecksumDocument.CreateXmlDeclaration("1.0", Nothing, Nothing)
                    XMLChecksumDocument.AppendChild(checksumDeclaration)
                    XMLChecksumRoot = XMLChecksumDocument.CreateElement("CheckSumList")
                    XMLChecksumDocument.AppendChild(XMLChecksumRoot)
                End Try
            End If

            ' The bar's maximum is the list size, so Value can take each count from 1 to the end.
            ProgressBarCopyProgress.Maximum = filesToScan.Count
            Dim currFileCount As Integer = 0
            Dim previousProgressUpdate As DateTime = Now
            Dim fromFile As String
            For Each fromFile In filesToScan
                currFileCount = currFileCount + 1
                ProgressBarCopyProgress.Value = currFileCount

                ' The label, the message pumping and the checksum save happen at most about three
                ' times a second rather than once per file. DoEvents is where a stop click gets
                ' handled, and the periodic save keeps most of the recorded checksums if the run
                ' ends abruptly.
                If previousProgressUpdate.AddSeconds(0.35) < Now Then
                    previousProgressUpdate = Now
                    LabelStatus.Text = "Progress: " & currFileCount & "/" & filesToScan.Count
                    Application.DoEvents()

                    If RadioButton_CompareBinary.Checked AndAlso Not CheckBox_TestRun.Checked Then
                        XMLChecksumDocument.Save(ExeFilePath & "\CopyChangedFilesCheckSum.xml")
                    End If
                End If

                ' Excluded names and files over the size limit are left out before any comparison,
                ' so they get no checksum entry and are not counted.
                If Not fileIsExcluded(fromFile) AndAlso Not skipFileIfLargerThanCriteriaApply(fromFile) Then

                    ''''''''''' Only copy on condition above comparing file date changed file date, lastcopieddate and file exists.
                    Dim bCopyOk As Boolean = False
                    Dim pathSumXmlTag As String = String.Empty
                    ' Date mode marks a file as changed when its last write time is later than the
                    ' picker's value; a file that cannot be examined is copied anyway rather than
                    ' silently left out.
                    If RadioButton_CompareDateTimeSize.Checked Then

                        Try
                            ' Go to the directory of the file because if the file contains multiple dots it fills the system with whitespaces.
                            My.Computer.FileSystem.CurrentDirectory = fromFile.Substring(0, fromFile.LastIndexOfAny("\/".ToCharArray))

                            ' For example, with the picker at 10:00, a file written at 10:05 is
                            ' copied and one written at exactly 10:00 is not.
                            If My.Computer.FileSystem.GetFileInfo(fromFile.Substring(fromFile.LastIndexOfAny("\/".ToCharArray) + 1)).LastWriteTime > DateTimePickerChangedAfterDate.Value Then
                                bCopyOk = True

                                'Skip the file if the destination file exists and skipping is selected
                                If RadioButton_SkipFile.Checked AndAlso My.Computer.FileSystem.FileExists(getToFile(fromFile)) Then bCopyOk = False
                            End If
                        Catch ex As Exception
                            Log(Date.Now.ToShortDateString & " Could not read file to check if its changed, its probably to long.")
                            Log(Date.Now.ToShortDateString & " " & fromFile)
                            Log(Date.Now.ToShortDateString & " Doing a copy overrite")
                            Log(ex.Message)
                            bCopyOk = True
                        End Try
                    End If

                    ' Checksum mode compares the file's SHA-256 with the one stored for its path
                    ' at the last copy. A path with no entry counts as changed, so every file is
                    ' copied on the first run in this mode.
                    If RadioButton_CompareBinary.Checked Then '''''''''''''''''''''''''''''''''''''''''''''''''''''
                        Dim stream As FileStream = Nothing
                        Dim mySha256 As New SHA256Managed
                        Dim hashValue() As Byte
                        ' A file that can't be read, such as one locked by another process, is
                        ' logged as an error and left out of this run, with nothing recorded.
                        Try
                            stream = File.OpenRead(fromFile)
                            hashValue = mySha256.ComputeHash(stream)
                        Catch ex As Exception
                            If Not stream Is Nothing Then stream.Close()
                            Log(Date.Now.ToShortDateString & " Could not read file to check if its changed: " & fromFile)
                            Log(Date.Now.ToShortDateString & " Error Message: " & ex.Message)
                            bError = True
                            bShowLogTab = True
                            Continue For
                        End Try
                        ' BitConverter writes bytes as upper-case hex pairs joined by '-', so
                        ' removing the dashes leaves 64 hex characters.
                        Dim checkSumString As String = BitConverter.ToString(hashValue).Replace("-", String.Empty)
                        Dim pathEncoding As New UnicodeEncoding
                        ' The path itself is hashed to make the element name, because a path
                        ' contains characters an XML name cannot, while 'ID' plus 64 hex
                        ' characters is always a valid name. UnicodeEncoding gives the UTF-16
                        ' bytes of the path, so the same path written in different letter case
                        ' gets its own entry.
                        Dim pathBytes() As Byte = pathEncoding.GetBytes(fromFile)
                        hashValue = mySha256.ComputeHash(pathBytes)
                        pathSumXmlTag = "ID" & BitConverter.ToString(hashValue).Replace("-", String.Empty)
                        Dim oldCheckSumString As String = String.Empty
                        Try
                            ' Item returns Nothing for a missing element, so reading InnerXml
                            ' throws and the empty default stays, which marks the file as changed.
                            oldCheckSumString = XMLChecksumRoot.Item(pathSumXmlTag).InnerXml
                        Catch ex As Exception
                        End Try
                        ' The new checksum is recorded before copying, and a test run records
                        ' nothing. A file skipped because its destination exists still has its
                        ' checksum recorded, so it is not seen as changed on the next run.
                        If oldCheckSumString <> checkSumString Then
                            bCopyOk = True

                            'Skip the file if the destination file exists and skipping is selected
                            If RadioButton_SkipFile.Checked AndAlso My.Computer.FileSystem.FileExists(getToFile(fromFile)) Then bCopyOk = False
                            If Not CheckBox_TestRun.Checked Then
                                If oldCheckSumString = String.Empty Then
                                    ' First time this path is seen: a new child element holds its
                                    ' checksum.
                                    Dim xmlSumElement As XmlNode = XMLChecksumDocument.CreateElement(pathSumXmlTag)
                                    xmlSumElement.InnerXml = checkSumString
                                    XMLChecksumRoot.AppendChild(xmlSumElement)
                                Else
                                    XMLChecksumRoot.Item(pathSumXmlTag).InnerXml = checkSumString
                                End If
                            End If
                        End If

                        ' Reached only after the stream was opened and hashed, because the failure
                        ' path leaves the iteration early.
                        stream.Close()
                        stream.Dispose()

                    End If '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                    If bCopyOk Then

                        Dim fromPathForCopy As String = String.Empty
                        Dim toPathForCopy As String = String.Empty
                        Try

                            ' Computed once per file and used for both the copy and the log. In
                            ' numbering mode each call can return a different free name.
                            Dim toFile As String = getToFile(fromFile)

                            ' In ZIP mode the archive is only updated in memory here, and the disk
                            ' write happens once after the loop. toFile is then the folder inside
                            ' the archive, such as '\a' for '<source>\a\b.txt'. A test run takes
                            ' neither branch but still counts and logs the file below.
                            If RadioButton_AppendToZIP.Checked Then

                                ''''''''''''''''--------------- Zip the changed file instead of copying it, very slow.--------------------------------------------------------
                                If Not CheckBox_TestRun.Checked Then myZip.UpdateFile(fromFile, toFile)

                            ElseIf Not CheckBox_TestRun.Checked Then
                                ''''''''''''''''--------------- Copy the changed file --------------------------------------------------------
                                Dim bRetryCopy As Boolean = False

                                ' Go to the directory of the file because if the file contains multiple dots it fills the system with whitespaces.
                                My.Computer.FileSystem.CurrentDirectory = fromFile.Substring(0, fromFile.LastIndexOfAny("\/".ToCharArray))
                                ' Create destination dir first to prevent filesystemobject from copying filesto root in destination 
                                My.Computer.FileSystem.CreateDirectory(toFile.Substring(0, toFile.LastIndexOfAny("\/".ToCharArray)))
                                ' The current directory moves to the destination folder, which was
                                ' just created along with any missing parents.
                                My.Computer.FileSystem.CurrentDirectory = toFile.Substring(0, toFile.LastIndexOfAny("\/".ToCharArray))

                                ' Both paths get the long-path prefix so the copy works past the
                                ' usual path length limit; the Unicode declaration of CopyFile is
                                ' what accepts such paths.
                                fromPathForCopy = convertPathForSystemCall(fromFile)
                                toPathForCopy = convertPathForSystemCall(toFile)

                                Err.Clear()
                                If Not CopyFile(fromPathForCopy, toPathForCopy, False) Then
                                    fromPathForCopy = fromPathForCopy ' Just some random line so i can use breakpoint for debug.
                                End If

                                ' The error code from the copy call decides the outcome. 0 means
                                ' success, 80 leads to a second copy below through
                                ' My.Computer.FileSystem.CopyFile with overwrite, and every other
                                ' code is thrown with a message, so the catch below logs the file
                                ' and flags the error.
                                Dim lastDllError As String = CStr(Err.LastDllError)
                                Select Case lastDllError
                                    Case "0"
                                        ' Do nothing, copy ok
                                    Case "80"
                                        bRetryCopy = True
                                    Case "2"
                                        Throw New ArgumentException("Could not find file, possibly an older file was not deleted: (" & lastDllError & ")")
                                    Case "3"
                                        Throw New ArgumentException("Could not find path for file: (" & lastDllError & ")")
                                    Case "5"
                                        Throw New ArgumentException("User has no accessrights to file: (" & lastDllError & ")")
                                    Case "127"
                                        Throw New ArgumentException("System could not find the procedure in the DLL: (" & lastDllError & ")")
                                    Case "17"
                                        Throw New ArgumentException("The file could not be copied to another disk drive: (" & lastDllError & ")")
                                    Case Else
                                        Throw New ArgumentException("Other CopyfileError: " & lastDllError)
                                End Select

                                ' The retry uses the framework copy with overwrite on; it throws
                                ' on failure, and the same catch handles that.
                                If bRetryCopy Then
                                    My.Computer.FileSystem.CopyFile(fromFile, toFile, True)
                                    bRetryCopy = False
                                End If

                            End If

                            '-------------------End Copy Command----------------------

                            ' Increment the copy counter when file has been copied
                            copiedFileCount = copiedFileCount + 1

                            ' Counts files copied, zipped or, in a test run, selected for copying.
                            Label_FilesCopied.Text = copiedFileCount & " files"
                            If RadioButton_AppendToZIP.Checked Then
                                Log(Date.Now.ToShortDateString & " Zipped file " & fromFile)
                            Else
                                ' Cutting off the length of the destination root logs the target
                                ' relative to the destination folder.
                                Log(Date.Now.ToShortDateString & " Copied file: " & toFile.Substring(TextBoxTo.Text.Length))
                            End If

                        Catch ex As Exception
                            ' fromPathForCopy and toPathForCopy are still empty when the failure
                            ' came before the long paths were built, such as in getToFile or in
                            ' ZIP mode.
                            Log(Date.Now.ToShortDateString & " Copy failed. FomFile: " & fromPathForCopy & " ToFile: " & toPathForCopy)
                            Log(Date.Now.ToShortDateString & " Error Message: " & ex.Message)

                            ' The checksum recorded for this file above is dropped, so the next run
                            ' sees the file as changed and copies it again.
                            If pathSumXmlTag <> String.Empty AndAlso Not XMLChecksumRoot.Item(pathSumXmlTag) Is Nothing Then XMLChecksumRoot.RemoveChild(XMLChecksumRoot.Item(pathSumXmlTag))

                            bError = True
                            bShowLogTab = True
                        End Try

                        ' Keeps the last log line in view.
                        ListBoxLog.SelectedIndex = ListBoxLog.Items.Count - 1
                    End If
                End If

                ' A stop click handled during DoEvents cleared the flag, so the loop ends after
                ' the file in hand.
                If Not bCopyRunning Then Exit For
            Next

            ' Shows the final count in place of the throttled one.
            LabelStatus.Text = "Progress: " & currFileCount & "/" & filesToScan.Count
            ButtonCopyChanges.Text = "Copy changed files"
            ButtonCopyChanges_Logpage.Text = "Copy changed files"

            If RadioButton_AppendToZIP.Checked Then
                LabelStatus.Text = "Saving zip file"
                Application.DoEvents()

                If Not CheckBox_TestRun.Checked Then
                    Try
                        ' Entries that fail while the archive is written raise ZipError instead of
                        ' stopping the save; a failure of the save itself is only flagged.
                        myZip.ZipErrorAction = Ionic.Zip.ZipErrorAction.InvokeErrorEvent
                        ' Saved at the example path from setTargetdir, such as
                        ' '<destination>\Changes.zip' when no stamp and no profile file name
                        ' apply.
                        myZip.Save(LabelToDirExample.Text)
                    Catch writeZipError As Exception
                        bError = True
                    End Try
                End If
                myZip.Dispose()
            End If
        Else
            ' Stop request: the loop in the outer, still-running call sees this and ends.
            bCopyRunning = False
        End If

        ' Final checksum save; the stop click's call reaches this as well.
        If RadioButton_CompareBinary.Checked AndAlso Not CheckBox_TestRun.Checked Then
            XMLChecksumDocument.Save(ExeFilePath & "\CopyChangedFilesCheckSum.xml")
        End If

        Log(Date.Now.ToShortDateString & " Copied " & copiedFileCount & " files")

        ListBoxLog.SelectedIndex = ListBoxLog.Items.Count - 1

        Label_FilesCopied.Text = String.Empty

        If bError Then MessageBox.Show("One or more errors occured during copying. Check the log for details", "Error during copy")

        ' Restores the directory saved at the start, since the per-file steps moved it to source
        ' and destination folders.
        My.Computer.FileSystem.CurrentDirectory = oldDir

        ' Moving the picker to now makes the next run copy only later changes. With
        ' CheckBox_SaveTime checked, the ValueChanged handler also stores it in the profile. A run
        ' that was stopped (bCopyRunning is cleared by the stop click), had errors or was a test
        ' run leaves the picker, so the next run picks up the files that were not copied.
        If CheckBox_UpdateAfterRun.Checked AndAlso bCopyRunning AndAlso Not bError AndAlso Not CheckBox_TestRun.Checked Then DateTimePickerChangedAfterDate.Value = Now

        LabelStatus.Text = "Finished: " & copiedFileCount & " files"

        ' Error occured during copy setting the log page as the selected tab page
        If bShowLogTab Then MainTabControl.SelectedTab = Log_TabPage

        ' This also clears bCopyRunning, so the picker update above has to come first because it
        ' tests that flag.
        enableSettingsOnMainTab()

    End Sub

#End Region

    ''' <summary>
    ''' Each entry goes both to the log list and, appended with a full timestamp, to a log file in
    ''' the temp folder. Load deletes that file at startup, so it holds one session.
    ''' </summary>
    Private Sub Log(ByVal logText As String)
        My.Computer.FileSystem.WriteAllText(Path.GetTempPath & "CopyChangedFilesLog.txt", Date.Now & " " & logText & vbCrLf, True)
        ListBoxLog.Items.Add(logText)
    End Sub

    ''' <summary>
    ''' True when a size limit is set and the file is larger in bytes. The box text carries group
    ''' separators, which NumberStyles.Number accepts: '1,000' is a 1000-byte limit, so a file of
    ''' 1001 bytes is skipped and one of exactly 1000 is kept. An empty or non-numeric box, or any
    ''' error reading the file, means no skip.
    ''' </summary>
    Private Function skipFileIfLargerThanCriteriaApply(ByVal filePath As String) As Boolean

        If TextBox_SkipIfFileIsLargerThan.Text = String.Empty Then Return False
        If Not IsNumeric(TextBox_SkipIfFileIsLargerThan.Text) Then Return False

        Try
            Dim numericVal As Long = Long.Parse(TextBox_SkipIfFileIsLargerThan.Text, NumberStyles.Number)
            ' As in the date check, the size is read by file name after moving into the file's
            ' folder.
            My.Computer.FileSystem.CurrentDirectory = filePath.Substring(0, filePath.LastIndexOfAny("\/".ToCharArray))
            If My.Computer.FileSystem.GetFileInfo(filePath.Substring(filePath.LastIndexOfAny("\/".ToCharArray) + 1)).Length > numericVal Then Return True
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

#Region "matching functions"

    ''' <summary>
    ''' Returns True when the file name matches one of the excluded file patterns.
    ''' </summary>
    Private Function fileIsExcluded(ByVal FilePath As String) As Boolean
        If TextBoxExcludedFiles.Text.Trim = String.Empty Then Return False

        ' Only the file name is matched, never the folder part.
        Dim fileToCompare As String = FilePath.Substring(FilePath.LastIndexOfAny("\/".ToCharArray) + 1)
        Dim strMatchString As String = TextBoxExcludedFiles.Text
        Dim filetypes() As String
        Dim i As Integer
        Dim strRegx As String
        Dim matches As MatchCollection
        Dim myRegEx As Regex

        filetypes = strMatchString.Split(";"c)
        For i = filetypes.GetLowerBound(0) To filetypes.GetUpperBound(0)
            ' Each pattern becomes a regular expression by escaping dots and turning '*' into
            ' '.*', so '*.tmp' becomes '.*\.tmp'. The match ignores case and is not anchored, so
            ' any name containing '.tmp', such as 'x.tmp.bak', is excluded.
            strRegx = filetypes(i).Replace(".", "\.")
            strRegx = strRegx.Replace("*", ".*")
            ' Empty pieces, such as the one after a trailing ';', are skipped.
            If strRegx <> String.Empty Then
                myRegEx = New Regex(strRegx, RegexOptions.IgnoreCase)
                matches = myRegEx.Matches(fileToCompare)
                If matches.Count > 0 Then Return True ' File match atleast one string
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the target path for a source file
    ''' </summary>
    ''' <param name="FilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getToFile(ByVal FilePath As String) As String

        Dim relativePathFilename As String = String.Empty
        ' FilePath must start with the source folder text, whose length is cut off to get the
        ' relative part: source 'C:\src' and file 'C:\src\a\b.txt' give '\a\b.txt'.
        relativePathFilename = FilePath.Substring(TextBoxFrom.Text.Length)
        Dim toTargetFolderAndFileName As String = String.Empty

        ' In folder mode currentTargetdir already ends with the stamped folder and a backslash.
        ' With target 'D:\dst' and no stamp it is 'D:\dst\\', which gives 'D:\dst\\\a\b.txt'
        ' before the slashes are collapsed below.
        If RadioButton_AppendToDir.Checked Then toTargetFolderAndFileName = currentTargetdir & relativePathFilename

        Dim startsWithSlash As Boolean
        Dim strTargetFilename As String
        Dim relativeTargetDir As String
        Dim bIsFileNameFree As Boolean
        Dim counter As Integer
        Dim fileName As String
        Dim extension As String

        ' File-name mode keeps the folder structure and puts the stamp in front of the name. With
        ' target 'D:\dst' and S standing for the stamp plus '_', 'C:\src\a\b.txt' becomes
        ' 'D:\dst\\a\Sb.txt', and then 'D:\dst\a\Sb.txt' once collapsed.
        If RadioButton_AppendToFilename.Checked Then
            strTargetFilename = FilePath.Substring(FilePath.LastIndexOfAny("\/".ToCharArray) + 1)
            relativeTargetDir = FilePath.Substring(TextBoxFrom.Text.Length)
            ' If only filename is in dir dont write the last dir
            relativeTargetDir = relativeTargetDir.Substring(0, Len(relativeTargetDir) - Len(strTargetFilename))
            toTargetFolderAndFileName = currentTargetdir & "\" & relativeTargetDir & dateTimeModifier & strTargetFilename
        End If

        ' ZIP mode returns only the folder part of the relative path, used as the folder inside
        ' the archive. '\a\b.txt' gives '\a', and '\b.txt', whose separator is at index 0, gives
        ' an empty string, which stands for the archive root.
        If RadioButton_AppendToZIP.Checked Then
            toTargetFolderAndFileName = relativePathFilename.Substring(0, Math.Max(0, relativePathFilename.LastIndexOfAny("\/".ToCharArray)))
        End If

        ' Each Replace pass halves runs of backslashes, so two passes bring runs of up to four
        ' down to one. A leading '\\' marks a network path and gets its second backslash back
        ' afterwards: '\\srv\share\\a' ends as '\\srv\share\a'.
        startsWithSlash = False
        If toTargetFolderAndFileName.StartsWith("\\") Then startsWithSlash = True
        toTargetFolderAndFileName = toTargetFolderAndFileName.Replace("\\", "\")
        toTargetFolderAndFileName = toTargetFolderAndFileName.Replace("\\", "\")
        If startsWithSlash Then toTargetFolderAndFileName = "\" & toTargetFolderAndFileName

        ' With numbering chosen, an existing "b.txt" leads to the first free name among "b-2.txt",
        ' "b-3.txt" and so on. The split is at the last dot of the file name; a name without one,
        ' such as "README", gets "README-2".
        If RadioButtonAppendNumberToDestination.Checked AndAlso My.Computer.FileSystem.FileExists(toTargetFolderAndFileName) Then
            bIsFileNameFree = False
            counter = 1
            Dim extensionStart As Integer = toTargetFolderAndFileName.LastIndexOf(".")
            ' A dot in a folder name, as in 'D:\v1.0\README', lies before the last separator, so
            ' such a name counts as having no extension.
            If extensionStart < toTargetFolderAndFileName.LastIndexOfAny("\/".ToCharArray) Then extensionStart = toTargetFolderAndFileName.Length
            ' Counting starts at 2 on every call, and each candidate is checked on disk until a
            ' free one is found.
            While Not bIsFileNameFree
                fileName = toTargetFolderAndFileName.Substring(0, extensionStart)
                extension = toTargetFolderAndFileName.Substring(extensionStart)
                counter = counter + 1
                bIsFileNameFree = Not My.Computer.FileSystem.FileExists(fileName & "-" & counter & extension)
                If bIsFileNameFree Then toTargetFolderAndFileName = fileName & "-" & counter & extension
            End While
        End If

        Return toTargetFolderAndFileName
    End Function

#End Region

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AboutToolStripMenuItem.Click
        My.Forms.AboutBox.ShowDialog()
    End Sub

#Region "Inputboxes and checkboxes on the dialog"

    ''' <summary>
    ''' Every edit of the destination is stored at once and the example path is rebuilt.
    ''' </summary>
    Private Sub TextBoxTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTo.TextChanged
        LabelToDirExample.Text = TextBoxTo.Text

        OptionsXML.setValue("TextBoxTo", TextBoxTo.Text)

        setTargetdir()
    End Sub

    ''' <summary>
    ''' Builds the stamp and the example destination in LabelToDirExample from the destination box,
    ''' the stamp check boxes and the output mode, and sets currentTargetdir for getToFile. Nothing
    ''' is built while a profile is loading or while either folder box is empty, but
    ''' dateTimeModifier is reset first, so it is empty in those cases.
    ''' </summary>
    Private Sub setTargetdir()
        dateTimeModifier = String.Empty

        If OptionsXML.ReadOnly Then Exit Sub
        If TextBoxTo.Text = String.Empty Or TextBoxFrom.Text = String.Empty Then Exit Sub

        ' Modify targetdir string as checkboxes appends date or time to the foldername.
        If CheckBoxAppendDate.Checked Then
            ' Year, then two-digit month and day, joined by '-'.
            dateTimeModifier = dateTimeModifier & Now.Year & "-" & Now.Month.ToString.PadLeft(2, "0"c) & "-" & Now.Day.ToString.PadLeft(2, "0"c)
        End If

        If CheckBoxAppendTime.Checked Then
            If CheckBoxAppendDate.Checked Then dateTimeModifier &= "_"
            ' Two-digit hours on the 24-hour clock, then minutes and seconds with no separator;
            ' after a date, the two parts are joined by '_'.
            dateTimeModifier = dateTimeModifier & Now.Hour.ToString.PadLeft(2, "0"c) & Now.Minute.ToString.PadLeft(2, "0"c) & Now.Second.ToString.PadLeft(2, "0"c)
        End If

        Dim bEndsWithSlash As Boolean = True
        ' Taking the last character works because both boxes were checked as non-empty above.
        If TextBoxTo.Text.Substring(TextBoxTo.Text.Length - 1, 1) <> "\" Then bEndsWithSlash = False

        LabelToDirExample.Text = TextBoxTo.Text

        ' In folder mode the stamp becomes a subfolder: 'D:\dst' with the date checked gives
        ' 'D:\dst\', then the date, then '\'. With no stamp the result ends in two backslashes,
        ' which the collapse below and the one in getToFile remove.
        If RadioButton_AppendToDir.Checked Then
            If Not bEndsWithSlash Then LabelToDirExample.Text &= "\"
            LabelToDirExample.Text &= dateTimeModifier & "\"
        End If

        ' Taken before the file-name and ZIP suffixes are added below, so in those modes it is the
        ' bare destination.
        currentTargetdir = LabelToDirExample.Text

        If RadioButton_AppendToFilename.Checked Then
            If Not bEndsWithSlash Then LabelToDirExample.Text &= "\"
            ' In file-name mode the example ends in 'filename.ext' to show where the stamp goes.
            If dateTimeModifier <> String.Empty Then dateTimeModifier &= "_"
            LabelToDirExample.Text &= dateTimeModifier & "filename.ext"
        End If

        If RadioButton_AppendToZIP.Checked Then
            If Not bEndsWithSlash Then LabelToDirExample.Text &= "\"
            ' Without a stamp the archive is named after the profile file up to its first dot, so
            ' 'Backup.profile.xml' gives 'Backup.zip'; with no profile file it is 'Changes.zip'.
            If dateTimeModifier = String.Empty Then
                If OptionsXML.CurrentlyLoadedXMLFile <> String.Empty Then
                    dateTimeModifier = OptionsXML.CurrentlyLoadedXMLFile.Substring(OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray) + 1)
                    If dateTimeModifier.Contains(".") Then dateTimeModifier = dateTimeModifier.Substring(0, dateTimeModifier.IndexOf("."))
                Else
                    dateTimeModifier = "Changes"
                End If
            End If
            LabelToDirExample.Text &= dateTimeModifier & ".zip"
        End If

        ' Same collapse of doubled backslashes as in getToFile, keeping the two leading ones of a
        ' network path; the length check makes the two-character comparison possible.
        If LabelToDirExample.Text.Length > 2 AndAlso LabelToDirExample.Text.Substring(0, 2) = "\\" Then
            LabelToDirExample.Text = "\" & LabelToDirExample.Text.Replace("\\", "\")
        Else
            LabelToDirExample.Text = LabelToDirExample.Text.Replace("\\", "\")
        End If

    End Sub

    ''' <summary>
    ''' Stored in the profile, and the stamp and example path are rebuilt; the time box below works
    ''' the same way.
    ''' </summary>
    Private Sub CheckBoxAppendDate_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAppendDate.CheckedChanged
        OptionsXML.setValue("CheckBoxAppendDate", CheckBoxAppendDate.Checked)
        setTargetdir()
    End Sub

    Private Sub CheckBoxAppendTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxAppendTime.CheckedChanged
        OptionsXML.setValue("CheckBoxAppendTime", CheckBoxAppendTime.Checked)
        setTargetdir()
    End Sub

#End Region

    Private Sub ToolStripMenuItemFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

    ''' <summary>
    ''' On close with unsaved changes, AutoSave on saves the profile without asking; otherwise a No
    ''' answer cancels the close and a Yes lets it go on.
    ''' </summary>
    Private Sub CopyChangedFilesMainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        If OptionsXML.Dirty Then
            If OptionsXML.getValueSTRING("AutoSave") = "True" Then
                OptionsXML.Save()
            ElseIf MessageBox.Show("Do you want to save your changes?", "Save Changes", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

        ' The profile path goes to the registry so the next start opens it again.
        setHKEYValueString("LastLoadedXmlFile", OptionsXML.CurrentlyLoadedXMLFile)

        If Not FilesScanThread Is Nothing Then
            ' The scan worker loops forever and is not a background thread, so it is aborted here;
            ' the update check thread is only aborted inside this branch.
            FilesScanThread.Abort()

            'Waiting for update thread to close.
            If Not UpdateCheckThread Is Nothing AndAlso UpdateCheckThread.IsAlive Then UpdateCheckThread.Abort()
        End If

        ' When a profile is loaded it is saved, and a copy also goes to the history file next to
        ' the executable.
        If OptionsXML.CurrentlyLoadedXMLFile <> String.Empty Then
            OptionsXML.Save()
            OptionsXML.SaveAs(ExeFilePath & "\CopyChangedFilesHistory.xml")
        End If

    End Sub

    ''' <summary>
    ''' Supplies assemblies not found on disk from resources embedded in the executable, named
    ''' 'CopyChangedFiles.' plus the simple assembly name plus '.dll'; a request for 'Ionic.Zip,
    ''' Version=…' looks for 'CopyChangedFiles.Ionic.Zip.dll'. It returns Nothing when no such
    ''' resource exists, so the load fails as usual.
    ''' </summary>
    Private Function MyResolveEventHandler(ByVal sender As Object, ByVal args As System.ResolveEventArgs) As System.Reflection.Assembly
        Dim resourceName As String = "CopyChangedFiles." & New System.Reflection.AssemblyName(args.Name).Name & ".dll"

        Using resourceStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)
            If resourceStream Is Nothing Then Return Nothing

            ' Get byte[] from the file
            Dim buffer(CInt(resourceStream.Length - 1)) As Byte
            ' The array is declared with upper bound Length - 1, so it holds exactly the
            ' resource's length.
            resourceStream.Read(buffer, 0, buffer.Length)

            Return System.Reflection.Assembly.Load(buffer)
        End Using

    End Function

    ''' <summary>
    ''' Startup registers the resolver, clears the old log and finds the executable's folder. It
    ''' then picks the profile (the command-line argument, else the last one from the registry, else
    ''' CopyChangedFiles.xml beside the executable), loads it into the form and starts the scan
    ''' worker. With a valid argument it arms CommandLineTimer for an unattended run instead of
    ''' requesting a scan.
    ''' </summary>
    Private Sub CopyChangedFilesMainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registered first, before any method that uses the ZIP library runs, so that library can
        ' be resolved from the embedded resources.
        AddHandler System.AppDomain.CurrentDomain.AssemblyResolve, AddressOf MyResolveEventHandler

        'Delete previous tempfiles if any
        Try
            My.Computer.FileSystem.DeleteFile(Path.GetTempPath & "CopyChangedFilesLog.txt")
        Catch ex As Exception
        End Try

        Try
            Log("Application Started.")

            'Get path to Executing EXE file
            Dim cmdLineargs As String() = System.Environment.GetCommandLineArgs()
            ' CodeBase is a 'file:' URI, so the directory part still starts with the scheme, as in
            ' 'file:\C:\app'; the next two lines cut it off.
            ExeFilePath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
            If ExeFilePath.Substring(0, 6) = "file:\" Then ExeFilePath = ExeFilePath.Substring(6, ExeFilePath.Length - 6)
            If ExeFilePath.Substring(0, 6) = "file:/" Then ExeFilePath = ExeFilePath.Substring(5, ExeFilePath.Length - 5)

            Dim defaultXmlFile As String = getHKEYValueString("LastLoadedXmlFile")
            If defaultXmlFile = String.Empty Then defaultXmlFile = ExeFilePath & "\CopyChangedFiles.xml"

            ' An argument naming a missing file ends the application.
            If cmdLineargs.Length > 1 Then
                Dim xmlFilename As String = cmdLineargs(1)
                If My.Computer.FileSystem.FileExists(xmlFilename) Then
                    defaultXmlFile = xmlFilename
                Else
                    MessageBox.Show("Cannot find specified file: " & xmlFilename & " Application will close", "File not found", MessageBoxButtons.OK)
                    Close()
                    Exit Sub
                End If
            End If

            OptionsXML = New XMLSettingsFile(defaultXmlFile)

            SetFormTitle("(File name: " & OptionsXML.CurrentlyLoadedXMLFile.Substring(OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray) + 1) & ")")

            ' The update prompt is skipped in an unattended run.
            If cmdLineargs.Length <= 1 Then doUpdateCheck()

            ' Start the thread that scans the files to copy
            controllerSemaphore = New Threading.Semaphore(0, 9999)
            pauseSemaphore = New Threading.Semaphore(1, 1)

            ShowDataSet()

            FilesScanThread = New Threading.Thread(AddressOf UpdateFilesToScanThreaded)
            FilesScanThread.Start()

            ' If another process with the same name is running, this one closes, and FormClosing
            ' aborts the worker just started.
            If IsApplicationRunning() Then
                MessageBox.Show("CopyChanges has already been opened", "Application Already running", MessageBoxButtons.OK)
                Close()
                Exit Sub
            End If

            SetAutoSaveImage()

            If cmdLineargs.Length > 1 Then
                If My.Computer.FileSystem.FileExists(cmdLineargs(1)) Then
                    ' Unattended run: the copy handler's own scan is used instead of the worker's.
                    ' UpdateFilesCountStart fills strFromDir and strWildcards for that scan, and
                    ' the timer fires the copy once the form has finished loading.
                    bSilentMode = True
                    setTargetdir()
                    UpdateFilesCount()
                    UpdateFilesCountStart()
                    CommandLineTimer.Enabled = True
                    Exit Sub
                End If
                bSilentMode = False
            End If

            If Not OptionsXML.ReadOnly And Not bSilentMode Then CallScan()

        Catch ex As Exception
            Log(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fires once: it is disabled first so it cannot fire again while the copy runs and pumps
    ''' messages, then the copy runs and the form closes.
    ''' </summary>
    Private Sub CommandLineTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles CommandLineTimer.Tick
        CommandLineTimer.Enabled = False
        ButtonCopyChanges_Click(sender, e)
        Close()
    End Sub

    ''' <summary>
    ''' Function seeks up xml data values and puts them into the dialog.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowDataSet()
        TextBoxFrom.Text = OptionsXML.getValueSTRING("TextBoxFrom")
        TextBoxTo.Text = OptionsXML.getValueSTRING("TextBoxTo")
        TextBoxFileTypes.Text = OptionsXML.getValueSTRING("TextBoxFileTypes")
        TextBoxExcludedFiles.Text = OptionsXML.getValueSTRING("TextBoxExcludedFiles")

        ' Each check box and radio button is set from the profile's text 'True'; any other or
        ' missing value leaves it unchecked. Setting them raises their change handlers, which
        ' write the same values back.
        If OptionsXML.getValueSTRING("CheckBox_SaveLogFile") = "True" Then
            CheckBox_SaveLogFile.Checked = True
        Else
            CheckBox_SaveLogFile.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBox_TestRun") = "True" Then
            CheckBox_TestRun.Checked = True
        Else
            CheckBox_TestRun.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBoxAppendDate") = "True" Then
            CheckBoxAppendDate.Checked = True
        Else
            CheckBoxAppendDate.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBoxAppendTime") = "True" Then
            CheckBoxAppendTime.Checked = True
        Else
            CheckBoxAppendTime.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBoxOverWriteDestination") = "True" Then
            CheckBoxOverWriteDestination.Checked = True
        Else
            CheckBoxOverWriteDestination.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBoxScanBeforeCopy") = "True" Then
            CheckBoxScanBeforeCopy.Checked = True
        Else
            CheckBoxScanBeforeCopy.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBox_UpdateAfterRun") = "True" Then
            CheckBox_UpdateAfterRun.Checked = True
        Else
            CheckBox_UpdateAfterRun.Checked = False
        End If

        If OptionsXML.getValueSTRING("CheckBox_SaveTime") = "True" Then
            CheckBox_SaveTime.Checked = True
        Else
            CheckBox_SaveTime.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButton_AppendToDir") = "True" Then
            RadioButton_AppendToDir.Checked = True
        Else
            RadioButton_AppendToDir.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButton_AppendToFilename") = "True" Then
            RadioButton_AppendToFilename.Checked = True
        Else
            RadioButton_AppendToFilename.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButton_AppendToZIP") = "True" Then
            RadioButton_AppendToZIP.Checked = True
        Else
            RadioButton_AppendToZIP.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButtonOverWriteDestination") = "True" Then
            RadioButtonOverWriteDestination.Checked = True
        Else
            RadioButtonOverWriteDestination.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButtonAppendNumberToDestination") = "True" Then
            RadioButtonAppendNumberToDestination.Checked = True
        Else
            RadioButtonAppendNumberToDestination.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButton_SkipFile") = "True" Then
            RadioButton_SkipFile.Checked = True
        Else
            RadioButton_SkipFile.Checked = False
        End If

        ' When a profile stores none of a group as checked, a default is used: overwrite for
        ' existing destinations, date comparison, and folder output.
        If Not RadioButtonOverWriteDestination.Checked AndAlso Not RadioButtonAppendNumberToDestination.Checked AndAlso Not RadioButton_SkipFile.Checked Then
            RadioButtonOverWriteDestination.Checked = True
        End If

        If OptionsXML.getValueSTRING("RadioButton_CompareBinary") = "True" Then
            RadioButton_CompareBinary.Checked = True
        Else
            RadioButton_CompareBinary.Checked = False
        End If

        If OptionsXML.getValueSTRING("RadioButton_CompareDateTimeSize") = "True" Then
            RadioButton_CompareDateTimeSize.Checked = True
        Else
            RadioButton_CompareDateTimeSize.Checked = False
        End If

        If Not RadioButton_CompareBinary.Checked AndAlso Not RadioButton_CompareDateTimeSize.Checked Then
            RadioButton_CompareDateTimeSize.Checked = True
        End If

        If Not RadioButton_AppendToDir.Checked AndAlso Not RadioButton_AppendToFilename.Checked AndAlso Not RadioButton_AppendToZIP.Checked Then
            RadioButton_AppendToDir.Checked = True
        End If

        Try
            ' A stored size that is not a whole number leaves the box as it was.
            TextBox_SkipIfFileIsLargerThan.Text = CStr(Convert.ToInt64(OptionsXML.getValueSTRING("TextBox_SkipIfFileIsLargerThan")))
        Catch ex As Exception
        End Try

        ' Without the save-time option, the picker starts at midnight today.
        If CheckBox_SaveTime.Checked Then
            DateTimePickerChangedAfterDate.Value = Convert.ToDateTime(OptionsXML.getValueSTRING("DateTimePickerChangedAfterDate"))
        Else
            DateTimePickerChangedAfterDate.Value = DateSerial(Now.Year, Now.Month, Now.Day)
        End If

        SetAutoSaveImage()
        ' ReadOnly is lifted only after every control is set, so the single setTargetdir below
        ' builds the destination from the complete profile.
        OptionsXML.ReadOnly = False
        setTargetdir()

    End Sub

    Private Sub ToolStripMenuItemFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        OptionsXML.Save()
    End Sub

    ''' <summary>
    ''' After Save As, the title shows the new file name.
    ''' </summary>
    Private Sub ToolStripMenuItemFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        SaveFileDialog.Filter = "XML-Files (*.xml)|*.xml|All files (*.*)|*.*"

        If OptionsXML.CurrentlyLoadedXMLFile <> String.Empty Then
            SaveFileDialog.InitialDirectory = OptionsXML.CurrentlyLoadedXMLFile.Substring(0, OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray))
        Else
            SaveFileDialog.InitialDirectory = ExeFilePath
        End If

        Dim retVal As DialogResult = SaveFileDialog.ShowDialog()
        If retVal = Windows.Forms.DialogResult.OK AndAlso SaveFileDialog.FileName <> String.Empty Then
            OptionsXML.SaveAs(SaveFileDialog.FileName)
            SetFormTitle("(File name: " & OptionsXML.CurrentlyLoadedXMLFile.Substring(OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray) + 1) & ")")
        End If

    End Sub

    Private Sub ToolStripMenuItemFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFileDialog.Filter = "XML-Files (*.xml)|*.xml|All files (*.*)|*.*"
        If OptionsXML.CurrentlyLoadedXMLFile <> String.Empty Then
            OpenFileDialog.InitialDirectory = OptionsXML.CurrentlyLoadedXMLFile.Substring(0, OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray))
        Else
            OpenFileDialog.InitialDirectory = ExeFilePath
        End If

        Dim retVal As DialogResult = OpenFileDialog.ShowDialog()

        If retVal = Windows.Forms.DialogResult.OK AndAlso OpenFileDialog.FileName <> String.Empty Then
            ' The profile object is pointed at the chosen file and ShowDataSet reloads every
            ' control from it. ReadOnly holds off path rebuilding and rescans until ShowDataSet
            ' clears it, after which a single rescan runs.
            OptionsXML.CurrentlyLoadedXMLFile = OpenFileDialog.FileName
            OptionsXML.ReadOnly = True
            ShowDataSet()
            SetFormTitle("(File name: " & OptionsXML.CurrentlyLoadedXMLFile.Substring(OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray) + 1) & ")")
            If Not OptionsXML.ReadOnly Then CallScan()
        End If

    End Sub

    Private Sub CheckBoxOverWriteDestination_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxOverWriteDestination.CheckedChanged
        OptionsXML.setValue("CheckBoxOverWriteDestination", CheckBoxOverWriteDestination.Checked)
        setTargetdir()
    End Sub

    ''' <summary>
    ''' A change of wildcards changes the file list, so a rescan is requested.
    ''' </summary>
    Private Sub TextBoxFileTypes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxFileTypes.TextChanged
        OptionsXML.setValue("TextBoxFileTypes", TextBoxFileTypes.Text)

        If Not OptionsXML.ReadOnly Then CallScan()
    End Sub

#Region "Menublocks on UI"

    ''' <summary>
    ''' Runs on the UI thread before each scan. Besides disabling the copy buttons, it copies the
    ''' source folder and wildcards into the shared fields the scans read, using '*.*' when no
    ''' wildcard is given.
    ''' </summary>
    Private Sub UpdateFilesCountStart()
        ButtonCopyChanges.Enabled = False
        ButtonCopyChanges.Text = "Preparing to copy"
        ButtonCopyChanges_Logpage.Enabled = False
        ButtonCopyChanges_Logpage.Text = "Preparing to copy"
        strFromDir = TextBoxFrom.Text
        strWildcards = TextBoxFileTypes.Text
        If strWildcards = String.Empty Then strWildcards = "*.*"

        LabelFilesCount.Text = "Copying"
    End Sub

    Private Sub UpdateCurrentScan()
        If Not filesToScan Is Nothing Then LabelFilesCount.Text = "Parse of " & filesToScan.Count & " files"
    End Sub

    Private Sub EnableCopyButtons()
        ButtonCopyChanges.Enabled = True
        ButtonCopyChanges.Text = "Copy changed files"
        ButtonCopyChanges_Logpage.Enabled = True
        ButtonCopyChanges_Logpage.Text = "Copy changed files"
    End Sub

    Private Sub DisableCopyButtons()
        ButtonCopyChanges.Enabled = False
        ButtonCopyChanges.Text = "Copy changed files"
        ButtonCopyChanges_Logpage.Enabled = False
        ButtonCopyChanges_Logpage.Text = "Copy changed files"
    End Sub

    ''' <summary>
    ''' Marks the run as started through bCopyRunning, locks every setting the running loop reads,
    ''' and resets the copied-file count.
    ''' </summary>
    Private Sub disableSettingsOnMainTab()
        bCopyRunning = True
        ButtonCopyChanges.Text = "Stop copying"
        ButtonCopyChanges_Logpage.Text = "Stop copying"
        Application.DoEvents()
        LabelStatus.Text = "Copying"

        TextBoxFrom.Enabled = False
        TextBoxTo.Enabled = False
        TextBoxFileTypes.Enabled = False
        TextBox_SkipIfFileIsLargerThan.Enabled = False
        CheckBoxAppendDate.Enabled = False
        CheckBox_TestRun.Enabled = False
        CheckBox_SaveLogFile.Enabled = False
        CheckBoxAppendTime.Enabled = False
        CheckBoxOverWriteDestination.Enabled = False
        ButtonLoateTo.Enabled = False
        ButtonLocateFrom.Enabled = False
        ' New and Open rescan the source and change the settings, which the running loop reads.
        NewToolStripMenuItem.Enabled = False
        OpenToolStripMenuItem.Enabled = False
        TextBoxExcludedFiles.Enabled = False
        CheckBoxScanBeforeCopy.Enabled = False
        copiedFileCount = 0

        DateTimePickerChangedAfterDate.Enabled = False
        CheckBox_SaveTime.Enabled = False
        CheckBox_UpdateAfterRun.Enabled = False

        RadioButton_AppendToDir.Enabled = False
        RadioButton_AppendToFilename.Enabled = False
        RadioButton_AppendToZIP.Enabled = False

        RadioButton_CompareBinary.Enabled = False
        RadioButton_CompareDateTimeSize.Enabled = False

        RadioButtonOverWriteDestination.Enabled = False
        RadioButtonAppendNumberToDestination.Enabled = False
        RadioButton_SkipFile.Enabled = False
    End Sub

    ''' <summary>
    ''' Ends the run state and unlocks the settings; setCompareStatus runs last so the date controls
    ''' stay disabled in checksum mode.
    ''' </summary>
    Private Sub enableSettingsOnMainTab()
        bCopyRunning = False
        TextBoxFrom.Enabled = True
        TextBoxTo.Enabled = True
        TextBoxFileTypes.Enabled = True
        TextBox_SkipIfFileIsLargerThan.Enabled = True
        DateTimePickerChangedAfterDate.Enabled = True
        CheckBoxAppendDate.Enabled = True
        CheckBox_TestRun.Enabled = True
        CheckBox_SaveLogFile.Enabled = True
        CheckBoxAppendTime.Enabled = True
        CheckBoxOverWriteDestination.Enabled = True
        ButtonLoateTo.Enabled = True
        ButtonLocateFrom.Enabled = True
        NewToolStripMenuItem.Enabled = True
        OpenToolStripMenuItem.Enabled = True
        TextBoxExcludedFiles.Enabled = True
        CheckBoxScanBeforeCopy.Enabled = True
        ProgressBarCopyProgress.Value = 0

        CheckBox_SaveTime.Enabled = True
        CheckBox_UpdateAfterRun.Enabled = True

        RadioButton_AppendToDir.Enabled = True
        RadioButton_AppendToFilename.Enabled = True
        RadioButton_AppendToZIP.Enabled = True

        RadioButton_CompareBinary.Enabled = True
        RadioButton_CompareDateTimeSize.Enabled = True

        RadioButtonOverWriteDestination.Enabled = True
        RadioButtonAppendNumberToDestination.Enabled = True
        RadioButton_SkipFile.Enabled = True
        setCompareStatus()
    End Sub

    ''' <summary>
    ''' The changed-after date plays no part when comparing checksums, so its controls are disabled
    ''' in that mode.
    ''' </summary>
    Public Sub setCompareStatus()
        If RadioButton_CompareBinary.Checked Then
            DateTimePickerChangedAfterDate.Enabled = False
            CheckBox_SaveTime.Enabled = False
            CheckBox_UpdateAfterRun.Enabled = False
        Else
            DateTimePickerChangedAfterDate.Enabled = True
            CheckBox_SaveTime.Enabled = True
            CheckBox_UpdateAfterRun.Enabled = True
        End If
    End Sub

#End Region

    Private Sub TextBoxExcludedFiles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxExcludedFiles.TextChanged
        OptionsXML.setValue("TextBoxExcludedFiles", TextBoxExcludedFiles.Text)
    End Sub

    ''' <summary>
    ''' Resets the controls to defaults and starts a fresh profile. The empty source makes the
    ''' rescan find no folder, which disables the copy buttons until a source is chosen.
    ''' </summary>
    Private Sub ToolStripMenuItemFileNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewToolStripMenuItem.Click
        TextBoxFrom.Text = String.Empty
        TextBoxTo.Text = String.Empty
        TextBoxFileTypes.Text = "*.*"
        TextBoxExcludedFiles.Text = String.Empty
        CheckBoxAppendDate.Checked = True
        CheckBox_SaveLogFile.Checked = False
        CheckBox_TestRun.Checked = False
        CheckBoxOverWriteDestination.Checked = True
        RadioButtonOverWriteDestination.Checked = True
        RadioButtonAppendNumberToDestination.Checked = False
        RadioButton_SkipFile.Checked = False
        DateTimePickerChangedAfterDate.Value = DateSerial(Now.Year, Now.Month, Now.Day)

        OptionsXML = New XMLSettingsFile()

        SetFormTitle("(File name: " & OptionsXML.CurrentlyLoadedXMLFile.Substring(OptionsXML.CurrentlyLoadedXMLFile.LastIndexOfAny("\/".ToCharArray) + 1) & ")")
        SetAutoSaveImage()
        OptionsXML.ReadOnly = False
        CallScan()
    End Sub

#Region "Test if newer updates is available"

    ''' <summary>
    ''' A Yes answer opens the download page in the default browser and closes the application.
    ''' </summary>
    Private Sub UpdateNeededReady()
        If MessageBox.Show("A new version is available, download it from the project site.", "New Version Available", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Process.Start("https://downloads.example/filestocopy/")
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs on its own thread. It downloads the published version text into the executable's
    ''' folder, compares it with this assembly's version string and, on any difference, shows the
    ''' prompt on the UI thread. Any failure, such as no network, is ignored and the check simply
    ''' ends.
    ''' </summary>
    Public Sub doUpdateCheckThreaded()

        Dim myWeb As New Net.WebClient
        Try
            myWeb.DownloadFile("https://downloads.example/filestocopy/version.txt", ExeFilePath & "\VersionCheck.txt")
            Dim remoteVersionNumber As String = My.Computer.FileSystem.ReadAllText(ExeFilePath & "\VersionCheck.txt")
            ' This is a plain string inequality, so any version different from this one, older or
            ' newer, triggers the prompt.
            If remoteVersionNumber <> My.Application.Info.Version.ToString Then

                If Me.InvokeRequired Then
                    Dim d As New UpdateUIDelegate(AddressOf UpdateNeededReady)
                    Me.Invoke(d)
                Else
                    UpdateNeededReady()
                End If

            End If
            My.Computer.FileSystem.DeleteFile(ExeFilePath & "\VersionCheck.txt")
        Catch ex As Exception
            ex = ex
        End Try

    End Sub

    ''' <summary>
    ''' On the first start, when UpdateSettings.xml does not exist yet, the user is asked once
    ''' whether to check. The answer is stored and the file saved, so later starts only read it. The
    ''' check itself runs on UpdateCheckThread, so startup does not wait for the network.
    ''' </summary>
    Private Sub doUpdateCheck()
        Dim updateSettingsFile As New XMLSettingsFile(ExeFilePath & "\UpdateSettings.xml")
        updateSettingsFile.ReadOnly = False

        ' This must ask only on first startup.
        If Not My.Computer.FileSystem.FileExists(ExeFilePath & "\UpdateSettings.xml") Then
            If MessageBox.Show("Do you want to check for update when copy changes starts?", "Update check", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                updateSettingsFile.setValue("UpdateCheckOnAppStart", True)
            Else
                updateSettingsFile.setValue("UpdateCheckOnAppStart", False)
            End If
        End If

        If updateSettingsFile.getValueSTRING("UpdateCheckOnAppStart") = "True" Then
            UpdateCheckThread = New Threading.Thread(AddressOf doUpdateCheckThreaded)
            UpdateCheckThread.Start()
        End If

        updateSettingsFile.Save()
        updateSettingsFile = Nothing
    End Sub

#End Region

    Private Sub CheckBoxScanBeforeCopy_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxScanBeforeCopy.CheckedChanged
        OptionsXML.setValue("CheckBoxScanBeforeCopy", CheckBoxScanBeforeCopy.Checked)
    End Sub

    Private Sub CheckBox_UpdateAfterRun_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox_UpdateAfterRun.CheckedChanged
        OptionsXML.setValue("CheckBox_UpdateAfterRun", CheckBox_UpdateAfterRun.Checked)
    End Sub

    Private Sub CheckBox_SaveTime_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox_SaveTime.CheckedChanged
        OptionsXML.setValue("CheckBox_SaveTime", CheckBox_SaveTime.Checked)
        ' Turning the option on stores the current picker value at once; later changes are stored
        ' by the picker's handler.
        If CheckBox_SaveTime.Checked Then OptionsXML.setValue("DateTimePickerChangedAfterDate", DateTimePickerChangedAfterDate.Value.ToString)
    End Sub

    Private Sub DateTimePickerChangedAfterDate_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DateTimePickerChangedAfterDate.ValueChanged
        ' Stored only while saving the time is on; otherwise the profile keeps whatever value it
        ' last held.
        If CheckBox_SaveTime.Checked Then OptionsXML.setValue("DateTimePickerChangedAfterDate", DateTimePickerChangedAfterDate.Value.ToString)
    End Sub

    Private Sub RadioButton_AppendToDir_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton_AppendToDir.CheckedChanged
        OptionsXML.setValue("RadioButton_AppendToDir", RadioButton_AppendToDir.Checked)
        setTargetdir()
    End Sub

    Private Sub RadioButton_AppendToFilename_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton_AppendToFilename.CheckedChanged
        OptionsXML.setValue("RadioButton_AppendToFilename", RadioButton_AppendToFilename.Checked)
        setTargetdir()
    End Sub

    ''' <summary>
    ''' Every edit of the source, including each keystroke, requests a rescan, which stops and
    ''' restarts a scan in progress.
    ''' </summary>
    Private Sub TextBoxFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxFrom.TextChanged
        OptionsXML.setValue("TextBoxFrom", TextBoxFrom.Text)

        If Not OptionsXML.ReadOnly Then CallScan()
    End Sub

    Private Sub RadioButton_CompareBinary_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton_CompareBinary.CheckedChanged
        OptionsXML.setValue("RadioButton_CompareBinary", RadioButton_CompareBinary.Checked)
        setCompareStatus()
    End Sub

    Private Sub RadioButton_CompareDateTimeSize_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton_CompareDateTimeSize.CheckedChanged
        OptionsXML.setValue("RadioButton_CompareDateTimeSize", RadioButton_CompareDateTimeSize.Checked)
        setCompareStatus()
    End Sub

    ''' <summary>
    ''' In folder mode the example path is the stamped folder, and it is opened when it exists. In
    ''' file-name and ZIP modes the example ends in a file name, so the destination folder is opened
    ''' instead.
    ''' </summary>
    Private Sub OpenDestinationFolder_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenDestinationFolder_Button.Click
        'Checks if the example target is an existing dir then opens it.
        If My.Computer.FileSystem.DirectoryExists(LabelToDirExample.Text) Then
            ' The trailing backslash is trimmed and the path quoted, so Explorer receives it as a
            ' single argument.
            System.Diagnostics.Process.Start("explorer.exe", ControlChars.Quote & LabelToDirExample.Text.TrimEnd("\"c) & ControlChars.Quote)
            Exit Sub
        End If

        ' fall back to opening the target dir to.
        If My.Computer.FileSystem.DirectoryExists(TextBoxTo.Text) Then
            System.Diagnostics.Process.Start("explorer.exe", ControlChars.Quote & TextBoxTo.Text & ControlChars.Quote)
        End If
    End Sub

    Private Sub RadioButtonOverWriteDestination_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonOverWriteDestination.CheckedChanged
        OptionsXML.setValue("RadioButtonOverWriteDestination", RadioButtonOverWriteDestination.Checked)
        setTargetdir()
    End Sub

    Private Sub RadioButtonAppendNumberToDestination_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButtonAppendNumberToDestination.CheckedChanged
        OptionsXML.setValue("RadioButtonAppendNumberToDestination", RadioButtonAppendNumberToDestination.Checked)
        setTargetdir()
    End Sub

    Private Sub RadioButton_SkipFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton_SkipFile.CheckedChanged
        OptionsXML.setValue("RadioButton_SkipFile", RadioButton_SkipFile.Checked)
        setTargetdir()
    End Sub

    Private Sub TextBox_SkipIfFileIsLargerThan_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox_SkipIfFileIsLargerThan.TextChanged
        ' Reformats the entry with group separators and moves the caret to the end. Text that
        ' cannot be parsed, or an emptied box, becomes 0. FormatNumber without a leading digit
        ' writes 0 as an empty text, so the box shows empty, and an empty box disables the limit.
        Dim numericVal As Long = 0
        Try
            numericVal = Long.Parse(TextBox_SkipIfFileIsLargerThan.Text, NumberStyles.Number)
        Catch ex As Exception
        End Try

        ' No decimals and group separators on, so '1234567' shows as '1,234,567' under a culture
        ' with comma grouping.
        TextBox_SkipIfFileIsLargerThan.Text = FormatNumber(numericVal, 0, TriState.False, TriState.False, TriState.True)
        ' The profile keeps the plain number, without separators.
        OptionsXML.setValue("TextBox_SkipIfFileIsLargerThan", numericVal)
        TextBox_SkipIfFileIsLargerThan.SelectionStart = TextBox_SkipIfFileIsLargerThan.Text.Length
    End Sub

    Private Sub RadioButton_AppendToZIP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton_AppendToZIP.CheckedChanged
        OptionsXML.setValue("RadioButton_AppendToZIP", RadioButton_AppendToZIP.Checked)
        setTargetdir()
    End Sub

    ''' <summary>
    ''' Reads a string from the application's key under the current user. GetValue returns Nothing
    ''' when the key itself is missing and the default when only the value is missing, so both cases
    ''' give an empty string.
    ''' </summary>
    Public Function getHKEYValueString(ByVal stringKey As String) As String
        'Return String.Empty if RegistryKey does not exist.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\CopyChangedFiles", stringKey, String.Empty) Is Nothing Then
            Return String.Empty
        End If
        Return CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\CopyChangedFiles", stringKey, String.Empty))
    End Function

    ''' <summary>
    ''' Creates the key first if it does not exist yet.
    ''' </summary>
    Public Sub setHKEYValueString(ByVal stringKey As String, ByVal stringValue As String)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\CopyChangedFiles", stringKey, stringValue, Microsoft.Win32.RegistryValueKind.String)
    End Sub

    Private Sub SetFormTitle(ByVal CustomText As String)
        Me.Text = "Files to copy (v. " & My.Application.Info.Version.ToString & ")  " & CustomText
    End Sub

    ''' <summary>
    ''' True when another process with the same process name is running; the current process is
    ''' excluded by its id.
    ''' </summary>
    Private Function IsApplicationRunning() As Boolean
        For Each aProcess As Process In System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)
            If System.Diagnostics.Process.GetCurrentProcess.ProcessName = aProcess.ProcessName And Not (System.Diagnostics.Process.GetCurrentProcess.Id = aProcess.Id) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub CheckBox_SaveLogFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox_SaveLogFile.CheckedChanged
        OptionsXML.setValue("CheckBox_SaveLogFile", CheckBox_SaveLogFile.Checked)
    End Sub

    Private Sub CheckBox_TestRun_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox_TestRun.CheckedChanged
        OptionsXML.setValue("CheckBox_TestRun", CheckBox_TestRun.Checked)
    End Sub

    ''' <summary>
    ''' Opens this session's log file with the program associated with text files.
    ''' </summary>
    Private Sub Button_OpenLogFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OpenLogFile.Click
        System.Diagnostics.Process.Start(Path.GetTempPath & "CopyChangedFilesLog.txt")
    End Sub

    ''' <summary>
    ''' Adds the long path prefix so the system call accepts long paths.
    ''' </summary>
    Private Function convertPathForSystemCall(ByVal filePath As String) As String
        ' Adds the extended-length prefix: 'C:\a\b.txt' becomes '\\?\C:\a\b.txt', and a network
        ' path '\\srv\share\b.txt' becomes '\\?\UNC\srv\share\b.txt', dropping its two leading
        ' backslashes.
        Dim systemPath As String
        If filePath.StartsWith("\\") Then
            systemPath = "\\?\UNC\" & filePath.Substring(2, filePath.Length - 2)
        Else
            systemPath = "\\?\" & filePath
        End If
        Return systemPath
    End Function

    ''' <summary>
    ''' Toggles the profile's AutoSave value, which FormClosing reads, and updates the menu's check
    ''' mark.
    ''' </summary>
    Private Sub AutoSaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AutoSaveToolStripMenuItem.Click
        If OptionsXML.getValueSTRING("AutoSave") = "True" Then
            OptionsXML.setValue("AutoSave", False)
        Else
            OptionsXML.setValue("AutoSave", True)
        End If

        SetAutoSaveImage()
    End Sub

    Private Sub SetAutoSaveImage()
        If OptionsXML.getValueSTRING("AutoSave") <> "True" Then
            AutoSaveToolStripMenuItem.Image = Nothing
        Else
            AutoSaveToolStripMenuItem.Image = My.Resources.Check_Mark_16
        End If
    End Sub

#Region "CopyingEvents"

    ''' <summary>
    ''' Called while the archive is saved, for an entry that cannot be added. It flags the run as
    ''' failed, logs the entry and its exception, and skips it so the rest of the archive is still
    ''' written.
    ''' </summary>
    Private Sub myZip_ZipError(ByVal sender As Object, ByVal e As ZipErrorEventArgs)
        bError = True
        Log(Date.Now.ToShortDateString & " Error adding file: " & e.CurrentEntry.FileName & vbTab & e.Exception.ToString)
        e.CurrentEntry.ZipErrorAction = Ionic.Zip.ZipErrorAction.Skip
    End Sub

#End Region

End Class
