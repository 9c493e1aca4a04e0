''' <summary>
''' Plain records of the compiler. The traffic file's records are written with FilePut, one field
''' after another, and their file pointers are counted with Marshal.SizeOf, so each record that
''' both touch has no padding and one byte for each ICAO character.
''' </summary>
Public Structure strucFSX_AI_Time
    ''' <summary>
    ''' An FSX time takes four bytes; SectorComparerFSX reads them as a time only through
    ''' ByteTimeToTimeFSX.
    ''' </summary>
    Dim Byte1 As Byte
    Dim Byte2 As Byte
    Dim Byte3 As Byte
    Dim Byte4 As Byte
End Structure

''' <summary>
''' An FS9 time takes two bytes, half of FSX's, which is why every FS9 leg and crossing record is
''' shorter than its FSX twin.
''' </summary>
Public Structure strucFS9_AI_Time
    Dim Byte1 As Byte
    Dim Byte2 As Byte
End Structure

Public Structure GPoint
    Dim dLat As Double
    Dim dLong As Double
End Structure

''' <summary>
''' Two Shorts give 4 bytes, so a sector index entry of sector and pointer is 8 bytes, the step
''' CheckTrafficFile walks.
''' </summary>
Public Structure structSector
    Dim EWCoord As Short
    Dim NSCoord As Short
End Structure

''' <summary>
''' Whole degrees beside minutes with a fraction, for each of latitude and longitude.
''' </summary>
Public Structure structLatLonDeg
    Dim Latdeg As Integer
    Dim latMin As Single
    Dim LongDeg As Integer
    Dim LongMin As Single
End Structure

''' <summary>
''' Two Integers give 8 bytes, so an airport record is 4 ICAO bytes + 8 + a 4-byte elevation = 16
''' bytes.
''' </summary>
Public Structure structLatLon
    Dim Lat As Integer
    Dim Lon As Integer
End Structure

''' <summary>
''' The position is kept both as the text read and as LatLon.
''' </summary>
Public Structure structAirports
    Dim ICAO As String
    Dim sLat As String
    Dim sLon As String
    Dim sAlt As String
    Dim LatLon As structLatLonDeg
End Structure

Public Structure structAircraft
    Dim Num As String
    Dim Speed As Integer
    Dim Name As String
End Structure

Public Structure structFP
    Dim line As String
    Dim num As Integer
End Structure

''' <summary>
''' An aircraft read back from a traffic file.
''' </summary>
Public Structure AC
    Dim ilen As Short
    Dim type As Integer
    Dim speed As Short
    Dim name As String
    Dim FP As String
End Structure

''' <summary>
''' A leg read back from a traffic file.
''' </summary>
Public Structure tLeg
    Dim sTag As String
    Dim sFrom As String
    Dim sTo As String
    Dim sDept As String
    Dim sArr As String
    Dim sFlight As String
    Dim sFL As String
    Dim FN As Boolean
    Dim TNG As Boolean
End Structure

''' <summary>
''' One database's entry in the traffic header: 20 bytes, with the ID and the index position last,
''' where ReadBGLFile reads them.
''' </summary>
Public Structure structDatabase_Header
    ''' <summary>
    ''' Relative to an entry's start, DatabaseID sits at byte 12 and DatabaseIndexFilePos at byte
    ''' 16; for the first entry at 172 that gives 184 and 188, the offsets CheckTrafficFile reads.
    ''' </summary>
    Dim Unknown As Integer
    Dim DatabaseRecordSize As Integer
    Dim DatabaseIndexLength As Integer
    Dim DatabaseID As Integer
    Dim DatabaseIndexFilePos As Integer
End Structure

''' <summary>
''' Follows the 168-byte BGL header, so the four entries start at 172, 192, 212 and 232.
''' </summary>
Public Structure structTraffic_File_Header
    ''' <summary>
    ''' DatabaseCount fills bytes 168 to 171, so Airports starts at 172, each later entry 20 bytes
    ''' on; the tests expect IDs 1 and 2 for the first two entries.
    ''' </summary>
    Dim DatabaseCount As Integer
    Dim Airports As structDatabase_Header
    Dim Aircraft As structDatabase_Header
    Dim Flightplans As structDatabase_Header
    Dim TrafficSectors As structDatabase_Header
End Structure

