''' <summary>
''' AIFPC (001) through its main window, with the example flight plans and the stand-in FS9 and
''' FSX registered. Its settings file is AIFPC.INI beside the test runner.
''' </summary>
Public Class AIFPCTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own simulator folder, work
    ''' folder and output folder.
    ''' </summary>
    Private ReadOnly m_Sims As String = MakeSimulators()
    Private ReadOnly m_Work As String = NewFolder()
    Private ReadOnly m_Out As String = NewFolder()
    ''' <summary>
    ''' Application.StartupPath is the test runner's folder, so every test shares this one settings
    ''' file.
    ''' </summary>
    Private ReadOnly m_Ini As String = IO.Path.Combine(Application.StartupPath, "AIFPC.INI")

    Private Shared ReadOnly FSXPlans() As String = {
        "//FSXDAYS=TRUE",
        "AC#1,PH-BXA,100%,Week,IFR,6/06:00:00,6/06:41:37,350,F,1234,EGLL,6/09:30:00,@6/11:00:00,350,F,1235,EHAM,0/07:00:00,0/09:12:03,330,F,1236,BKPR,0/12:00:00,0/14:12:03,330,F,1237,EHAM",
        "AC#2,N172HT,50%,24h,VFR,10:00:00,TNG10:45:00,15,R,0001,X01,11:30:00,12:16:30,15,R,0002,KMIA"}

    Public Sub New()
        ' The example files are copied so that tests which edit or delete them leave the
        ' repository's copies as they are.
        For Each f As String In IO.Directory.GetFiles(IO.Path.Combine(RepoRoot, "example"))
            IO.File.Copy(f, IO.Path.Combine(m_Work, IO.Path.GetFileName(f)))
        Next
        ' Removing the INI starts each test from default settings; within a test, a second Start
        ' reads what the first one wrote.
        IO.File.Delete(m_Ini)
        ' With Donation set and ShowDate in the current year, no donation dialog opens at start
        ' and uses up the first answer.
        AIFPC.My.MySettings.Default.Donation = True
        AIFPC.My.MySettings.Default.ShowDate = Now
    End Sub

    Private Function Start() As AIFPC.frmMain
        ' The window is not closed here; the Answerer's Dispose closes every open form.
        Dim f As New AIFPC.frmMain
        f.Show()
        Return f
    End Function

    Private Function Lines(ByVal file As String) As String()
        ' Blank lines are dropped, so the comparisons do not depend on blank separators in the
        ' written files.
        Return IO.File.ReadAllLines(IO.Path.Combine(m_Out, file)).Where(Function(l) l <> "").ToArray
    End Function

    ''' <summary>
    ''' Picks a file through the "..." button (the caller's Answerer picks it), then compiles or
    ''' decompiles it into the output folder.
    ''' </summary>
    Private Sub Run(ByVal f As AIFPC.frmMain, ByVal button As Button)
        ' The "..." button opens the file dialog that the first queued answer handles, so
        ' Messages(0) is that dialog's name and any later message box starts at index 1.
        f.cmdTrafficFile.PerformClick()
        f.txtOut.Text = m_Out
        button.PerformClick()
    End Sub

    ''' <summary>
    ''' Checks the traffic header's database IDs, and that each index entry's key (the airport's
    ''' ICAO, the aircraft type, the plan number, the sector) stands in the record it points at.
    ''' </summary>
    Private Sub CheckTrafficFile(ByVal file As String, ByVal planID As Integer, ByVal sectorID As Integer)
        Dim data() As Byte = IO.File.ReadAllBytes(IO.Path.Combine(m_Out, file))
        Dim ids(3) As Integer
        Dim last As Integer
        For db As Integer = 0 To 3
            ' IDs sit 12 bytes into each 20-byte entry from 172: 184, 204, 224 and 244.
            ids(db) = BitConverter.ToInt32(data, 184 + 20 * db)
            Dim entry As Integer = BitConverter.ToInt32(data, 188 + 20 * db)
            ' The index comes before its records, so the pointer of the first entry marks where
            ' the index ends; with the index at 300 and the first record at 340, the loop reads
            ' five entries, 300 to 332.
            Dim first As Integer = BitConverter.ToInt32(data, entry + 4)
            Do While entry < first
                Dim pointer As Integer = BitConverter.ToInt32(data, entry + 4)
                ' Airport records start with their ICAO key, while aircraft, plan and sector
                ' records carry a 4-byte length before the key.
                Assert.Equal(BitConverter.ToInt32(data, entry), BitConverter.ToInt32(data, pointer + If(db = 0, 0, 4)))
                ' After the last database, last holds the position of the final sector record.
                last = pointer
                entry += 8
            Loop
        Next
        ' The plan and sector IDs differ by simulator: 5 and 6 for FSX, 3 and 4 for FS9.
        Assert.Equal({1, 2, planID, sectorID}, ids)
        Assert.Equal(data.Length, last + BitConverter.ToInt32(data, last))
    End Sub

    <Fact>
    Public Sub TheDonationDialogShowsOnTheFirstStartOfAYear()
        ' With Donation cleared the first start shows the dialog; "No thanks" sets Donation, so
        ' the second start shows none, and a ShowDate of last year brings the dialog back and
        ' moves ShowDate to this year.
        AIFPC.My.MySettings.Default.Donation = False
        Using a As New Answerer("No thanks")
            Start()
            Assert.Equal({"frmDonation"}, a.Messages)
        End Using
        Assert.True(AIFPC.My.MySettings.Default.Donation)
        Using a As New Answerer()
            Start()
            Assert.Empty(a.Messages)
        End Using
        AIFPC.My.MySettings.Default.ShowDate = Now.AddYears(-1)
        Using a As New Answerer("No thanks")
            Start()
            Assert.Equal({"frmDonation"}, a.Messages)
        End Using
        Assert.Equal(Now.Year, AIFPC.My.MySettings.Default.ShowDate.Year)
    End Sub

    <Fact>
    Public Sub OpeningAFileEnablesItsJob()
        ' An empty file is enough, because opening a file only sets which job is enabled.
        WriteFile(m_Work & "/traffic_y.bgl", "")
        ' The first pick goes through the "..." button, the second through the File menu's Open.
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), Answerer.PickFile(m_Work & "/traffic_y.bgl"))
            Dim f As AIFPC.frmMain = Start()
            f.cmdTrafficFile.PerformClick()
            Assert.Equal("flightplans_x.txt", f.txtFile.Text)
            Assert.True(f.btnCompile.Enabled And f.GroupBox1.Enabled And f.chkAP.Enabled)
            Assert.False(f.btnDecompile.Enabled)
            f.mnuOpen.PerformClick()
            Assert.Equal("traffic_y.bgl", f.txtFile.Text)
            Assert.True(f.btnDecompile.Enabled)
            Assert.False(f.btnCompile.Enabled Or f.GroupBox1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheOutputFolderIsPickedAndKeptInTheList()
        ' "OK" closes the folder browser, which keeps the folder already typed in the box.
        Using a As New Answerer("OK")
            Dim f As AIFPC.frmMain = Start()
            f.txtOut.Text = m_Out
            f.cmdOutput.PerformClick()
            Assert.Equal(m_Out, f.txtOut.Text)
        End Using
        ' The new start finds the folder both in the box and in its drop-down list, read back from
        ' the INI.
        Using a As New Answerer()
            Dim f As AIFPC.frmMain = Start()
            Assert.Equal(m_Out, f.txtOut.Text)
            Assert.Contains(m_Out, f.txtOut.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub CompilingForFSXRenumbersDaysAndConvertsAirports()
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK", Answerer.PickFile(m_Out & "/Traffic_x.bgl"), "OK")
            Dim f As AIFPC.frmMain = Start()
            Run(f, f.btnCompile)
            Assert.Equal("Flightplan file compiled." & vbCrLf & vbCrLf & "File saved as Traffic_x.bgl", a.Messages(1))
            CheckTrafficFile("Traffic_x.bgl", 5, 6)
            Run(f, f.btnDecompile)
        End Using
        Assert.Equal(FSXPlans, Lines("Flightplans_x.txt"))
        Assert.Equal({"AC#1,450,""Boeing 737-800""", "AC#2,110,""Cessna 172 Skyhawk"""}, Lines("Aircraft_x.txt"))
        ' In the FSX output the fifth airport line holds BKPR, where the FS9 output gives LYPR for
        ' the same leg.
        Assert.Equal("BKPR,N42* 34.37',E21* 2.13',1788", Lines("Airports_x.txt")(4))
    End Sub

    <Fact>
    Public Sub ADecompiledFSXPlanCompilesBackWithoutRenumbering()
        ' A departure on a day boundary, and an airport on the last row of the sector grid.
        Dim plans() As String = FSXPlans.Select(Function(l) l.Replace("0/12:00:00,0/14:12:03", "1/00:00:00,1/02:12:03").Replace(",12:16:30,", ",@12:16:00,")).ToArray
        IO.File.WriteAllLines(m_Work & "/flightplans_x.txt", plans)
        ' The airports file takes BKPR in place of LYPR, so the edited plans' airport exists, and
        ' one latitude moves to S90.
        IO.File.WriteAllText(m_Work & "/airports_x.txt", IO.File.ReadAllText(m_Work & "/airports_x.txt").Replace("LYPR", "BKPR").Replace("N25* 57.37'", "S90* 0.00'"))
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK", Answerer.PickFile(m_Out & "/Traffic_x.bgl"), "OK")
            Dim f As AIFPC.frmMain = Start()
            Run(f, f.btnCompile)
            CheckTrafficFile("Traffic_x.bgl", 5, 6)
            Run(f, f.btnDecompile)
        End Using
        Assert.Equal(plans, Lines("Flightplans_x.txt"))
    End Sub

    <Fact>
    Public Sub CompilingForFS9UsesItsTimesAndDatabaseIDs()
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK", Answerer.PickFile(m_Out & "/Traffic_x_FS9.bgl"), "OK")
            Dim f As AIFPC.frmMain = Start()
            f.mnuAddFSX.PerformClick()
            f.cmdTrafficFile.PerformClick()
            ' FS9 is chosen after the pick, and its output name gets the _FS9 suffix.
            f.rbFS9.PerformClick()
            f.txtOut.Text = m_Out
            f.btnCompile.PerformClick()
            ' The FS9 database IDs are 3 and 4.
            CheckTrafficFile("Traffic_x_FS9.bgl", 3, 4)
            Run(f, f.btnDecompile)
        End Using
        Assert.Equal({
            "AC#1,PH-BXA,100%,Week,IFR,0/05:59:18,0/06:41:08,350,F,1234,EGLL,0/09:29:42,@0/10:59:32,350,F,1235,EHAM,1/06:59:14,1/09:10:54,330,F,1236,LYPR,1/11:59:28,1/14:11:08,330,F,1237,EHAM",
            "AC#2,N172HT,50%,24h,VFR,09:59:56,TNG10:44:56,15,R,0001,X01,11:29:56,12:16:21,15,R,0002,KMIA"}, Lines("Flightplans_x_FS9.txt"))
    End Sub

    <Fact>
    Public Sub SeveralPickedFilesCompileInOneRun()
        ' The second plan file needs its own aircraft and airports files, named after it.
        For Each name As String In {"flightplans", "aircraft", "airports"}
            IO.File.Copy(m_Work & "/" & name & "_x.txt", m_Work & "/" & name & "_y.txt")
        Next
        ' A quoted list typed once selects both files in one dialog.
        Using a As New Answerer(Answerer.PickFile(m_Work, """flightplans_x.txt"" ""flightplans_y.txt"""))
            Dim f As AIFPC.frmMain = Start()
            Run(f, f.btnCompile)
            ' The only entry is the file dialog, so a run over several files shows no message box.
            Assert.Equal(1, a.Messages.Count)
        End Using
        ' Each input gives its own traffic file, named from its suffix.
        Assert.Equal({"Traffic_x.bgl", "Traffic_y.bgl"}, IO.Directory.GetFiles(m_Out).Select(Function(p) IO.Path.GetFileName(p)).OrderBy(Function(p) p))
    End Sub

    <Fact>
    Public Sub CompileErrorsGiveTheirMessageAndWriteNoFile()
        Dim original As String = IO.File.ReadAllText(m_Work & "/flightplans_x.txt")
        ' Each case: a text of the example plans, what it becomes, the error that gives, and FS9
        ' where the case compiles for FS9.
        Dim cases()() As String = {
            New String() {"50%,", "0%,", "Wrong AI % in flightplan! (0%)"},
            New String() {"1/12:00,", "0/25:00,", "Wrong time in flightplan! (0/25:00)"},
            New String() {"1/12:00,", "1/12:60:00,", "Wrong time in flightplan! (1/12:60:00)"},
            New String() {",KMIA", "", "Leg is not a complete leg!"},
            New String() {",KMIA", "", "Leg is not a complete leg!", "FS9"},
            New String() {"330,F,1236", "FL330,F,1236", "Wrong altitude in flightplan! (FL330)"},
            New String() {"330,F,1236", "FL330,F,1236", "Wrong altitude in flightplan! (FL330)", "FS9"},
            New String() {"AC#2,", "AC#9,", "Aircraft num 'AC#9' not found in aircraft file!"},
            New String() {"LYPR", "ZZZZ", "Airport not found in airport file! (ZZZZ)"}}
        For Each c() As String In cases
            ' Every case starts from the original text; Replace changes every match, not only the
            ' first.
            IO.File.WriteAllText(m_Work & "/flightplans_x.txt", original.Replace(c(0), c(1)))
            Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK")
                Dim f As AIFPC.frmMain = Start()
                ' Only the cases with a fourth element compile for FS9.
                f.rbFS9.Checked = c.Length > 3
                Run(f, f.btnCompile)
                ' The error follows two line breaks at the end of the message; index 1 skips the
                ' file dialog.
                Assert.EndsWith(vbCrLf & vbCrLf & c(2), a.Messages(1))
                Assert.Contains("FILE NOT COMPILED: flightplans_x.txt", f.txtMess.Text)
            End Using
        Next
        ' No failed case leaves a traffic file behind.
        Assert.Empty(IO.Directory.GetFiles(m_Out))
    End Sub

    <Fact>
    Public Sub DuplicateAircraftOrAirportsAreReported()
        ' A second EHAM makes the airports duplicate.
        IO.File.AppendAllText(m_Work & "/airports_x.txt", "EHAM,N52* 18.48',E4* 45.83',-11" & vbCrLf)
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK", "OK")
            Dim f As AIFPC.frmMain = Start()
            Run(f, f.btnCompile)
            Assert.StartsWith("Duplicate airports were found!", a.Messages(1))
            ' Duplicate airports only warn: the three entries are the dialog, the warning and a
            ' further box, and the file is still written, which is why it is deleted next.
            Assert.Equal(3, a.Messages.Count)
        End Using
        IO.File.Delete(m_Out & "/Traffic_x.bgl")
        IO.File.AppendAllText(m_Work & "/aircraft_x.txt", "AC#1,300,""Fokker 100""" & vbCrLf)
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK", "OK")
            Dim f As AIFPC.frmMain = Start()
            Run(f, f.btnCompile)
            ' Duplicate aircraft numbers stop the compile, so this error is the third entry.
            Assert.StartsWith("Error compiling aircraft file!" & vbCrLf & vbCrLf & "Duplicate aircraft numbers are found in the aircraft.txt file!", a.Messages(2))
            Assert.Contains("FILE NOT COMPILED", f.txtMess.Text)
        End Using
        Assert.Empty(IO.Directory.GetFiles(m_Out))
    End Sub

    <Fact>
    Public Sub CompilingNeedsAnOutputFolderAnInputFileAndItsCompanions()
        ' Without the aircraft file, the last compile can only fail on that companion.
        IO.File.Delete(m_Work & "/aircraft_x.txt")
        Using a As New Answerer(Answerer.PickFile(m_Work & "/flightplans_x.txt"), "OK", "OK", "OK", "OK")
            Dim f As AIFPC.frmMain = Start()
            f.cmdTrafficFile.PerformClick()
            ' The INI was deleted, so the output box starts empty for this first try.
            f.btnCompile.PerformClick()
            f.txtOut.Text = m_Out & "/missing"
            f.btnCompile.PerformClick()
            f.txtOut.Text = m_Out
            f.txtFile.Text = ""
            f.btnCompile.PerformClick()
            f.txtFile.Text = "flightplans_x.txt"
            f.btnCompile.PerformClick()
            ' The file dialog's entry is removed, so only the four compile messages remain.
            a.Messages.RemoveAt(0)
            ' The missing companion's name comes from the input's suffix: flightplans_x.txt needs
            ' aircraft_x.txt.
            Assert.Equal({"No output path selected!", "Output path does not exists!", "No input file selected!", "Aircraft file not found!" & vbCrLf & "aircraft_x.txt"}, a.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub DecompilingRefusesAFileThatIsNotATrafficFile()
        WriteFile(m_Work & "/traffic_z.bgl", "This is not a traffic file at all.")
        Using a As New Answerer(Answerer.PickFile(m_Work & "/traffic_z.bgl"), "OK", "OK")
            Dim f As AIFPC.frmMain = Start()
            Run(f, f.btnDecompile)
            Assert.Equal("File is not a traffic file!", a.Messages(1))
        End Using
    End Sub

    <Fact>
    Public Sub TheOptionsMenuGivesTheSimulatorPaths()
        ' Without fsx.exe the FSX path menu stays disabled.
        IO.File.Delete(m_Sims & "/FSX/fsx.exe")
        Using a As New Answerer()
            Dim f As AIFPC.frmMain = Start()
            Assert.False(f.mnuFSXPath.Enabled)
            f.txtOut.Text = m_Out
            f.mnuFS9Path.PerformClick()
            ' The FS9 menu puts its scenery folder into the output box; the custom menu brings
            ' back the folder typed before.
            Assert.Equal(m_Sims & "/FS9\Scenery\World\Scenery", f.txtOut.Text)
            f.mnuCustomPath.PerformClick()
            Assert.Equal(m_Out, f.txtOut.Text)
            Assert.True(f.mnuCustomPath.Checked And Not f.mnuFS9Path.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreKeptAcrossRestarts()
        Using a As New Answerer()
            Dim f As AIFPC.frmMain = Start()
            f.mnuAddFSX.PerformClick()
            ' Closing the window in Dispose comes before the second start, which must find both
            ' choices in the INI.
            f.mnuFS9Path.PerformClick()
        End Using
        Using a As New Answerer()
            Dim f As AIFPC.frmMain = Start()
            Assert.True(f.mnuAddFSX.Checked And f.mnuFS9Path.Checked)
            Assert.Equal(m_Sims & "/FS9\Scenery\World\Scenery", f.txtOut.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HelpAboutShowsTheAboutBox()
        Dim about As String = ""
        ' An Action answer receives the about box itself; it reads the title and the first
        ' control's text, then closes the box.
        Using a As New Answerer(New Action(Of Form)(Sub(box)
                                                        about = box.Text & " " & box.Controls.Cast(Of Control).First.Text
                                                        box.Close()
                                                    End Sub))
            Start().AboutToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("About AIFPC AIFPC", about)
    End Sub

    <Fact>
    Public Sub TheDonateMenuOpensTheDonationAddress()
        ' The stub xdg-open, put first on PATH, writes the address it receives to this log.
        Dim log As String = m_Work & "/xdg-open.log"
        Environment.SetEnvironmentVariable("XDG_OPEN_LOG", log)
        Environment.SetEnvironmentVariable("PATH", RepoRoot & "/stubs:" & Environment.GetEnvironmentVariable("PATH"))
        Using a As New Answerer("I want to donate", "No thanks")
            Dim f As AIFPC.frmMain = Start()
            f.DonateToAIFPCToolStripMenuItem.PerformClick()
            f.DonateToAIFPCToolStripMenuItem.PerformClick()
            Assert.Equal(0, a.Pending)
        End Using
        ' The opener runs apart from this process, so the log may be written only after a short
        ' wait.
        Threading.Thread.Sleep(1000)
        Assert.StartsWith("https://www.paypal.com/cgi-bin/webscr?cmd=_donations", IO.File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub EndSavesTheSettingsAndQuits()
        ' The program runs as its own process in a fresh folder, since ending it would end the
        ' test runner; the INI then lands in that working folder.
        Dim folder As String = NewFolder()
        For Each f As String In IO.Directory.GetFiles(Application.StartupPath)
            If f.Contains("AIFPC.exe") Or f.EndsWith(".dll") Or f.EndsWith("FS9CHG.txt") Then IO.File.Copy(f, IO.Path.Combine(folder, IO.Path.GetFileName(f)))
        Next
        Dim p As Process = StartProgram(IO.Path.Combine(folder, "AIFPC.exe"), folder)
        ' StartProgram gives the child a new HOME, and the support window that opens there has to
        ' be clicked away before the main window is clicked.
        ClickWindow("^Support AIFPC$", 154, 359)
        ClickWindow("^AI FP Compiler/Decompiler for FS9/FSX$", 378, 207)
        ' Ends waits up to 20 seconds and stops a process that is still running.
        Assert.True(Ends(p))
        Assert.Contains("[OPTIONS]", IO.File.ReadAllText(IO.Path.Combine(folder, "AIFPC.INI")))
    End Sub
End Class
