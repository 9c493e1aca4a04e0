''' <summary>
''' Installs a bundle of flight-simulator AI traffic files, which sits in the current working
''' directory, into FS9 and/or FSX. Load checks that the bundle is complete and fills the two
''' simulator folders from the registry. Each Find button, text-box LostFocus and check-box click
''' writes a path into a text box, validates it, and then calls HandleEnables to recompute which
''' controls are enabled. The sz* fields hold the last path that was validated, so an unchanged path
''' is not checked twice, and the fInstalled_* flags record whether a folder already holds the setup
''' ini. Install copies the bundle and writes the ini, and Finish or Cancel deletes the bundle and
''' ends the process.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' The path to the top-level folder for FS9
    ''' </summary>
    ''' <remarks>Terminates filename without ""</remarks>
    Private szPath_FS9 As String = ""

    ''' <summary>
    ''' The path to the top-level folder for FSX
    ''' </summary>
    ''' <remarks>Terminates filename without ""</remarks>
    Private szPath_FSX As String = ""

    ''' <summary>
    ''' The path to the top-level folder for FS9 AI
    ''' </summary>
    ''' <remarks>Terminates filename without ""</remarks>
    Private szPath_AI_FS9 As String = ""

    ''' <summary>
    ''' The path to the top-level folder for FSX AI
    ''' </summary>
    ''' <remarks>Terminates filename without ""</remarks>
    Private szPath_AI_FSX As String = ""

    ''' <summary>
    ''' True if BRALAVEL installed for FS9
    ''' </summary>
    Private fInstalled_AI_FS9 As Boolean = False
    ''' <summary>
    ''' True if BRALAVEL installed for FSX
    ''' </summary>
    Private fInstalled_AI_FSX As Boolean = False

    ''' <summary>
    ''' If the bundle is incomplete, End terminates the process before the form is shown. A registry
    ''' path is kept only when the simulator's exe is found in it. GetRegItem strips a trailing
    ''' backslash so that "\FS9.exe" joins with a single separator. The sz* fields are not set here,
    ''' so the first LostFocus on a filled box checks the exe again.
    ''' </summary>
    Private Sub BRALAVELConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Check the AI files
        If ((CheckFiles() = False)) Then
            End
        End If

        ' Get FS9 path from registry and test

        txtPath_FS9.Text = GetRegItem("Microsoft\\Microsoft Games\\flight simulator\\9.0", "EXE Path", True)
        If Not ((My.Computer.FileSystem.FileExists(txtPath_FS9.Text & "\FS9.exe"))) Then
            txtPath_FS9.Text = ""
        End If

        ' Get FSX path from registry and test

        txtPath_FSX.Text = GetRegItem("Microsoft\\Microsoft Games\\flight simulator\\10.0", "SetupPath", True)
        If Not ((My.Computer.FileSystem.FileExists(txtPath_FSX.Text & "\FSX.exe"))) Then
            txtPath_FSX.Text = ""
        End If

        ' Handle enables
        HandleEnables()

        ' No box is checked at load, so Install would be off anyway. Finish is only turned on by a
        ' completed install.
        btnInstall.Enabled = False
        btnFinish.Enabled = False

    End Sub

    ''' <summary>
    ''' Paths are relative to the current working directory. The ElseIf chain stops at the first
    ''' missing item, so only one code (1 to 7, in table order) is reported. For example, with both
    ''' "FS9 Traffic Files" and "AIFPC" missing, only code 1 is shown.
    ''' </summary>
    Private Function CheckFiles() As Boolean
        Dim strCheck = ""

        If Not (My.Computer.FileSystem.DirectoryExists("FS9 Traffic Files")) Then
            strCheck = "1"
        ElseIf Not (My.Computer.FileSystem.DirectoryExists("FSX Traffic Files")) Then
            strCheck = "2"
        ElseIf Not (My.Computer.FileSystem.DirectoryExists("FlightPlans")) Then
            strCheck = "3"
        ElseIf Not (My.Computer.FileSystem.DirectoryExists("AIFPC")) Then
            strCheck = "4"
        ElseIf Not (My.Computer.FileSystem.DirectoryExists("AI Aircraft")) Then
            strCheck = "5"
        ElseIf Not (My.Computer.FileSystem.FileExists("BRALAVEL Custom AI Setup.exe")) Then
            strCheck = "6"
        ElseIf Not (My.Computer.FileSystem.FileExists("BRALAVEL (2007) Custom AI User Manual.pdf")) Then
            strCheck = "7"
        End If


        If Not (strCheck = "") Then
            MsgBox("Some of the files required for the installation of BRALAVEL (2007) Custom AI are missing. Either the downloaded installation file is corrupted or files have been removed from it or from the installation folder. (Error code: " & strCheck & ")" & vbCr & vbCr _
              & "Error   Missing File/Folder" & vbCr & _
              "  1   FS9 Traffic Files" & vbCr & _
              "  2   FSX Traffic Files" & vbCr & _
              "  3   FlightPlans" & vbCr & _
              "  4   AIFPC" & vbCr & _
              "  5   AI Aircraft" & vbCr & _
              "  6   BRALAVEL Custom AI setup.exe" & vbCr & _
              "  7   BRALAVEL (2007) Custom AI User Manual.pdf")
        End If

        ' True only when no item was missing.
        CheckFiles = (strCheck = "")
    End Function

    ''' <summary>
    ''' Returns a value from Software\&lt;key&gt; under LocalMachine, falling back to CurrentUser.
    ''' If neither opens, it tries once more with Wow6432Node inserted after "Software". An empty
    ''' item name turns the call into an existence test.
    ''' </summary>
    Private Function GetRegItem(ByVal strKey As String, ByVal strItem As String, _
                                ByVal fStrip As Boolean) As String
        Dim RK As Microsoft.Win32.RegistryKey
        Dim strIntermediate As String
        Dim strValue As String
        Dim strFullKey As String

        strValue = ""
        strIntermediate = ""
        Do
            strFullKey = "Software" & strIntermediate & "\\" & strKey


            ' Check the Local Machine
            RK = My.Computer.Registry.LocalMachine.OpenSubKey(strFullKey)
            If (RK Is Nothing) Then
                ' Failed - Check the Current User
                RK = My.Computer.Registry.CurrentUser.OpenSubKey(strFullKey)
            End If

            ' Leaves once a key is open or after the Wow6432Node pass, so there are at most two
            ' passes. The first pass with no key continues only because strIntermediate is still
            ' empty.
            If Not ((RK Is Nothing) And (strIntermediate = "")) Then Exit Do

            strIntermediate = "\\Wow6432Node"
        Loop
        If Not (RK Is Nothing) Then
            If Not (strItem = "") Then
                ' A missing value gives Nothing, which VB string comparison treats as "", so the
                ' strip below is skipped and Nothing is returned.
                strValue = RK.GetValue(strItem)
                If (fStrip And (strValue <> "")) Then
                    ' Removes one trailing backslash, e.g. "C:\FS9\" becomes "C:\FS9".
                    If Mid(strValue, Len(strValue), 1) = "\" Then strValue = Mid(strValue, 1, Len(strValue) - 1)
                End If
            Else
                ' Marker string meaning the key exists.
                strValue = "FOUND"
            End If

            RK.Close()

        Else
            strValue = ""
        End If

        GetRegItem = strValue

    End Function

    ''' <summary>
    ''' Runs only when the passed flag is True and the AI path is still empty, so a path already
    ''' typed or found is kept. It searches Addon Scenery recursively for the setup ini. One match
    ''' gives its folder, none gives a suggested default, and two or more leave the path empty and
    ''' ask the user to use Find. The path and flag reach the text box and the field through ByRef
    ''' write-back.
    ''' </summary>
    Private Sub GetAIFolder(ByRef strPath_AI As String, ByRef strPath_AI_old As String, _
      ByVal chkPath_AI As Boolean, ByRef flgInstalled_AI As Boolean, _
      ByVal strPath_FS As String, ByVal strFS As String)
        ' Handles the case when a check box has been clicked
        Dim pthBRALAVEL_AI As String
        Dim pthBRALAVEL_AI_ini As String

        If (chkPath_AI) Then
            If (strPath_FS = "") Then
                MsgBox(strFS & " has not yet neen located.  Please identify the " & strFS & " top-level folder using the " & strFS & " ""Find"" button.")
            ElseIf strPath_AI = "" Then
                pthBRALAVEL_AI = ""

                For Each pthBRALAVEL_AI_ini In My.Computer.FileSystem.GetFiles(strPath_FS & "\Addon Scenery", _
                  FileIO.SearchOption.SearchAllSubDirectories, "BRALAVEL Custom AI Setup.ini")
                    ' The first match is stored. A second match replaces it with the "#" sentinel
                    ' and stops the loop, so later matches are never read.
                    If pthBRALAVEL_AI = "" Then
                        pthBRALAVEL_AI = pthBRALAVEL_AI_ini
                    Else
                        pthBRALAVEL_AI = "#"
                        Exit For
                    End If
                Next
                If (pthBRALAVEL_AI = "#") Then
                    MsgBox("More than one instance of BRALAVEL Custom AI for " & strFS & " found.  Please locate the BRALAVEL Custom AI top-level folder using the ""Find"" button.")
                Else
                    ' Reached only when there is no duplicate. In the duplicate case the previous
                    ' flag value is left unchanged.
                    flgInstalled_AI = (Not (pthBRALAVEL_AI = ""))

                    If flgInstalled_AI Then
                        ' Cuts the file name off the match, ignoring case. For example,
                        ' "C:\FS9\Addon Scenery\BRALAVEL Custom AI\BRALAVEL Custom AI Setup.ini" gives
                        ' "C:\FS9\Addon Scenery\BRALAVEL Custom AI".
                        strPath_AI = Mid(pthBRALAVEL_AI, 1, InStr(LCase(pthBRALAVEL_AI), LCase(IO.Path.DirectorySeparatorChar & "BRALAVEL Custom AI Setup.ini")) - 1)
                    Else
                        ' The flag is False here, so the install prompt will not mention
                        ' overwriting.
                        strPath_AI = strPath_FS & "\Addon Scenery\BRALAVEL Custom AI"
                        MsgBox("BRALAVEL Custom AI for " & strFS & " not found.  The suggested installation folder is ""Addon Scenery\BRALAVEL Custom AI""")
                    End If
                    ' Recording the path as already checked keeps the later LostFocus
                    ' CheckAIFolder from warning that the suggested folder lacks the ini.
                    strPath_AI_old = strPath_AI
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The dialog opens at the current path. A cancelled dialog returns "", which FindFolder takes
    ''' as no change.
    ''' </summary>
    Private Function ChooseFolder(ByVal strPath As String) As String
        ' Handles the case when a "Find" button is clicked

        FolderBrowserDialog1.SelectedPath = strPath

        If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
            ChooseFolder = FolderBrowserDialog1.SelectedPath
        Else
            ChooseFolder = ""
        End If

    End Function
    Private Sub FindFolder(ByRef strPath As String)
        Dim str As String

        str = ChooseFolder(strPath)
        If (str <> "") Then strPath = str

    End Sub
    ''' <summary>
    ''' Acts only on a non-empty path that differs from the last one checked. The folder must
    ''' directly contain strFS &amp; ".exe". A failing path is cleared, and old becomes "", so
    ''' typing the same wrong path again is re-checked. Clearing also makes HandleEnables disable
    ''' that simulator's AI controls.
    ''' </summary>
    Private Sub CheckFSFolder(ByRef strPath_FS As String, ByRef strPath_FS_old As String, _
      ByVal strFS As String)
        ' Handles the case when a text box changes
        If ((strPath_FS <> "") And (strPath_FS <> strPath_FS_old)) Then
            If Not (My.Computer.FileSystem.FileExists(strPath_FS & "\" & strFS & ".exe")) Then
                strPath_FS = ""
                MsgBox("The selected folder does not contain " & strFS & ".  Please try again")
            End If
            strPath_FS_old = strPath_FS
        End If
    End Sub

    ''' <summary>
    ''' Unlike the simulator check, a folder without the ini is kept, since it may be a new install
    ''' target; the code only warns. The flag decides whether the install prompt mentions
    ''' overwriting.
    ''' </summary>
    Private Sub CheckAIFolder(ByRef strPath_AI As String, ByRef strPath_AI_old As String, _
      ByRef flgInstalled_AI As Boolean, ByVal strFS As String)
        ' Handles the case when a text box changes

        If ((strPath_AI <> "") And (strPath_AI <> strPath_AI_old)) Then
            flgInstalled_AI = My.Computer.FileSystem.FileExists(strPath_AI & "\BRALAVEL Custom AI Setup.ini")
            If Not (flgInstalled_AI) Then
                MsgBox("Please note, the selected folder does not contain BRALAVEL Custom AI.")
            End If
            strPath_AI_old = strPath_AI
        End If

    End Sub

    ''' <summary>
    ''' A simulator's AI controls are usable only while its top folder is set. A box whose AI path
    ''' is empty is unchecked.
    ''' </summary>
    Private Sub HandleEnables()

        ' Handles enables

        Dim flg As Boolean

        ' FS9
        flg = (txtPath_FS9.Text <> "")
        chkPath_AI_FS9.Enabled = flg
        txtPath_AI_FS9.Enabled = flg
        btnFind_AI_FS9.Enabled = flg

        ' FSX
        flg = (txtPath_FSX.Text <> "")
        chkPath_AI_FSX.Enabled = flg
        txtPath_AI_FSX.Enabled = flg
        btnFind_AI_FSX.Enabled = flg

        ' Reset checked items
        If (txtPath_AI_FS9.Text = "") Then chkPath_AI_FS9.Checked = False
        If (txtPath_AI_FSX.Text = "") Then chkPath_AI_FSX.Checked = False

        ' Install only when folder (file) exists
        btnInstall.Enabled = chkPath_AI_FS9.Checked And (txtPath_AI_FS9.Text <> "") _
          Or chkPath_AI_FSX.Checked And (txtPath_AI_FSX.Text <> "")
    End Sub

    Private Sub btnFind_FS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind_FS9.Click
        ' Passing the Text property ByRef makes VB copy the changed value back into the box. The
        ' order matters: CheckFSFolder may clear the text, and HandleEnables then reads the
        ' result.
        FindFolder(txtPath_FS9.Text)
        CheckFSFolder(txtPath_FS9.Text, szPath_FS9, "FS9")
        HandleEnables()
    End Sub

    ''' <summary>
    ''' Bound to LostFocus, not TextChanged, so validation runs when the user leaves the box rather
    ''' than on each keystroke.
    ''' </summary>
    Private Sub txtPath_FS9_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath_FS9.LostFocus
        CheckFSFolder(txtPath_FS9.Text, szPath_FS9, "FS9")
        HandleEnables()
    End Sub


    Private Sub btnFind_FSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind_FSX.Click
        ' Same as FS9, but the folder must contain FSX.exe.
        FindFolder(txtPath_FSX.Text)
        CheckFSFolder(txtPath_FSX.Text, szPath_FSX, "FSX")
        HandleEnables()
    End Sub

    Private Sub txtPath_FSX_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath_FSX.LostFocus
        CheckFSFolder(txtPath_FSX.Text, szPath_FSX, "FSX")
        HandleEnables()
    End Sub


    Private Sub chkPath_AI_FS9_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPath_AI_FS9.Click
        ' Example: if two ini files are found, the AI text stays empty and HandleEnables then
        ' unchecks the box.
        GetAIFolder(txtPath_AI_FS9.Text, szPath_AI_FS9, chkPath_AI_FS9.Enabled, fInstalled_AI_FS9, txtPath_FS9.Text, "FS9")
        HandleEnables()
    End Sub

    Private Sub btnFind_AI_FS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind_AI_FS9.Click
        ' A cancelled dialog leaves the text equal to szPath_AI_FS9, so CheckAIFolder does
        ' nothing.
        FindFolder(txtPath_AI_FS9.Text)
        CheckAIFolder(txtPath_AI_FS9.Text, szPath_AI_FS9, fInstalled_AI_FS9, "FS9")
        HandleEnables()
    End Sub

    Private Sub txtPath_AI_FS9_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath_AI_FS9.LostFocus
        CheckAIFolder(txtPath_AI_FS9.Text, szPath_AI_FS9, fInstalled_AI_FS9, "FS9")
        HandleEnables()
    End Sub


    Private Sub chkPath_AI_FSX_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPath_AI_FSX.Click
        ' Same as FS9, searching under the FSX top folder.
        GetAIFolder(txtPath_AI_FSX.Text, szPath_AI_FSX, chkPath_AI_FSX.Enabled, fInstalled_AI_FSX, txtPath_FSX.Text, "FSX")
        HandleEnables()
    End Sub

    Private Sub btnFind_AI_FSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind_AI_FSX.Click
        ' Same as FS9, for the FSX AI folder.
        FindFolder(txtPath_AI_FSX.Text)
        CheckAIFolder(txtPath_AI_FSX.Text, szPath_AI_FSX, fInstalled_AI_FSX, "FSX")
        HandleEnables()
    End Sub

    Private Sub txtPath_AI_FSX_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPath_AI_FSX.LostFocus
        CheckAIFolder(txtPath_AI_FSX.Text, szPath_AI_FSX, fInstalled_AI_FSX, "FSX")
        HandleEnables()
    End Sub

    ''' <summary>
    ''' Probes write access by creating and then deleting a test folder under the AI path.
    ''' Returns False, after the message, when either step fails.
    ''' </summary>
    Private Function CheckPrivileges(ByVal strPath_TopFolder As String) As Boolean
        ' If a test folder is already there, creation is skipped and only the delete tests write
        ' access. CreateDirectory also creates a missing AI folder, which remains after the test
        ' folder is removed.
        If Not (My.Computer.FileSystem.DirectoryExists(strPath_TopFolder & "\BRALAVEL Install Test")) Then

            Try
                ' Try to create a folder.
                My.Computer.FileSystem.CreateDirectory(strPath_TopFolder & "\BRALAVEL Install Test")
            Catch exc As System.Exception
                MsgBox("You do not have sufficient privileges to run this installer.  Please log on as administrator and try again" & vbCrLf & _
                  "The text of the system error message follows:" & vbCrLf & _
                  exc.Message)
                Return False
            End Try
        End If

        Try
            My.Computer.FileSystem.DeleteDirectory(strPath_TopFolder & "\BRALAVEL Install Test", FileIO.DeleteDirectoryOption.DeleteAllContents)

        Catch exc As System.Exception
            MsgBox("You do not have sufficient privileges to run this installer.  Please log on as administrator and try again" & vbCrLf & _
              "The text of the system error message follows:" & vbCrLf & _
              exc.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Source names are relative to the current directory, so that directory must still be the
    ''' bundle folder. A "No" answer or a failed probe changes nothing and leaves Finish disabled.
    ''' </summary>
    Private Sub InstallAIFiles(ByVal strPath_FS As String, ByVal strPath_AI As String, _
      ByVal flgInstalled_AI As Boolean, ByVal strPath_Aircraft As String, ByVal strFS As String)
        Dim str1 As String
        Dim strCWD As String
        Dim strIniWrite As String

        str1 = "Please confirm that BRALAVEL Custom AI for " & strFS & " is to be installed to the folder """ & _
          strPath_AI & """"
        If (flgInstalled_AI) Then
            str1 = str1 & " and that the earlier version of BRALAVEL Custom AI is to be overwritten."
        End If
        If (MsgBox(str1, vbYesNo) = vbYes) Then
            If Not CheckPrivileges(strPath_AI) Then Exit Sub

            ' Install the files

            ' First copy the Aircraft folder.
            My.Computer.FileSystem.CopyDirectory("AI Aircraft", strPath_Aircraft, True)

            ' Next create or update the AI folder and its contents
            If (My.Computer.FileSystem.DirectoryExists(strPath_AI & "\FlightPlans")) Then _
              My.Computer.FileSystem.DeleteDirectory(strPath_AI & "\FlightPlans", FileIO.DeleteDirectoryOption.DeleteAllContents)
            ' Deleting first means files from an earlier install that are not in the bundle do not
            ' remain; CopyDirectory alone would merge.
            My.Computer.FileSystem.CopyDirectory("FlightPlans", strPath_AI & "\FlightPlans", True)

            If (My.Computer.FileSystem.DirectoryExists(strPath_AI & "\AIFPC")) Then _
              My.Computer.FileSystem.DeleteDirectory(strPath_AI & "\AIFPC", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.CopyDirectory("AIFPC", strPath_AI & "\AIFPC", True)

            If (My.Computer.FileSystem.DirectoryExists(strPath_AI & "\Traffic Files")) Then _
              My.Computer.FileSystem.DeleteDirectory(strPath_AI & "\Traffic Files", FileIO.DeleteDirectoryOption.DeleteAllContents)
            ' The simulator-specific source is renamed on copy, e.g. "FSX Traffic Files" becomes
            ' "Traffic Files".
            My.Computer.FileSystem.CopyDirectory(strFS & " Traffic Files", strPath_AI & "\Traffic Files", True)

            ' Update remaining installation files
            My.Computer.FileSystem.CopyFile("BRALAVEL (2007) Custom AI User Manual.pdf", strPath_AI & "\BRALAVEL (2007) Custom AI User Manual.pdf", True)
            My.Computer.FileSystem.CopyFile("BRALAVEL Custom AI Setup.exe", strPath_AI & "\BRALAVEL Custom AI Setup.exe", True)

            ' Write the user settings
            strIniWrite = "AircraftFolder=" & strPath_Aircraft & vbCrLf & "FSVersion=" & strFS
            ' Overwrites any old ini. For FSX it gives
            ' "AircraftFolder=C:\FSX\SimObjects\Airplanes" and "FSVersion=FSX" on two lines. Its
            ' presence is what CheckAIFolder and GetAIFolder later detect as installed.
            My.Computer.FileSystem.WriteAllText(strPath_AI & "\BRALAVEL Custom AI Setup.ini", strIniWrite, False)
            MsgBox("BRALAVEL Custom AI for " & strFS & " has been installed.  You will now be routed to the setup tool.")

            ' The working directory is switched so the setup tool starts in the AI folder. Shell
            ' returns without waiting, and the old directory is restored at once so the next
            ' install and Finish still resolve bundle paths.
            strCWD = My.Computer.FileSystem.CurrentDirectory
            My.Computer.FileSystem.CurrentDirectory = strPath_AI
            Shell("""" & strPath_AI & "\BRALAVEL Custom AI Setup.exe""", AppWinStyle.NormalFocus)
            My.Computer.FileSystem.CurrentDirectory = strCWD

            ' Enable the "Finish" button
            btnFinish.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Both simulators can be installed in turn, each with its own confirmation. Aircraft go to
    ''' "\Aircraft" for FS9 and to "\SimObjects\Airplanes" for FSX.
    ''' </summary>
    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        ' Install the AI files.

        If (chkPath_AI_FS9.Checked) Then InstallAIFiles(txtPath_FS9.Text, txtPath_AI_FS9.Text, _
            fInstalled_AI_FS9, txtPath_FS9.Text & "\Aircraft", "FS9")

        If (chkPath_AI_FSX.Checked) Then InstallAIFiles(txtPath_FSX.Text, txtPath_AI_FSX.Text, _
            fInstalled_AI_FSX, txtPath_FSX.Text & "\SimObjects\Airplanes", "FSX")

    End Sub

    ''' <summary>
    ''' Cancel and Finish share this handler, so Cancel also removes the bundle. Whether the bundle
    ''' is deleted depends only on the FS9 Traffic Files folder being present. End then terminates
    ''' the process at once.
    ''' </summary>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click, btnFinish.Click

        ' At end remove the installation folders and files and the readme, if present.
        If (My.Computer.FileSystem.DirectoryExists("FS9 Traffic Files")) Then
            My.Computer.FileSystem.DeleteDirectory("FS9 Traffic Files", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.DeleteDirectory("FSX Traffic Files", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.DeleteDirectory("FlightPlans", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.DeleteDirectory("AIFPC", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.DeleteDirectory("AI Aircraft", FileIO.DeleteDirectoryOption.DeleteAllContents)
            My.Computer.FileSystem.DeleteFile("BRALAVEL (2007) Custom AI User Manual.pdf")
            My.Computer.FileSystem.DeleteFile("BRALAVEL Custom AI Setup.exe")
        End If

        If (My.Computer.FileSystem.FileExists("BRALAVEL (2007) Custom AI Readme.txt")) Then
            My.Computer.FileSystem.DeleteFile("BRALAVEL (2007) Custom AI Readme.txt")
        End If

        ' Quit
        End

    End Sub

    Private Sub txtPath_BRALAVEL_FSX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtPath_AI_FSX.TextChanged

    End Sub
End Class
