''' <summary>
''' Shared helpers that turn schedule time strings and airport coordinates into packed AI
''' flight-plan times for two formats, and do the great-circle math behind them. TimeStringToSeconds
''' turns a time string into seconds from the start of the week. That value is then taken as a
''' fraction of the repeat period chosen through RepeatHours. The fraction is packed with the repeat
''' index, either into a 32-bit word stored as four bytes (the FSX structures) or a 16-bit word
''' stored as two (the FS9 structures). Arrival times add the flight time at cruise speed from
''' DistanceAndHeading plus the fixed ground time; the airports come from the shared hAirportHash,
''' which must be filled first. Other routines walk a track across the sector grid, decode packed
''' times, and find scenery folders from the registry.
''' </summary>
Module modFunctions

    Public Const SECONDS_PER_MINUTE As Integer = 60
    Public Const SECONDS_PER_HOUR As Integer = 3600
    Public Const SECONDS_PER_DAY As Integer = 86400
    Public Const SECONDS_PER_WEEK As Integer = 604800
    Public Const HOURS_PER_DAY As Integer = 24
    Public Const HOURS_PER_WEEK As Integer = 168

    ''' <summary>
    ''' Size of the sector grid used by LatLonRadToSector: 256 bands from pole to pole and 384
    ''' around the globe, so each cell spans 0.703125° of latitude and 0.9375° of longitude.
    ''' </summary>
    Public Const NS_SECTORS As Integer = 256
    Public Const EW_SECTORS As Integer = 384
    Public Const PI As Double = 3.141592653589793
    Public Const FEET_PER_METRE As Double = 3.280839895

    ''' <summary>
    ''' Added once to every computed flight time in CalculateArrivalTimeFSX, CalculateArrivalTimeFS9
    ''' and CalculateMileStoneTime; CalculateLegCruiseSpeed subtracts it twice.
    ''' </summary>
    Public Const FS_FIXED_GROUND_TIME As Integer = 900 '15 MINUTES

    ''' <summary>
    ''' hAirportHash is looked up by ICAO string and cast to structAirports, so a missing key gives
    ''' Nothing to LatLonDegToRad.
    ''' </summary>
    Public hAirportHash, hAircraftHash As Hashtable
    Public bFSXDays As Boolean

    ''' <summary>
    ''' Repeat periods in hours; a caller passes the index into this array, not the hours, and that
    ''' index is stored in the packed word's top bits.
    ''' </summary>
    Public RepeatHours() As Integer = {1, 2, 4, 6, 8, 12, 24, 168, 336, 840, 1344}

    ''' <summary>
    ''' Computes the packed 32-bit arrival time for a leg; the departure word is built the same way
    ''' but only the arrival is returned.
    ''' </summary>
    Public Function CalculateArrivalTimeFSX(CruiseSpeed As Integer, StartICAO As String, EndICAO As String, sDeptTime As String, iRepeat As Integer) As strucFSX_AI_Time
        Dim iDeptSeconds As Integer, iArrivalSeconds As UInteger, iDistance As Double, iHeading As Double
        Dim StartP As GPoint, EndP As GPoint
        Dim iHighBits, iArrival As UInteger, iTime As Double

        Dim iTimeShift As Long
        Dim iRepeatBits As UInteger, iPeriod As UInteger, iLowBits As UInteger

        Dim iLowHalf As UShort, iDeptWord As UInteger
        Dim iHighHalf As UShort

        Dim tTime As New strucFSX_AI_Time

        ' The True flag makes TimeStringToSeconds drop any seconds, so 32-bit times are
        ' minute-aligned.
        iDeptSeconds = TimeStringToSeconds(sDeptTime, True)

        iPeriod = RepeatHours(iRepeat) * SECONDS_PER_HOUR
        ' The time becomes a 24-bit fraction of the period, e.g. repeat index 6 (24 h, 86400 s)
        ' with 12:00 gives 43200 * 2^24 / 86400 = &H800000.
        iTimeShift = CType(Fix((iDeptSeconds * &H1000000L) / iPeriod), Long)
        ' A day-prefixed time longer than the period wraps, e.g. "2/12:00" on a daily repeat is
        ' 2.5 periods and reduces to &H800000 again.
        Do While iTimeShift >= &H1000000
            iTimeShift -= &H1000000
        Loop

        iRepeatBits = iRepeat << 24
        iDeptWord = iRepeatBits Xor iTimeShift

        StartP = LatLonDegToRad(CType(hAirportHash(StartICAO), structAirports))
        EndP = LatLonDegToRad(CType(hAirportHash(EndICAO), structAirports))

        Call DistanceAndHeading(StartP, EndP, iDistance, iHeading)
        iTime = CruiseSpeed / SECONDS_PER_HOUR
        ' Distance is in nautical miles and CruiseSpeed per hour, so e.g. 300 NM at 450 gives 300
        ' / 0.125 = 2400 seconds.
        iArrivalSeconds = CType(Fix(iDistance / iTime), UInteger)
        iArrival = CType(iDeptSeconds + CType(iArrivalSeconds, Long) + FS_FIXED_GROUND_TIME, UInteger)

        iPeriod = RepeatHours(iRepeat) * SECONDS_PER_HOUR
        iTimeShift = CType(Fix(iArrival * &H1000000L / iPeriod), Long)
        Do While iTimeShift >= &H1000000
            iTimeShift -= &H1000000
        Loop

        iRepeatBits = iRepeat << 24
        ' Adding the repeat bits equals the Xor used for the departure word, because the fraction
        ' never reaches bit 24.
        iArrival = iRepeatBits + iTimeShift

        ' Splits the word into 16-bit halves; the shifts on UShort values below then keep only the
        ' low or high byte of each half.
        iHighHalf = iArrival >> 16
        iHighBits = CInt(iHighHalf) << 16

        iLowBits = iArrival - iHighBits

        iLowHalf = CType(iLowBits, UShort)

        ' Bytes are stored least significant first, e.g. &H06800000 becomes Byte1=0, Byte2=0,
        ' Byte3=&H80, Byte4=&H06; ByteTimeToTimeFSX reverses this.
        tTime.Byte3 = CType(iHighHalf << 8 >> 8, Byte)
        tTime.Byte4 = CType(iHighHalf >> 8, Byte)

        tTime.Byte1 = CType(iLowHalf << 8 >> 8, Byte)
        tTime.Byte2 = CType(iLowHalf >> 8, Byte)

        Return tTime
    End Function

    ''' <summary>
    ''' Same as CalculateArrivalTimeFSX, but the fraction has 13 bits and the repeat index sits from
    ''' bit 13 up, giving a 16-bit word of two bytes.
    ''' </summary>
    Public Function CalculateArrivalTimeFS9(CruiseSpeed As Integer, StartICAO As String, EndICAO As String, sDeptTime As String, iRepeat As Integer) As strucFS9_AI_Time
        Dim iDeptSeconds As Integer, iArrivalSeconds As UInteger, iDistance As Double, iHeading As Double
        Dim StartP As GPoint, EndP As GPoint
        Dim iDeptWord As UShort, iArrival As Integer, iTime As Double

        Dim iTimeShift As Long
        Dim iPeriod As UInteger

        Dim iRepeatBits As UInteger, iArrivalWord As UShort

        Dim tTime As New strucFS9_AI_Time

        iDeptSeconds = TimeStringToSeconds(sDeptTime, 0)

        iPeriod = RepeatHours(iRepeat) * SECONDS_PER_HOUR
        ' The fraction has 13 bits, e.g. index 7 (168 h) with "2/12:00" = 216000 s gives
        ' Fix(216000 * 8192 / 604800) = 2925.
        iTimeShift = CType(Fix((iDeptSeconds * &H2000L) / iPeriod), Long)
        Do While iTimeShift >= &H2000
            iTimeShift -= &H2000
        Loop

        ' 7 << 13 = 57344, and 57344 + 2925 = 60269 = &HEB6D, stored as Byte1=&H6D, Byte2=&HEB.
        iRepeatBits = iRepeat << 13
        iDeptWord = CType((iRepeatBits Xor iTimeShift), UShort)

        StartP = LatLonDegToRad(CType(hAirportHash(StartICAO), structAirports))
        EndP = LatLonDegToRad(CType(hAirportHash(EndICAO), structAirports))

        Call DistanceAndHeading(StartP, EndP, iDistance, iHeading)
        iTime = CruiseSpeed / SECONDS_PER_HOUR
        iArrivalSeconds = CType(Fix(iDistance / iTime), UInteger)
        ' Unlike the 32-bit variant, seconds in the departure time are kept here because the flag
        ' passed is 0.
        iArrival = CType(iDeptSeconds + iArrivalSeconds + FS_FIXED_GROUND_TIME, Integer)

        iPeriod = RepeatHours(iRepeat) * SECONDS_PER_HOUR
        iTimeShift = CType(Fix((iArrival * &H2000L) / iPeriod), Long)
        Do While iTimeShift >= &H2000
            iTimeShift -= &H2000
        Loop

        iRepeatBits = iRepeat << 13
        iArrival = CType((iRepeatBits Xor iTimeShift), Integer)

        iArrivalWord = CType(iArrival, UShort)

        tTime.Byte1 = CType(iArrivalWord << 8 >> 8, Byte)
        tTime.Byte2 = CType(iArrivalWord >> 8, Byte)

        Return tTime
    End Function

    ''' <summary>
    ''' Great-circle distance (in nautical miles) and initial true heading (in radians, 0 to 2*PI)
    ''' from StartP to EndP, both in radians.
    ''' </summary>
    Public Sub DistanceAndHeading(StartP As GPoint, EndP As GPoint, ByRef Distance As Double, ByRef Heading As Double)
        'Reproduces a function in FSX Executables
        Dim dDist, dHead As Double
        Dim dC1 As Double

        'Distance (result)
        dDist = (Math.Sin(StartP.dLat) * Math.Sin(EndP.dLat)) + _
                (Math.Cos(StartP.dLat) * Math.Cos(EndP.dLat) * _
                Math.Cos((StartP.dLong - EndP.dLong)))

        ' Rounding can push the cosine slightly past ±1, where Math.Acos would return NaN.
        If dDist > 1.0 Then dDist = 1.0 Else If dDist < -1 Then dDist = -1

        dDist = Math.Acos(dDist)

        'Cosine of latitude very close to 0?
        If Math.Cos(StartP.dLat) < 0.000001 Then
            If StartP.dLat > 0 Then
                'Starting at the North Pole, courses are South
                dHead = PI
            Else
                'Starting at the South Pole, courses are North
                dHead = 2 * PI
            End If
        Else
            'Calculate Heading
            dC1 = (Math.Sin(EndP.dLat) - (Math.Sin(StartP.dLat) * Math.Cos(dDist))) / _
                           (Math.Sin(dDist) * Math.Cos(StartP.dLat))

            If dC1 > 1.0 Then dC1 = 1.0 Else If dC1 < -1 Then dC1 = -1

            dHead = Math.Acos(dC1)

            ' With east-positive longitudes, a destination to the west makes this sine
            ' non-negative, so the angle is mirrored into PI..2*PI; e.g. from (0,0) to one degree
            ' east, dC1 = 0 and the heading stays PI/2.
            If Math.Sin(StartP.dLong - EndP.dLong) >= 0 Then
                dHead = (2 * PI) - dHead
            End If
        End If

        ' One arc minute of a great circle is one nautical mile, so radians times 180*60/PI gives
        ' the distance in nautical miles.
        Distance = dDist * 180 * 60 / PI
        Heading = dHead

    End Sub

    Public Function LatLonRadToSector(Punt As GPoint) As structSector

        ' Longitude -PI maps to column 0 and +PI to 384; latitude +PI/2 (north pole) maps to row 0
        ' and -PI/2 to 256, so (0,0) falls in column 192, row 128.
        LatLonRadToSector.EWCoord = CType(Fix((PI + Punt.dLong) * EW_SECTORS / (2 * PI)), Short)
        LatLonRadToSector.NSCoord = CType(Fix((0.5 * PI - Punt.dLat) * NS_SECTORS / PI), Short)

    End Function

    Public Function LatLonDegToRad(strAP As structAirports) As GPoint
        Dim dLat, dLong As Double

        ' Minutes carry the same sign as degrees (see SplitLatLon), so S 33° 56.5' becomes -33 +
        ' -56.5/60 = -33.941667.
        dLat = strAP.LatLon.Latdeg + strAP.LatLon.latMin / 60.0
        dLong = strAP.LatLon.LongDeg + strAP.LatLon.LongMin / 60.0

        LatLonDegToRad.dLat = dLat * (PI / 180.0)
        LatLonDegToRad.dLong = dLong * (PI / 180.0)
    End Function

    ''' <summary>
    ''' Parses strings of the form "N47* 26.5'": spaces are removed, the part before "*" is a
    ''' hemisphere letter followed by whole degrees, and the part after is minutes with an optional
    ''' trailing quote.
    ''' </summary>
    Public Function SplitLatLon(ByVal slat As String, ByVal sLon As String) As structLatLonDeg
        Dim latdeg, LongDeg As Integer
        Dim latmin, longmin As Single
        slat = slat.Replace(" ", "")
        sLon = sLon.Replace(" ", "")

        Dim arrLat() As String = slat.Split("*")
        Dim arrLong() As String = sLon.Split("*")

        Dim latfactor, longfactor As Integer
        latfactor = 1
        longfactor = 1

        arrLat(0) = arrLat(0).Replace("*", "")
        ' Substring(1) skips the hemisphere letter; a value without it, or without "*", raises an
        ' exception here or on arrLat(1).
        latdeg = CInt(arrLat(0).Substring(1))
        arrLat(1) = arrLat(1).Replace("'", "")
        latmin = CSng(Val(arrLat(1)))

        If arrLat(0).ToUpper.StartsWith("S") Then latfactor = -1
        latdeg = latdeg * latfactor
        ' Southern latitudes negate both degrees and minutes so their sum stays consistent in
        ' LatLonDegToRad and LatLonToPseudo.
        latmin = latfactor * latmin

        arrLong(0) = arrLong(0).Replace("*", "")
        LongDeg = CInt(arrLong(0).Substring(1))
        arrLong(1) = arrLong(1).Replace("'", "")
        longmin = CSng(Val(arrLong(1)))

        If arrLong(0).ToUpper.StartsWith("W") Then longfactor = -1
        LongDeg = LongDeg * longfactor
        longmin = longfactor * longmin

        SplitLatLon.Latdeg = latdeg
        SplitLatLon.latMin = latmin
        SplitLatLon.LongDeg = LongDeg
        SplitLatLon.LongMin = longmin

    End Function

    Public Function LatLonToPseudo(strAP As structAirports) As structLatLon
        Dim dLat, dLong As Double

        dLat = strAP.LatLon.Latdeg + strAP.LatLon.latMin / 60.0
        dLong = strAP.LatLon.LongDeg + strAP.LatLon.LongMin / 60.0

        ' Latitude is scaled so 90° maps to 10001750, the same figure SetBGL writes as the north
        ' bound; longitude is scaled so a full 360° spans 2^32, e.g. 90° E gives 1073741824.
        LatLonToPseudo.Lat = CType(Fix(dLat * 10001750 / 90), Integer)
        LatLonToPseudo.Lon = CType(Fix(dLong * &H100000000L / 360), Integer)

    End Function

    Public Function StringToByte(s As String) As Byte()
        Dim myByte(s.Length - 1) As Byte, i As Integer

        For i = 0 To s.Length - 1
            ' Asc gives one code value per character, so the array length equals the string
            ' length.
            myByte(i) = Asc(s.Substring(i, 1))
        Next i

        StringToByte = myByte

    End Function

    ''' <summary>
    ''' Packs a departure time string into the 32-bit form, using the same fraction and byte layout
    ''' as the arrival part of CalculateArrivalTimeFSX.
    ''' </summary>
    Public Function CalcFSXTime(sTime As String, Repeat As Integer) As strucFSX_AI_Time
        Dim iDeptSeconds As Integer
        Dim iLowBits, iHighBits, iPeriod As UInteger

        Dim iTimeShift As Long
        Dim iHighHalf As UShort, iWord As UInteger
        Dim iRepeatBits As UInteger

        Dim iLowHalf As UShort

        Dim tTime As New strucFSX_AI_Time


        iDeptSeconds = TimeStringToSeconds(sTime, True)

        iPeriod = RepeatHours(Repeat) * SECONDS_PER_HOUR
        iTimeShift = CType(Fix((iDeptSeconds * &H1000000L) / iPeriod), Long)
        Do While iTimeShift >= &H1000000
            iTimeShift -= &H1000000
        Loop

        iRepeatBits = Repeat << 24
        iWord = iRepeatBits + iTimeShift

        iHighHalf = iWord >> 16
        iHighBits = CInt(iHighHalf) << 16

        iLowBits = iWord - iHighBits

        iLowHalf = CType(iLowBits, UShort)

        tTime.Byte3 = CType(iHighHalf << 8 >> 8, Byte)
        tTime.Byte4 = CType(iHighHalf >> 8, Byte)

        tTime.Byte1 = CType(iLowHalf << 8 >> 8, Byte)
        tTime.Byte2 = CType(iLowHalf >> 8, Byte)

        Return tTime

    End Function

    ''' <summary>
    ''' Same as CalcFSXTime but starts from seconds; any value over one week is reduced by one week
    ''' before scaling.
    ''' </summary>
    Public Function CalcFSXTimeInt(iTime As UInteger, Repeat As Integer) As strucFSX_AI_Time
        Dim iSeconds As UInteger, iLowBits, iPeriod As UInteger

        Dim iTimeShift As Long
        Dim iHighHalf As UShort, iWord As UInteger
        Dim iRepeatBits As UInteger, iHighBits As UInteger

        Dim iLowHalf As UShort

        Dim tTime As New strucFSX_AI_Time

        iSeconds = iTime
        If iSeconds > SECONDS_PER_WEEK Then iSeconds -= SECONDS_PER_WEEK

        iPeriod = RepeatHours(Repeat) * SECONDS_PER_HOUR
        iTimeShift = CType(Fix((iSeconds * &H1000000L) / iPeriod), Long)
        Do While iTimeShift >= &H1000000
            iTimeShift -= &H1000000
        Loop

        iRepeatBits = Repeat << 24
        iWord = iRepeatBits + iTimeShift

        iHighHalf = iWord >> 16
        iHighBits = CInt(iHighHalf) << 16

        iLowBits = iWord - iHighBits

        iLowHalf = CType(iLowBits, UShort)

        tTime.Byte3 = CType(iHighHalf << 8 >> 8, Byte)
        tTime.Byte4 = CType(iHighHalf >> 8, Byte)

        tTime.Byte1 = CType(iLowHalf << 8 >> 8, Byte)
        tTime.Byte2 = CType(iLowHalf >> 8, Byte)

        Return tTime

    End Function

    ''' <summary>
    ''' Packs a time string into the 16-bit form, keeping seconds, with the layout of
    ''' CalculateArrivalTimeFS9.
    ''' </summary>
    Public Function CalcFS9Time(sTime As String, Repeat As Integer) As strucFS9_AI_Time
        Dim iDeptSeconds As Integer
        Dim iPeriod As Integer

        Dim iTimeShift As Long
        Dim iWord As UShort

        Dim iRepeatBits As UInteger

        Dim tTime As New strucFS9_AI_Time

        iDeptSeconds = TimeStringToSeconds(sTime, 0)

        iPeriod = RepeatHours(Repeat) * SECONDS_PER_HOUR
        iTimeShift = CType(Fix((iDeptSeconds * &H2000L) / iPeriod), Long)
        Do While iTimeShift >= &H2000
            iTimeShift -= &H2000
        Loop

        iRepeatBits = Repeat << 13
        iWord = CType(iRepeatBits + iTimeShift, UShort)

        tTime.Byte1 = CType(iWord << 8 >> 8, Byte)
        tTime.Byte2 = CType(iWord >> 8, Byte)

        Return tTime

    End Function

    ''' <summary>
    ''' Integer-seconds form of CalcFS9Time, with the same one-week reduction as CalcFSXTimeInt.
    ''' </summary>
    Public Function CalcFS9TimeInt(iTime As UInteger, Repeat As Integer) As strucFS9_AI_Time
        Dim iDeptSeconds As Integer

        Dim iTimeShift As Long
        Dim iWord As UShort

        Dim iRepeatBits As UInteger

        Dim iPeriod As UInteger

        Dim tTime As New strucFS9_AI_Time

        iDeptSeconds = CType(iTime, Integer)
        If iDeptSeconds > SECONDS_PER_WEEK Then iDeptSeconds -= SECONDS_PER_WEEK

        iPeriod = RepeatHours(Repeat) * SECONDS_PER_HOUR
        iTimeShift = CType(Fix((iDeptSeconds * &H2000L) / iPeriod), Long)
        Do While iTimeShift >= &H2000
            iTimeShift -= &H2000
        Loop

        iRepeatBits = Repeat << 13
        iWord = CType(iRepeatBits + iTimeShift, UShort)

        tTime.Byte1 = CType(iWord << 8 >> 8, Byte)
        tTime.Byte2 = CType(iWord >> 8, Byte)

        Return tTime

    End Function

    ''' <summary>
    ''' Turns a packed fraction count back into a clock string, e.g. &amp;H800000 with a 24-hour
    ''' repeat gives 0.5 * 24 = 12 h, shown as "12:00:00".
    ''' </summary>
    Public Function FSTimeToRealTime(iTime As Integer, iRepeat As Integer, bFSX As Boolean) As String
        Dim iMults As Integer, iReal As Double
        Dim TotDays, TotHours, TotMins, TotSecs As String
        iMults = RepeatHours(iRepeat)

        If bFSX Then
            iReal = iTime / &H1000000 * iMults
        Else
            iReal = iTime / &H2000 * iMults
        End If

        ' The fraction in hours is peeled into days, hours, minutes and seconds, each step
        ' rescaling the remainder.
        TotDays = CStr(Int(iReal / 24))
        iReal = (iReal / 24 - Val(TotDays)) * 24
        TotHours = CStr(Int(iReal))
        iReal = (iReal - Val(TotHours)) * 60
        TotMins = CStr(Int(iReal))
        iReal = (iReal - Val(TotMins)) * 60
        ' Seconds are rounded, so a carry of 60 seconds, then 60 minutes, then 24 hours is passed
        ' upward by the checks below.
        TotSecs = CStr(Int(iReal + 0.5))
        If Val(TotSecs) = 60 Then
            TotSecs = 0
            TotMins = CStr(Val(TotMins) + 1)
        End If

        If Val(TotMins) = 60 Then
            TotMins = 0
            TotHours = CStr(Val(TotHours) + 1)
        End If

        If Val(TotHours) = 24 Then
            TotHours = "00"
            TotDays = CStr(Val(TotDays) + 1)
        End If

        If TotHours.Length = 1 Then TotHours = "0" + TotHours
        If TotMins.Length = 1 Then TotMins = "0" + TotMins
        If TotSecs.Length = 1 Then TotSecs = "0" + TotSecs
        ' Only repeats longer than a day have a day part, so only they are shown as "D/HH:MM:SS".
        If iMults > 24 Then
            Return TotDays + "/" + TotHours + ":" + TotMins + ":" + TotSecs
        Else
            Return TotHours + ":" + TotMins + ":" + TotSecs
        End If

    End Function

    ''' <summary>
    ''' Parses "[d/]HH[:MM[:SS]]", with optional "@" and "TNG" markers removed, into seconds from
    ''' the start of the week; e.g. "3/08:30" gives 259200 + 28800 + 1800 = 289800.
    ''' </summary>
    Public Function TimeStringToSeconds(sTime As String, bFSX As Integer, Optional bUseDay As Boolean = True) As UInteger
        Dim arrTime() As String
        Dim iWeekDay As Short = 0, iHour, iMin, iSec As Short
        Dim ReturnVar As UInteger
        sTime = sTime.Replace("@", "")
        sTime = sTime.Replace("TNG", "")
        'Put Weekday of month into seconds total
        If sTime.IndexOf("/") >= 0 Then iWeekDay = CType(sTime.Substring(0, 1), Short)
        If bUseDay = False Then iWeekDay = 0

        ' With no "/", IndexOf gives -1 and Substring(0) keeps the whole string.
        sTime = sTime.Substring(sTime.IndexOf("/") + 1)
        ' A five-character "HH:MM" gets ":00" appended.
        If sTime.Length = 5 Then sTime = sTime + ":00"

        arrTime = sTime.Split(":"c)
        iHour = 0
        iMin = 0
        iSec = 0

        Select Case arrTime.GetLength(0) - 1
            Case 0
                iHour = CType(arrTime(0), Short)
            Case 1
                iHour = CType(arrTime(0), Short)
                iMin = CType(arrTime(1), Short)
            Case 2
                iHour = CType(arrTime(0), Short)
                iMin = CType(arrTime(1), Short)
                iSec = CType(arrTime(2), Short)
        End Select

        ' A non-zero flag drops the seconds; the 32-bit callers pass True.
        If bFSX Then iSec = 0

        ReturnVar = CType(iHour * SECONDS_PER_HOUR + iMin * SECONDS_PER_MINUTE + iSec + _
                           iWeekDay * SECONDS_PER_DAY, UInteger)

        Return ReturnVar
    End Function

    ''' <summary>
    ''' Inverse of DistanceAndHeading: moves from Start by Distance nautical miles along Heading
    ''' radians and returns the point reached, in radians.
    ''' </summary>
    Public Function GeographPointAtDistanceAndHeading(Start As GPoint, Distance As Double, Heading As Double) As GPoint
        Dim dTrueHeadingRads, dDistanceRads As Double, dHeadingChange As Double
        Dim dX As Double

        ' Convert inputs to radians
        dDistanceRads = Distance * PI / (180 * 60)
        dTrueHeadingRads = Heading

        'Calculate latitude
        dX = Math.Sin(Start.dLat) * Math.Cos(dDistanceRads) + _
            Math.Cos(Start.dLat) * Math.Sin(dDistanceRads) * Math.Cos(dTrueHeadingRads)

        ' Clamped so Math.Asin cannot return NaN from rounding error.
        If dX > 1 Then dX = 1 Else If dX < -1 Then dX = -1

        GeographPointAtDistanceAndHeading.dLat = Math.Asin(dX)

        'Calculate longitude
        dHeadingChange = Math.Atan2(Math.Sin(dTrueHeadingRads) * Math.Sin(dDistanceRads) * _
                                       Math.Cos(Start.dLat), Math.Cos(dDistanceRads) - _
                                       (Math.Sin(Start.dLat) * Math.Sin(GeographPointAtDistanceAndHeading.dLat)))

        'NormalizeLongitude
        GeographPointAtDistanceAndHeading.dLong = ((Start.dLong + dHeadingChange + PI) Mod (2 * PI)) - PI
        If GeographPointAtDistanceAndHeading.dLong > PI Then
            GeographPointAtDistanceAndHeading.dLong = GeographPointAtDistanceAndHeading.dLong - (2 * PI)
        Else
            If GeographPointAtDistanceAndHeading.dLong < -PI Then
                GeographPointAtDistanceAndHeading.dLong = GeographPointAtDistanceAndHeading.dLong + (2 * PI)
            End If
        End If

    End Function
    ''' <summary>
    ''' Finds where a straight great-circle track first leaves TransitionSector, starting from
    ''' TransitionDistance nautical miles along it; both ByRef arguments are updated for the next
    ''' call.
    ''' </summary>
    Public Function DetermineTransitionPoint(StartGPoint As GPoint, TotalDistance As Double, Heading As Double, ByRef TransitionDistance As Double, ByRef TransitionSector As structSector) As Boolean
        Dim dCurDistance, dMid, dStartDistance As Double
        Dim ptTestGPoint, ptMidGPoint As GPoint
        Dim tstSector, midSector As structSector, Found As Boolean

        Found = True

        dStartDistance = TransitionDistance
        ' The search window is the next 200 nautical miles of the track.
        dCurDistance = dStartDistance + 200

        'Test for going past the end of plan
        If dCurDistance > TotalDistance Then

            dCurDistance = TotalDistance
            ptTestGPoint = GeographPointAtDistanceAndHeading(StartGPoint, dCurDistance, Heading)
            tstSector = LatLonRadToSector(ptTestGPoint)

            If tstSector.EWCoord = TransitionSector.EWCoord And tstSector.NSCoord = TransitionSector.NSCoord Then
                TransitionDistance = dCurDistance
                TransitionSector = tstSector
                Return False
            End If

        End If

        ' Bisection: dStartDistance stays in the current sector and dCurDistance is moved to the
        ' nearest known point outside it, until they are within 0.1 nautical mile.
        Do While dStartDistance < dCurDistance - 0.1!
            dMid = (dStartDistance + dCurDistance) / 2
            ptMidGPoint = GeographPointAtDistanceAndHeading(StartGPoint, dMid, Heading)
            midSector = LatLonRadToSector(ptMidGPoint)

            If midSector.EWCoord = TransitionSector.EWCoord And midSector.NSCoord = TransitionSector.NSCoord Then
                dStartDistance = dMid
            Else
                dCurDistance = dMid
                tstSector = midSector
            End If

        Loop

        ' The returned distance is just past the boundary, so the point lies in the new sector
        ' held in tstSector.
        TransitionDistance = dCurDistance
        TransitionSector = tstSector

        Return True

    End Function
    ''' <summary>
    ''' Time reached after Distance nautical miles at CruiseSpeed per hour, plus one fixed ground
    ''' time, e.g. 300 NM at 450 from 0 gives 2400 + 900 = 3300.
    ''' </summary>
    Public Function CalculateMileStoneTime(CruiseSpeed As UInteger, DepartTime As Integer, Distance As Double) As UInteger
        Dim iHours As Double, iSeconds As UInteger

        iHours = CruiseSpeed / SECONDS_PER_HOUR
        iSeconds = CType(Fix(Distance / iHours), UInteger)

        Return CType(DepartTime + iSeconds + FS_FIXED_GROUND_TIME, UInteger)

    End Function
    ''' <summary>
    ''' Speed needed to cover Distance in TravelTime after two ground times, rounded, e.g. 900 NM in
    ''' 9000 s gives 900 / 7200 * 3600 = 450.
    ''' </summary>
    Public Function CalculateLegCruiseSpeed(TravelTime As UInteger, Distance As Double, CruiseSpeed As Integer) As Integer
        Dim Speed As Double, iNewTime As UInteger
        ' Legs of 1800 seconds or less leave no flight time, so the given cruise speed is
        ' returned.
        If TravelTime > FS_FIXED_GROUND_TIME * 2 Then
            iNewTime = CType(TravelTime - FS_FIXED_GROUND_TIME * 2, UInteger)
            Speed = Distance / iNewTime * SECONDS_PER_HOUR
            Return CType(Fix(Speed + 0.5), Integer)
        Else
            Return CruiseSpeed
        End If

    End Function

    ''' <summary>
    ''' Rebuilds the 32-bit word from bytes stored least significant first, e.g. Byte4=&amp;H06,
    ''' Byte3=&amp;H80, others 0 gives &amp;H06800000; Long keeps words with the top bit set
    ''' positive.
    ''' </summary>
    Public Function ByteTimeToTimeFSX(sTime As strucFSX_AI_Time) As Long
        Dim iTime As Long, iTemp As Integer
        iTime = sTime.Byte4
        iTime <<= 8
        iTime += sTime.Byte3
        iTime <<= 16
        iTemp = sTime.Byte2
        iTemp <<= 8
        iTemp += sTime.Byte1
        iTime += iTemp

        Return iTime

    End Function

    ''' <summary>
    ''' Rebuilds the 16-bit word, e.g. Byte2=&amp;HEB, Byte1=&amp;H6D gives 60269.
    ''' </summary>
    Public Function ByteTimeToTimeFS9(sTime As strucFS9_AI_Time) As Integer
        Dim iTime As Integer
        iTime = sTime.Byte2
        iTime <<= 8
        iTime += sTime.Byte1

        Return iTime

    End Function

    Public Function RenumDay(sTime As String) As String
        Dim iDay As Short, bAt, bTNG As Boolean
        bAt = False
        bTNG = False
        If sTime.IndexOf("@") >= 0 Then
            bAt = True
            sTime = sTime.Replace("@", "")
        End If
        If sTime.IndexOf("TNG") >= 0 Then
            bTNG = True
            sTime = sTime.Replace("TNG", "")
        End If

        If sTime.IndexOf("/") >= 0 Then
            iDay = CType(sTime.Substring(0, 1), Short)
            sTime = sTime.Substring(sTime.IndexOf("/"))
            iDay -= 1
            If iDay = -1 Then iDay = 6
            sTime = iDay.ToString + sTime
        End If

        ' Markers are put back as a prefix in the order "@TNG", wherever they were in the input.
        If bTNG Then sTime = "TNG" + sTime
        If bAt Then sTime = "@" + sTime
        Return sTime
    End Function


    ''' <summary>
    ''' Accepts "[d/]HH:MM[:SS]" with hours up to 23 and minutes and seconds up to 59; a string
    ''' without ":" is rejected.
    ''' </summary>
    Public Function CheckTime(ByVal sTime As String) As Boolean
        Dim arrTime() As String

        sTime = sTime.Replace("@", "")
        sTime = sTime.Replace("TNG", "")

        ' Removes a single-digit day and its "/"; a two-digit day would leave its "/" in the hour
        ' field.
        If sTime.IndexOf("/") >= 0 Then sTime = sTime.Substring(2)

        arrTime = sTime.Split(":"c)

        If arrTime.Length = 1 Then Return False
        If arrTime.Length = 2 Then
            If arrTime(0).Length > 2 Then Return False
            If arrTime(1).Length > 2 Then Return False
        End If

        If Val(arrTime(0)) > 23 Then Return False
        If Val(arrTime(1)) > 59 Then Return False
        If arrTime.Length = 3 Then
            If Val(arrTime(2)) > 59 Then Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the install folder from a read-only HKLM registry key, checks that the expected
    ''' executable is there, and returns its "Scenery\World\Scenery" folder, or an empty string if
    ''' the key or the executable is missing.
    ''' </summary>
    Public Function GetFSXPath() As String
        Dim sValue, sSubKey, FSXPath As String
        sValue = ""
        FSXPath = ""
        sSubKey = ("SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\10.0")

        Dim rkKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sSubKey, False)
        If Not rkKey Is Nothing Then
            ' A missing value yields "0", which then fails the executable check and gives an empty
            ' result.
            sValue = CType(rkKey.GetValue("SetupPath", 0), String)
            rkKey.Close()
            FSXPath = sValue

            If FSXPath.EndsWith("\") = False Then FSXPath += "\"
            If System.IO.File.Exists(FSXPath + "fsx.exe") = False Then
                FSXPath = ""
            End If
        End If

        If FSXPath <> "" Then
            If FSXPath.EndsWith("\") = False Then FSXPath += "\"
            FSXPath += "Scenery\World\Scenery"
        End If

        Return FSXPath

    End Function
    ''' <summary>
    ''' Same lookup as GetFSXPath but reads the "EXE Path" value of its own key and checks for its
    ''' own executable.
    ''' </summary>
    Public Function GetFS9Path() As String
        Dim sValue, sSubKey, FS9Path As String
        sValue = ""
        FS9Path = ""

        sSubKey = ("SOFTWARE\Microsoft\Microsoft Games\Flight Simulator\9.0")

        Dim rkKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sSubKey, False)
        If Not rkKey Is Nothing Then
            sValue = CType(rkKey.GetValue("EXE Path", 0), String)
            rkKey.Close()
            FS9Path = sValue

            If FS9Path.EndsWith("\") = False Then FS9Path += "\"
            If System.IO.File.Exists(FS9Path + "fs9.exe") = False Then
                FS9Path = ""
            End If
        End If

        If FS9Path <> "" Then
            If FS9Path.EndsWith("\") = False Then FS9Path += "\"
            FS9Path += "Scenery\World\Scenery"
        End If

        Return FS9Path

    End Function

End Module
''' <summary>
''' Header fields held in declaration order; SetBGL fills the non-zero defaults and leaves every
''' other field at zero.
''' </summary>
Public Structure structBGLHeader
    Dim FL_World_set As Short      'World_Set[World.cpp 4]
    Dim FL_North_Bounds As Integer 'Set only 1
    Dim FL_South_Bounds As Integer 'Set only 2
    Dim FL_East_Bounds As Integer  'Set only 3
    Dim FL_West_Bounds As Integer  'Set only 4

    Dim FL_VOR_PTR As Integer

    Dim FL_FOR_lo As Short
    Dim FL_FOR_hi As Short
    '20
    Dim FL_Free1 As Integer
    Dim FL_Free2 As Integer
    Dim FL_Free3 As Integer
    Dim FL_Free4 As Integer
    Dim FL_Free5 As Integer
    Dim FL_Free6 As Integer

    Dim FL_msa_Data As Integer
    Dim FL_terrain_data As Integer
    Dim FL_object_ptr As Integer
    Dim FL_library_ptr As Integer
    Dim FL_facilities_ptr As Integer
    Dim FL_free70 As Integer
    Dim FL_free74 As Integer

    Dim FL_adf_data As Integer
    '108
    Dim FL_dyn_data As Integer
    '110 YES IT IS ON BOUNDARIES !!

    Dim FL_lib_min As Long 'Set only 1
    Dim FL_lib_max As Long 'Set only 2
    Dim FL_misc_data As Integer
    Dim FL_title As Integer
    Dim FL_magvar As Integer
    Dim FL_exceptions As Integer
    Dim FL_magic As Integer
    Dim FL_spare2 As Integer
    Dim FL_spare3 As Short
    '120

    Dim FL_quid1 As Integer
    Dim FL_quid2 As Integer
    Dim FL_quid3 As Integer
    Dim FL_quid4 As Integer

    Dim FL_Product_ID As Integer
    Dim FL_Buil_Num As Integer '1000000

    Dim FL_ptr_count As Integer
    Dim FL_fac1 As Integer      '4D434130 ==MCA0
    Dim FL_fac2 As Integer      '4D434130 ==MCA0
    Dim FL_fac3 As Integer      '4D434130 ==MCA0
    '448
    Public Sub SetBGL()
        FL_World_set = 1
        ' These bounds equal LatLonToPseudo's values for 90° and -90°, so the header covers pole
        ' to pole.
        FL_North_Bounds = 10001750
        FL_South_Bounds = -10001750
        FL_East_Bounds = -1
        FL_Free6 = 168
        FL_magic = -2023406815
        FL_Buil_Num = 100

    End Sub

End Structure
