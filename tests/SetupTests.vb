''' <summary>
''' The setup tool (003) in an installed AI folder, with the stand-in HTAI package registered.
''' </summary>
Public Class SetupTests
    Implements IDisposable

    ''' <summary>
    ''' Saved so that Dispose can restore the current directory, which the constructor sets to the
    ''' AI folder.
    ''' </summary>
    Private ReadOnly m_OldDir As String = Environment.CurrentDirectory
    Private ReadOnly m_Folder As String = NewFolder()
    Private ReadOnly m_Aircraft As String = IO.Path.Combine(m_Folder, "Aircraft")
    ''' <summary>
    ''' The HTAI models folder sits under the simulators root. The HTAI path box is expected to show
    ''' exactly this text.
    ''' </summary>
    Private ReadOnly m_HTAI As String = IO.Path.Combine(MakeSimulators(), "HTAI Models Cessna Single-Engine Props")

    Public Sub New()
        For Each ac As String In {"152", "172"}
            ' Each aircraft gets a minimal cfg with one fltsim section and a title ending in CRLF.
            ' A later test checks the text that setup appends to it.
            WriteFile(m_Aircraft & "/BRALAVEL-AI_Cessna " & ac & " (HTAI)/BRALAVEL-AI_Aircraft.cfg", "[fltsim.0]" & vbCrLf & "title=BRALAVEL " & ac & vbCrLf)
        Next
        ' All eight traffic categories are created, and each file's content is its own category
        ' name, so copied files can be told apart.
        For Each c As String In {"(Airline)", "(Military)", "(GA)", "(Museum)", "(VFC)", "(VFC)_tng", "(VFC-HTAI)", "(VFC-HTAI)_tng"}
            WriteFile(TrafficFile(c), c)
        Next
        ' The settings point at the local Aircraft folder and choose FSX. FSX matches the _FSX
        ' suffix that TrafficFile builds.
        WriteFile(m_Folder & "/BRALAVEL Custom AI Setup.ini", "AircraftFolder=" & m_Aircraft & vbCrLf & "FSVersion=FSX")
        Environment.CurrentDirectory = m_Folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = m_OldDir
    End Sub

    Private Function TrafficFile(ByVal category As String) As String
        ' Example: TrafficFile("(GA)") gives m_Folder & "/Traffic Files/Traffic_BRALAVEL
        ' (GA)_FSX.bgl".
        Return m_Folder & "/Traffic Files/Traffic_BRALAVEL " & category & "_FSX.bgl"
    End Function

    Private Function Scenery() As String()
        ' Returns only file names, sorted, so tests can compare against a literal array whatever
        ' order the directory listing uses.
        Return IO.Directory.GetFiles(m_Folder & "/scenery").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray
    End Function

    Private Function Start() As DortaRia.Form1
        Dim f As New DortaRia.Form1
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub StartReadsTheSettingsAndAsksWhenATrafficFileIsMissing()
        ' With the Museum file gone, start-up shows one message. The form stays open, but the
        ' category boxes are disabled.
        IO.File.Delete(TrafficFile("(Museum)"))
        Using a As New Answerer("OK")
            Dim f As DortaRia.Form1 = Start()
            Assert.Equal(1, a.Messages.Count)
            Assert.StartsWith("Some of the files used by BRALAVEL Custom AI setup are missing.", a.Messages(0))
            Assert.True(f.Visible)
            Assert.False(f.chkAirline.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ACorruptedSettingsFileEndsTheProgram()
        ' FS2002 is not an accepted version, so after its message is clicked away the program must
        ' exit.
        WriteFile(m_Folder & "/BRALAVEL Custom AI Setup.ini", "AircraftFolder=" & m_Aircraft & vbCrLf & "FSVersion=FS2002")
        Dim p As Process = StartProgram("BRALAVEL Custom AI Setup.exe", m_Folder)
        ClickWindow("^BRALAVEL Custom AI Setup$")
        Assert.True(Ends(p))
    End Sub

    <Fact>
    Public Sub CheckBoxesEnableEachOtherAsHandleEnablesSays()
        Using a As New Answerer()
            Dim f As DortaRia.Form1 = Start()
            ' Setup is enabled by Save alone. It is also enabled by Enable plus VFC, and VFC in
            ' turn enables HTAI and touch-and-go. Unticking Enable disables them again.
            Assert.False(f.btnSetup.Enabled)
            ClickOn(f.ChkSave)
            Assert.True(f.btnSetup.Enabled)
            ClickOn(f.ChkSave)
            ClickOn(f.chkEnable)
            Assert.True(f.chkMuseum.Enabled)
            Assert.False(f.chkHTAI.Enabled)
            Assert.False(f.btnSetup.Enabled)
            ClickOn(f.chkVFC)
            Assert.True(f.chkHTAI.Enabled And f.chkTNG.Enabled And f.btnSetup.Enabled)
            ClickOn(f.chkEnable)
            Assert.False(f.chkHTAI.Enabled Or f.btnSetup.Enabled)
            Assert.Empty(a.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub HTAIModelsAreLookedUpInTheRegistryOrAFolderIsChecked()
        ' The new folder is empty, so typing it as the HTAI path is rejected and the registry path
        ' stays in the box.
        Dim other As String = NewFolder()
        Using a As New Answerer("OK")
            Dim f As DortaRia.Form1 = Start()
            ClickOn(f.chkEnable)
            ClickOn(f.chkVFC)
            ClickOn(f.chkHTAI)
            Assert.True(f.chkHTAI.Checked)
            Assert.Equal(m_HTAI, f.txtPath_HTAI.Text)
            TypeInto(f.txtPath_HTAI, other)
            Assert.Equal({"The selected folder does not contain HTAI Cessan Single-Props.  Please try again"}, a.Messages)
            Assert.Equal(m_HTAI, f.txtPath_HTAI.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HTAIModelsThatAreMissingOrIncompleteUncheckTheBox()
        Using a As New Answerer("OK", "OK")
            Dim f As DortaRia.Form1 = Start()
            ClickOn(f.chkEnable)
            ClickOn(f.chkVFC)
            ' The uninstall entry points into an empty folder, so ticking HTAI reports an
            ' incomplete install. After the key is deleted, the next tick reports that HTAI is not
            ' installed. Both ticks leave the box unticked.
            SetMachineValue(HTAIKey, "UninstallString", NewFolder() & "\unins000.exe")
            ClickOn(f.chkHTAI)
            Assert.False(f.chkHTAI.Checked)
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(HTAIKey)
            ClickOn(f.chkHTAI)
            Assert.False(f.chkHTAI.Checked)
            Assert.Equal(2, a.Messages.Count)
            Assert.EndsWith("appears to be corrupted or incomplete.", a.Messages(0))
            Assert.Contains("does not appear to be installed", a.Messages(1))
        End Using
    End Sub

    <Fact>
    Public Sub SetupCopiesTheChosenTrafficFilesAndTheHTAIModels()
        ' An existing file in scenery brings up the overwrite confirmation. GA is not chosen, so
        ' after setup it is no longer in scenery.
        WriteFile(m_Folder & "/scenery/Traffic_BRALAVEL (GA)_FSX.bgl", "old")
        Using a As New Answerer("Yes", "OK")
            Dim f As DortaRia.Form1 = Start()
            ClickOn(f.chkEnable)
            ClickOn(f.chkAirline)
            ClickOn(f.chkVFC)
            ClickOn(f.chkHTAI)
            ClickOn(f.chkTNG)
            f.btnSetup.PerformClick()
            Assert.Equal({"Please confirm that existing traffic files are to be overwritten", "Your BRALAVEL Custom AI traffic files have been successfully reconfigured."}, a.Messages)
        End Using
        ' VFC with both HTAI and touch-and-go ticked selects the "(VFC-HTAI)_tng" file, alongside
        ' Airline.
        Assert.Equal({"Traffic_BRALAVEL (Airline)_FSX.bgl", "Traffic_BRALAVEL (VFC-HTAI)_tng_FSX.bgl"}, Scenery)
        Dim ac172 As String = m_Aircraft & "/BRALAVEL-AI_Cessna 172 (HTAI)"
        Assert.True(IO.Directory.Exists(ac172 & "/Model.wheel_pants"))
        Assert.True(IO.File.Exists(m_Aircraft & "/BRALAVEL-AI_Cessna 152 (HTAI)/HTAI Cessna 152.air"))
        ' Setup appends a General section to the existing cfg using LF line endings, while the
        ' original lines keep CRLF.
        Assert.Equal("[fltsim.0]" & vbCrLf & "title=BRALAVEL 172" & vbCrLf & "[General]" & vbLf & "atc_type=CESSNA" & vbLf, IO.File.ReadAllText(ac172 & "/aircraft.cfg"))
    End Sub

    <Fact>
    Public Sub TheVictoriaFlyingClubFileFollowsTheHTAIAndTouchAndGoChoice()
        ' Each of the three setup runs takes one confirmation and one success answer. A pending
        ' count of zero shows all six answers were used.
        Using a As New Answerer("Yes", "OK", "Yes", "OK", "Yes", "OK")
            Dim f As DortaRia.Form1 = Start()
            ClickOn(f.chkEnable)
            ClickOn(f.chkVFC)
            f.btnSetup.PerformClick()
            ' The scenery folder holds only one VFC variant at a time: plain VFC, then _tng once
            ' touch-and-go is ticked, then VFC-HTAI once touch-and-go is off and HTAI is on.
            Assert.Equal({"Traffic_BRALAVEL (VFC)_FSX.bgl"}, Scenery)
            ClickOn(f.chkTNG)
            f.btnSetup.PerformClick()
            Assert.Equal({"Traffic_BRALAVEL (VFC)_tng_FSX.bgl"}, Scenery)
            ClickOn(f.chkTNG)
            ClickOn(f.chkHTAI)
            f.btnSetup.PerformClick()
            Assert.Equal({"Traffic_BRALAVEL (VFC-HTAI)_FSX.bgl"}, Scenery)
            Assert.Equal(0, a.Pending)
        End Using
    End Sub

    <Theory>
    <InlineData("HTAI Cessna 152/Model")>
    <InlineData("HTAI Cessna 152/HTAI Cessna 152.air")>
    <InlineData("HTAI Cessna 172 Skyhawk/HTAI Cessna 172 Skyhawk.air")>
    Public Sub TheFirstMissingHTAIItemIsNamedInTheMessage(ByVal item As String)
        Dim path As String = m_HTAI & "/Aircraft/" & item
        ' An item may be a folder, such as Model, or a single file, so the matching delete is
        ' chosen.
        If IO.Directory.Exists(path) Then IO.Directory.Delete(path, True) Else IO.File.Delete(path)
        Using a As New Answerer("Yes", "OK")
            Dim f As DortaRia.Form1 = Start()
            ClickOn(f.chkEnable)
            ClickOn(f.chkVFC)
            ClickOn(f.chkHTAI)
            f.btnSetup.PerformClick()
            ' The message names the item with backslashes, hence the Replace. Setup then stops
            ' without copying anything to scenery and keeps the form open.
            Assert.Contains(item.Replace("/", "\") & """ is missing from the HTAI Models Cessna Single-Props ""Aircraft"" folder.  You should re-install BRALAVEL (2007) Custom AI.", a.Messages(1))
            Assert.Empty(Scenery)
            Assert.True(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingTrafficFileIsNamedInTheMessage()
        Using a As New Answerer("Yes", "OK")
            Dim f As DortaRia.Form1 = Start()
            ' The file is deleted after Start, so the start-up check passes quietly and the
            ' missing file is only reported when setup runs.
            IO.File.Delete(TrafficFile("(Military)"))
            ClickOn(f.chkEnable)
            ClickOn(f.chkMilitary)
            f.btnSetup.PerformClick()
            Assert.Equal("The file ""Traffic_BRALAVEL (Military)_FSX.bgl"" is missing from the BRALAVEL (2007) ""Traffic Files"" folder.  You should re-install BRALAVEL (2007) Custom AI.", a.Messages(1))
        End Using
    End Sub

    <Fact>
    Public Sub SavingCopiesTheSceneryTrafficFilesBackFirst()
        ' With Save ticked, the scenery files are first copied back to Traffic Files. This is why
        ' the edited GA text reaches Traffic Files, and why the edited Airline text is what is
        ' copied out again.
        WriteFile(m_Folder & "/scenery/Traffic_BRALAVEL (GA)_FSX.bgl", "edited GA")
        WriteFile(m_Folder & "/scenery/Traffic_BRALAVEL (Airline)_FSX.bgl", "edited Airline")
        Using a As New Answerer("OK")
            Dim f As DortaRia.Form1 = Start()
            ClickOn(f.ChkSave)
            ClickOn(f.chkEnable)
            ClickOn(f.chkAirline)
            f.btnSetup.PerformClick()
            ' Only one message appears, so no overwrite confirmation is asked on this path.
            Assert.Equal(1, a.Messages.Count)
        End Using
        Assert.Equal("edited GA", IO.File.ReadAllText(TrafficFile("(GA)")))
        Assert.Equal({"Traffic_BRALAVEL (Airline)_FSX.bgl"}, Scenery)
        Assert.Equal("edited Airline", IO.File.ReadAllText(m_Folder & "/scenery/Traffic_BRALAVEL (Airline)_FSX.bgl"))
    End Sub

    <Fact>
    Public Sub CancelEndsTheProgram()
        Dim p As Process = StartProgram("BRALAVEL Custom AI Setup.exe", m_Folder)
        ' The click at this point in the main window cancels, and the process must then end.
        ClickWindow("^BRALAVEL .2007.$", 322, 339)
        Assert.True(Ends(p))
    End Sub
End Class