''' <summary>
''' An airport index entry is 8 bytes: the ICAO, then the record's position.
''' </summary>
Public Structure structAirport_Index_Entry
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO1 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO2 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO3 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO4 As String
    Dim FilePointer As Integer
End Structure

Public Structure structAirport_Database_Record
    ''' <summary>
    ''' The record starts with the same four ICAO bytes as its index entry, so that key is found at
    ''' the record's first byte.
    ''' </summary>
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO1 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO2 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO3 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO4 As String
    Dim LatLong As structLatLon
    Dim Elevation As Integer
End Structure

''' <summary>
''' The aircraft record puts Recordlen and Blank1 (two Shorts, 4 bytes) before AircraftTypeNumber,
''' so the index key matches the record at byte 4.
''' </summary>
Public Structure structAircraft_Index_Entry
    Dim AircraftTypeNumber As Integer
    Dim FilePointer As Integer
End Structure

Public Structure structAircraft_Database_Record
    Dim Recordlen As Short
    Dim Blank1 As Short
    Dim AircraftTypeNumber As Integer
    Dim CruiseSpeed As Short
    ''' <summary>
    ''' The name has no fixed length, so aircraft records differ in size and are reached through the
    ''' index.
    ''' </summary>
    Dim Name() As Char
End Structure

Public Structure structFlightplan_Index_Entry
    ''' <summary>
    ''' FlightplanNumber follows the 4-byte Recordlen of the record, again at byte 4.
    ''' </summary>
    Dim FlightplanNumber As Integer
    Dim FilePointer As Integer
End Structure

Public Structure structFlightLeg_FSX
    Dim DepartureTime As strucFSX_AI_Time
    Dim ArrivalTime As strucFSX_AI_Time
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO1 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO2 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO3 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO4 As String
    ''' <summary>
    ''' One Integer carries the values its name lists, so an FSX leg is 4 + 4 + 4 + 4 = 16 bytes.
    ''' </summary>
    Dim Alt_Fn_Ufn_Tng_Uat As Integer
End Structure

Public Structure structFlightLeg_FS9
    Dim DepartureTime As strucFS9_AI_Time
    Dim ArrivalTime As strucFS9_AI_Time
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO1 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO2 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO3 As String
    <VBFixedString(1), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=1)> Dim ICAO4 As String
    ''' <summary>
    ''' With two-byte times an FS9 leg is 2 + 2 + 4 + 4 = 12 bytes.
    ''' </summary>
    Dim Alt_Fn_Ufn_Tng_Uat As Integer
End Structure

Public Structure structFlightplan_Database_RecordFSX
    Dim Recordlen As Integer
    Dim FlightplanNumber As Integer
    Dim AircraftTypeNumber As Integer
    ''' <summary>
    ''' The registration has no fixed length, so the legs of a plan record start at different
    ''' offsets from plan to plan.
    ''' </summary>
    Dim AircraftRegistration() As Char
    Dim PercentAI As Byte
    Dim Repeat_IFR As Byte
    Dim Flightleg() As structFlightLeg_FSX
End Structure

Public Structure structFlightplan_Database_RecordFS9
    Dim Recordlen As Integer
    Dim FlightplanNumber As Integer
    Dim AircraftTypeNumber As Integer
    Dim AircraftRegistration() As Char
    Dim PercentAI As Byte
    Dim Repeat_IFR As Byte
    Dim Flightleg() As structFlightLeg_FS9
End Structure

''' <summary>
''' 4 + 4 + 4 = 12 bytes per FSX crossing.
''' </summary>
Public Structure structSector_CrossingFSX
    Dim FlightPlanNumber As Integer
    Dim SectorEntryTime As strucFSX_AI_Time
    Dim SectorExitTime As strucFSX_AI_Time
End Structure

''' <summary>
''' 4 + 2 + 2 = 8 bytes per FS9 crossing.
''' </summary>
Public Structure structSector_CrossingFS9
    Dim FlightPlanNumber As Integer
    Dim SectorEntryTime As strucFS9_AI_Time
    Dim SectorExitTime As strucFS9_AI_Time
End Structure

Public Structure structTraffic_Sector_DatabaseFSX
    ''' <summary>
    ''' The leading Integer is the record's length; CheckTrafficFile adds it to the last sector
    ''' record's position and expects the file's end, so sector records come last.
    ''' </summary>
    Dim Recordlen As Integer
    ''' <summary>
    ''' The sector follows the 4-byte length, so the index key matches at byte 4 as with aircraft
    ''' and plans.
    ''' </summary>
    Dim Sector As structSector
    Dim SectorCrossingList As List(Of structSector_CrossingFSX)
End Structure

Public Structure structTraffic_Sector_DatabaseFS9
    Dim Recordlen As Integer
    Dim Sector As structSector
    Dim SectorCrossingList As List(Of structSector_CrossingFS9)
End Structure

''' <summary>
''' 4 + 4 = 8 bytes per entry.
''' </summary>
Public Structure structTraffic_Sector_Index_Entry
    Dim Sector As structSector
    Dim FilePointer As Integer
End Structure
