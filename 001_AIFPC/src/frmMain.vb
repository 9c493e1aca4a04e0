' Builds a binary AI traffic BGL for FSX or FS9 from three text files (flightplans, aircraft and
' airports), and can also turn such a BGL back into those three text files. A compile runs
' CompileAirport, CompileAircraft, CompileFP and one CompileSectors pass, in that order. Each step
' fills global index and record arrays and moves g_iTraf, the running byte offset, forward, so the
' next step knows where its own index begins. SaveFile then writes the headers and every section
' in that same order, so each stored file pointer lands on its record. ReadBGLFile follows the
' stored index pointers the other way and writes text in the layout CompileFP parses. Options and
' recent output folders are kept in AIFPC.INI through g_sINI.
Imports System.IO
Imports System.Runtime.InteropServices

Public Class frmMain

#Region "Global variables"
    ''' <summary>
    ''' Startup folder with a trailing backslash. AIFPC.INI and FS9CHG.txt are looked up here, and
    ''' it is the fallback folder for the output browser.
    ''' </summary>
    Public g_sAppPath As String
    ''' <summary>
    ''' Full path of the selected input. With a multiple selection it holds the first file of
    ''' g_aFP_File, and its extension alone decides whether the form offers compiling or reading a
    ''' BGL back.
    ''' </summary>
    Public g_sFP_File As String = ""
    ''' <summary>
    ''' Every path from a multiple selection. It is only read when bMulti is True, and is otherwise
    ''' left from an earlier selection.
    ''' </summary>
    Public g_aFP_File() As String
    ''' <summary>
    ''' Output name built in DoCompileFP from the flightplan name, such as "Traffic_XYZ.bgl".
    ''' SaveFile may add an _FS9 or _FSX suffix to it.
    ''' </summary>
    Public g_sBGL_File As String
    Public g_iAirportCount As Integer
    Public g_iAircraftCount As Integer
    ''' <summary>
    ''' Number of "AC#" lines read by CompileFP. The negative plan numbers are derived from it, both
    ''' in CompileFP and in the sector passes, so both must see the same count.
    ''' </summary>
    Public g_iFPCount As Integer
    ''' <summary>
    ''' Legs of the plan being built, used as the write position into g_FPLegFSX or g_FPLegFS9.
    ''' </summary>
    Public g_iLegCount As Integer
    Public g_iTotalLeg As Integer
    ''' <summary>
    ''' Running byte offset into the output file. After each compile step it points just past that
    ''' step's last record, and the next index starts there. After CompileFP it is the start of the
    ''' sector index that SaveFile records in the traffic header.
    ''' </summary>
    Public g_iTraf As Integer

    ''' <summary>
    ''' Airport index entries. After CompileAirport they are in the same sorted order as
    ''' g_AirportDatabase, so entry i points at record i.
    ''' </summary>
    Public g_AirportIndex() As structAirport_Index_Entry
    Public g_AirportDatabase() As structAirport_Database_Record
    Public g_BGLHeader As structBGLHeader
    Public g_TrafficHeader As structTraffic_File_Header
    Public g_AircraftIndex() As structAircraft_Index_Entry
    Public g_AircraftDatabase() As structAircraft_Database_Record
    ''' <summary>
    ''' One entry per flightplan, holding its negative plan number and its file pointer. Entry i
    ''' belongs to lstFPs(i) and to g_FPDatabaseFSX(i) or g_FPDatabaseFS9(i).
    ''' </summary>
    Public g_FPIndex() As structFlightplan_Index_Entry
    Public g_FPDatabaseFSX() As structFlightplan_Database_RecordFSX
    Public g_FPDatabaseFS9() As structFlightplan_Database_RecordFS9
    ''' <summary>
    ''' Leg array for the plan currently being compiled. It is reallocated for every plan, and the
    ''' record then keeps a reference to it.
    ''' </summary>
    Public g_FPLegFSX() As structFlightLeg_FSX
    Public g_FPLegFS9() As structFlightLeg_FS9
    Public g_SectorCrossFSX() As structSector_CrossingFSX
    ''' <summary>
    ''' Sector grid with inclusive bounds, so it has EW_SECTORS + 1 columns and NS_SECTORS + 1 rows.
    ''' Each cell holds a list of plan crossings.
    ''' </summary>
    Public g_SectorDatabaseFSX(EW_SECTORS, NS_SECTORS) As structTraffic_Sector_DatabaseFSX
    Public g_SectorCrossFS9() As structSector_CrossingFSX
    Public g_SectorDatabaseFS9(EW_SECTORS, NS_SECTORS) As structTraffic_Sector_DatabaseFS9
    ''' <summary>
    ''' Index entries for non-empty sectors only, in row-major order (north-south outer, east-west
    ''' inner), which is the order SaveFile writes the sector records in.
    ''' </summary>
    Public g_SectorIndex() As structTraffic_Sector_Index_Entry
    ''' <summary>
    ''' Parsed plans in file order. Position i matches g_FPIndex(i), and the sector passes use it to
    ''' rebuild the same plan number.
    ''' </summary>
    Public lstFPs As New List(Of FlightPlan)
    ''' <summary>
    ''' Plan currently being built in CompileFP before it is added to lstFPs.
    ''' </summary>
    Public FPs As FlightPlan

    Public g_sINI As IniFileReader

    Public g_sFSXPath As String
    Public g_sFS9Path As String
    ''' <summary>
    ''' Text of the last compile failure. Every compile function sets it before returning False, and
    ''' DoCompileFP shows it.
    ''' </summary>
    Public g_sError As String = ""
    ''' <summary>
    ''' When True, SaveFile adds _FS9 or _FSX before ".bgl". It is stored in the INI as SaveWithExt.
    ''' </summary>
    Private bFSXExt As Boolean = False

    ''' <summary>
    ''' True when the open dialog returned more than one file. Compiling, reading back and checking
    ''' then loop over g_aFP_File.
    ''' </summary>
    Private bMulti As Boolean = False

    ''' <summary>
    ''' Lines of FS9CHG.txt keyed by their trimmed first field, which is the old ICAO code. Fields 1
    ''' to 4 of a line supply the replacement ICAO, latitude, longitude and altitude.
    ''' </summary>
    Private HashChg As New Hashtable
    ''' <summary>
    ''' False once FS9CHG.txt is missing. This keeps chkAP disabled even when later code would
    ''' otherwise turn it back on.
    ''' </summary>
    Private bchkAP As Boolean = True

#End Region

#Region "Form handlers"

    ''' <summary>
    ''' Closing the window stores the options and recent outputs in the INI.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveSettings()
    End Sub

    ''' <summary>
    ''' Reads the simulator folders and INI options, loads the airport change table, and shows the
    ''' donation form once per calendar year.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Places the progress bar at the bottom-right corner of the window.
        tsProgress.Left = Me.Width - tsProgress.Width
        tsProgress.Top = Me.Height - tsProgress.Height
        g_sFSXPath = modFunctions.GetFSXPath
        g_sFS9Path = modFunctions.GetFS9Path
        ' A simulator path that was not found leaves its menu entry disabled, so it cannot be
        ' chosen as the output folder.
        If g_sFSXPath = "" Then mnuFSXPath.Enabled = False
        If g_sFS9Path = "" Then mnuFS9Path.Enabled = False
        g_sAppPath = Application.StartupPath & "\"
        g_sINI = New IniFileReader(g_sAppPath & "AIFPC.INI")
        txtOut.Text = g_sINI.GetIniValue("output", "lastoutput", "")
        ' The INI holds text such as "True" or "False", which is converted to Boolean here.
        ' SaveSettings writes it back with CStr, so the two forms match.
        bFSXExt = g_sINI.GetIniValue("OPTIONS", "SaveWithExt", "FALSE")
        mnuAddFSX.Checked = bFSXExt
        ' If both fsxpath and fs9path are True, the FS9 folder wins because it is assigned last.
        If g_sINI.GetIniValue("OPTIONS", "fsxpath", "FALSE") Then
            mnuFSXPath.Checked = True
            txtOut.Text = g_sFSXPath
        End If
        If g_sINI.GetIniValue("OPTIONS", "fs9path", "FALSE") Then
            mnuFS9Path.Checked = True
            txtOut.Text = g_sFS9Path
        End If
        If g_sINI.GetIniValue("OPTIONS", "custompath", "FALSE") Then mnuCustomPath.Checked = True
        ' Only output0 to output4 are reloaded, even though SaveSettings writes one key for every
        ' item in the list.
        For i = 0 To 4
            If g_sINI.GetIniValue("OPTIONS", "output" & CStr(i), "") <> "" Then
                txtOut.Items.Add(g_sINI.GetIniValue("OPTIONS", "output" & CStr(i), ""))
            End If
        Next
        ' The replacement table is optional. Without it, airport renaming is switched off for the
        ' whole session.
        If File.Exists(g_sAppPath & "FS9CHG.txt") Then
            Dim str As StreamReader = New StreamReader(g_sAppPath & "FS9CHG.txt")
            Dim sData As String
            Dim sArray() As String
            'Read contents of the file into a string
            Do
                sData = str.ReadLine()
                sArray = sData.Split(",".ToCharArray)
                ' The key is the first field. The value is the whole line, which CompileAirport
                ' and CompileFP split again on commas.
                HashChg.Add(sArray(0).Trim, sData)
            Loop Until str.EndOfStream
            str.Close()
        Else
            ' Keeps rbFSX_Click and OpenFile from enabling or checking the airport-change option.
            bchkAP = False
            chkAP.Checked = False
            chkAP.Enabled = False
            chkAP.Text = "FS9CHG file not found!"
        End If
        ' Shown when the flag was never set, or when the stored date is from another year. The
        ' date is then stamped, so it appears at most once a year.
        If My.Settings.Donation = False Or Not My.Settings.ShowDate.Year = Now.Year Then
            frmDonation.ShowDialog()
            frmDonation.Close()
            My.Settings.Donation = True
            My.Settings.ShowDate = Now
            My.Settings.Save()
        End If
    End Sub

#End Region

#Region "Button clicks"

    ''' <summary>
    ''' Starts the folder browser at the current output folder if it exists, and otherwise at the
    ''' program folder.
    ''' </summary>
    Private Sub cmdOutput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOutput.Click
        Dim fb As New FolderBrowserDialog
        If txtOut.Text = "" Then
            fb.SelectedPath = g_sAppPath 'output the BGL and Text file to the same folder as this program
        Else
            If Directory.Exists(txtOut.Text) Then fb.SelectedPath = txtOut.Text Else fb.SelectedPath = g_sAppPath
        End If

        If fb.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtOut.Text = fb.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick flightplan text files or traffic BGLs, then switches the form into
    ''' compile mode or read-back mode.
    ''' </summary>
    Private Sub OpenFile()
        Dim dlgOpen As New OpenFileDialog
        dlgOpen.Multiselect = True
        dlgOpen.Filter = "Flightplan files (flightplans*.txt)|flightplans*.txt|Traffic files (traffic*.bgl)|traffic*.bgl"
        If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
            'Check for multiselected files
            If dlgOpen.FileNames.Length > 1 Then
                bMulti = True
                g_aFP_File = dlgOpen.FileNames
                g_sFP_File = g_aFP_File(0)
            Else
                g_sFP_File = dlgOpen.FileName
                bMulti = False
            End If
            ' A ".txt" input enables compiling and its options. A ".bgl" input enables only
            ' reading back. Both checks are case-sensitive.
            If g_sFP_File.EndsWith(".txt") Then
                btnDecompile.Enabled = False
                btnCompile.Enabled = True
                chkFSXDays.Enabled = True
                If bchkAP Then chkAP.Enabled = True
                GroupBox1.Enabled = True
            End If
            If g_sFP_File.EndsWith(".bgl") Then
                btnDecompile.Enabled = True
                btnCompile.Enabled = False
                chkFSXDays.Enabled = False
                chkAP.Enabled = False
                GroupBox1.Enabled = False
            End If
            ' The text box shows only the file name. The full path stays in g_sFP_File.
            txtFile.Text = g_sFP_File.Substring(g_sFP_File.LastIndexOf(Path.DirectorySeparatorChar) + 1)
        End If
    End Sub

    Private Sub cmdTrafficFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTrafficFile.Click
        OpenFile()
    End Sub

#End Region

