Namespace orConvert
''' <summary>
''' Offsets are hours east of GMT, negative to the west, with .5 for half-hour zones. They are
''' shared fields, not constants, so assigning one changes it for every caller.
''' </summary>
Public Class Time


  '时区變換

  Public Shared cNZDT As Object = 13 '           New Zealand Daylight Time     GMT + 13 hours
  Public Shared cIDLE As Object = 12 '           International Date Line East  GMT + 12 hours
  Public Shared cNZST As Object = 12 '           New Zealand Standard Time     GMT + 12 hours
  Public Shared cNZT As Object = 12 '           New Zealand Time              GMT + 12 hours
  Public Shared cAESST As Object = 11 '           Australian Eastern Daylight Saving Time (abbr.)
  'Australian Eastern Summer Time(abbr.)
  Public Shared cACSST As Object = 10.5 '         Australian Central Daylight Saving Time (abbr.)
  Public Shared cCADT As Object = 10.5 '         Central Australian Daylight Time
  Public Shared cSADT As Object = 10.5 '         South Australian Daylight Time
  Public Shared cAEST As Object = 10 '           Australian Eastern Standard Time (abbr.)
  Public Shared cEAST As Object = 10 '           East Australian Standard Time
  Public Shared cGST As Object = 10 '           Guam Standard Time, Russia Zone 9
  Public Shared cLIGT As Object = 10 '           Melbourn, Australia
  Public Shared cACST As Object = 9.5 '           Australian Central Standard Time (abbr.)
  Public Shared cSAST As Object = 9.5 '           South Australian Standard Time
  Public Shared cCAST As Object = 9.5 '           Central Australian Standard Time

  Public Shared cAWSST As Object = 9 '           Australian Western Daylight Saving Time (abbr.)
  'Australian Western Summer Time (abbr.)
  Public Shared cJST As Object = 9 '           Japan Standard Time, Russia Zone 8
  Public Shared cKST As Object = 9 '           Korea Standard Time
  Public Shared cWDT As Object = 9 '           Western Australian Daylight Time

  Public Shared cMT As Object = 8.5 '           Moluccas Time
  Public Shared cAWST As Object = 8 '           Australian Western Standard Time (abbr.)
  Public Shared cCCT As Object = 8 '           China Coast, Russia Zone 7
  Public Shared cWADT As Object = 8 '           West Australian Daylight Time
  Public Shared cWST As Object = 8 '           West Australian Standard Time (abbr.)
  'West Australian Summer Time (abbr.)
  Public Shared cJT As Object = 7.5 '           Java (3pm in Cronesville, SC)

  Public Shared cWAST As Object = 7 '           West Australian Standard Time (abbr.)
  Public Shared cIT As Object = 3.5 '           Iran

  Public Shared cBT As Object = 3 '           Baghdad, USSR Zone 2
  Public Shared cEETDST As Object = 3 '           Eastern Europe Daylight Time (abbr.)

  Public Shared cCETDST As Object = 2 '           Central European Daylight Time (abbr.)

  Public Shared cEET As Object = 2 '           Eastern Europe Time, Russia Zone 1
  Public Shared cFWT As Object = 2 '           French Winter
  Public Shared cIST As Object = 2 '           Israel Standard Time
  Public Shared cMEST As Object = 2 '           Middle Europe Saving Time
  Public Shared cMETDST As Object = 2 '           Middle Europe Daylight Time (abbr.)
  Public Shared cSST As Object = 2 '           Swedish Summer

  Public Shared cBST As Object = 1 '           British Summer
  Public Shared cCET As Object = 1 '           Central European Time(abbr.)
  Public Shared cDNT As Object = 1 '           Dansk Normal Tid
  Public Shared cFST As Object = 1 '           French Summer
  Public Shared cMET As Object = 1 '           Middle European Time (abbr.)
  Public Shared cMEWT As Object = 1 '           Middle European Winter (abbr.)
  Public Shared cMEZ As Object = 1 '           Mitteleuropaische Zeit (abbr.)
  Public Shared cNOR As Object = 1 '           Norwegian (?)

  Public Shared cSET As Object = 1 '           Seychelles Time
  Public Shared cSWT As Object = 1 '           Swedish Winter
  Public Shared cWETDST As Object = 1 '           Western Europe Time Daylight Time (abbr.)

  Public Shared cGMT As Object = 0 '           Greenwich Mean Time (Glasgow Scotland, UK), base of TAI
  Public Shared cWET As Object = 0  '           Western Europe Time (abbr.)

  'Zone of America
  Public Shared cWAT As Object = (-1) '           West Africa Time

  Public Shared cNDT As Object = (-2.5) '           Newfoundland Daylight Saving Time(abbr.)

  Public Shared cADT As Object = (-3) '           Atlantic Daylight Time (abbr.)
  Public Shared cNFT As Object = (-3.5) '           Newfoundland Standard Time
  Public Shared cNST As Object = (-3.5) '           Newfoundland Standard Time (abbr.)

  Public Shared cAST As Object = (-4) '           Atlantic Standard Time (abbr.)
  Public Shared cEDT As Object = (-4) '           Eastern Daylight Time (abbr.)

  Public Shared cCDT As Object = (-5) '           Central Daylight Time (abbr.)
  Public Shared cEST As Object = (-5) '           Eastern Standard Time (abbr.)

  Public Shared cCST As Object = (-6) '           Central Standard Time (abbr.)
  Public Shared cMDT As Object = (-6) '           Mountain Daylight Time (abbr.)

  Public Shared cMST As Object = (-7) '           Mountain Standard Time (abbr.)
  Public Shared cPDT As Object = (-7) '           Pacific Daylight Time (abbr.)

  Public Shared cPST As Object = (-8) '           Pacific Standard Time (abbr.)
  Public Shared cYDT As Object = (-8) '           Yukon Daylight Time (abbr.)

  Public Shared cHDT As Object = (-9) '           Hawaii Daylight Time (abbr.)
  Public Shared cYST As Object = (-9) '           Yukon Standard Time (abbr.)

  Public Shared cAHST As Object = (-10) '         Alaska-Hawaii Standard Time (abbr.)
  Public Shared cCAT As Object = (-10) '         Central Alaskan Time, Aleutian Standard Time

  Public Shared cNT As Object = (-11) '         Bering Standard Time, Nome Alaska Time, Administrative Zone 9, USSR Zone 12

  Public Shared cIDLW As Object = (-12) '         International Date Line West

  '時區
  Public Sub New()

  End Sub
  ''' <summary>
  ''' Subtracts the source offset to reach GMT, then adds the target offset. For example, 12:00 at
  ''' 9.5 to -5 goes to 02:30 GMT and then to 21:30 on the previous day.
  ''' </summary>
  Public Shared Function TimeZone(ByVal tempTime As Date, _
      ByVal motoTimeZone As Single, _
             ByVal sakiTimeZone As Single) As DateTime


    ' The hour and minute parts are applied separately, and together they always equal the whole
    ' offset (see GetHour). Near Date.MinValue or MaxValue, AddHours throws.
    TimeZone = tempTime.AddHours(-1 * GetHour(motoTimeZone)).AddMinutes(-1 * GetMinutes(motoTimeZone))
    ' The result keeps the Kind of tempTime and is not marked as UTC.
    TimeZone = TimeZone.AddHours(GetHour(sakiTimeZone)).AddMinutes(GetMinutes(sakiTimeZone))

  End Function

  ' 從時區時間變換
  '  Sun, 06 Nov 1994 08:49:37 GMT  ; RFC 822, updated by RFC 1123

  Public Shared Function HttpTimeString(ByVal tempTime As Date, _
                 ByVal motoTimeZone As Single) As String
    ' A target offset of 0 gives GMT.
    Dim theTime As DateTime = TimeZone(tempTime, motoTimeZone, 0)
    ' Weekday and month names come from the fixed tables below, and the time part is always
    ' HH:mm:ss, so none of it changes with culture. Day is written without a leading zero.
    HttpTimeString = GetWeekSign(theTime) & ", " & theTime.Day & " " &
                 GetMonthSign(theTime) & " " & theTime.Year & " " &
                 theTime.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " GMT"

  End Function
  ''' <summary>
  ''' CType rounds to the nearest integer, with halves going to even, instead of truncating. So 9.5
  ''' gives 10, 10.5 gives 10, and -3.5 gives -4.
  ''' </summary>
  Private Shared Function GetHour(ByVal HourTime As Single) As Integer
    GetHour = CType(HourTime, Integer)
  End Function
  ''' <summary>
  ''' This is the remainder left after GetHour, in minutes, and it can be negative. 9.5 gives 10 h
  ''' and -30 min, 10.5 gives 10 h and +30 min, and -3.5 gives -4 h and +30 min.
  ''' </summary>
  Private Shared Function GetMinutes(ByVal HourTime As Single) As Integer
    GetMinutes = CType((HourTime - CType(HourTime, Integer)) * (60), Integer)
  End Function
  '曜日を求める関数
  Public Shared Function GetWeekSign(ByVal tempTime As Date) As String
    ' Every DayOfWeek value has a case. The names are fixed English abbreviations.
    Select Case tempTime.DayOfWeek
      Case DayOfWeek.Sunday
        GetWeekSign = "Sun"
      Case DayOfWeek.Monday
        GetWeekSign = "Mon"
      Case DayOfWeek.Tuesday
        GetWeekSign = "Tue"
      Case DayOfWeek.Wednesday
        GetWeekSign = "Wed"
      Case DayOfWeek.Thursday
        GetWeekSign = "Thu"
      Case DayOfWeek.Friday
        GetWeekSign = "Fri"
      Case DayOfWeek.Saturday
        GetWeekSign = "Sat"
    End Select
  End Function
  'DayOfWeekは、日曜日が0、月曜日が1・・・土曜日が6になる

  '曜日を求める関数
  Public Shared Function GetWeekString(ByVal tempTime As Date) As String
    ' Same mapping as GetWeekSign, with full English names.
    Select Case tempTime.DayOfWeek
      Case DayOfWeek.Sunday
        GetWeekString = "Sunday"
      Case DayOfWeek.Monday
        GetWeekString = "Monday"
      Case DayOfWeek.Tuesday
        GetWeekString = "Tuesday"
      Case DayOfWeek.Wednesday
        GetWeekString = "Wednesday"
      Case DayOfWeek.Thursday
        GetWeekString = "Thursday"
      Case DayOfWeek.Friday
        GetWeekString = "Friday"
      Case DayOfWeek.Saturday
        GetWeekString = "Saturday"
    End Select
  End Function
  'DayOfWeekは、日曜日が0、月曜日が1・・・土曜日が6になる

  ' 月を求める関数
  Public Shared Function GetMonthSign(ByVal tempTime As Date) As String
    ' Month is always 1 to 12, so every value has a case.
    Select Case tempTime.Month
      Case 1
        GetMonthSign = "Jan"
      Case 2
        GetMonthSign = "Feb"
      Case 3
        GetMonthSign = "Mar"
      Case 4
        GetMonthSign = "Apr"
      Case 5
        GetMonthSign = "May"
      Case 6
        GetMonthSign = "Jun"
      Case 7
        GetMonthSign = "Jul"
      Case 8
        GetMonthSign = "Aug"
      Case 9
        GetMonthSign = "Sep"
      Case 10
        GetMonthSign = "Oct"
      Case 11
        GetMonthSign = "Nov"
      Case 12
        GetMonthSign = "Dec"
    End Select
  End Function

  ' 月を求める関数
  Public Shared Function GetMonthString(ByVal tempTime As Date) As String
    ' Full names, with the same mapping as GetMonthSign.
    Select Case tempTime.Month
      Case 1
        GetMonthString = "January"
      Case 2
        GetMonthString = "February"
      Case 3
        GetMonthString = "March"
      Case 4
        GetMonthString = "April"
      Case 5
        GetMonthString = "May"
      Case 6
        GetMonthString = "June"
      Case 7
        GetMonthString = "July"
      Case 8
        GetMonthString = "August"
      Case 9
        GetMonthString = "September"
      Case 10
        GetMonthString = "October"
      Case 11
        GetMonthString = "November"
      Case 12
        GetMonthString = "December"
    End Select
  End Function

End Class
End Namespace
