''' <summary>
''' The installer (002) in a stand-in package folder, with the stand-in FS9 and FSX registered.
''' </summary>
Public Class InstallerTests
    Implements IDisposable

    ''' <summary>
    ''' Saved so that Dispose can restore the process-wide current directory, which the constructor
    ''' changes for each test.
    ''' </summary>
    Private ReadOnly m_OldDir As String = Environment.CurrentDirectory
    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body, so the simulator
    ''' folders and the new package folder both exist before RunStub fills the package.
    ''' </summary>
    Private ReadOnly m_Sims As String = MakeSimulators()
    Private ReadOnly m_Package As String = NewFolder()

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own simulators and package
    ''' folder, and the package folder is the current directory while the test runs.
    ''' </summary>
    Public Sub New()
        RunStub("make-package", m_Package)
        Environment.CurrentDirectory = m_Package
    End Sub

    ''' <summary>
    ''' Puts the saved directory back after each test, so later tests and helpers do not start in a
    ''' package folder that may have been emptied or deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = m_OldDir
    End Sub

    ''' <summary>
    ''' Show is called before returning, so the form's start-up work has already run when a test
    ''' reads the path boxes. StartFindsTheSimulatorsFromTheRegistry relies on the paths being
    ''' filled at this point.
    ''' </summary>
    Private Function Start() As BRALAVEL_Custom_AI_Installer.Form1
        Dim f As New BRALAVEL_Custom_AI_Installer.Form1
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' The result mixes separators. AIFolder("FS9") gives m_Sims &amp; "/FS9\Addon Scenery\BRALAVEL
    ''' Custom AI". Tests compare this exact text with the form's boxes, and they replace "\" with
    ''' "/" before touching the file system.
    ''' </summary>
    Private Function AIFolder(ByVal fs As String) As String
        Return m_Sims & "/" & fs & "\Addon Scenery\BRALAVEL Custom AI"
    End Function

    ''' <summary>
    ''' Stops the setup tools that an install started, and returns their working folders.
    ''' </summary>
    Private Function StopSetupTools() As List(Of String)
        ' Each numeric entry under /proc is a running process. Any process whose command line
        ' names the setup executable has its working folder recorded through readlink on cwd, and
        ' is then killed.
        Dim folders As New List(Of String)
        For Each dir As String In IO.Directory.GetDirectories("/proc")
            Dim pid As Integer
            ' Entries such as "self" or "sys" are not process ids and are skipped.
            If Not Integer.TryParse(IO.Path.GetFileName(dir), pid) Then Continue For
            Try
                If Not IO.File.ReadAllText(dir & "/cmdline").Contains("BRALAVEL Custom AI Setup.exe") Then Continue For
                ' readlink prints a trailing newline, so the output is trimmed before it is
                ' compared with folder paths.
                folders.Add(Run("readlink", dir & "/cwd").Trim)
                ' The Catch ignores processes that end or cannot be read during the scan, so one
                ' such process does not stop the scan of the rest.
                Process.GetProcessById(pid).Kill()
            Catch ex As Exception
            End Try
        Next
        Return folders
    End Function

    <Fact>
    Public Sub StartFindsTheSimulatorsFromTheRegistry()
        ' No answers are given, and the test expects no message at all during start-up.
        Using a As New Answerer()
            Dim f As BRALAVEL_Custom_AI_Installer.Form1 = Start()
            Assert.Equal(m_Sims & "/FS9", f.txtPath_FS9.Text)
            Assert.Equal(m_Sims & "/FSX", f.txtPath_FSX.Text)
            Assert.True(f.chkPath_AI_FS9.Enabled)
            Assert.False(f.btnInstall.Enabled Or f.btnFinish.Enabled)
            Assert.Empty(a.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingPackageItemGivesItsCode()
        ' Removing the AIFPC item from the package makes the private CheckFiles return False.
        ' CheckFiles runs on a form that was never shown, so no start-up messages mix in.
        IO.Directory.Delete(m_Package & "/AIFPC", True)
        Using a As New Answerer("OK")
            Assert.False(CallPrivate(New BRALAVEL_Custom_AI_Installer.Form1, "CheckFiles"))
            Assert.Contains("(Error code: 4)", a.Messages(0))
        End Using
    End Sub

    <Fact>
    Public Sub AMissingPackageEndsTheProgram()
        ' Starting the program in a fresh empty folder means it has no package. The test clicks
        ' the window titled with the program name and expects the process to exit.
        Dim p As Process = StartProgram("BRALAVELCustomAIInstaller.exe", NewFolder())
        ClickWindow("^BRALAVELCustomAIInstaller$")
        Assert.True(Ends(p))
    End Sub

    <Fact>
    Public Sub SimulatorFoldersAreCheckedForTheirProgram()
        ' Without FSX.exe, the registered FSX folder fails the check, so its box stays empty and
        ' its AI checkbox stays disabled. Typing the same folder in is then rejected with a single
        ' message.
        IO.File.Delete(m_Sims & "/FSX/FSX.exe")
        Using a As New Answerer("OK", "OK")
            Dim f As BRALAVEL_Custom_AI_Installer.Form1 = Start()
            Assert.Equal("", f.txtPath_FSX.Text)
            Assert.False(f.chkPath_AI_FSX.Enabled)
            TypeInto(f.txtPath_FSX, m_Sims & "/FSX")
            Assert.Equal("", f.txtPath_FSX.Text)
            Assert.Equal({"The selected folder does not contain FSX.  Please try again"}, a.Messages)
            ' The FS9 find button accounts for the second message and still fills in the FS9
            ' folder, which enables its AI checkbox.
            f.btnFind_FS9.PerformClick()
            Assert.Equal(m_Sims & "/FS9", f.txtPath_FS9.Text)
            Assert.Equal(2, a.Messages.Count)
            Assert.True(f.chkPath_AI_FS9.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TickingASimulatorFindsAnEarlierInstall()
        ' FSX has one setup .ini in its scenery folders, so ticking FSX fills in that folder. FS9
        ' has two, so ticking FS9 warns about it and leaves the box unticked.
        WriteFile(m_Sims & "/FSX/Addon Scenery/Old AI/BRALAVEL Custom AI Setup.ini", "")
        WriteFile(m_Sims & "/FS9/Addon Scenery/One/BRALAVEL Custom AI Setup.ini", "")
        WriteFile(m_Sims & "/FS9/Addon Scenery/Two/BRALAVEL Custom AI Setup.ini", "")
        Using a As New Answerer("OK", "OK")
            Dim f As BRALAVEL_Custom_AI_Installer.Form1 = Start()
            ClickOn(f.chkPath_AI_FSX)
            Assert.Equal(m_Sims & "/FSX/Addon Scenery/Old AI", f.txtPath_AI_FSX.Text)
            ClickOn(f.chkPath_AI_FS9)
            Assert.False(f.chkPath_AI_FS9.Checked)
            Assert.StartsWith("More than one instance of BRALAVEL Custom AI for FS9 found.", a.Messages(0))
            ' A typed folder without the setup .ini only brings a note. It is still accepted, and
            ' Install becomes enabled.
            TypeInto(f.txtPath_AI_FS9, m_Sims & "/FS9/Addon Scenery")
            Assert.Equal("Please note, the selected folder does not contain BRALAVEL Custom AI.", a.Messages(1))
            Assert.True(f.btnInstall.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub InstallCopiesThePackageAndStartsTheSetupTool()
        ' The answers cover the start-up messages, then a confirmation and its reply for each of
        ' the two simulators. The third message must be the FS9 confirmation, quoting the
        ' mixed-separator folder.
        Using a As New Answerer("OK", "OK", "Yes", "OK", "Yes", "OK")
            Dim f As BRALAVEL_Custom_AI_Installer.Form1 = Start()
            ClickOn(f.chkPath_AI_FS9)
            ClickOn(f.chkPath_AI_FSX)
            Assert.Equal(AIFolder("FS9"), f.txtPath_AI_FS9.Text)
            f.btnInstall.PerformClick()
            Assert.Equal("Please confirm that BRALAVEL Custom AI for FS9 is to be installed to the folder """ & AIFolder("FS9") & """", a.Messages(2))
            Assert.True(f.btnFinish.Enabled)
        End Using
        ' Gives the setup tools launched by the install time to start before /proc is scanned for
        ' them.
        Threading.Thread.Sleep(2000)
        ' Both sides are sorted because the scan order of /proc is unrelated to the order of
        ' installation. Separators are normalised so they match the paths readlink reports.
        Assert.Equal({AIFolder("FS9"), AIFolder("FSX")}.Select(Function(d) d.Replace("\", "/")).OrderBy(Function(d) d), StopSetupTools.OrderBy(Function(d) d))
        Dim fs9 As String = AIFolder("FS9").Replace("\", "/")
        ' The FS9 settings file holds the aircraft folder, built with a backslash, and the
        ' simulator version, with CRLF between the two lines.
        Assert.Equal("AircraftFolder=" & m_Sims & "/FS9\Aircraft" & vbCrLf & "FSVersion=FS9", IO.File.ReadAllText(fs9 & "/BRALAVEL Custom AI Setup.ini"))
        Assert.True(IO.File.Exists(m_Sims & "/FSX/SimObjects/Airplanes/BRALAVEL-AI_Cessna 172 (HTAI)/BRALAVEL-AI_Aircraft.cfg"))
        Assert.True(IO.File.Exists(fs9 & "/Traffic Files/Traffic_BRALAVEL (GA)_FS9.bgl"))
        Assert.True(IO.File.Exists(fs9 & "/AIFPC/AIFPC.exe"))
        Assert.True(IO.File.Exists(fs9 & "/FlightPlans/flightplans_x.txt"))
        Assert.True(IO.File.Exists(fs9 & "/BRALAVEL (2007) Custom AI User Manual.pdf"))
        ' No folder of this name may be left inside the installed AI folder.
        Assert.False(IO.Directory.Exists(fs9 & "/BRALAVEL Install Test"))
    End Sub

    <Fact>
    Public Sub InstallStopsWhereTheAIFolderCannotBeWritten()
        ' A plain file named Taken takes the place of the AI folder, so the folder cannot be
        ' created there and the install must stop at the fourth message.
        WriteFile(m_Sims & "/FS9/Addon Scenery/Taken", "")
        Using a As New Answerer("OK", "OK", "Yes", "OK")
            Dim f As BRALAVEL_Custom_AI_Installer.Form1 = Start()
            ClickOn(f.chkPath_AI_FS9)
            TypeInto(f.txtPath_AI_FS9, m_Sims & "/FS9/Addon Scenery/Taken")
            f.btnInstall.PerformClick()
            Assert.StartsWith("You do not have sufficient privileges to run this installer.", a.Messages(3))
            Assert.Equal(4, a.Messages.Count)
            Assert.False(f.btnFinish.Enabled)
        End Using
        ' The FS9 Aircraft folder still has no subfolders, which shows that no aircraft were
        ' copied before the failure.
        Assert.Empty(IO.Directory.GetDirectories(m_Sims & "/FS9/Aircraft"))
    End Sub

    <Fact>
    Public Sub InstallingAgainAsksToOverwrite()
        Dim fs9 As String = AIFolder("FS9").Replace("\", "/")
        ' An existing setup .ini marks an earlier install, so the confirmation asks to overwrite
        ' it. The stray old.txt must be gone afterwards.
        WriteFile(fs9 & "/BRALAVEL Custom AI Setup.ini", "")
        WriteFile(fs9 & "/FlightPlans/old.txt", "")
        Using a As New Answerer("Yes", "OK")
            Dim f As BRALAVEL_Custom_AI_Installer.Form1 = Start()
            ClickOn(f.chkPath_AI_FS9)
            f.btnInstall.PerformClick()
            Assert.EndsWith(""" and that the earlier version of BRALAVEL Custom AI is to be overwritten.", a.Messages(0))
        End Using
        ' Stops the setup tool that this install started. Only the side effect is needed, so the
        ' folder list is discarded.
        StopSetupTools()
        Assert.False(IO.File.Exists(fs9 & "/FlightPlans/old.txt"))
    End Sub

    <Fact>
    Public Sub CancelDeletesThePackageAndEnds()
        Dim p As Process = StartProgram("BRALAVELCustomAIInstaller.exe", m_Package)
        ' The click at this point in the main window cancels. The package folder must then be
        ' empty and the process must end.
        ClickWindow("^BRALAVEL .2007. Custom AI$", 403, 282)
        Assert.True(Ends(p))
        Assert.Empty(IO.Directory.GetFileSystemEntries(m_Package))
    End Sub
End Class