#Region "Compiling routines"

    ''' <summary>
    ''' Reads the airports file into hAirportHash (ICAO to coordinates), builds the airport index
    ''' and database arrays, sorts both by a reversed-ICAO key, and sets their file pointers. It
    ''' leaves g_iTraf at the first byte after the airport records. It returns False with g_sError
    ''' set on a bad line, an ICAO longer than 4 characters, or an empty file.
    ''' </summary>
    Private Function CompileAirport(ByVal sPad As String, sAirport As String) As Boolean
        Dim str As New StreamReader(sPad & sAirport)
        Dim i As Integer = 0
        ' Reset here so that each file in a multiple compile starts with an empty airport set.
        g_iAirportCount = 0
        hAirportHash = New Hashtable
        Dim bDups As Boolean = False
        Dim bReplaced As Boolean = False
        Dim sData As String

        Do While Not str.EndOfStream
            Try
                'Read contents of airports file into a string
                sData = ""
                sData = str.ReadLine
                ' Every space is removed before splitting, so "KJFK, N40* 38.39'" becomes
                ' "KJFK,N40*38.39'" for the coordinate parser.
                sData = sData.Replace(" ", "")
                Dim sArray() As String = sData.Split(",".ToCharArray)
                ' A line needs at least 4 fields: ICAO, latitude, longitude and altitude. Lines
                ' starting with ";" or "//" are comments, and shorter lines are skipped without a
                ' message.
                If sArray.GetLength(0) >= 4 And Not sArray(0).StartsWith(";") And Not sArray(0).StartsWith("//") Then
                    ' Only the upper length is checked here. A code shorter than 3 characters
                    ' fails later, when ch(2) is read, and is reported as a bad airport.
                    If sArray(0).Length > 4 Then
                        g_sError = sAirport & ": Length of ICAO must be 3 or 4 characters!"
                        str.Close()
                        Return False
                    End If
                    bReplaced = False
                    'If given a found flag check the changed airports for ICAO and replace with new one
                    If chkAP.Checked Then
                        Dim sAP As String = HashChg.Item(sArray(0).Trim(" "))
                        If sAP IsNot Nothing Then
                            Dim sAPArr() As String = sAP.Split(",".ToCharArray)
                            sArray(0) = sAPArr(1)
                            sArray(1) = sAPArr(2)
                            sArray(2) = sAPArr(3)
                            sArray(3) = sAPArr(4)
                            bReplaced = True
                        End If

                    End If
                    Dim struct As New structAirports
                    struct.ICAO = sArray(0).Trim
                    struct.sLat = sArray(1)
                    struct.sLon = sArray(2)
                    ' Val reads the leading number and ignores any following text, so "13ft" gives
                    ' 13 and an empty field gives 0.
                    struct.sAlt = Val(sArray(3)).ToString
                    struct.LatLon = SplitLatLon(sArray(1), sArray(2))
                    ' A repeated key throws ArgumentException, and the first airport with that
                    ' code is kept. A clash caused by a replacement is skipped silently. Only
                    ' clashes from the file itself are reported and counted.
                    Try
                        hAirportHash.Add(sArray(0).Trim, struct)
                    Catch ex As ArgumentException
                        If Not bReplaced Then
                            Message("Duplicate airport in airport file: " & sArray(0) & vbCrLf)
                            bDups = True
                        End If
                        bReplaced = False
                        Continue Do
                    Catch ex2 As Exception
                        g_sError = ex2.Message & vbCrLf & "Check line " & sData
                        str.Close()
                        Return False
                    End Try
                    ' Counts only airports that entered the hash, so duplicates do not enlarge the
                    ' arrays.
                    g_iAirportCount += 1
                End If
            Catch ex As Exception
                g_sError = ex.Message & vbCrLf & "Check line " & sData
                str.Close()
                Return False
            End Try
        Loop

        str.Close()
        ' The upper bound g_iAirportCount gives one slot more than there are airports. Only
        ' positions 0 to count-1 are filled, sorted and written.
        ReDim g_AirportIndex(g_iAirportCount)
        ReDim g_AirportDatabase(g_iAirportCount)
        'For each Airport in the hash write to index and database
        For Each Airport As structAirports In hAirportHash.Values
            Try
                With Airport
                    Dim ch() As Char = .ICAO.ToCharArray
                    g_AirportIndex(i).ICAO1 = ch(0)
                    g_AirportIndex(i).ICAO2 = ch(1)
                    g_AirportIndex(i).ICAO3 = ch(2)
                    ' A 3-letter code leaves the fourth character empty in both the index and the
                    ' database.
                    If ch.GetLength(0) = 4 Then g_AirportIndex(i).ICAO4 = ch(3) Else g_AirportIndex(i).ICAO4 = ""
                    g_AirportDatabase(i).ICAO1 = ch(0)
                    g_AirportDatabase(i).ICAO2 = ch(1)
                    g_AirportDatabase(i).ICAO3 = ch(2)
                    If ch.GetLength(0) = 4 Then g_AirportDatabase(i).ICAO4 = ch(3) Else g_AirportDatabase(i).ICAO4 = ""
                    ' Converts the elevation from feet to metres and rounds half up. Fix truncates
                    ' after 0.5 is added.
                    g_AirportDatabase(i).Elevation = Fix(CSng(CDbl(.sAlt) / FEET_PER_METRE) + 0.5)
                    g_AirportDatabase(i).LatLong = LatLonToPseudo(Airport)
                    i += 1
                End With
            Catch ex As Exception
                g_sError = ex.Message & vbCrLf & "Check airport " & Airport.ICAO
                Return False
            End Try
        Next
        If bDups Then MsgBox("Duplicate airports were found!" & vbCrLf & "Duplicates will be skipped.", MsgBoxStyle.Exclamation, Text)
        'Sort the airports indexes
        tsMess.Text = "Sorting Airport data"
        StatusStrip1.Refresh()
        Message(vbCrLf & "Airport count in file: " & g_iAirportCount)
        Application.DoEvents()
        ' Both arrays are sorted with the same key, the ICAO characters in reverse order, with "!"
        ' standing in for the missing fourth character of a 3-letter code. For example, "KJFK"
        ' gives "KFJK" and "ABC" gives "!CBA". Because the keys are identical, index entry i and
        ' record i describe the same airport after sorting, which the file pointers below depend
        ' on.
        Dim oSort As New SortedList
        Dim oAirIndex As structAirport_Index_Entry
        Dim oAirData As structAirport_Database_Record
        Dim sIndex As String
        oSort.Clear()
        ' Checked only after the hash loop, so an empty file is reported as "No airports found".
        If g_iAirportCount = 0 Then
            g_sError = "No airports found in " & sAirport
            Return False
        End If

        For i = 0 To g_iAirportCount - 1
            If g_AirportIndex(i).ICAO4 = "" Then
                sIndex = "!" & g_AirportIndex(i).ICAO3 & g_AirportIndex(i).ICAO2 & g_AirportIndex(i).ICAO1
            Else
                sIndex = g_AirportIndex(i).ICAO4 & g_AirportIndex(i).ICAO3 & g_AirportIndex(i).ICAO2 & g_AirportIndex(i).ICAO1
            End If
            oSort.Add(sIndex, g_AirportIndex(i))
        Next
        i = 0
        For Each oAirIndex In oSort.Values
            g_AirportIndex(i) = oAirIndex
            i += 1
        Next

        oSort.Clear()
        i = 0
        'Sort the airport database
        For i = 0 To g_iAirportCount - 1
            If g_AirportDatabase(i).ICAO4 = "" Then
                sIndex = "!" & g_AirportDatabase(i).ICAO3 & g_AirportDatabase(i).ICAO2 & g_AirportDatabase(i).ICAO1
            Else
                sIndex = g_AirportDatabase(i).ICAO4 & g_AirportDatabase(i).ICAO3 & g_AirportDatabase(i).ICAO2 & g_AirportDatabase(i).ICAO1
            End If
            oSort.Add(sIndex, g_AirportDatabase(i))
        Next
        i = 0
        For Each oAirData In oSort.Values
            g_AirportDatabase(i) = oAirData
            i += 1
        Next

        ' Record i starts after the 168 bytes counted before the traffic header, the traffic
        ' header itself, the whole index, and i earlier records. For example, with 3 airports,
        ' record 2 starts at 168 + header + 3 index entries + 2 records.
        For i = 0 To g_iAirportCount - 1
            g_AirportIndex(i).FilePointer = 168 + Marshal.SizeOf(g_TrafficHeader) + Marshal.SizeOf(g_AirportIndex(0)) * g_iAirportCount + Marshal.SizeOf(g_AirportDatabase(0)) * i
        Next
        ' Marks the first byte after the last airport record, where the aircraft index begins.
        g_iTraf = 168 + Marshal.SizeOf(g_TrafficHeader) + Marshal.SizeOf(g_AirportIndex(0)) * g_iAirportCount + Marshal.SizeOf(g_AirportDatabase(0)) * g_iAirportCount
        Return True
    End Function

    ''' <summary>
    ''' Reads "AC#n,speed,name" lines and sorts them by n. It fills the aircraft index and records,
    ''' and fills hAircraftHash for the speed lookups in CompileFP and the sector passes. It then
    ''' chains the variable-length records with file pointers and moves g_iTraf past them. A
    ''' repeated number, a line without exactly 3 fields, or an empty file returns False.
    ''' </summary>
    Private Function CompileAircraft(ByVal sPad As String, sAircraft As String) As Boolean
        Dim str As New StreamReader(sPad & sAircraft)
        g_iAircraftCount = 0
        hAircraftHash = New Hashtable
        Dim sortAircraft As New SortedList
        ' The first pass only collects the lines in a SortedList keyed by number, so the records
        ' come out in ascending numeric order whatever the file order.
        Do Until str.EndOfStream
            Dim sData As String = str.ReadLine
            ' Only lines starting with "AC#" count. They are ordered by number, so records are
            ' written in ascending type order. A repeated number stops the compile.
            If sData.ToUpper.StartsWith("AC#") Then
                'Split AC line into the components
                Dim sArray() As String = sData.Split(",".ToCharArray)
                sArray(0) = sArray(0).ToUpper.Replace("AC#", "")
                ' The key is the integer after "AC#", so "AC#12" gives 12. Text that is not a
                ' number makes CInt throw.
                If sortAircraft.ContainsKey(CInt(sArray(0))) Then
                    g_sError = "Duplicate aircraft numbers are found in the aircraft.txt file!" & vbCrLf & "Line that caused the error: " & sData
                    str.Close()
                    Return False
                End If
                sortAircraft.Add(CInt(sArray(0)), sData)
            End If
        Loop
        str.Close()
        ' The second pass walks the sorted lines and builds the binary records.
        For Each sData As String In sortAircraft.Values
            Dim sArray() As String = sData.Split(",".ToCharArray)
            If sArray(0).ToUpper.StartsWith("AC#") Then
                ' Exactly three comma fields are required, so a name that contains a comma makes
                ' the whole file count as not an aircraft file.
                If sArray.GetLength(0) <> 3 Then
                    g_sError = sAircraft & " not an aircraft file."
                    str.Close()
                    Return False
                End If
                If sArray(0) <> "" Then
                    ReDim Preserve g_AircraftIndex(g_iAircraftCount)
                    ' The type is stored minus one, so AC#1 becomes 0. ReadBGLFile adds the one
                    ' back.
                    g_AircraftIndex(g_iAircraftCount).AircraftTypeNumber = CInt(sArray(0).ToUpper.Replace("AC#", "")) - 1
                    ReDim Preserve g_AircraftDatabase(g_iAircraftCount)
                    g_AircraftDatabase(g_iAircraftCount).AircraftTypeNumber = CInt(sArray(0).ToUpper.Replace("AC#", "")) - 1
                    g_AircraftDatabase(g_iAircraftCount).CruiseSpeed = CInt(sArray(1))
                    ' The surrounding quotes are removed and a null character is appended, so
                    ' "Boeing 737" is stored as 11 characters, the last being the null.
                    If sArray(2).StartsWith("""") Then sArray(2) = sArray(2).Substring(1)
                    If sArray(2).EndsWith("""") Then sArray(2) = sArray(2).Substring(0, sArray(2).Length - 1)
                    sArray(2) = sArray(2) & vbNullChar
                    ReDim g_AircraftDatabase(g_iAircraftCount).Name(sArray(2).Length)
                    g_AircraftDatabase(g_iAircraftCount).Name = sArray(2).ToCharArray
                    ' The record is 10 header bytes (length, blank, type and speed, the fields
                    ' ReadBGLFile reads back) plus the name with its null. For example, "B737"
                    ' plus null gives 5 characters, so the record length is 15.
                    g_AircraftDatabase(g_iAircraftCount).Recordlen = 10 + sArray(2).Length
                    Dim oAircraft As structAircraft
                    ' The hash key is the first field as written, including "AC#". Flightplans
                    ' look an aircraft up by their own first field, so "AC#01" here does not match
                    ' "AC#1" in a flightplan, even though both give the number 1.
                    oAircraft.Num = sArray(0)
                    oAircraft.Speed = CInt(sArray(1))
                    oAircraft.Name = sArray(2)
                    Try
                        'the hAircraftHash is a global variable.
                        hAircraftHash.Add(sArray(0), oAircraft)
                    Catch ex As Exception
                        g_sError = "Duplicate aircraft numbers are found in the aircraft.txt file!" & vbCrLf & "Line that caused the error: " & sArray(0) & "," & sArray(1) & "," & sArray(2)
                        MsgBox("Duplicate aircraft numbers are found in the aircraft.txt file!" & vbCrLf & "Line that caused the error: " & sArray(0) & "," & sArray(1) & "," & sArray(2), MsgBoxStyle.Exclamation, Text)
                        Return False
                    End Try
                    g_iAircraftCount += 1
                End If
            End If
        Next
        Application.DoEvents()
        If g_iAircraftCount = 0 Then
            g_sError = "No aircraft found in " & sAircraft
            Return False
        End If

        Message(vbCrLf & "Aircraft count: " & g_iAircraftCount)
        ' The first record starts right after the whole aircraft index. Each later record starts
        ' where the previous one ends. For example, with records of 15 and 18 bytes, the second
        ' pointer is the first plus 15, and g_iTraf ends 18 bytes later.
        g_AircraftIndex(0).FilePointer = g_iTraf + Marshal.SizeOf(g_AircraftIndex(0)) * g_iAircraftCount
        For i As Integer = 1 To g_iAircraftCount - 1
            g_AircraftIndex(i).FilePointer = g_AircraftIndex(i - 1).FilePointer + g_AircraftDatabase(i - 1).Recordlen
        Next
        g_iTraf = g_AircraftIndex(g_iAircraftCount - 1).FilePointer + g_AircraftDatabase(g_iAircraftCount - 1).Recordlen
        Return True
    End Function

    ''' <summary>
    ''' Reads every "AC#" line of the flightplan file and gives the plans negative numbers. Each
    ''' line is then parsed into a record with packed legs for FSX or FS9, depending on rbFSX, and
    ''' also into a FlightPlan in lstFPs for the sector pass. It ends by chaining the flightplan
    ''' index pointers and moving g_iTraf past the last record. It needs CompileAircraft to have
    ''' run, because arrival times use aircraft speeds from hAircraftHash.
    ''' </summary>
    Private Function CompileFP(ByVal sPad As String, sFP As String) As Boolean
        Dim str As New StreamReader(sPad & sFP)
        Dim i As Integer
        g_iFPCount = 0
        lstFPs.Clear()
        Dim sData As String
        tsMess.Text = "Reading Flightplan into memory"
        StatusStrip1.Refresh()
        ' Lines are buffered in a growing array, enlarged by 100 entries each time the count
        ' reaches the capacity.
        Dim iCapacity As Integer = 100
        Dim sFParr(iCapacity) As structFP
        Try
            Do While Not str.EndOfStream
                sData = str.ReadLine()
                ' This marker line is written by ReadBGLFile for FSX sources. Seeing it unchecks
                ' chkFSXDays and clears bFSXDays, so RenumDay is skipped for every leg of this
                ' file.
                If sData.StartsWith("//FSXDAYS=TRUE") Then
                    chkFSXDays.CheckState = CheckState.Unchecked
                    bFSXDays = False
                End If
                ' Only lines starting with upper-case "AC#" are plans. Anything else, including
                ' the marker line, is ignored.
                If sData.StartsWith("AC#") Then
                    If g_iFPCount = iCapacity Then
                        iCapacity += 100
                        ReDim Preserve sFParr(iCapacity)
                    End If
                    sFParr(g_iFPCount).line = sData
                    g_iFPCount += 1
                End If
            Loop
        Catch ex As Exception
            g_sError = ex.Message

            str.Close()
            Return False
        End Try
        str.Close()
        ' Trims the buffer to the real count. With no plans the array becomes empty, and the zero
        ' check below reports it.
        ReDim Preserve sFParr(g_iFPCount - 1)
        tsProgress.Maximum = g_iFPCount

        If g_iFPCount = 0 Then
            g_sError = "No flightplans found in " & sFP
            Return False
        End If
        Message(vbCrLf & "Flightplans: " & g_iFPCount)
        ReDim g_FPIndex(g_iFPCount - 1) 'num in flightplant - 1 (reason: they start at 1)
        tsMess.Text = "Sorting Flightplan data"
        StatusStrip1.Refresh()
        For i = 0 To g_iFPCount - 1
            tsProgress.Value = i
            tsProgress.Refresh()
            Application.DoEvents()
            ' Plan numbers count up from -(count + 1). With 3 plans, i = 0, 1 and 2 give -4, -3
            ' and -2. The sector passes rebuild the same number from the same formula to tag their
            ' crossings.
            g_FPIndex(i).FlightplanNumber = -(g_iFPCount - i + 1)
            sFParr(i).num = -(g_iFPCount - i + 1)
        Next
        Dim iLegCount As Integer
        g_iTotalLeg = 0
        tsMess.Text = "Compiling Flightplan data"
        StatusStrip1.Refresh()
        ' The two branches build the same fields. FSX also renumbers days, applies airport
        ' replacements to every ICAO, and stores times in the FSX form.
        If rbFSX.Checked Then

            ReDim g_FPDatabaseFSX(g_iFPCount - 1)
            For i = 0 To g_iFPCount - 1
                tsProgress.Value = i
                tsProgress.Refresh()
                Application.DoEvents()
                Dim sArr() As String = sFParr(i).line.Split(",".ToCharArray)
                ' A plan line has 5 header fields (aircraft, registration, AI %, repeat, IFR or
                ' VFR) plus 6 fields per leg. Two legs, for example, need 17 fields.
                If (((sArr.GetLength(0) - 5) Mod 6) <> 0) Then
                    g_sError = "Leg is not a complete leg!"
                    Return False
                End If
                g_FPDatabaseFSX(i).FlightplanNumber = sFParr(i).num
                g_FPDatabaseFSX(i).AircraftTypeNumber = CInt(sArr(0).ToUpper.Replace("AC#", "")) - 1
                ' The registration is forced to exactly 8 characters. Longer text is cut, and
                ' shorter text is padded, with the empty positions set to null.
                ReDim g_FPDatabaseFSX(i).AircraftRegistration(7)
                g_FPDatabaseFSX(i).AircraftRegistration = sArr(1).ToCharArray
                ReDim Preserve g_FPDatabaseFSX(i).AircraftRegistration(7)
                For k As Integer = 0 To 7
                    If g_FPDatabaseFSX(i).AircraftRegistration(k) = "" Then g_FPDatabaseFSX(i).AircraftRegistration(k) = vbNullChar
                Next
                g_FPDatabaseFSX(i).PercentAI = CShort(sArr(2).Replace("%", ""))
                'Repeat parameter
                Dim iRepeat As Short
                ' Repeat periods map to codes: 1h gives 0, 2h gives 1, 4h 2, 6h 3, 8h 4, 12h 5,
                ' 24h 6, Week 7, 2 Week 8, 5 Week 9, 8 Week 10. The IFR flag adds 16, so "24H"
                ' with "IFR" is stored as 22.
                Dim sRepeat As String = sArr(3).ToUpper
                If sRepeat = "8 WEEK" Then
                    iRepeat = 10
                ElseIf sRepeat = "5 WEEK" Then
                    iRepeat = 9
                ElseIf sRepeat = "2 WEEK" Then
                    iRepeat = 8
                ElseIf sRepeat = "WEEK" Then
                    iRepeat = 7
                ElseIf sRepeat = "24H" OrElse sRepeat = "24HR" Then
                    iRepeat = 6
                ElseIf sRepeat = "12H" OrElse sRepeat = "12HR" Then
                    iRepeat = 5
                ElseIf sRepeat = "8H" OrElse sRepeat = "8HR" Then
                    iRepeat = 4
                ElseIf sRepeat = "6H" OrElse sRepeat = "6HR" Then
                    iRepeat = 3
                ElseIf sRepeat = "4H" OrElse sRepeat = "4HR" Then
                    iRepeat = 2
                ElseIf sRepeat = "2H" OrElse sRepeat = "2HR" Then
                    iRepeat = 1
                ElseIf sRepeat = "1H" OrElse sRepeat = "1HR" Then
                    iRepeat = 0
                End If
                Dim sChar As Short = iRepeat
                If sArr(4).ToUpper = "IFR" Then sChar += 16

                g_FPDatabaseFSX(i).Repeat_IFR = CByte(sChar)
                g_iLegCount = 0
                FPs = New FlightPlan
                FPs.Legs = New List(Of FlightLeg)
                FPs.ACNum = sArr(0)
                FPs.Reg = sArr(1)
                ' AI % must lie between 1 and 100. The field was already converted to a number for
                ' the record above.
                If Val(sArr(2)) < 1 Or Val(sArr(2)) > 100 Then
                    g_sError = "Wrong AI % in flightplan! (" & sArr(2) & ")"
                    Return False
                Else
                    FPs.Percent = sArr(2)
                End If
                FPs.Repeat = CStr(iRepeat)
                FPs.IFR = sArr(4)

                ' The leg count is exact because the field count was checked to be 5 plus a
                ' multiple of 6.
                iLegCount = (sArr.Length - 5) / 6
                ' ReDim creates a new array for each plan, so the reference stored in the record
                ' below is not overwritten by the next plan.
                ReDim g_FPLegFSX(iLegCount - 1)

                Dim j As Integer
                ' Each step of 6 is one leg: departure time, arrival time, altitude, F or R flag,
                ' flight number, and destination ICAO.
                For j = 5 To sArr.GetUpperBound(0) Step 6
                    Dim flLeg As New FlightLeg
                    If Not CheckTime(sArr(j)) Then
                        g_sError = "Wrong time in flightplan! (" & sArr(j) & ")"
                        Return False
                    End If
                    If Not CheckTime(sArr(j + 1)) Then
                        g_sError = "Wrong time in flightplan! (" & sArr(j + 1) & ")"
                        Return False
                    End If
                    ' With FSX day numbering on, RenumDay rewrites the day part of both times
                    ' before they are stored and converted.
                    If bFSXDays Then
                        flLeg.DeptTime = RenumDay(sArr(j))
                        flLeg.ArrTime = RenumDay(sArr(j + 1))
                    Else
                        flLeg.DeptTime = sArr(j)
                        flLeg.ArrTime = sArr(j + 1)
                    End If

                    flLeg.FlightLevel = sArr(j + 2)
                    flLeg.UseFN = sArr(j + 3)
                    flLeg.FlightNumber = sArr(j + 4)
                    Dim sICAO As String = sArr(j + 5).ToUpper.Trim
                    ' The leg's destination is replaced through FS9CHG.txt, so the same code is
                    ' used here, in the leg record, and in the sector pass lookups.
                    If chkAP.Checked Then
                        Dim sAP As String = HashChg.Item(sICAO.Trim(" "))
                        If sAP IsNot Nothing Then
                            Dim sAPArr() As String = sAP.Split(",".ToCharArray)
                            sICAO = sAPArr(1)
                        End If

                    End If
                    flLeg.EndICAO = sICAO
                    FPs.Legs.Add(flLeg)
                    g_FPLegFSX(g_iLegCount).DepartureTime = CalcFSXTime(flLeg.DeptTime, iRepeat)
                    ' An arrival starting with "@" or "TNG" is taken as written. Any other arrival
                    ' is computed from the aircraft speed and the distance between the two
                    ' airports.
                    If sArr(j + 1).StartsWith("@") Or sArr(j + 1).ToUpper.StartsWith("TNG") Then
                        g_FPLegFSX(g_iLegCount).ArrivalTime = CalcFSXTime(flLeg.ArrTime, iRepeat)
                    Else
                        Dim FROM_ICAO As String = ""
                        Dim TO_ICAO As String = ""
                        Dim AC_Speed As String = ""
                        ' A leg departs from the previous leg's destination. The first leg departs
                        ' from the last field, which is the final leg's destination, so every plan
                        ' is treated as a closed loop.
                        If j = 5 Then
                            FROM_ICAO = sArr(sArr.GetUpperBound(0))
                        Else
                            FROM_ICAO = sArr(j - 1)
                        End If
                        If chkAP.Checked Then
                            Dim sAP As String = HashChg.Item(FROM_ICAO.Trim(" "))
                            If sAP IsNot Nothing Then
                                Dim sAPArr() As String = sAP.Split(",".ToCharArray)
                                FROM_ICAO = sAPArr(1)
                            End If
                        End If
                        TO_ICAO = sICAO

                        ' A missing key returns Nothing, which becomes an empty structure, so a
                        ' Name of Nothing means the aircraft number is not in the aircraft file.
                        Dim struct As structAircraft = hAircraftHash(sArr(0))
                        If struct.Name Is Nothing Then
                            g_sError = "Aircraft num '" & sArr(0) & "' not found in aircraft file!"
                            Return False
                        End If
                        AC_Speed = struct.Speed
                        g_FPLegFSX(g_iLegCount).ArrivalTime = CalculateArrivalTimeFSX(CInt(AC_Speed), FROM_ICAO, TO_ICAO, flLeg.DeptTime, iRepeat)
                    End If
                    ' The destination must have at least 3 characters. A 3-letter code leaves
                    ' ICAO4 empty.
                    Dim valu() As Char = sICAO.ToCharArray
                    g_FPLegFSX(g_iLegCount).ICAO1 = valu(0)
                    g_FPLegFSX(g_iLegCount).ICAO2 = valu(1)
                    g_FPLegFSX(g_iLegCount).ICAO3 = valu(2)
                    If valu.GetUpperBound(0) = 3 Then g_FPLegFSX(g_iLegCount).ICAO4 = valu(3) Else g_FPLegFSX(g_iLegCount).ICAO4 = ""

                    ' Val returns 0 for text without a leading number, so a missing or non-numeric
                    ' altitude is rejected.
                    Dim iAltitude As Integer = Val(sArr(j + 2))
                    If iAltitude = 0 Then
                        g_sError = "Wrong altitude in flightplan! (" & sArr(j + 2) & ")"
                        Return False
                    End If
                    Dim iFN As Integer = Val(sArr(j + 4))
                    ' The leg word packs the altitude in bits 0 to 9, the flight number from bit
                    ' 10, F in bit 24, TNG in bit 25 and "@" in bit 31. For example, altitude 350,
                    ' flight 1234 and F give 350 + 1234*1024 + 2^24 = 18041182, which ReadBGLFile
                    ' unpacks back into the same three values.
                    iFN <<= 10

                    'Bit 11 = Use FL T/F
                    Dim iUseFL As Integer = 0
                    If sArr(j + 3) = "F" Then iUseFL = 2 ^ 24

                    Dim iTNG As Integer = 0
                    If sArr(j + 1).ToUpper.StartsWith("TNG") Then iTNG = 2 ^ 25
                    Dim iUAT As Integer = 0
                    If sArr(j + 1).IndexOf("@") >= 0 Then iUAT = &H80000000
                    Dim iAlt_Fn_Ufn As Integer = iAltitude + iFN + iUseFL + iTNG + iUAT

                    g_FPLegFSX(g_iLegCount).Alt_Fn_Ufn_Tng_Uat = iAlt_Fn_Ufn

                    g_iLegCount += 1
                Next
                lstFPs.Add(FPs)
                g_FPDatabaseFSX(i).Flightleg = g_FPLegFSX
                ' The record length is the 22 header bytes SaveFile writes (length, plan number,
                ' aircraft type, 8 registration characters, AI % and repeat/IFR), plus one leg
                ' structure per leg. Each flightplan index pointer is the previous pointer plus this
                ' length, so it must equal the bytes SaveFile writes for the record.
                g_FPDatabaseFSX(i).Recordlen = 22 + Marshal.SizeOf(g_FPLegFSX(0)) * g_iLegCount
                ' Counted only for the "Total Legs" message.
                g_iTotalLeg += g_iLegCount
            Next
            Message(vbCrLf & "Total Legs: " & g_iTotalLeg)
            txtMess.Refresh()
            ' The first flightplan record follows the whole flightplan index. Each later record
            ' starts where the previous one ends, according to its Recordlen.
            g_FPIndex(0).FilePointer = g_iTraf + Marshal.SizeOf(g_FPIndex(0)) * g_iFPCount
            For i = 1 To g_iFPCount - 1
                g_FPIndex(i).FilePointer = g_FPIndex(i - 1).FilePointer + g_FPDatabaseFSX(i - 1).Recordlen
            Next
            g_iTraf = g_FPIndex(g_iFPCount - 1).FilePointer + g_FPDatabaseFSX(g_iFPCount - 1).Recordlen

        Else 'File is for FS9
            ' The FS9 branch uses the raw time text, applies no day renumbering and no airport
            ' replacement, and converts the times with the FS9 routines.
            ReDim g_FPDatabaseFS9(g_iFPCount - 1)
            For i = 0 To g_iFPCount - 1
                tsProgress.Value = i
                tsProgress.Refresh()
                Dim sArr() As String = sFParr(i).line.Split(",".ToCharArray)
                If (((sArr.GetLength(0) - 5) Mod 6) <> 0) Then
                    g_sError = "Leg is not a complete leg!"
                    Return False
                End If
                g_FPDatabaseFS9(i).FlightplanNumber = sFParr(i).num
                g_FPDatabaseFS9(i).AircraftTypeNumber = CInt(sArr(0).ToUpper.Replace("AC#", "")) - 1
                ReDim g_FPDatabaseFS9(i).AircraftRegistration(7)
                g_FPDatabaseFS9(i).AircraftRegistration = sArr(1).ToCharArray
                ReDim Preserve g_FPDatabaseFS9(i).AircraftRegistration(7)
                Dim j As Integer
                For j = 0 To 7
                    If g_FPDatabaseFS9(i).AircraftRegistration(j) = "" Then g_FPDatabaseFS9(i).AircraftRegistration(j) = vbNullChar
                Next
                g_FPDatabaseFS9(i).PercentAI = CShort(sArr(2).Replace("%", ""))
                'Repeat parameter
                Dim iRepeat As Short
                Dim sRepeat As String = sArr(3).ToUpper
                If sRepeat = "8 WEEK" Then
                    iRepeat = 10
                ElseIf sRepeat = "5 WEEK" Then
                    iRepeat = 9
                ElseIf sRepeat = "2 WEEK" Then
                    iRepeat = 8
                ElseIf sRepeat = "WEEK" Then
                    iRepeat = 7
                ElseIf sRepeat = "24H" OrElse sRepeat = "24HR" Then
                    iRepeat = 6
                ElseIf sRepeat = "12H" OrElse sRepeat = "12HR" Then
                    iRepeat = 5
                ElseIf sRepeat = "8H" OrElse sRepeat = "8HR" Then
                    iRepeat = 4
                ElseIf sRepeat = "6H" OrElse sRepeat = "6HR" Then
                    iRepeat = 3
                ElseIf sRepeat = "4H" OrElse sRepeat = "4HR" Then
                    iRepeat = 2
                ElseIf sRepeat = "2H" OrElse sRepeat = "2HR" Then
                    iRepeat = 1
                ElseIf sRepeat = "1H" OrElse sRepeat = "1HR" Then
                    iRepeat = 0
                End If
                Dim sChar As Short = iRepeat
                If sArr(4).ToUpper = "IFR" Then sChar += 16

                g_FPDatabaseFS9(i).Repeat_IFR = CByte(sChar)
                g_iLegCount = 0
                FPs = New FlightPlan
                FPs.Legs = New List(Of FlightLeg)
                FPs.ACNum = sArr(0)
                FPs.Reg = sArr(1)
                'Check for AI % being between 1 and 100
                If Val(sArr(2)) < 1 Or Val(sArr(2)) > 100 Then
                    g_sError = "Wrong AI % in flightplan! (" & sArr(2) & ")"
                    Return False
                Else
                    FPs.Percent = sArr(2)
                End If
                FPs.Repeat = CStr(iRepeat)
                FPs.IFR = sArr(4)

                ' Same leg count rule as the FSX branch.
                iLegCount = CInt((sArr.Length - 5) / 6)
                ReDim g_FPLegFS9(iLegCount - 1)

                For j = 5 To sArr.GetUpperBound(0) Step 6
                    Dim flLeg As New FlightLeg

                    If Not CheckTime(sArr(j)) Then
                        g_sError = "Wrong time in flightplan! (" & sArr(j) & ")"
                        Return False
                    End If
                    If Not CheckTime(sArr(j + 1)) Then
                        g_sError = "Wrong time in flightplan! (" & sArr(j + 1) & ")"
                        Return False
                    End If
                    flLeg.DeptTime = sArr(j)
                    flLeg.ArrTime = sArr(j + 1)

                    flLeg.FlightLevel = sArr(j + 2)
                    flLeg.UseFN = sArr(j + 3)
                    flLeg.FlightNumber = sArr(j + 4)
                    flLeg.EndICAO = sArr(j + 5).ToUpper.Trim
                    FPs.Legs.Add(flLeg)
                    g_FPLegFS9(g_iLegCount).DepartureTime = CalcFS9Time(sArr(j), iRepeat)
                    If sArr(j + 1).StartsWith("@") Or sArr(j + 1).ToUpper.StartsWith("TNG") Then
                        g_FPLegFS9(g_iLegCount).ArrivalTime = CalcFS9Time(sArr(j + 1), iRepeat)
                    Else
                        Dim FROM_ICAO As String = ""
                        Dim TO_ICAO As String = ""
                        Dim AC_Speed As String = ""
                        If j = 5 Then
                            FROM_ICAO = sArr(sArr.GetUpperBound(0))
                        Else
                            FROM_ICAO = sArr(j - 1)
                        End If
                        ' The FS9 route uses the destination as written, without a FS9CHG.txt
                        ' lookup.
                        TO_ICAO = sArr(j + 5).ToUpper.Trim
                        Dim struct As structAircraft = hAircraftHash(sArr(0))
                        If struct.Name Is Nothing Then
                            g_sError = "Aircraft num '" & sArr(0) & "' not found in aircraft file!"
                            Return False
                        End If
                        AC_Speed = struct.Speed
                        g_FPLegFS9(g_iLegCount).ArrivalTime = CalculateArrivalTimeFS9(CInt(AC_Speed), FROM_ICAO, TO_ICAO, sArr(j), iRepeat)
                    End If

                    Dim valu() As Char = sArr(j + 5).ToUpper.Trim.ToCharArray
                    g_FPLegFS9(g_iLegCount).ICAO1 = valu(0)
                    g_FPLegFS9(g_iLegCount).ICAO2 = valu(1)
                    g_FPLegFS9(g_iLegCount).ICAO3 = valu(2)

                    If valu.GetUpperBound(0) = 3 Then g_FPLegFS9(g_iLegCount).ICAO4 = valu(3) Else g_FPLegFS9(g_iLegCount).ICAO4 = ""
                    Dim iAltitude As Integer = Val(sArr(j + 2))
                    If iAltitude = 0 Then
                        g_sError = "Wrong altitude in flightplan! (" & sArr(j + 2) & ")"
                        Return False
                    End If
                    ' Same packing as the FSX branch. The F flag is built as 1 shifted left by 24,
                    ' which is the same bit.
                    Dim iFN As Integer = CInt(Val(sArr(j + 4)))
                    iFN <<= 10
                    'Bit 11 = Use FL T/F
                    Dim iUseFL As Integer = 0
                    If sArr(j + 3) = "F" Then iUseFL = 1
                    iUseFL <<= 24
                    Dim iTNG As Integer = 0
                    If sArr(j + 1).ToUpper.StartsWith("TNG") Then iTNG = 2 ^ 25
                    Dim iUAT As Integer = 0
                    If sArr(j + 1).IndexOf("@") >= 0 Then iUAT = &H80000000
                    Dim iAlt_Fn_Ufn As Integer = iAltitude + iFN + iUseFL + iTNG + iUAT

                    g_FPLegFS9(g_iLegCount).Alt_Fn_Ufn_Tng_Uat = iAlt_Fn_Ufn

                    g_iLegCount += 1
                Next
                lstFPs.Add(FPs)
                g_FPDatabaseFS9(i).Flightleg = g_FPLegFS9
                g_FPDatabaseFS9(i).Recordlen = 22 + Marshal.SizeOf(g_FPLegFS9(0)) * g_iLegCount
                g_iTotalLeg += g_iLegCount
            Next
            Message(vbCrLf & "Total Legs: " & g_iTotalLeg)
            g_FPIndex(0).FilePointer = g_iTraf + Marshal.SizeOf(g_FPIndex(0)) * g_iFPCount
            For i = 1 To g_iFPCount - 1
                g_FPIndex(i).FilePointer = g_FPIndex(i - 1).FilePointer + g_FPDatabaseFS9(i - 1).Recordlen
            Next
            ' Leaves g_iTraf at the end of the last flightplan record, which is where the sector
            ' index starts.
            g_iTraf = g_FPIndex(g_iFPCount - 1).FilePointer + g_FPDatabaseFS9(g_iFPCount - 1).Recordlen
        End If

        Return True
    End Function

    ''' <summary>
    ''' For every plan in lstFPs, walks each leg's route through the sector grid and records, per
    ''' sector, when the plan enters and leaves it. It then drops crossings whose entry equals their
    ''' exit, sizes the non-empty sector records, and builds g_SectorIndex with file pointers
    ''' starting at g_iTraf. Routes run from one leg's destination to the next leg's destination,
    ''' wrapping from the last leg back to the first, and use the next leg's times.
    ''' </summary>
    Private Function CompileSectorsFSX() As Boolean
        Dim sEW As Integer
        Dim sNS As Integer
        Dim Sector As structSector
        Dim j As Integer
        ' Gives every grid cell its coordinates and a new empty crossing list, so nothing is left
        ' from an earlier compile.
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                'Clear arrays
                Sector.NSCoord = CShort(sNS)
                Sector.EWCoord = CShort(sEW)
                g_SectorDatabaseFSX(sEW, sNS).Sector = Sector
                g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList = New List(Of structSector_CrossingFSX)
                g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Clear()
            Next
        Next

        Dim oSector As structSector
        Dim nSector As structSector
        Dim iStart As Integer
        Dim iPos As Integer
        Dim iCross As Integer
        Dim dDist As Double 'Distance between fromICAO and toICAO in miles
        Dim dDistDestination As Double 'Distance from the transition point to destination airport
        Dim iCruiseSpeed As Integer
        Dim cross As structSector_CrossingFSX
        Dim struct2 As structSector_CrossingFSX
        Dim Airports As structAirports
        Dim Aircraft As structAircraft
        tsProgress.Maximum = lstFPs.Count - 1
        Dim iNext As Integer = 0
        Dim dHeading As Double 'Heading in decimal degrees
        Dim lDeptTime As Long
        Dim FP As FlightPlan
        Dim Leg As FlightLeg
        Dim FromLLR As GPoint 'Coordinates of the FromICAO in radians
        Dim ToLLR As GPoint 'Coordinates of the ToICAO in radians
        Dim Sr As structSector 'Sector of the ToICAO (next Sector after the fromICAO)
        ' Plan i here is the same plan as g_FPIndex(i), so -(g_iFPCount - i + 1) gives it the same
        ' number it has in CompileFP.
        For i As Integer = 0 To lstFPs.Count - 1
            tsProgress.Value = i
            tsProgress.Refresh()
            Application.DoEvents()
            FP = lstFPs.Item(i)
            iPos = 0

            For j = 0 To FP.Legs.Count - 1
                Leg = FP.Legs.Item(j)
                ' The route starts at the destination of leg j, which is the departure airport of
                ' leg j+1.
                Airports = hAirportHash(Leg.EndICAO)
                If Airports.ICAO Is Nothing Then
                    g_sError = "Airport not found in airport file! (" & Leg.EndICAO & ")"
                    Return False
                End If
                FromLLR = LatLonDegToRad(Airports)
                oSector = LatLonRadToSector(FromLLR)
                'Code next destination
                If j = lstFPs.Item(i).Legs.Count - 1 Then Leg = FP.Legs.Item(0) Else Leg = FP.Legs.Item(j + 1)
                Airports = hAirportHash(Leg.EndICAO)
                If Airports.ICAO Is Nothing Then
                    g_sError = "Airport not found in airport file! (" & Leg.EndICAO & ")"
                    Return False
                End If
                ToLLR = LatLonDegToRad(Airports)
                nSector = LatLonRadToSector(ToLLR)
                ' When departure and destination lie in the same sector, only a crossing with zero
                ' times is needed. A later crossing by the same plan reuses its entry and only
                ' clears its exit time.
                If (oSector.NSCoord = nSector.NSCoord) And (oSector.EWCoord = nSector.EWCoord) Then
                    iCross = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count
                    If iCross = 0 Then
                        'Add the airport sector
                        cross.SectorExitTime.Byte1 = 0
                        cross.SectorExitTime.Byte2 = 0
                        cross.SectorEntryTime = cross.SectorExitTime
                        cross.FlightPlanNumber = -(g_iFPCount - i + 1)
                        g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(cross)
                    Else
                        ' iNext remembers the last plan that added an entry through these
                        ' branches. Only a new plan gets a fresh crossing; the current plan
                        ' updates its own last entry.
                        If iNext <> i Then
                            'Add the airport sector
                            struct2 = New structSector_CrossingFSX
                            struct2.SectorExitTime.Byte1 = 0
                            struct2.SectorExitTime.Byte2 = 0
                            struct2.SectorEntryTime = struct2.SectorExitTime
                            struct2.FlightPlanNumber = -(g_iFPCount - i + 1)
                            g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(struct2)
                            iNext = i
                        Else
                            'Delete time of sector exit
                            struct2 = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iCross - 1)
                            struct2.SectorExitTime.Byte1 = 0
                            struct2.SectorExitTime.Byte2 = 0
                            g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iCross - 1) = struct2
                        End If
                    End If
                Else
                    'Code the route
                    Aircraft = hAircraftHash(FP.ACNum)
                    If Aircraft.Name Is Nothing Then
                        g_sError = "Aircraft num '" & FP.ACNum & "' not found in aircraft file!"
                        Return False
                    End If
                    iCruiseSpeed = Aircraft.Speed
                    Call DistanceAndHeading(FromLLR, ToLLR, dDist, dHeading)
                    'Calculate cruise speed for fix@time legs
                    If Leg.ArrTime.IndexOf("@") >= 0 Then
                        Dim iArr As Integer = CInt(TimeStringToSeconds(Leg.ArrTime, -1, False))
                        Dim iDep As Integer = CInt(TimeStringToSeconds(Leg.DeptTime, -1, False))
                        Dim iLegTime As Integer
                        If iArr < iDep Then
                            iLegTime = iArr - iDep + SECONDS_PER_DAY
                        Else
                            iLegTime = iArr - iDep
                        End If
                        iCruiseSpeed = CalculateLegCruiseSpeed(CUInt(iLegTime), dDist, iCruiseSpeed)
                    End If

                    dDistDestination = 0
                    ' The walk starts in the departure sector. DetermineTransitionPoint reports
                    ' each next sector along the path in Sr, with dDistDestination, until it
                    ' returns False.
                    Sr = oSector ' First next Sector is current sector
                    Dim struct3 As New structSector_CrossingFSX
                    Do While DetermineTransitionPoint(FromLLR, dDist, dHeading, dDistDestination, Sr)
                        ' On the closing leg, reaching the destination sector completes the
                        ' crossing that this plan opened there first (index iStart). That crossing
                        ' gets its entry time, and the sector just left gets a matching exit time.
                        If (j = lstFPs.Item(i).Legs.Count - 1) And (Sr.EWCoord = nSector.EWCoord) And (Sr.NSCoord = nSector.NSCoord) Then
                            Dim iLenght As Integer
                            Dim lMs As UInteger

                            struct3 = g_SectorDatabaseFSX(nSector.EWCoord, nSector.NSCoord).SectorCrossingList(iStart)
                            lDeptTime = TimeStringToSeconds(Leg.DeptTime, -1)
                            lMs = CalculateMileStoneTime(CUInt(iCruiseSpeed), CInt(lDeptTime), dDistDestination)
                            struct3.SectorEntryTime = CalcFSXTimeInt(lMs, FP.Repeat)
                            g_SectorDatabaseFSX(nSector.EWCoord, nSector.NSCoord).SectorCrossingList(iStart) = struct3
                            'Set sector exit
                            iLenght = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count
                            Dim cross2 As structSector_CrossingFSX
                            cross2 = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iLenght - 1)
                            cross2.SectorExitTime = struct3.SectorEntryTime
                            g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iLenght - 1) = cross2
                        Else
                            ' Every other transition adds a crossing to the new sector with an
                            ' entry time computed from departure time, speed and distance. The
                            ' sector just left gets that same time as its exit, either on a new
                            ' crossing or on the plan's existing last one.
                            cross.FlightPlanNumber = -(g_iFPCount - i + 1)

                            lDeptTime = TimeStringToSeconds(Leg.DeptTime, -1)
                            Dim lMs As UInteger
                            lMs = CalculateMileStoneTime(CUInt(iCruiseSpeed), CInt(lDeptTime), dDistDestination)
                            cross.SectorEntryTime = CalcFSXTimeInt(lMs, FP.Repeat)
                            g_SectorDatabaseFSX(Sr.EWCoord, Sr.NSCoord).SectorCrossingList.Add(cross)
                            Dim i2 As Integer = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count
                            If i2 = 0 Then
                                'Add the sector
                                Dim struct4 As New structSector_CrossingFSX
                                struct4.SectorExitTime = cross.SectorEntryTime
                                struct4.FlightPlanNumber = -(g_iFPCount - i + 1)
                                g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(struct4)
                            Else
                                If iNext <> i Then
                                    'Add the airport sector
                                    struct2 = New structSector_CrossingFSX
                                    struct2.SectorExitTime = CalcFSXTimeInt(lMs, FP.Repeat)
                                    struct2.FlightPlanNumber = -(g_iFPCount - i + 1)
                                    g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(struct2)
                                    iNext = i
                                Else
                                    'Delete time of sector exit
                                    struct2 = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(i2 - 1)
                                    struct2.SectorExitTime = cross.SectorEntryTime
                                    g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(i2 - 1) = struct2
                                End If
                            End If
                            ' iPos is reset only per plan, so iStart records the list position of
                            ' the plan's very first departure crossing. The closing leg fills that
                            ' crossing in later.
                            If iPos = 0 Then iStart = g_SectorDatabaseFSX(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count - 1
                            oSector = Sr
                            iPos += 1
                        End If
                    Loop
                End If
            Next
        Next
        ' A crossing whose non-zero entry equals its exit spans no time and is removed. Zero-time
        ' crossings from same-sector legs stay.
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                If g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Count <> 0 Then
                    'Remove sectors where entry and exit are the same
                    Dim i As Integer = 0
                    Do While i <= g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Count - 1
                        cross = g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList(i)
                        Dim DeptEntry As Long = ByteTimeToTimeFSX(cross.SectorEntryTime)
                        cross = g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList(i)
                        Dim DeptExit As Long = ByteTimeToTimeFSX(cross.SectorExitTime)
                        If DeptEntry <> 0 And DeptEntry = DeptExit Then
                            g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.RemoveAt(i)
                        Else
                            i += 1
                        End If
                    Loop
                End If
            Next
        Next
        Dim iItem As Integer = 0
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                If g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Count <> 0 Then
                    'Calculate record lenght
                    g_SectorDatabaseFSX(sEW, sNS).Recordlen = 8 + 12 * (g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Count)
                    iItem += 1
                End If
            Next
        Next
        ' Only sectors that kept crossings get an index entry.
        ReDim g_SectorIndex(iItem - 1)
        ' Sector records start right after the sector index, which itself starts at g_iTraf.
        Dim iPointer As Integer = g_iTraf + Marshal.SizeOf(g_SectorIndex(0)) * iItem
        Dim iCount As Integer = 0
        Dim Len As Integer
        ' Row-major order (north-south outer, east-west inner), the same order SaveFile writes the
        ' records in, so each pointer is the previous one plus the previous record's length.
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                If g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Count <> 0 Then
                    'Calculate FilePointers
                    If iCount = 0 Then
                        g_SectorIndex(0).FilePointer = iPointer
                        g_SectorIndex(0).Sector.EWCoord = CShort(sEW)
                        g_SectorIndex(0).Sector.NSCoord = CShort(sNS)
                        Len = g_SectorDatabaseFSX(sEW, sNS).Recordlen
                    Else
                        g_SectorIndex(iCount).FilePointer = g_SectorIndex(iCount - 1).FilePointer + Len
                        g_SectorIndex(iCount).Sector.EWCoord = CShort(sEW)
                        g_SectorIndex(iCount).Sector.NSCoord = CShort(sNS)
                        Len = g_SectorDatabaseFSX(sEW, sNS).Recordlen
                    End If
                    iCount += 1
                End If
            Next
        Next
        tsProgress.Value = 0
        tsProgress.Refresh()
        Return True
    End Function

    ''' <summary>
    ''' Same walk as CompileSectorsFSX, with FS9 crossing records. An unknown cruise speed of 0
    ''' falls back to 200, and times are converted with the FS9 routines.
    ''' </summary>
    Private Function CompileSectorsFS9() As Boolean
        Dim sEW As Integer
        Dim sNS As Integer
        Dim Sector As structSector
        Dim j As Integer
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                'Clear arrays
                Sector.NSCoord = CShort(sNS)
                Sector.EWCoord = CShort(sEW)
                g_SectorDatabaseFS9(sEW, sNS).Sector = Sector
                g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList = New List(Of structSector_CrossingFS9)
                g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Clear()
            Next
        Next

        Dim oSector As structSector
        Dim nSector As structSector
        Dim iStart As Integer
        Dim iPos As Integer
        Dim iCross As Integer
        Dim dDist As Double 'Distance between fromICAO and toICAO in miles
        Dim dDistDestination As Double 'Distance from the transition point to destination airport
        Dim iCruiseSpeed As Integer
        Dim cross As structSector_CrossingFS9
        Dim struct2 As structSector_CrossingFS9
        Dim Airports As structAirports
        Dim Aircraft As structAircraft
        tsProgress.Maximum = lstFPs.Count - 1
        Dim iNext As Integer = 0
        Dim dHeading As Double 'Heading in decimal degrees
        Dim lDeptTime As Long
        Dim FP As FlightPlan
        Dim Leg As FlightLeg
        Dim FromLLR As GPoint 'Coordinates of the FromICAO in radians
        Dim ToLLR As GPoint 'Coordinates of the ToICAO in radians
        Dim Sr As structSector 'Sector of the ToICAO (next Sector after the fromICAO)
        For i As Integer = 0 To lstFPs.Count - 1
            tsProgress.Value = i
            tsProgress.Refresh()
            Application.DoEvents()
            FP = lstFPs.Item(i)
            iPos = 0

            For j = 0 To FP.Legs.Count - 1
                Leg = FP.Legs.Item(j)
                Airports = hAirportHash(Leg.EndICAO)
                If Airports.ICAO Is Nothing Then
                    g_sError = "Airport not found in airport file! (" & Leg.EndICAO & ")"
                    Return False
                End If
                FromLLR = LatLonDegToRad(Airports)
                oSector = LatLonRadToSector(FromLLR)
                'Code next destination
                If j = lstFPs.Item(i).Legs.Count - 1 Then Leg = FP.Legs.Item(0) Else Leg = FP.Legs.Item(j + 1)
                Airports = hAirportHash(Leg.EndICAO)
                If Airports.ICAO Is Nothing Then
                    g_sError = "Airport not found in airport file! (" & Leg.EndICAO & ")"
                    Return False
                End If
                ToLLR = LatLonDegToRad(Airports)
                nSector = LatLonRadToSector(ToLLR)
                If (oSector.NSCoord = nSector.NSCoord) And (oSector.EWCoord = nSector.EWCoord) Then
                    iCross = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count
                    If iCross = 0 Then
                        'Add the airport sector
                        cross.SectorExitTime.Byte1 = 0
                        cross.SectorExitTime.Byte2 = 0
                        cross.SectorEntryTime = cross.SectorExitTime
                        cross.FlightPlanNumber = -(g_iFPCount - i + 1)
                        g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(cross)
                    Else
                        If iNext <> i Then
                            'Add the airport sector
                            struct2 = New structSector_CrossingFS9
                            struct2.SectorExitTime.Byte1 = 0
                            struct2.SectorExitTime.Byte2 = 0
                            struct2.SectorEntryTime = struct2.SectorExitTime
                            struct2.FlightPlanNumber = -(g_iFPCount - i + 1)
                            g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(struct2)
                            iNext = i
                        Else
                            'Delete time of sector exit
                            struct2 = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iCross - 1)
                            struct2.SectorExitTime.Byte1 = 0
                            struct2.SectorExitTime.Byte2 = 0
                            g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iCross - 1) = struct2
                        End If
                    End If
                Else
                    'Code the route
                    Aircraft = hAircraftHash(FP.ACNum)
                    If Aircraft.Name Is Nothing Then
                        g_sError = "Aircraft num '" & FP.ACNum & "' not found in aircraft file!"
                        Return False
                    End If
                    iCruiseSpeed = Aircraft.Speed
                    Call DistanceAndHeading(FromLLR, ToLLR, dDist, dHeading)
                    ' A zero speed would give no usable crossing times, so 200 is used instead.
                    If iCruiseSpeed = 0 Then iCruiseSpeed = 200 'Setting iCruiseSpeed if it is not in the AircraftIndex file
                    'Calculate cruise speed for fix@time legs
                    If Leg.ArrTime.IndexOf("@") >= 0 Then
                        Dim iArr As Integer = CInt(TimeStringToSeconds(Leg.ArrTime, -1, False))
                        Dim iDep As Integer = CInt(TimeStringToSeconds(Leg.DeptTime, -1, False))
                        Dim iLegTime As Integer
                        If iArr < iDep Then
                            iLegTime = iArr - iDep + SECONDS_PER_DAY
                        Else
                            iLegTime = iArr - iDep
                        End If
                        iCruiseSpeed = CalculateLegCruiseSpeed(CUInt(iLegTime), dDist, iCruiseSpeed)
                    End If


                    dDistDestination = 0
                    Sr = oSector ' First next Sector is current sector
                    Dim struct3 As New structSector_CrossingFS9
                    Do While DetermineTransitionPoint(FromLLR, dDist, dHeading, dDistDestination, Sr)
                        If (j = lstFPs.Item(i).Legs.Count - 1) And (Sr.EWCoord = nSector.EWCoord) And (Sr.NSCoord = nSector.NSCoord) Then
                            Dim iLenght As Integer
                            Dim lMs As UInteger
                            struct3 = g_SectorDatabaseFS9(nSector.EWCoord, nSector.NSCoord).SectorCrossingList(iStart)
                            ' Unlike the FSX pass, the departure time is converted with 0 as the
                            ' second argument.
                            lDeptTime = TimeStringToSeconds(Leg.DeptTime, 0)
                            lMs = CalculateMileStoneTime(CUInt(iCruiseSpeed), CInt(lDeptTime), dDistDestination)
                            struct3.SectorEntryTime = CalcFS9TimeInt(lMs, FP.Repeat)
                            g_SectorDatabaseFS9(nSector.EWCoord, nSector.NSCoord).SectorCrossingList(iStart) = struct3
                            'Set sector exit
                            iLenght = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count
                            Dim cross2 As structSector_CrossingFS9
                            cross2 = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iLenght - 1)
                            cross2.SectorExitTime = struct3.SectorEntryTime
                            g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(iLenght - 1) = cross2
                        Else
                            cross.FlightPlanNumber = -(g_iFPCount - i + 1)

                            Dim lMs As UInteger
                            lDeptTime = TimeStringToSeconds(Leg.DeptTime, 0)
                            lMs = CalculateMileStoneTime(CUInt(iCruiseSpeed), CInt(lDeptTime), dDistDestination)
                            cross.SectorEntryTime = CalcFS9TimeInt(lMs, FP.Repeat)
                            g_SectorDatabaseFS9(Sr.EWCoord, Sr.NSCoord).SectorCrossingList.Add(cross)
                            Dim i2 As Integer = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count
                            If i2 = 0 Then
                                'Add the sector
                                Dim struct4 As New structSector_CrossingFS9
                                struct4.SectorExitTime = CalcFS9TimeInt(lMs, FP.Repeat)

                                struct4.FlightPlanNumber = -(g_iFPCount - i + 1)
                                g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(struct4)
                            Else
                                If iNext <> i Then
                                    'Add the airport sector
                                    struct2 = New structSector_CrossingFS9
                                    struct2.SectorExitTime = CalcFS9TimeInt(lMs, FP.Repeat)
                                    struct2.FlightPlanNumber = -(g_iFPCount - i + 1)
                                    g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Add(struct2)
                                    iNext = i
                                Else
                                    'Delete time of sector exit
                                    struct2 = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(i2 - 1)
                                    struct2.SectorExitTime = CalcFS9TimeInt(lMs, FP.Repeat)
                                    g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Item(i2 - 1) = struct2
                                End If
                            End If
                            If iPos = 0 Then iStart = g_SectorDatabaseFS9(oSector.EWCoord, oSector.NSCoord).SectorCrossingList.Count - 1
                            oSector = Sr
                            iPos += 1
                        End If
                    Loop
                End If
            Next
        Next
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                If g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Count <> 0 Then
                    'Remove sectors where entry and exit are the same
                    Dim i As Integer = 0
                    Do While i <= g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Count - 1
                        cross = g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList(i)
                        Dim DeptEntry As Long = ByteTimeToTimeFS9(cross.SectorEntryTime)
                        cross = g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList(i)
                        Dim DeptExit As Long = ByteTimeToTimeFS9(cross.SectorExitTime)
                        If DeptEntry <> 0 And DeptEntry = DeptExit Then
                            g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.RemoveAt(i)
                        Else
                            i += 1
                        End If
                    Loop
                End If
            Next
        Next
        Dim iItem As Integer = 0
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                If g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Count <> 0 Then
                    'Calculate record lenght
                    g_SectorDatabaseFS9(sEW, sNS).Recordlen = 8 + 8 * (g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Count)
                    iItem += 1
                End If
            Next
        Next
        ReDim g_SectorIndex(iItem - 1)
        Dim iPointer As Integer = g_iTraf + Marshal.SizeOf(g_SectorIndex(0)) * iItem
        Dim iCount As Integer = 0
        Dim Len As Integer
        For sNS = 0 To NS_SECTORS
            For sEW = 0 To EW_SECTORS
                If g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Count <> 0 Then
                    'Calculate FilePointers
                    If iCount = 0 Then
                        g_SectorIndex(0).FilePointer = iPointer
                        g_SectorIndex(0).Sector.EWCoord = CShort(sEW)
                        g_SectorIndex(0).Sector.NSCoord = CShort(sNS)
                        Len = g_SectorDatabaseFS9(sEW, sNS).Recordlen
                    Else
                        g_SectorIndex(iCount).FilePointer = g_SectorIndex(iCount - 1).FilePointer + Len
                        g_SectorIndex(iCount).Sector.EWCoord = CShort(sEW)
                        g_SectorIndex(iCount).Sector.NSCoord = CShort(sNS)
                        Len = g_SectorDatabaseFS9(sEW, sNS).Recordlen
                    End If
                    iCount += 1
                End If
            Next
        Next
        tsProgress.Value = 0
        tsProgress.Refresh()
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Derives the aircraft, airport and output names from one flightplan path and checks that all
    ''' three inputs exist. It then runs the compile steps in the order their offsets require, stops
    ''' at the first failure with a message box and a log line, and saves the BGL.
    ''' </summary>
    Private Sub DoCompileFP(ByVal sFP_File As String)
        Dim sPad As String = sFP_File.Substring(0, sFP_File.LastIndexOf(Path.DirectorySeparatorChar) + 1)
        Dim sFP As String = sFP_File.Substring(sFP_File.LastIndexOf(Path.DirectorySeparatorChar) + 1)
        Dim sAircraft As String
        Dim sAirport As String
        txtFile.Text = sFP
        sFP = sFP.ToLower
        ' Sibling files come from the lower-cased name, so "Flightplans_XYZ.txt" looks for
        ' "aircraft_xyz.txt" and "airports_xyz.txt" in the same folder.
        sAircraft = sFP.Replace("flightplans", "aircraft")
        sAirport = sFP.Replace("flightplans", "airports")
        If Not File.Exists(sPad & sFP) Then
            MsgBox("Flightplan file not found!" & vbCrLf & sFP, MsgBoxStyle.Exclamation, Text)
            g_sFP_File = ""
            txtFile.Text = ""
            Exit Sub
        End If
        If Not File.Exists(sPad & sAircraft) Then
            MsgBox("Aircraft file not found!" & vbCrLf & sAircraft, MsgBoxStyle.Exclamation, Text)
            g_sFP_File = ""
            txtFile.Text = ""
            Exit Sub
        End If
        If Not File.Exists(sPad & sAirport) Then
            MsgBox("Airport file not found!" & vbCrLf & sAirport, MsgBoxStyle.Exclamation, Text)
            g_sFP_File = ""
            txtFile.Text = ""
            Exit Sub
        End If
        ' The first 11 characters ("Flightplans") and the 4-character extension are removed, so
        ' "Flightplans_XYZ.txt" becomes "Traffic_XYZ.bgl".
        g_sBGL_File = txtFile.Text.Substring(11)
        g_sBGL_File = g_sBGL_File.Substring(0, g_sBGL_File.Length - 4)
        g_sBGL_File = "Traffic" & g_sBGL_File & ".bgl"
        Message("Compiling " & txtFile.Text & vbCrLf & vbCrLf, False)
        tsProgress.Visible = True
        tsMess.Text = "Reading Airport data"
        StatusStrip1.Refresh()
        ' The order matters: each step starts its index at the g_iTraf left by the step before,
        ' and the flightplan step needs the aircraft speeds.
        If Not CompileAirport(sPad, sAirport) Then
            MsgBox("Error compiling airport file!" & vbCrLf & vbCrLf & g_sError, MsgBoxStyle.Exclamation, Text)
            Message(vbCrLf & vbCrLf & "Error compiling airport file!" & vbCrLf & vbCrLf & g_sError, False)
            Message(vbCrLf & vbCrLf & "FILE NOT COMPILED: " & sFP & vbCrLf & vbCrLf, False)
            Exit Sub
        End If
        tsMess.Text = "Reading Aircraft data"
        StatusStrip1.Refresh()
        If Not CompileAircraft(sPad, sAircraft) Then
            MsgBox("Error compiling aircraft file!" & vbCrLf & vbCrLf & g_sError, MsgBoxStyle.Exclamation, Text)
            Message(vbCrLf & vbCrLf & "Error compiling aircraft file!" & vbCrLf & vbCrLf & g_sError, False)
            Message(vbCrLf & vbCrLf & "FILE NOT COMPILED: " & sFP & vbCrLf & vbCrLf, False)
            Exit Sub
        End If
        tsMess.Text = "Reading Flightplan data"
        StatusStrip1.Refresh()
        If Not CompileFP(sPad, sFP) Then
            MsgBox("Error compiling flightplan file!" & vbCrLf & vbCrLf & g_sError, MsgBoxStyle.Exclamation, Text)
            Message(vbCrLf & vbCrLf & "Error compiling flightplan file!" & vbCrLf & vbCrLf & g_sError, False)
            Message(vbCrLf & vbCrLf & "FILE NOT COMPILED: " & sFP & vbCrLf & vbCrLf, False)
            Exit Sub
        End If

        tsMess.Text = "Calculating Sector data"
        StatusStrip1.Refresh()
        If rbFSX.Checked Then
            If Not CompileSectorsFSX() Then
                MsgBox("Flightplan not compiled!" & vbCrLf & vbCrLf & g_sError, MsgBoxStyle.Exclamation, Text)
                Message(vbCrLf & vbCrLf & "Flightplan not compiled!" & vbCrLf & vbCrLf & g_sError, False)
                Message(vbCrLf & vbCrLf & "FILE NOT COMPILED: " & sFP & vbCrLf & vbCrLf, False)
                Exit Sub
            End If
        Else
            If Not CompileSectorsFS9() Then
                MsgBox("Flightplan not compiled!" & vbCrLf & vbCrLf & g_sError, MsgBoxStyle.Exclamation, Text)
                Message(vbCrLf & vbCrLf & "Flightplan not compiled!" & vbCrLf & vbCrLf & g_sError, False)
                Message(vbCrLf & vbCrLf & "FILE NOT COMPILED: " & sFP & vbCrLf & vbCrLf, False)
                Exit Sub
            End If
        End If

        tsMess.Text = "Writing to output fle"
        StatusStrip1.Refresh()
        SaveFile()

    End Sub

    ''' <summary>
    ''' Checks that the output folder and the input exist, clears the log, saves the options, and
    ''' compiles the single file or every selected file.
    ''' </summary>
    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        If txtOut.Text = "" Then
            MsgBox("No output path selected!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If Not Directory.Exists(txtOut.Text) Then
            MsgBox("Output path does not exists!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If txtFile.Text = "" Then
            MsgBox("No input file selected!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        ' If no path was stored, the text box is used as a path, but only if it names an existing
        ' file.
        If g_sFP_File = "" Then
            If Not File.Exists(txtFile.Text) Then
                MsgBox("Flightplan file not found!", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            Else
                g_sFP_File = txtFile.Text
            End If
        End If

        Message("", True)
        SaveSettings()
        If bMulti Then
            For i As Integer = 0 To g_aFP_File.GetUpperBound(0)
                DoCompileFP(g_aFP_File(i))
            Next
        Else
            DoCompileFP(g_sFP_File)
        End If


        tsMess.Text = ""
        tsProgress.Visible = False
        StatusStrip1.Refresh()
    End Sub

#Region "File handling"

#Region "Output the file"
    ''' <summary>
    ''' Copies a structure's marshalled bytes into a byte array through a temporary unmanaged
    ''' buffer. The buffer is sized with Marshal.SizeOf and freed after the copy.
    ''' </summary>
    Private Function RawSerialize(ByVal aObject As Object) As Byte()
        ' alocate ram at pointer 
        Dim iLen As Integer = Marshal.SizeOf(aObject)
        Dim pnt As IntPtr
        pnt = Marshal.AllocHGlobal(iLen)
        Marshal.StructureToPtr(aObject, pnt, False)
        Dim rawbytes(iLen - 1) As Byte
        ' copy into array 
        Marshal.Copy(pnt, rawbytes, 0, iLen)
        ' Free the ram 
        Marshal.FreeHGlobal(pnt)
        Return rawbytes
    End Function

    ''' <summary>
    ''' Fills the traffic header with the four database entries, then writes every section in the
    ''' order the compile steps computed their offsets: headers, airports, aircraft, flightplans,
    ''' sector index and sector records. Sector crossing lists are sorted just before they are
    ''' written.
    ''' </summary>
    Private Sub SaveFile()
        Dim i As Integer
        Dim j As Integer
        Dim sOutput As String
        ' With the suffix option on, "Traffic_XYZ.bgl" is saved as "Traffic_XYZ_FS9.bgl" or
        ' "Traffic_XYZ_FSX.bgl".
        If bFSXExt Then
            If rbFS9.Checked Then
                sOutput = g_sBGL_File.Replace(".bgl", "_FS9.bgl")
            Else
                sOutput = g_sBGL_File.Replace(".bgl", "_FSX.bgl")
            End If
        Else
            sOutput = g_sBGL_File
        End If
        ' A file opened in Binary mode is written from the start but never shortened, so an old,
        ' longer file is deleted first.
        If File.Exists(txtOut.Text & "\" & sOutput) Then File.Delete(txtOut.Text & "\" & sOutput)
        g_BGLHeader.SetBGL()
        g_TrafficHeader.DatabaseCount = 4
        g_TrafficHeader.Airports.DatabaseID = 1
        g_TrafficHeader.Airports.Unknown = 1
        g_TrafficHeader.Airports.DatabaseRecordSize = 16
        ' Airports are the only fixed-size records (16 bytes), so their record size is given. The
        ' other databases use 0 and store their length in each record.
        g_TrafficHeader.Airports.DatabaseIndexLength = g_iAirportCount
        g_TrafficHeader.Airports.DatabaseIndexFilePos = 168 + Marshal.SizeOf(g_TrafficHeader)
        g_TrafficHeader.Aircraft.DatabaseID = 2
        g_TrafficHeader.Aircraft.Unknown = 1
        g_TrafficHeader.Aircraft.DatabaseRecordSize = 0
        g_TrafficHeader.Aircraft.DatabaseIndexLength = g_iAircraftCount
        g_TrafficHeader.Aircraft.DatabaseIndexFilePos = 168 + Marshal.SizeOf(g_TrafficHeader) + Marshal.SizeOf(g_AirportIndex(0)) * g_iAirportCount + Marshal.SizeOf(g_AirportDatabase(0)) * g_iAirportCount
        If rbFSX.Checked Then
            ' Flightplan database ID 5 marks FSX and 3 marks FS9. ReadBGLFile reads times as
            ' 32-bit values only when it sees 5.
            g_TrafficHeader.Flightplans.DatabaseID = 5
            g_TrafficHeader.Flightplans.Unknown = 1
            g_TrafficHeader.Flightplans.DatabaseRecordSize = 0
            g_TrafficHeader.Flightplans.DatabaseIndexLength = g_iFPCount
            ' The flightplan index position is the aircraft index position plus 8 bytes per
            ' aircraft index entry plus each record's 10 bytes and name. For example, two aircraft
            ' with 5 and 8 name characters give 16 + 15 + 18 = 49.
            Dim iACLen As Integer = 0
            iACLen = iACLen + (8 * g_iAircraftCount)
            For i = 0 To g_iAircraftCount - 1
                iACLen = iACLen + (10 + g_AircraftDatabase(i).Name.GetLength(0))
            Next
            g_TrafficHeader.Flightplans.DatabaseIndexFilePos = g_TrafficHeader.Aircraft.DatabaseIndexFilePos + iACLen
        Else
            g_TrafficHeader.Flightplans.DatabaseID = 3
            g_TrafficHeader.Flightplans.Unknown = 1
            g_TrafficHeader.Flightplans.DatabaseRecordSize = 0
            g_TrafficHeader.Flightplans.DatabaseIndexLength = g_iFPCount
            Dim iACLen As Integer = 0
            iACLen = iACLen + (8 * g_iAircraftCount)
            For i = 0 To g_iAircraftCount - 1
                iACLen = iACLen + (10 + g_AircraftDatabase(i).Name.GetLength(0))
            Next
            g_TrafficHeader.Flightplans.DatabaseIndexFilePos = g_TrafficHeader.Aircraft.DatabaseIndexFilePos + iACLen
        End If
        If rbFSX.Checked Then
            g_TrafficHeader.TrafficSectors.DatabaseID = 6
            g_TrafficHeader.TrafficSectors.Unknown = 1
            g_TrafficHeader.TrafficSectors.DatabaseRecordSize = 0
            ' The sector index sits at g_iTraf, where CompileFP left the offset before the sector
            ' pass.
            g_TrafficHeader.TrafficSectors.DatabaseIndexLength = g_SectorIndex.Length
            g_TrafficHeader.TrafficSectors.DatabaseIndexFilePos = g_iTraf
        Else
            g_TrafficHeader.TrafficSectors.DatabaseIndexLength = g_SectorIndex.Length
            g_TrafficHeader.TrafficSectors.DatabaseRecordSize = 0
            g_TrafficHeader.TrafficSectors.Unknown = 1
            g_TrafficHeader.TrafficSectors.DatabaseID = 4
            g_TrafficHeader.TrafficSectors.DatabaseIndexFilePos = g_iTraf
        End If

        'Add BGL and traffic header to output file
        FileOpen(1, txtOut.Text & "\" & sOutput, OpenMode.Binary, OpenAccess.Write)
        FilePut(1, g_BGLHeader)
        FilePut(1, g_TrafficHeader)
        For i = 0 To g_iAirportCount - 1
            FilePut(1, g_AirportIndex(i))
        Next
        For i = 0 To g_iAirportCount - 1
            FilePut(1, g_AirportDatabase(i))
        Next
        For i = 0 To g_iAircraftCount - 1
            FilePut(1, g_AircraftIndex(i))
        Next
        ' Aircraft records are written field by field, with the name one character at a time, so
        ' only those fields reach the file.
        For i = 0 To g_iAircraftCount - 1
            FilePut(1, g_AircraftDatabase(i).Recordlen)
            FilePut(1, g_AircraftDatabase(i).Blank1)
            FilePut(1, g_AircraftDatabase(i).AircraftTypeNumber)
            FilePut(1, g_AircraftDatabase(i).CruiseSpeed)
            For j = 0 To g_AircraftDatabase(i).Name.GetUpperBound(0)
                FilePut(1, g_AircraftDatabase(i).Name(j))
            Next
        Next
        For i = 0 To g_iFPCount - 1
            FilePut(1, g_FPIndex(i))
        Next
        tsMess.Text = "Writing Flightplan data"
        StatusStrip1.Refresh()
        If rbFSX.Checked Then
            tsProgress.Maximum = g_iFPCount
            For i = 0 To g_iFPCount - 1
                tsProgress.Value = i
                StatusStrip1.Refresh()
                Application.DoEvents()
                ' Flightplan records are written field by field in the order ReadBGLFile reads
                ' them back: length, number, type, registration, AI %, repeat/IFR, then the legs.
                FilePut(1, g_FPDatabaseFSX(i).Recordlen)
                FilePut(1, g_FPDatabaseFSX(i).FlightplanNumber)
                FilePut(1, g_FPDatabaseFSX(i).AircraftTypeNumber)
                For j = 0 To g_FPDatabaseFSX(i).AircraftRegistration.GetLength(0) - 1
                    FilePut(1, g_FPDatabaseFSX(i).AircraftRegistration(j))
                Next
                FilePut(1, g_FPDatabaseFSX(i).PercentAI)
                FilePut(1, g_FPDatabaseFSX(i).Repeat_IFR)
                For j = 0 To g_FPDatabaseFSX(i).Flightleg.GetLength(0) - 1
                    FilePut(1, g_FPDatabaseFSX(i).Flightleg(j))
                Next
            Next
        Else 'if FS9
            tsProgress.Maximum = g_iFPCount
            For i = 0 To g_iFPCount - 1
                tsProgress.Value = i
                StatusStrip1.Refresh()
                Application.DoEvents()
                FilePut(1, g_FPDatabaseFS9(i).Recordlen)
                FilePut(1, g_FPDatabaseFS9(i).FlightplanNumber)
                FilePut(1, g_FPDatabaseFS9(i).AircraftTypeNumber)
                For j = 0 To g_FPDatabaseFS9(i).AircraftRegistration.GetLength(0) - 1
                    FilePut(1, g_FPDatabaseFS9(i).AircraftRegistration(j))
                Next
                FilePut(1, g_FPDatabaseFS9(i).PercentAI)
                FilePut(1, g_FPDatabaseFS9(i).Repeat_IFR)
                For j = 0 To g_FPDatabaseFS9(i).Flightleg.GetLength(0) - 1
                    FilePut(1, g_FPDatabaseFS9(i).Flightleg(j))
                Next
            Next
        End If

        'Write Sector Index
        tsMess.Text = "Writing Sector Index"
        StatusStrip1.Refresh()
        ' One index entry per non-empty sector, in the order CompileSectors assigned their
        ' pointers.
        For i = 0 To g_SectorIndex.GetUpperBound(0)
            FilePut(1, g_SectorIndex(i))
        Next

        'Write Sector Database
        tsMess.Text = "Writing Sector data"
        StatusStrip1.Refresh()
        ' Records are written in the same row-major order the index pointers were computed in.
        If rbFSX.Checked Then
            tsProgress.Maximum = NS_SECTORS
            For sNS As Integer = 0 To NS_SECTORS
                tsProgress.Value = sNS
                StatusStrip1.Refresh()
                Application.DoEvents()
                Dim sEW As Integer
                For sEW = 0 To EW_SECTORS
                    If g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Count <> 0 Then
                        FilePut(1, g_SectorDatabaseFSX(sEW, sNS).Recordlen)
                        FilePut(1, g_SectorDatabaseFSX(sEW, sNS).Sector)
                        'Sort the SectorCrossingList
                        Dim comparer As New SectorComparerFSX()
                        g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList.Sort(comparer)
                        For Each struct As structSector_CrossingFSX In g_SectorDatabaseFSX(sEW, sNS).SectorCrossingList
                            FilePut(1, struct)
                        Next
                    End If
                Next
            Next
        Else 'if FS9
            tsProgress.Maximum = NS_SECTORS
            For sNS As Integer = 0 To NS_SECTORS
                tsProgress.Value = sNS
                StatusStrip1.Refresh()
                Application.DoEvents()
                Dim sEW As Integer
                For sEW = 0 To EW_SECTORS
                    If g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Count <> 0 Then
                        FilePut(1, g_SectorDatabaseFS9(sEW, sNS).Recordlen)
                        FilePut(1, g_SectorDatabaseFS9(sEW, sNS).Sector)
                        'Sort the SectorCrossingList
                        Dim comparer As New SectorComparerFS9()
                        g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList.Sort(comparer)
                        For Each struct As structSector_CrossingFS9 In g_SectorDatabaseFS9(sEW, sNS).SectorCrossingList
                            FilePut(1, struct)
                        Next
                    End If
                Next
            Next
        End If
        FileClose(1)
        tsProgress.Value = 0
        StatusStrip1.Refresh()
        Message(vbCrLf & vbCrLf & "File saved as " & sOutput & vbCrLf & vbCrLf, False)
        If Not bMulti Then MsgBox("Flightplan file compiled." & vbCrLf & vbCrLf & "File saved as " & sOutput, vbInformation Or vbOKOnly, Text)
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' End stops the program at once without raising FormClosing, so settings are saved first.
    ''' </summary>
    Private Sub btnEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnd.Click
        SaveSettings()
        End
    End Sub

    ''' <summary>
    ''' Saving first stores the current custom folder as the last output before it is replaced by
    ''' the FS9 folder.
    ''' </summary>
    Private Sub mnuFS9Path_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFS9Path.Click
        SaveSettings()
        txtOut.Text = g_sFS9Path
        mnuFSXPath.Checked = False
        mnuFS9Path.Checked = True
        mnuCustomPath.Checked = False
    End Sub

    Private Sub mnuFSXPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFSXPath.Click
        SaveSettings()
        txtOut.Text = g_sFSXPath
        mnuFSXPath.Checked = True
        mnuFS9Path.Checked = False
        mnuCustomPath.Checked = False
    End Sub

    ''' <summary>
    ''' Restores the last custom folder saved in the INI. The three menu checks act as one exclusive
    ''' choice.
    ''' </summary>
    Private Sub mnuCustomPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustomPath.Click
        txtOut.Text = g_sINI.GetIniValue("output", "lastoutput", "")
        mnuFSXPath.Checked = False
        mnuFS9Path.Checked = False
        mnuCustomPath.Checked = True
    End Sub

    ''' <summary>
    ''' Adds the current folder to the recent list, then writes the options and each non-empty
    ''' recent entry to AIFPC.INI.
    ''' </summary>
    Private Sub SaveSettings()
        Dim i As Integer
        SaveOutputs()
        g_sINI.OutputFilename = g_sAppPath & "AIFPC.INI"
        ' Only a folder other than the two simulator folders is remembered as the last custom
        ' output.
        If (txtOut.Text <> g_sFSXPath) And (txtOut.Text <> g_sFS9Path) Then g_sINI.SetIniValue("OUTPUT", "LastOutPut", txtOut.Text)
        g_sINI.SetIniValue("OPTIONS", "SaveWithExt", CStr(bFSXExt))
        g_sINI.SetIniValue("OPTIONS", "fsxpath", CStr(mnuFSXPath.Checked))
        g_sINI.SetIniValue("OPTIONS", "fs9path", CStr(mnuFS9Path.Checked))
        g_sINI.SetIniValue("OPTIONS", "custompath", CStr(mnuCustomPath.Checked))
        If txtOut.Items.Count > 0 Then
            For i = 0 To txtOut.Items.Count - 1
                If txtOut.Items.Item(i) <> "" Then
                    g_sINI.SetIniValue("OPTIONS", "Output" & CStr(i), CStr(txtOut.Items.Item(i)))
                End If
            Next
        End If
        g_sINI.Save()
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        SaveSettings()
        End
    End Sub

    ''' <summary>
    ''' Toggles the suffix option. It is saved by the next SaveSettings call.
    ''' </summary>
    Private Sub mnuAddFSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddFSX.Click
        mnuAddFSX.Checked = Not mnuAddFSX.Checked
        bFSXExt = mnuAddFSX.Checked
    End Sub

    Private Sub chkFSXDays_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFSXDays.CheckedChanged
        ' bFSXDays is what CompileFP reads, so it follows the check box, including changes made
        ' from code.
        If chkFSXDays.Checked Then bFSXDays = True Else bFSXDays = False
    End Sub

    ''' <summary>
    ''' FS9 output turns off FSX day numbering and airport replacement.
    ''' </summary>
    Private Sub rbFS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFS9.Click
        chkFSXDays.Checked = False
        chkAP.Checked = False
        bFSXDays = False
    End Sub

    ''' <summary>
    ''' FSX output turns both back on, but airport replacement only when FS9CHG.txt was loaded.
    ''' </summary>
    Private Sub rbFSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFSX.Click
        chkFSXDays.Checked = True
        If bchkAP Then chkAP.Checked = True
        bFSXDays = True
    End Sub

#Region "Decompiler"
    ''' <summary>
    ''' Checks the BGL signature, then reads the four database entries of the traffic header. It
    ''' follows the airport, aircraft and flightplan indexes and writes Airports, Aircraft and
    ''' Flightplans text files into the output folder, using the name part after "Traffic". The
    ''' lines are written in the formats CompileAirport, CompileAircraft and CompileFP read.
    ''' </summary>
    Private Sub ReadBGLFile(ByVal sBGLFile As String, ByVal sOutput As String)
        Dim acList(0) As AC
        Dim AP() As Integer
        Dim b() As Integer
        txtFile.Text = sBGLFile.Substring(sBGLFile.LastIndexOf(Path.DirectorySeparatorChar) + 1)
        ' The first 7 characters ("Traffic") and ".bgl" are removed, so "Traffic_XYZ.bgl" gives
        ' "_XYZ", and the text files become "Flightplans_XYZ.txt" and so on.
        Dim sOF As String = txtFile.Text.Substring(7)
        sOF = sOF.Replace(".bgl", "")
        Dim cFP As Integer = 0
        Dim cLEGS As Integer = 0
        Dim file3 As New StreamWriter(sOutput & "\Flightplans" & sOF & ".txt")
        Dim fs As FileStream = New FileStream(sBGLFile, FileMode.Open, FileAccess.Read)
        Dim r As BinaryReader = New BinaryReader(fs)
        tsProgress.Maximum = CInt(r.BaseStream.Length)
        r.BaseStream.Seek(2, SeekOrigin.Begin)
        Dim iReclen As Integer = r.ReadInt32
        r.BaseStream.Seek(9, SeekOrigin.Begin)
        Dim iNewBlock As Integer = r.ReadInt32
        ' The file is accepted only if both signature values match. Otherwise only a message is
        ' shown.
        If iNewBlock = -1 And iReclen = 10001750 Then 'First record must be length of 10001750 and a block id of -1!
            Dim iDBID As Integer
            Dim iAP As Integer
            Dim iAPi As Integer
            Dim iACi As Integer
            Dim iFPi As Integer
            Dim MagVar As Integer
            Dim iTraf As Integer
            Dim bSeconds As Boolean
            Dim sw As StreamWriter

            ' Each database entry of the traffic header is read at a fixed offset, 20 bytes apart:
            ' ID first, then index position. Only the airport ID is checked.
            r.BaseStream.Seek(184, SeekOrigin.Begin)
            iDBID = r.ReadInt32
            iAP = r.ReadInt32 'Get Airport index position
            If iDBID <> 1 Then
                MsgBox("BGL file is not an AI traffic file", MsgBoxStyle.Exclamation, "FSX Decompiler")
                Exit Sub
            End If
            r.BaseStream.Seek(204, SeekOrigin.Begin)
            iDBID = r.ReadInt32
            iACi = r.ReadInt32 'Get Aircraft index position

            r.BaseStream.Seek(224, SeekOrigin.Begin)
            iDBID = r.ReadInt32
            iFPi = r.ReadInt32
            MagVar = r.ReadInt32
            bSeconds = False
            ' ID 5 means FSX flightplans, whose leg times are 32-bit values. The marker line
            ' written here makes CompileFP skip day renumbering on a later compile.
            If iDBID = 5 Then 'Check if Flightplan DB is FSX and set a flag for FSX IAS times in seconds
                bSeconds = True
                file3.WriteLine("//FSXDAYS=TRUE" & vbCrLf & vbCrLf)
            End If
            r.BaseStream.Seek(244, SeekOrigin.Begin)
            iDBID = r.ReadInt32
            iTraf = r.ReadInt32
            r.BaseStream.Seek(iAP, SeekOrigin.Begin)
            ReDim AP(1)
            ' Index entries are 8 bytes (a value, then a pointer). Reading stops when the position
            ' reaches the first record's pointer, because the records follow the index directly.
            ' AP(0) stays unused.
            Dim IX As Integer = r.ReadInt32
            AP(1) = r.ReadInt32
            Do Until AP(1) = r.BaseStream.Position
                ReDim Preserve AP(AP.GetUpperBound(0) + 1)
                IX = r.ReadInt32
                AP(AP.GetUpperBound(0)) = r.ReadInt32
                tsProgress.Value = CInt(r.BaseStream.Position)
                tsProgress.Refresh()
            Loop
            'Decode airports
            sw = New StreamWriter(sOutput & "\Airports" & sOF & ".txt")
            For iAPi = 1 To AP.GetUpperBound(0)
                r.BaseStream.Seek(AP(iAPi), SeekOrigin.Begin)
                Dim chars() As Char = r.ReadChars(4)
                Dim s As String = chars(0) & chars(1) & chars(2) & chars(3)
                s = s.Replace(vbNullChar, "")
                Dim lLat As Long = r.ReadInt32
                Dim lLon As Long = r.ReadInt32
                ' The stored integers are scaled to degrees (latitude by 90 / 10001750, longitude
                ' by 360 / 2^32) and truncated to 5 decimals.
                Dim dLat As Double = lLat * 90 / 10001750
                Dim dLon As Double = lLon * 360 / 4294967296
                dLon = (Fix(dLon * 100000)) / 100000
                dLat = (Fix(dLat * 100000)) / 100000
                Dim ialt As Integer = r.ReadInt32
                Dim strWrite As String
                strWrite = s & ","
                ' The sign becomes N/S or E/W and the value is made positive, so -33.5 is written
                ' as "S33* 30'".
                If (dLat < 0) Then
                    dLat = Convert.ToDouble(-CDec(CSng(dLat)))
                    strWrite = strWrite & "S"
                Else
                    dLat = CSng(dLat)
                    strWrite = strWrite & "N"
                End If
                strWrite = strWrite & Int(dLat) & "* "
                ' The fractional degrees become minutes rounded to 2 decimals. The comma
                ' replacement keeps a dot on systems that use a decimal comma.
                dLat = CInt((dLat - Int(dLat)) * 60 * 100) / 100
                strWrite = strWrite & dLat.ToString.Replace(",", ".") & "',"
                If (dLon < 0) Then
                    dLon = Convert.ToDouble(-CDec(CSng(dLon)))
                    strWrite = strWrite & "W"
                Else
                    dLon = CSng(dLon)
                    strWrite = strWrite & "E"
                End If
                strWrite = strWrite & Int(dLon) & "* "
                dLon = CInt((dLon - Int(dLon)) * 60 * 100) / 100
                ' Converts the stored metres to feet (39.37 inches per metre, 12 inches per foot)
                ' rounded half up, so 4 m is written as 13.
                strWrite = strWrite & dLon.ToString.Replace(",", ".") & "'," & Int(CSng(ialt * 39.37) / 12 + 0.5)
                sw.WriteLine(strWrite)
            Next
            sw.Close()

            ' The aircraft index is read the same way as the airport index, ending where the first
            ' record starts.
            r.BaseStream.Seek(iACi, SeekOrigin.Begin)
            ReDim b(1)
            Dim blank As Integer = r.ReadInt32
            b(1) = r.ReadInt32
            Do Until b(1) = r.BaseStream.Position
                ReDim Preserve b(b.GetUpperBound(0) + 1)
                blank = r.ReadInt32
                b(b.GetUpperBound(0)) = r.ReadInt32
                tsProgress.Value = CInt(r.BaseStream.Position)
                tsProgress.Refresh()
            Loop
            Dim acts As New Hashtable
            'Decode aircraft
            sw = New StreamWriter(sOutput & "\Aircraft" & sOF & ".txt")
            For iACi = 1 To b.GetUpperBound(0)
                r.BaseStream.Seek(b(iACi), SeekOrigin.Begin)
                ReDim Preserve acList(acList.GetUpperBound(0) + 1)
                ' Reads the 10-byte header (Int16 length, Int16 blank, Int32 type, Int16 speed),
                ' then length minus 10 name characters, and drops the null.
                acList(acList.GetUpperBound(0)).ilen = r.ReadInt16
                blank = r.ReadInt16
                ' The stored type is zero-based, so 1 is added back to give the AC# number.
                acList(acList.GetUpperBound(0)).type = r.ReadInt32 + 1
                acList(acList.GetUpperBound(0)).speed = r.ReadInt16
                acList(acList.GetUpperBound(0)).name = New String(r.ReadChars(acList(acList.GetUpperBound(0)).ilen - 10))
                acList(acList.GetUpperBound(0)).name = acList(acList.GetUpperBound(0)).name.Replace(vbNullChar, "")
                acList(acList.GetUpperBound(0)).FP = sOF.Substring(sOF.LastIndexOf("\") + 1)
                sw.Write("AC#" & CStr(acList(acList.GetUpperBound(0)).type) & ",")
                sw.Write(CStr(acList(acList.GetUpperBound(0)).speed) & ",")
                sw.Write(CStr(Chr(34)) & acList(acList.GetUpperBound(0)).name & CStr(Chr(34)))
                sw.WriteLine()
                Try
                    ' A repeated type only produces a warning. The line has already been written,
                    ' so the aircraft file keeps both entries.
                    acts.Add(acList(acList.GetUpperBound(0)).type, acList(acList.GetUpperBound(0)).name)
                Catch
                    MsgBox("There are duplicate AC numbers used in the aircraft file of this flghtplan.", MsgBoxStyle.Exclamation, Me.Text)
                End Try
            Next
            sw.Close()

            Dim t_Leg() As tLeg

            ' The first index entry gives the first record's position. Since the records follow
            ' the index directly, that position also fixes how many entries there are.
            r.BaseStream.Seek(iFPi, SeekOrigin.Begin) 'Get Flightplan index position
            Dim FP() As Long = {0}
            Dim X As Integer = r.ReadInt32
            FP(0) = r.ReadInt32
            Dim iFPPos As Long
            iFPPos = FP(0)
            tsProgress.Maximum = CInt(iFPPos)
            tsProgress.Minimum = CInt(r.BaseStream.Position)
            tsMess.Text = "Reading FP data"
            ' After the first entry, (first record position - current position) / 8 entries
            ' remain. For example, an index at 1000 with its first record at 1024 gives (1024 -
            ' 1008) / 8 = 2, so FP holds three pointers.
            ReDim FP(CInt((iFPPos - r.BaseStream.Position) / 8))
            FP(0) = iFPPos
            iFPi = 1
            Do While iFPPos > r.BaseStream.Position
                tsProgress.Value = CInt(r.BaseStream.Position)
                tsProgress.Refresh()
                Application.DoEvents()
                X = r.ReadInt32
                FP(iFPi) = r.ReadInt32 'Pointers to all Flightplans in one BGL File
                iFPi += 1
            Loop
            Application.DoEvents()
            tsProgress.Maximum = FP.GetUpperBound(0)
            tsProgress.Minimum = 0
            tsMess.Text = "Decompiling FP data"
            StatusStrip1.Refresh()
            ' Each record is read from its index pointer. Its legs run until blocksize bytes past
            ' the record start, because the stored length counts the whole record from its first
            ' byte.
            For iFPi = 0 To FP.GetUpperBound(0)
                tsProgress.Value = iFPi
                tsProgress.Refresh()
                Dim sRepeat As String
                Dim sRep As String
                Dim sReg As String
                Dim sFM As String
                r.BaseStream.Seek(FP(iFPi), SeekOrigin.Begin)
                iFPPos = r.BaseStream.Position
                ' The record holds an Int32 block size, then the plan number, then the aircraft
                ' type stored minus one. After them come 8 registration characters, the AI % byte
                ' and the repeat/IFR byte, then legs up to blocksize bytes from the record start.
                Dim blocksize As Integer = r.ReadInt32
                Dim iFPNumber As Integer = r.ReadInt32
                Dim iACType As Integer = r.ReadInt32

                iACType = iACType + 1
                Dim chars() As Char = r.ReadChars(8)
                sReg = ""
                For xt As Integer = 0 To 7
                    If chars(xt) <> vbNullChar Then sReg = sReg & chars(xt)
                Next
                Dim iRepeatIFR As Byte = 0
                Dim iRepeat As Integer = 0
                Dim iIFR As Byte
                Dim iPercentAI As Byte = r.ReadByte
                iRepeatIFR = r.ReadByte
                ' The low 3 bits give the repeat code and bit 4 gives the IFR flag, matching the
                ' 16 that CompileFP adds.
                iRepeat = (iRepeatIFR << 5) >> 5
                iIFR = iRepeatIFR >> 4
                sRepeat = ""
                Select Case iRepeat
                    Case 10 : sRepeat = "8 Week"
                    Case 9 : sRepeat = "5 Week"
                    Case 8 : sRepeat = "2 Week"
                    Case 7 : sRepeat = "Week"
                    Case 6 : sRepeat = "24h"
                    Case 5 : sRepeat = "12h"
                    Case 4 : sRepeat = "8h"
                    Case 3 : sRepeat = "6h"
                    Case 2 : sRepeat = "4h"
                    Case 1 : sRepeat = "2h"
                    Case 0 : sRepeat = "1h"
                End Select
                If iIFR = 0 Then
                    sRep = "VFR"
                Else
                    sRep = "IFR"
                End If

                cFP += 1
                sFM = ""
                ReDim t_Leg(0)
                Do Until r.BaseStream.Position >= iFPPos + blocksize
                    Dim sTo As String
                    Dim sDepart As String
                    Dim sArrive As String
                    Dim bFN As Boolean
                    Dim bTNG As Boolean
                    Dim iFlightLevel As Integer
                    Dim bit1 As Byte
                    Dim bit2 As Byte
                    Dim sFN As String
                    Dim uTime As UInteger
                    Dim uDay As UInteger
                    Dim iTime As Integer
                    Dim iDay As Integer
                    ' An FSX time is a 32-bit value: the low 24 bits are the time, the top 8 bits
                    ' are the day.
                    If bSeconds Then
                        uTime = CUInt(r.ReadInt32)
                        iTime = CInt(uTime << 8 >> 8)
                        iDay = CInt(uTime >> 24)
                        uDay = uTime >> 24 << 24
                        iTime = CInt(uTime Xor uDay)
                        sDepart = FSTimeToRealTime(iTime, iDay, bSeconds)
                        uTime = CUInt(r.ReadInt32)
                        iTime = CInt(uTime << 8 >> 8)
                        iDay = CInt(uTime >> 24)
                        sArrive = FSTimeToRealTime(iTime, iDay, bSeconds)
                    Else
                        ' An FS9 time is two bytes: the low 5 bits of the second byte and the
                        ' whole first byte form a 13-bit time, and the top 3 bits of the second
                        ' byte are the day.
                        bit1 = r.ReadByte
                        bit2 = r.ReadByte
                        iTime = (bit2 << 3) >> 3
                        iTime <<= 8
                        iTime += bit1
                        iDay = bit2 >> 5
                        sDepart = FSTimeToRealTime(iTime, iDay, bSeconds)
                        bit1 = r.ReadByte
                        bit2 = r.ReadByte
                        iTime = (bit2 << 3) >> 3
                        iTime <<= 8
                        iTime += bit1
                        iDay = bit2 >> 5
                        sArrive = FSTimeToRealTime(iTime, iDay, bSeconds)
                    End If
                    ' The departure airport is the previous leg's destination. The first leg gets
                    ' it from the last leg after the loop.
                    sFM = sTo
                    Dim chars2() As Char = r.ReadChars(4)
                    sTo = chars2(0) & chars2(1) & chars2(2) & chars2(3)
                    sTo = sTo.Replace(vbNullChar, "").ToUpper
                    bit1 = r.ReadByte
                    bit2 = r.ReadByte
                    ' Unpacks the leg word written by CompileFP. The low 10 bits are the altitude,
                    ' bits 10 to 23 the flight number, and the fourth byte holds F (bit 0), TNG
                    ' (bit 1) and "@" (bit 7). For example, the bytes 5E 49 13 01 give altitude
                    ' 350, flight 1234 and the F flag.
                    iFlightLevel = ((bit2 << 6) >> 6)
                    iFlightLevel = CInt((iFlightLevel << 8) + bit1)
                    bit1 = r.ReadByte
                    Dim iFN As Integer = bit1
                    iFN = ((iFN << 8) + bit2) >> 2
                    sFN = iFN.ToString
                    ' Flight numbers are padded to 4 digits, so 12 is written as "0012".
                    Do Until sFN.Length >= 4
                        sFN = "0" + sFN
                    Loop
                    bit2 = r.ReadByte
                    If ((bit2 << 7) >> 7) <> 0 Then
                        bFN = True
                    Else
                        bFN = False
                    End If
                    If ((bit2 << 6) >> 7) <> 0 Then
                        bTNG = True
                        sArrive = "TNG" & sArrive
                    Else
                        bTNG = False
                    End If

                    If (bit2 >> 7) <> 0 Then
                        sArrive = "@" & sArrive
                    End If
                    ReDim Preserve t_Leg(t_Leg.GetUpperBound(0) + 1)
                    t_Leg(t_Leg.GetUpperBound(0)).sTag = CStr(iFPi)
                    t_Leg(t_Leg.GetUpperBound(0)).sFrom = sFM
                    t_Leg(t_Leg.GetUpperBound(0)).sTo = sTo
                    t_Leg(t_Leg.GetUpperBound(0)).sDept = sDepart
                    t_Leg(t_Leg.GetUpperBound(0)).sArr = sArrive
                    t_Leg(t_Leg.GetUpperBound(0)).sFlight = sFN
                    t_Leg(t_Leg.GetUpperBound(0)).sFL = CStr(iFlightLevel)
                    t_Leg(t_Leg.GetUpperBound(0)).FN = bFN
                    t_Leg(t_Leg.GetUpperBound(0)).TNG = bTNG
                Loop
                ' Closes the loop: the first leg departs from the last leg's destination, as
                ' CompileFP assumes.
                t_Leg(1).sFrom = t_Leg(t_Leg.GetUpperBound(0)).sTo
                cLEGS = cLEGS + t_Leg.GetUpperBound(0)
                ' Writes the 5 header fields and then 6 fields per leg, which is the layout
                ' CompileFP checks with its field count rule.
                file3.Write("AC#" & CStr(iACType) & "," & sReg & "," & CStr(iPercentAI) & "%," & sRepeat & "," & sRep)
                'Write each leg; format is DEPART, ARRIVE, ALT = FLT NUM, Fn INDICATOR, TO ICAO CODE EG; DEPART, ARRIVE, ALT = FLT NUM, T/F, TO IACO CODE
                For w As Integer = 1 To t_Leg.GetUpperBound(0)
                    file3.Write("," & t_Leg(w).sDept & ",")
                    file3.Write(t_Leg(w).sArr & ",")
                    file3.Write(t_Leg(w).sFL & ",")
                    If t_Leg(w).FN Then file3.Write("F,") Else file3.Write("R,")
                    file3.Write(t_Leg(w).sFlight & ",")
                    file3.Write(t_Leg(w).sTo.Trim)
                Next
                file3.WriteLine()
            Next
            file3.Close()
            fs.Close()
            tsMess.Text = ""
            tsProgress.Value = 0
        Else
            MsgBox("File is not a traffic file!", MsgBoxStyle.Exclamation, Me.Text)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Same input and output checks as compiling, then reads back the single BGL or every selected
    ''' one.
    ''' </summary>
    Private Sub btnDecompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecompile.Click
        If txtOut.Text = "" Then
            MsgBox("No output path selected!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If Not Directory.Exists(txtOut.Text) Then
            MsgBox("Output path does not exists!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If txtFile.Text = "" Then
            MsgBox("No input file selected!", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        If g_sFP_File = "" Then
            If Not File.Exists(txtFile.Text) Then
                MsgBox("BGL file not found!", MsgBoxStyle.Exclamation, Text)
                Exit Sub
            Else
                g_sFP_File = txtFile.Text
            End If
        End If

        tsProgress.Visible = True
        Message("", True)
        SaveSettings()
        If bMulti Then
            For i As Integer = 0 To g_aFP_File.GetUpperBound(0)
                ' The file name is cut at the position of the first file's last backslash. This
                ' works because all files of one selection come from the same folder.
                Message("Decompiling " & g_aFP_File(i).Substring(g_sFP_File.LastIndexOf("\") + 1) & vbCrLf)
                ReadBGLFile(g_aFP_File(i), txtOut.Text)
            Next
            MsgBox("Decompiling done.", MsgBoxStyle.Information, Text)
        Else
            Message("Decompiling " & g_sFP_File.Substring(g_sFP_File.LastIndexOf("\") + 1))
            ReadBGLFile(g_sFP_File, txtOut.Text)
            MsgBox("Decompiling done.", MsgBoxStyle.Information, Text)
        End If
        tsProgress.Visible = False
    End Sub

#Region "Message"
    ''' <summary>
    ''' Appends to the log, or replaces it when bClear is True, scrolls to the end and repaints, so
    ''' progress shows during long loops that call DoEvents.
    ''' </summary>
    Private Sub Message(ByVal sMess As String, Optional ByVal bClear As Boolean = False)
        If bClear Then txtMess.Text = ""
        txtMess.Text &= sMess
        txtMess.SelectionStart = txtMess.TextLength
        txtMess.ScrollToCaret()
        txtMess.Refresh()
    End Sub
#End Region

    Private Sub AboutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Puts the current folder at the top of the recent list unless it is already listed anywhere.
    ''' </summary>
    Public Sub SaveOutputs()
        If txtOut.Text <> "" Then
            If Not txtOut.Items.Contains(txtOut.Text) Then
                'Save most recent output to top of drop-down list
                txtOut.Items.Insert(0, txtOut.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the selected flightplan file or files by running DoCheck on each.
    ''' </summary>
    Private Sub mnuCheckFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCheckFP.Click
        Message("", True)
        If bMulti Then
            For i As Integer = 0 To g_aFP_File.GetUpperBound(0)
                DoCheck(g_aFP_File(i))
            Next
        Else
            DoCheck(g_sFP_File)
        End If
    End Sub

    ''' <summary>
    ''' Confirms that a flightplan file and its aircraft and airports siblings exist, using the same
    ''' naming rule as DoCompileFP. A missing file clears the selection. No path sets a return
    ''' value, so the result is always False.
    ''' </summary>
    Private Function DoCheck(ByVal sFP_File As String) As Boolean
        Dim strPad As String = sFP_File.Substring(0, sFP_File.LastIndexOf(Path.DirectorySeparatorChar) + 1)
        Dim strFP As String = sFP_File.Substring(sFP_File.LastIndexOf(Path.DirectorySeparatorChar) + 1)
        Dim strAircraft As String
        Dim strAirport As String
        txtFile.Text = strFP
        strFP = strFP.ToLower
        strAircraft = strFP.Replace("flightplans", "aircraft")
        strAirport = strFP.Replace("flightplans", "airports")
        If Not File.Exists(strPad & strFP) Then
            MsgBox("Flightplan file not found!" & vbCrLf & strFP, MsgBoxStyle.Exclamation, Text)
            g_sFP_File = ""
            txtFile.Text = ""
            Exit Function
        End If
        If Not File.Exists(strPad & strAircraft) Then
            MsgBox("Aircraft file not found!" & vbCrLf & strAircraft, MsgBoxStyle.Exclamation, Text)
            g_sFP_File = ""
            txtFile.Text = ""
            Exit Function
        End If
        If Not File.Exists(strPad & strAirport) Then
            MsgBox("Airport file not found!" & vbCrLf & strAirport, MsgBoxStyle.Exclamation, Text)
            g_sFP_File = ""
            txtFile.Text = ""
            Exit Function
        End If
    End Function

    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        ' The menu entry opens the same file dialog as the file button.
        OpenFile()
    End Sub

    Private Sub DonateToAIFPCToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DonateToAIFPCToolStripMenuItem.Click
        frmDonation.ShowDialog()
    End Sub
End Class
