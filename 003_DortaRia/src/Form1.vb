' Configures which BRALAVEL custom AI traffic files are active for a flight simulator and can
' build AI aircraft from a separately installed HTAI Cessna package. On load it reads the aircraft
' folder and the simulator version (FS9 or FSX) from an ini file in the current directory, then
' checks the shipped traffic files; both values shape every path built later. Checkbox clicks go
' through HandleEnables to keep dependent boxes and the Setup button consistent. The HTAI path
' comes from the registry, a folder dialog or typing, and each is checked for an Aircraft
' subfolder. Setup verifies write access, can back up the current scenery traffic files, clears
' them and copies in the chosen categories, stopping at the first missing piece.
Imports Microsoft.Win32

Public Class Form1
    ''' <summary>
    ''' Aircraft folder read from the ini file in Load. Every aircraft output path in
    ''' MakeAircraftCfg and in the HTAI copy steps is built under it, and Load reports the ini as
    ''' corrupted if the folder does not exist.
    ''' </summary>
    Private szAircraftFolder As String
    ''' <summary>
    ''' Holds either "FS9" or "FSX" once Load succeeds. It is spliced into every traffic file name,
    ''' e.g. "Traffic_BRALAVEL (GA)_FSX.bgl".
    ''' </summary>
    Private szFSVersion As String
    ''' <summary>
    ''' Last HTAI folder that passed the Aircraft-subfolder check. CheckPath_HTAI restores the text
    ''' box to it when a new entry fails.
    ''' </summary>
    Private szPath_HTAI As String = ""

    ''' <summary>
    ''' Any failure ends the application with End before the form is shown. szInitFile stays empty
    ''' only when both keys parse and the values pass validation.
    ''' </summary>
    Private Sub BRALAVELSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim szInitFile As String
        Dim iValueEnd As Integer
        Dim iFolderPos As Integer
        Dim iVersionPos As Integer

        szInitFile = ""
        ' The ini file is looked up relative to the current directory, as are the Traffic Files
        ' and scenery folders used later.
        If Not My.Computer.FileSystem.FileExists("BRALAVEL Custom AI Setup.ini") Then
            szInitFile = "missing"
        Else
            Dim sr As String = My.Computer.FileSystem.ReadAllText("BRALAVEL Custom AI Setup.ini")
            ' InStr is 1-based and returns 0 when the key is absent, so a missing key is caught by
            ' the next test.
            iFolderPos = InStr(sr, "AircraftFolder=")
            iVersionPos = InStr(sr, "FSVersion=")
            If iFolderPos <= 0 Or iVersionPos <= 0 Then
                szInitFile = "corrupted"
            Else
                ' The first "=" at or after the key's start is the key's own, so the value begins
                ' one past it. For example, "AircraftFolder=C:\AI" followed by vbCrLf and
                ' "FSVersion=FSX" gives "=" at 15, value start 16, vbCr at 21, so Mid(sr, 16, 5) =
                ' "C:\AI". The version "=" is at 32, the start is 33, and with no vbCr the end is
                ' 36, which yields "FSX".
                iFolderPos = InStr(iFolderPos, sr, "=") + 1
                iValueEnd = InStr(iFolderPos, sr, vbCr)
                ' A value on the last line has no trailing vbCr, so the end falls back to one past
                ' the string length and the rest of the text is taken.
                If iValueEnd = 0 Then
                    iValueEnd = Len(sr) + 1
                End If
                szAircraftFolder = Mid(sr, iFolderPos, iValueEnd - iFolderPos)
                iVersionPos = InStr(iVersionPos, sr, "=") + 1
                iValueEnd = InStr(iVersionPos, sr, vbCr)
                If iValueEnd = 0 Then
                    iValueEnd = Len(sr) + 1
                End If
                szFSVersion = Mid(sr, iVersionPos, iValueEnd - iVersionPos)
            End If
            ' This check also runs when a key was missing. In that case the folder is Nothing,
            ' DirectoryExists returns False, and the result stays "corrupted".
            If Not My.Computer.FileSystem.DirectoryExists(szAircraftFolder) Or _
                   (szFSVersion <> "FS9" And szFSVersion <> "FSX") Then
                szInitFile = "corrupted"
            End If
        End If
        ' szInitFile names the problem ("missing" or "corrupted") for the message. End terminates
        ' at once, so the form never shows.
        If szInitFile <> "" Then
            MsgBox("The setup initialization file is " & szInitFile & _
                   ".  BRALAVEL (2007) Custom AI setup cannot continue.")
            End
        ElseIf CheckFiles() Then
            ' Control states are first synced only after the ini and file checks pass.
            HandleEnables()
        Else
            End
        End If
    End Sub

    ''' <summary>
    ''' Checks that all eight traffic files the setup can copy exist in "Traffic Files" for the
    ''' current version. It returns True when all are present, or when the user presses OK on the
    ''' warning to continue anyway. Cancel returns False, and Load then ends the application.
    ''' </summary>
    Private Function CheckFiles() As Boolean
        If Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (Airline)_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (Military)_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (GA)_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (Museum)_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (VFC-HTAI)_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (VFC-HTAI)_tng_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (VFC)_" & szFSVersion & ".bgl") Or _
                   Not My.Computer.FileSystem.FileExists("Traffic Files/Traffic_BRALAVEL (VFC)_tng_" & szFSVersion & ".bgl") Then
            If MsgBox("Some of the files used by BRALAVEL Custom AI setup are missing. The folder may be corrupted or files have been removed.  You should re-install BRALAVEL (2007) Custom AI.", vbOKCancel) = vbOK Then
                CheckFiles = True
            Else
                CheckFiles = False
            End If
        Else
            CheckFiles = True
        End If

    End Function

    ''' <summary>
    ''' Reads a value from HKLM\Software\&lt;key&gt;, then HKCU, then both again under Wow6432Node.
    ''' An empty strItem only tests that the key opens and returns "FOUND". With fStrip a trailing
    ''' backslash is removed. Returns "" when no key opens.
    ''' </summary>
    Private Function GetRegItem(ByVal strKey As String, _
                                ByVal strItem As String, _
                                ByVal fStrip As Boolean) As String
        Dim sKey As RegistryKey
        Dim sItem As String
        Dim strNode As String
        Dim strFullKey As String

        strNode = ""
        ' The loop runs at most twice, first without the node and then with it. It exits after the
        ' second pass whether or not a key opened.
        Do
            strFullKey = "Software" & strNode & "\\" & strKey
            sKey = My.Computer.Registry.LocalMachine.OpenSubKey(strFullKey)
            If sKey Is Nothing Then
                sKey = My.Computer.Registry.CurrentUser.OpenSubKey(strFullKey)
            End If
            If Not (sKey Is Nothing) Or Not strNode = "" Then
                Exit Do
            End If
            strNode = "\\Wow6432Node"
        Loop
        If Not sKey Is Nothing Then
            If strItem <> "" Then
                sItem = CStr(sKey.GetValue(strItem))
                If fStrip And sItem <> "" Then
                    ' Mid with start Len and length 1 reads the last character. For example,
                    ' "A\B\" becomes "A\B".
                    If Mid(sItem, Len(sItem), 1) = "\" Then
                        sItem = Mid(sItem, 1, Len(sItem) - 1)
                    End If
                End If
            Else
                sItem = "FOUND"
            End If
            ' The key is closed here because only a single value is read from it.
            sKey.Close()
        Else
            sItem = ""
        End If
        GetRegItem = sItem
    End Function

    ''' <summary>
    ''' Opens the folder dialog at strPath and returns the chosen folder. Cancel returns "", which
    ''' callers treat as no change.
    ''' </summary>
    Private Function ChooseFolder(ByVal strPath As String) As String

        FolderBrowserDialog1.SelectedPath = strPath
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ChooseFolder = FolderBrowserDialog1.SelectedPath
        Else
            ChooseFolder = ""
        End If
    End Function

    ''' <summary>
    ''' Category boxes follow chkEnable, while HTAI and TNG also need VFC enabled and checked. Setup
    ''' is clickable when saving is on, or when enabling with at least one category checked.
    ''' </summary>
    Private Sub HandleEnables()
        Dim fEnabled As Boolean

        fEnabled = chkEnable.Checked
        chkAirline.Enabled = fEnabled
        chkMilitary.Enabled = fEnabled
        chkGA.Enabled = fEnabled
        chkMuseum.Enabled = fEnabled
        chkVFC.Enabled = fEnabled
        ' Reads the chkVFC.Enabled value just set above, so unchecking chkEnable also disables
        ' HTAI and TNG even while VFC stays checked.
        fEnabled = chkVFC.Enabled And chkVFC.Checked
        chkHTAI.Enabled = fEnabled
        chkTNG.Enabled = fEnabled
        ' For example, chkEnable on with no category checked and ChkSave off leaves Setup
        ' disabled.
        btnSetup.Enabled = ChkSave.Checked Or (chkEnable.Checked _
            And (chkAirline.Checked Or chkMilitary.Checked Or _
            chkGA.Checked Or chkMuseum.Checked Or chkVFC.Checked))
    End Sub

    ''' <summary>
    ''' Acts only when the box is checked and no path is known yet, and finds the package through
    ''' its registry uninstall entry.
    ''' </summary>
    Private Sub chkHTAI_Clicked(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                        Handles chkHTAI.Click
        If chkHTAI.Checked And txtPath_HTAI.Text = "" Then
            txtPath_HTAI.Text = GetRegItem _
                     ("Microsoft\\Windows\\CurrentVersion\\Uninstall\HTAI Models Cessna Single-Engine Props", _
                      "UninstallString", True)
            If txtPath_HTAI.Text <> "" Then
                txtPath_HTAI.Text = Mid(txtPath_HTAI.Text, 1, _
                          InStrRev(txtPath_HTAI.Text, "\") - 1)
                ' The folder counts as valid only if it has an Aircraft subfolder, which is the
                ' same test CheckPath_HTAI applies.
                If My.Computer.FileSystem.DirectoryExists(txtPath_HTAI.Text & _
                                "\Aircraft") Then
                    szPath_HTAI = txtPath_HTAI.Text
                Else
                    txtPath_HTAI.Text = ""
                    MsgBox("The HTAI Models Cessna Single-Props package " & _
                           "appears to be corrupted or incomplete.")
                End If
            Else
                MsgBox("The HTAI Models Cessna Single-Props package " & _
                       "does not appear to be installed on this computer.  " & _
                       "If it is, please locate it using the ""Find"" " & _
                       "button.")
            End If
            ' The box stays checked only when a valid path was found; otherwise the user must
            ' locate the package with Find.
            chkHTAI.Checked = txtPath_HTAI.Text <> ""
        End If
    End Sub

    Private Sub btnFind_HTAI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind_HTAI.Click
        Dim strPath As String

        ' The dialog opens at the current path. Cancel returns "" and leaves the text untouched.
        strPath = ChooseFolder(txtPath_HTAI.Text)
        If strPath <> "" Then
            txtPath_HTAI.Text = strPath
            CheckPath_HTAI()
        End If
    End Sub

    ''' <summary>
    ''' Validates typed paths when focus leaves the box.
    ''' </summary>
    Private Sub txtPath_HTAI_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPath_HTAI.LostFocus

        CheckPath_HTAI()
    End Sub
    ''' <summary>
    ''' For non-empty text without an Aircraft subfolder, warns and restores szPath_HTAI. An empty
    ''' box is accepted and leaves szPath_HTAI as it was.
    ''' </summary>
    Private Sub CheckPath_HTAI()

        If txtPath_HTAI.Text <> "" Then
            If Not My.Computer.FileSystem.DirectoryExists _
                    (txtPath_HTAI.Text & "\Aircraft") Then
                MsgBox("The selected folder does not contain HTAI Cessan Single-Props.  Please try again")
                txtPath_HTAI.Text = szPath_HTAI
            End If
            ' After a failed check the text already equals szPath_HTAI, so this assignment only
            ' changes the field after a passing entry.
            szPath_HTAI = txtPath_HTAI.Text
        End If
    End Sub

    ''' <summary>
    ''' chkHTAI and chkTNG are not in this list, and no enable state reads them.
    ''' </summary>
    Private Sub btnSetupEnable(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVFC.Click, chkAirline.Click, chkMilitary.Click, chkGA.Click, chkMuseum.Click, ChkSave.Click, chkEnable.Click
        HandleEnables()
    End Sub
    ''' <summary>
    ''' Writes aircraft.cfg in the add-on aircraft folder. It is the add-on's BRALAVEL-AI_Aircraft.cfg
    ''' followed by the HTAI aircraft.cfg from "[General]" onward. Returns "" on success, "#" when a
    ''' message was already shown, or the relative path of the missing HTAI file.
    ''' </summary>
    Private Function MakeAircraftCfg(ByRef strHTAIFileName As String, _
                                 ByVal strAIFileName As String)
        Dim szMsg As String

        szMsg = ""
        ' The HTAI source is rooted at the text box path, while the output is rooted at
        ' szAircraftFolder.
        If My.Computer.FileSystem.FileExists(txtPath_HTAI.Text & "\Aircraft\" & _
                    strHTAIFileName & "\aircraft.cfg") Then
            Dim szAircraftCfg As String = _
                My.Computer.FileSystem.ReadAllText(txtPath_HTAI.Text & _
                                      "\Aircraft\" & _
                                      strHTAIFileName & "\aircraft.cfg")
            If My.Computer.FileSystem.FileExists(szAircraftFolder & _
                                 "\" & _
                                 strAIFileName & _
                                 "\BRALAVEL-AI_Aircraft.cfg") Then

                ' The BRALAVEL header comes first. Everything in the HTAI file before "[General]"
                ' is dropped, and the rest is appended unchanged.
                szAircraftCfg = My.Computer.FileSystem.ReadAllText( _
                                                   szAircraftFolder & _
                                                   "\" & _
                                                   strAIFileName & _
                                                   "\BRALAVEL-AI_Aircraft.cfg") & _
                                                   Mid(szAircraftCfg, _
                                                       InStr(szAircraftCfg, "[General]"))
                ' False overwrites any existing aircraft.cfg instead of appending to it.
                My.Computer.FileSystem.WriteAllText(szAircraftFolder & _
                                "\" & _
                                strAIFileName & _
                                "\aircraft.cfg", _
                                szAircraftCfg, False)
            Else
                MsgBox("The file ""BRALAVEL-AI_Aircraft.cfg"" is missing from the """ & _
                       strAIFileName & """ subfolder in the """ & _
                       szAircraftFolder & """ folder.")
                szMsg = "#"
            End If
        Else
            ' btnSetupClicked wraps this relative path into a message naming the HTAI Aircraft
            ' folder.
            szMsg = strHTAIFileName & "\aircraft.cfg"
        End If
        MakeAircraftCfg = szMsg
    End Function

    ''' <summary>
    ''' Writes and then deletes a test file in the current directory. A failure shows a message
    ''' and returns False, and the caller stops.
    ''' </summary>
    Private Function CheckPrivileges() As Boolean

        ' The test file sits in the current directory, which is where the scenery and Traffic
        ' Files folders written later also live.
        Try
            My.Computer.FileSystem.WriteAllText("BRALAVEL Custom AI Install Test.txt", _
                                                "Traffic Files", False)
        Catch objException As Exception
            MsgBox("You do not have sufficient privileges to run this " & _
                   "installer.  Please log on as administrator and try again" & _
                vbNewLine & "The text of the system error message follows:" & _
                vbNewLine & objException.Message)
            Return False
        End Try
        Try
            ' Deletion is tested separately because setup later deletes traffic files in scenery.
            My.Computer.FileSystem.DeleteFile("BRALAVEL Custom AI Install Test.txt")
        Catch objException As Exception
            MsgBox("You do not have sufficient privileges to run this " & _
                   "installer.  Please log on as administrator and try again" & _
                vbNewLine & "The text of the system error message follows:" & _
                vbNewLine & objException.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs the steps in order: privilege check, backup, removal, then category copies. Each copy
    ''' runs only while strError is empty, so the first failure skips all later steps.
    ''' </summary>
    Private Sub btnSetupClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetup.Click
        Dim strFileName As String
        Dim trFileName As String

        If Not CheckPrivileges() Then Exit Sub
        ' The empty branch leaves an existing scenery folder as it is.
        If My.Computer.FileSystem.DirectoryExists("scenery") Then
        Else
            My.Computer.FileSystem.CreateDirectory("scenery")
        End If
        If ChkSave.Checked Then
            For Each trFileName In My.Computer.FileSystem.GetFiles( _
            "scenery", FileIO.SearchOption.SearchTopLevelOnly, "Traffic_BRALAVEL *.bgl")
                ' For example, "...\scenery\Traffic_BRALAVEL (GA)_FSX.bgl": InStrRev finds
                ' "\scenery" and +8 skips its eight characters, so Mid starts at the separator.
                ' The target becomes "Traffic Files\Traffic_BRALAVEL (GA)_FSX.bgl", overwriting
                ' that file.
                My.Computer.FileSystem.CopyFile(trFileName, _
                    "Traffic Files" & Mid(trFileName, InStrRev(LCase(trFileName), IO.Path.DirectorySeparatorChar & "scenery") + 8), True)
            Next
        End If
        If chkEnable.Checked Then
            ' Without a backup the removal below cannot be undone, so the user must confirm.
            ' Declining stops before anything is deleted.
            If Not ChkSave.Checked Then
                If MsgBox("Please confirm that existing traffic files are to be " & _
                          "overwritten", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If
            ' Every BRALAVEL traffic file is removed first, so categories left unchecked end up
            ' disabled.
            For Each trFileName In My.Computer.FileSystem.GetFiles( _
                                        "scenery", FileIO.SearchOption.SearchTopLevelOnly, "Traffic_BRALAVEL *.bgl")
                My.Computer.FileSystem.DeleteFile(trFileName)
            Next
            ' strError is "" for success, "#" when a message was already shown, or the missing
            ' piece for the final message. fHTAI records which folder that piece belongs to.
            Dim strError As String
            strError = ""
            Dim fHTAI As Boolean
            fHTAI = False
            If chkAirline.Checked Then
                strFileName = "Traffic_BRALAVEL (Airline)_" & szFSVersion & ".bgl"
                If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                     strFileName) Then
                    My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                    strFileName, _
                                                    "scenery/" & strFileName, True)
                Else
                    strError = "(Airline)"
                End If
            End If
            ' Each later category is skipped once strError is set, so a failure leaves scenery
            ' with only the categories copied before it.
            If strError = "" And chkMilitary.Checked Then
                strFileName = "Traffic_BRALAVEL (Military)_" & szFSVersion & ".bgl"
                If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                     strFileName) Then
                    My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                    strFileName, _
                                                    "scenery/" & strFileName, True)
                Else
                    strError = "(Military)"
                End If
            End If
            If strError = "" And chkGA.Checked Then
                strFileName = "Traffic_BRALAVEL (GA)_" & szFSVersion & ".bgl"
                If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                     strFileName) Then
                    My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                    strFileName, _
                                                    "scenery/" & strFileName, True)
                Else
                    strError = "(GA)"
                End If
            End If
            If strError = "" And chkMuseum.Checked Then
                strFileName = "Traffic_BRALAVEL (Museum)_" & szFSVersion & ".bgl"
                If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                 strFileName) Then
                    My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                    strFileName, _
                                                    "scenery/" & strFileName, True)
                Else
                    strError = "(Museum)"
                End If
            End If
            ' VFC has four variants: HTAI or plain, each with or without tng. The HTAI variant is
            ' used only when chkHTAI is checked and a path is set.
            If strError = "" And chkVFC.Checked Then
                If chkHTAI.Checked And txtPath_HTAI.Text <> "" Then
                    ' Set before the aircraft steps so that their errors name the HTAI folder. It
                    ' is reset once every aircraft step succeeds.
                    fHTAI = True
                    If My.Computer.FileSystem.DirectoryExists(txtPath_HTAI.Text & _
                                            "\Aircraft\" & _
                                            "HTAI Cessna 152\Model") Then
                        ' True overwrites existing files in the target Model folder.
                        My.Computer.FileSystem.CopyDirectory(txtPath_HTAI.Text & _
                                            "\Aircraft\" & _
                                            "HTAI Cessna 152\Model", _
                                            szAircraftFolder & _
                                            "\BRALAVEL-AI_Cessna 152 (HTAI)\Model", True)
                    Else
                        strError = "folder ""HTAI Cessna 152\Model"""
                    End If
                    If strError = "" And My.Computer.FileSystem.FileExists( _
                        txtPath_HTAI.Text & "\Aircraft\HTAI Cessna 152\HTAI Cessna 152.air") Then
                        My.Computer.FileSystem.CopyFile(txtPath_HTAI.Text & _
                                                        "\Aircraft\" & _
                                                        "HTAI Cessna 152\" & _
                                                        "HTAI Cessna 152.air", _
                                                        szAircraftFolder & _
                                                        "\BRALAVEL-AI_Cessna 152 (HTAI)\" & _
                                                        "HTAI Cessna 152.air", True)
                    ElseIf strError = "" Then
                        strError = """file HTAI Cessna 152\HTAI Cessna 152.air"""
                    End If
                    If strError = "" Then
                        ' MakeAircraftCfg returns "", "#" or a missing path, and any non-empty
                        ' result skips all later steps.
                        strError = MakeAircraftCfg _
                            ("HTAI Cessna 152", "BRALAVEL-AI_Cessna 152 (HTAI)")
                    End If
                    ' The 172 follows the same check-then-copy pattern: Model folder,
                    ' Model.wheel_pants folder, .air file, then aircraft.cfg.
                    If strError = "" And _
                            My.Computer.FileSystem.DirectoryExists( _
                            txtPath_HTAI.Text & _
                            "\Aircraft\HTAI Cessna 172 Skyhawk\Model") Then
                        My.Computer.FileSystem.CopyDirectory(txtPath_HTAI.Text & _
                                            "\Aircraft\" & _
                                            "HTAI Cessna 172 Skyhawk\Model", _
                                            szAircraftFolder & _
                                            "\BRALAVEL-AI_Cessna 172 (HTAI)\Model", _
                                                             True)
                    ElseIf strError = "" Then
                        strError = _
                            "folder ""HTAI Cessna 172 Skyhawk\Model"""
                    End If
                    If strError = "" And _
                            My.Computer.FileSystem.DirectoryExists( _
                            txtPath_HTAI.Text & _
                            "\Aircraft\HTAI Cessna 172 Skyhawk\Model.wheel_pants") Then
                        My.Computer.FileSystem.CopyDirectory(txtPath_HTAI.Text & _
                                           "\Aircraft\HTAI Cessna 172 Skyhawk" & _
                                           "\Model.wheel_pants", _
                                           szAircraftFolder & _
                                           "\BRALAVEL-AI_Cessna 172 (HTAI)\" & _
                                           "Model.wheel_pants", True)
                    ElseIf strError = "" Then
                        strError = _
                            "folder ""HTAI Cessna 172 Skyhawk\Model.wheel_pants"""
                    End If


                    If strError = "" And My.Computer.FileSystem.FileExists( _
                                        txtPath_HTAI.Text & _
                                        "\Aircraft\HTAI Cessna 172 Skyhawk\" & _
                                        "HTAI Cessna 172 Skyhawk.air") Then
                        My.Computer.FileSystem.CopyFile(txtPath_HTAI.Text & _
                                "\Aircraft\" & _
                                "HTAI Cessna 172 Skyhawk\" & _
                                "HTAI Cessna 172 Skyhawk.air", _
                                szAircraftFolder & _
                                "\BRALAVEL-AI_Cessna 172 (HTAI)\" & _
                                "HTAI Cessna 152.air", True)
                    ElseIf strError = "" Then
                        strError = _
                            "file ""HTAI Cessna 172 Skyhawk\" & _
                            "HTAI Cessna 172 Skyhawk.air"""
                    End If
                    If strError = "" Then
                        strError = MakeAircraftCfg _
                            ("HTAI Cessna 172 Skyhawk", "BRALAVEL-AI_Cessna 172 (HTAI)")
                    End If
                    If strError = "" Then
                        ' From here on, errors concern traffic files, so the final message names
                        ' the Traffic Files folder.
                        fHTAI = False
                    End If
                    ' The tng file replaces the plain HTAI traffic file instead of adding to it,
                    ' so exactly one of the two is copied.
                    If strError = "" And chkTNG.Checked Then
                        strFileName = "Traffic_BRALAVEL (VFC-HTAI)_tng_" & _
                            szFSVersion & ".bgl"
                        If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                             strFileName) Then
                            My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                            strFileName, _
                                                            "scenery/" & strFileName, True)
                        Else
                            strError = "(VFC-HTAI)_tng"
                        End If
                    ElseIf strError = "" Then
                        strFileName = "Traffic_BRALAVEL (VFC-HTAI)_" & _
                            szFSVersion & ".bgl"
                        If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                             strFileName) Then
                            My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                            strFileName, _
                                                            "scenery/" & strFileName, True)
                        Else
                            strError = "(VFC-HTAI)"
                        End If
                    End If
                ElseIf strError = "" And chkTNG.Checked Then
                    strFileName = "Traffic_BRALAVEL (VFC)_tng_" & _
                        szFSVersion & ".bgl"
                    If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                         strFileName) Then
                        My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                        strFileName, _
                                                        "scenery/" & strFileName, True)
                    Else
                        strError = "(VFC)_tng"
                    End If
                ElseIf strError = "" Then
                    strFileName = "Traffic_BRALAVEL (VFC)_" & _
                        szFSVersion & ".bgl"
                    If My.Computer.FileSystem.FileExists("Traffic Files/" & _
                                                         strFileName) Then
                        My.Computer.FileSystem.CopyFile("Traffic Files/" & _
                                                        strFileName, _
                                                        "scenery/" & strFileName, True)
                    Else
                        strError = "(VFC)"
                    End If
                End If
            End If
            ' The success message appears only when every chosen step succeeded. "#" means
            ' MakeAircraftCfg already showed its own message.
            If strError = "" Then
                MsgBox("Your BRALAVEL Custom AI traffic files have been " & _
                       "successfully reconfigured.")
            ElseIf strError <> "#" Then
                If fHTAI Then
                    ' For example, a strError of folder "HTAI Cessna 152\Model" yields "The folder
                    ' "HTAI Cessna 152\Model" is missing from the HTAI Models Cessna Single-Props
                    ' "Aircraft" folder."
                    strError = strError & " is missing from " & _
                        "the HTAI Models Cessna Single-Props" & _
                        " ""Aircraft"""
                Else
                    ' strError holds the middle of the file name. For example, "(VFC-HTAI)_tng"
                    ' with FSX gives "Traffic_BRALAVEL (VFC-HTAI)_tng_FSX.bgl".
                    strError = "file ""Traffic_BRALAVEL " & strError & "_" & _
                        szFSVersion & ".bgl"" is missing from " & _
                        "the BRALAVEL (2007) ""Traffic Files"""
                End If
                ' Both branches end their text with a folder name, so the trailing "folder."
                ' completes the sentence.
                MsgBox("The " & strError & " " & _
                    "folder.  You should re-install BRALAVEL (2007) " & _
                    "Custom AI.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' End terminates the application at once, without closing the form normally.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        End
    End Sub

End Class
