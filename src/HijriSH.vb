Imports System.Math

Public Class HijriSH

    Private Year As Integer
    Private Month As Integer
    Private Day As Integer
    Private GregorianDate As Date
    ''' <summary>
    ''' Days before each Gregorian month: row 0 is a common year, row 1 a leap year. Index m holds
    ''' the total of months 1 to m, so index 12 is the year length.
    ''' </summary>
    Private gSumOfDays(,) As Integer = {{0, 31, 59, 90, 120, 151, 181, 212, 243, 273, 304, 334, 365}, _
                                       {0, 31, 60, 91, 121, 152, 182, 213, 244, 274, 305, 335, 366}}

    ''' <summary>
    ''' Days before each solar month: six months of 31 days, five of 30, then 29 or 30. The rows
    ''' differ only at index 12.
    ''' </summary>
    Private hSumOfDays(,) As Integer = {{0, 31, 62, 93, 124, 155, 186, 216, 246, 276, 306, 336, 365}, _
                                       {0, 31, 62, 93, 124, 155, 186, 216, 246, 276, 306, 336, 366}}

    Public Sub New(ByVal gDate As Date)

        'Constructor
        'Sets GregorianDate Property and Converts it to Shamsi Date!

        'gDate: A Valid Gregorian Date
        SetGregorianDate = gDate

    End Sub

    Public Sub New()

        'Constructor
        'Sets GregorianDate Property to Now and Converts it to Shamsi Date!

        SetGregorianDate = Now()

    End Sub

    Public Enum DayName
        شنبه = 1
        يکشنبه = 2
        دوشنبه = 3
        سشنبه = 4
        چهارشنبه = 5
        پنجشنبه = 6
        جمعه = 7
    End Enum

    Public Enum MonthName
        فروردين = 1
        ارديبهشت = 2
        خرداد = 3
        تير = 4
        مرداد = 5
        شهريور = 6
        مهر = 7
        آبان = 8
        آذر = 9
        دي = 10
        بهمن = 11
        اسفند = 12
    End Enum

    Public Enum DateFormat
        LongDate = 1
        ShortDate = 2
    End Enum

    Default Public ReadOnly Property GetShamsiDate(ByVal Format As DateFormat) As String

        'Returns Shamsi Date In Specified Format!
        'Ex: Dim sTr As String
        '    sTr = HijriSH.GetShamsiDate(HijriSH.DateFormat.ShortDate)

        'Provides Shamsi Date In a Special Formats!
        Get
            Select Case Format

                Case DateFormat.LongDate
                    Dim dn As DayName = DayOfWeek()
                    Dim mn As MonthName = Month
                    ' Enum ToString gives the Persian names. A value outside the enum range prints
                    ' as a number.
                    Return dn.ToString() & "  " & Day & " " & mn.ToString() & " " & Year

                Case DateFormat.ShortDate
                    Dim sMonth As String
                    Dim sDay As String
                    ' Month and day are padded to two digits; the year is not padded.
                    If Month < 10 Then
                        sMonth = "0" + Month.ToString()
                    Else
                        sMonth = Month.ToString()
                    End If

                    If Day < 10 Then
                        sDay = "0" + Day.ToString()
                    Else
                        sDay = Day.ToString()
                    End If
                    Return Year & "/" & sMonth & "/" & sDay
            End Select
        End Get
    End Property

    Public ReadOnly Property GetGregorianDate() As Date

        'Returns Gregorian Date!
        'Ex: Dim sDate As Date
        '    sDate = HijriSH.GetGregorianDate

        Get
            ' Changing Year, Month or Day never updates GregorianDate, so it is recomputed here on
            ' each read.
            ToGregorian()
            Return GregorianDate.Date
        End Get
        'GregorianDate holds the Gregorian date corresponding to ShamsiDate.
        'GregorianDate is assigned in ToGregorian function.

    End Property

    Public Overrides Function ToString() As String

        Return GetShamsiDate(DateFormat.ShortDate)
    End Function


    Public WriteOnly Property SetGregorianDate() As Date

        'Converts a Gregorian Date To Corresponding Shamsi Date

        Set(ByVal Value As Date)
            'Value contains a Gregorian Date.
            GregorianDate = Value
            ToShamsi()
        End Set

    End Property

    Public WriteOnly Property SetShamsiDate() As String

        'Sets A Shamsi Date To Shamsi Properties.

        Set(ByVal Value As String)
            'Value contains a Shamsi Date. 
            ' Format of Value must be like this:
            ' 1361/02/06

            If Value.Length <> 10 Then
            Else
                Year = Convert.ToInt32(Value.Substring(0, 4))
                Month = Convert.ToInt32(Value.Substring(5, 2))
                Day = Convert.ToInt32(Value.Substring(8, 2))
            End If

        End Set

    End Property

    Public ReadOnly Property GetShamsiDay() As Integer
        '
        'Read-Only Property 
        'Returns Shamsi Day!
        '
        Get
            Return Day
        End Get
    End Property

    Public ReadOnly Property GetShamsiMonth() As Integer
        '
        'Read-Only Property 
        'Returns Shamsi Month!
        '
        Get
            Return Month
        End Get
    End Property

    Public ReadOnly Property GetShamsiYear() As Integer
        '
        'Read-Only Property 
        'Returns Shamsi Year!
        '
        Get
            Return Year
        End Get
    End Property


    Private Sub ToGregorian()

        Dim GYear As Integer
        Dim GDayOfYear As Integer
        Dim CDayOfYear As Integer
        Dim NumOfDaysPrevMonths As Integer
        Dim NumOfDaysInGYear As Integer

        '1. Calculating Corresponding Year in Gregorian Calendar
        GYear = Year + 621
        '2. Calculating Corresponding DayOfYear in Gregorian Calendar
        CDayOfYear = DayOfYear()

        '3. Calculating Number of DayOfYear in Previous Months
        ' Ex: 1 Farvardin 1361 gives 79 + 1 = 80, which is 21 March 1982.
        NumOfDaysPrevMonths = FarvardinFirst(Year).DayOfYear - 1
        NumOfDaysInGYear = If(Date.IsLeapYear(GYear), 366, 365)

        ' 4. Calculating DayOfYear in Gregorian Calendar
        GDayOfYear = NumOfDaysPrevMonths + CDayOfYear

        ' If GDayOfYear > NumOfDayInGYear Then Calculate new GYear and GDayOfYear
        If GDayOfYear > NumOfDaysInGYear Then

            ' 5. Calculating DayOfYear in Gregorian Calendar
            GDayOfYear = GDayOfYear - NumOfDaysInGYear
            GYear = GYear + 1
        End If

        ' 6. calculating Corresponding Gregorian Date
        DayOfYearToGregorian(GDayOfYear, GYear)

    End Sub


    Private Sub DayOfYearToGregorian(ByVal DayOfYear As Integer, ByVal CYear As Integer)
        '
        '  Calculates a Gregorian date (dayOfMonth + Month) from DayOfYear 
        ' and CYear (Gregorian Year)
        Dim dayOfMonth As Integer
        Dim Month As Integer = 1
        Dim cmonth As Integer

        ' Takes the first month whose running total reaches DayOfYear. If DayOfYear exceeds the
        ' year length, cmonth stays 0.
        Do
            If Date.IsLeapYear(CYear) Then
                If gSumOfDays(1, Month) >= DayOfYear Then
                    cmonth = Month
                    dayOfMonth = DayOfYear - gSumOfDays(1, Month - 1)
                    Exit Do
                End If
            Else
                If gSumOfDays(0, Month) >= DayOfYear Then
                    cmonth = Month
                    dayOfMonth = DayOfYear - gSumOfDays(0, Month - 1)
                    Exit Do
                End If
            End If
            Month = Month + 1

        Loop Until Month = 13

        Try
            GregorianDate = New Date(CYear, cmonth, dayOfMonth)

        Catch exc As Exception
            MsgBox(DayOfYear & " - " & CYear)
        End Try

    End Sub

    Public Function DayOfYear() As Integer
        '
        'Returns Shamsi DayOfYear 
        '
        If ShamsiIsLeap(Year) Then
            Return hSumOfDays(1, Month - 1) + Day
        Else
            Return hSumOfDays(0, Month - 1) + Day
        End If
    End Function

    Public Function DayOfWeek() As Integer
        '
        'Returns Shamsi DayOfWeek
        '
        Dim weekDay As Integer
        Dim nowDayOfWeek As Integer
        Dim i As Integer

        ' A 365-day year moves the weekday by one, because 365 Mod 7 = 1. Each leap year counted
        ' below moves it one more.
        nowDayOfWeek = Me.Year - 1376 + Me.DayOfYear
        'If Year Is later than 1380 then calculate sum of days from 1380 to Year
        If Me.Year > 1380 Then

            For i = 1380 To Me.Year - 1
                If ShamsiIsLeap(i) Then nowDayOfWeek = nowDayOfWeek + 1

            Next i

        Else
            'if Year is not later than 1380 then calculate sum of days from Year to 1380
            For i = Me.Year To 1380
                If ShamsiIsLeap(i) Then nowDayOfWeek = nowDayOfWeek - 1
            Next
        End If

        ' VB Mod keeps the sign of a negative total, hence the +7. A remainder of 0 is reported as
        ' 7, so the result is 1 to 7 in DayName order.
        weekDay = nowDayOfWeek Mod 7
        If weekDay < 0 Then weekDay = weekDay + 7
        If weekDay = 0 Then
            Return 7
        Else
            Return weekDay
        End If
    End Function

    Private Sub ToShamsi()

        ' Calculating Shamsi Year
        Me.Year = GregorianDate.Year - 621

        ' Checking if Gregorian Date is earlier than 1 Farvardin
        Dim DayOfYear As Integer
        Dim Diff As Integer
        ' Diff is the Gregorian day of year just before 1 Farvardin.
        Diff = FarvardinFirst(Year).DayOfYear - 1

        If GregorianDate.DayOfYear <= Diff Then
            'The Gregorian date is earlier than 1 FARVARDIN, so shamsi year is one year earlier.
            Year = Year - 1
            DayOfYear = (GregorianDate.Date - FarvardinFirst(Year)).Days + 1
        Else
            DayOfYear = GregorianDate.DayOfYear - Diff
        End If

        'DayOfYear variable holds the DayOfYear of Shamsi year.
        'DayOfYear must be converted to Shamsi Date With DayOfYearToShamsi

        DayOfYearToShamsi(DayOfYear)

    End Sub

    Private Sub DayOfYearToShamsi(ByVal DayOfYear As Integer)

        'This sub takes DayOfYear and converts it to Shamsi Date(Month + day)
        Dim mn As Integer = 1

        ' If DayOfYear exceeds the year length, Month and Day keep their previous values.
        Do
            If ShamsiIsLeap(Year) Then
                If hSumOfDays(1, mn) >= DayOfYear Then
                    Month = mn
                    Day = DayOfYear - hSumOfDays(1, mn - 1)
                    Exit Do
                End If
            Else
                If hSumOfDays(0, mn) >= DayOfYear Then
                    Month = mn
                    Day = DayOfYear - hSumOfDays(0, mn - 1)
                    Exit Do
                End If
            End If

            mn = mn + 1

        Loop Until mn = 13

    End Sub

    Private Function FarvardinFirst(ByVal ShYear As Integer) As Date

        'Returns the Gregorian date of 1 Farvardin of ShYear.
        '1 Farvardin 1361 is 21 March 1982; each solar year moves it on by its own length.

        Dim i As Integer
        FarvardinFirst = #3/21/1982#
        For i = 1361 To ShYear - 1
            FarvardinFirst = FarvardinFirst.AddDays(If(ShamsiIsLeap(i), 366, 365))
        Next i
        For i = ShYear To 1360
            FarvardinFirst = FarvardinFirst.AddDays(-If(ShamsiIsLeap(i), 366, 365))
        Next i
    End Function

    Public Function ShamsiIsLeap(ByVal Year As Integer) As Boolean

        'Determines That Shamsi Year is Leap or not
        'Shamsi Leap Year has 30 Esfand Days
        'Shamsi Not Leap Year has 29 Esfand Days

        Dim Deg As Integer
        ' Leap years follow a 33-year cycle with 8 leap remainders. A negative Year gives a
        ' negative remainder, so it is never leap.
        Deg = Year Mod 33
        If Deg = 1 Or Deg = 5 Or Deg = 9 Or Deg = 13 Or Deg = 17 Or Deg = 22 Or Deg = 26 Or Deg = 30 Then
            Return True
        Else
            Return False
        End If

    End Function


    Public Sub AddDay(ByVal DayToAdd As Integer)

        'Adds Days to Shamsi Date

        ' Counts from day 1, so that AddMonth never moves the day back to the end of a month.
        DayToAdd = DayToAdd + Me.Day - 1
        Me.Day = 1
        Do While (DayToAdd + Me.Day > NumberOfMonthDays(Me.Month, Me.Year))
            DayToAdd = DayToAdd - NumberOfMonthDays(Me.Month, Me.Year)
            AddMonth(1)
        Loop
        Me.Day = Me.Day + DayToAdd

    End Sub

    Public Function NumberOfMonthDays(ByVal MonthNumber As Integer, ByVal ShYear As Integer) As Integer
        ' Months below 1 count as 31 days. Months above 12 return 0.
        If MonthNumber <= 6 Then
            NumberOfMonthDays = 31
        ElseIf MonthNumber > 6 And MonthNumber <= 11 Then
            NumberOfMonthDays = 30
        ElseIf MonthNumber = 12 Then
            If ShamsiIsLeap(ShYear) Then
                NumberOfMonthDays = 30
            Else
                NumberOfMonthDays = 29
            End If
        End If
        Return NumberOfMonthDays
    End Function

    Public Sub AddMonth(ByVal MonthToAdd As Integer)

        'Adds Months to Shamsi Date

        Dim iMonth As Integer = MonthToAdd Mod 12
        Dim iYear As Integer = Int(MonthToAdd / 12)
        If iYear >= 1 Then
            AddYear(iYear)
        End If
        Me.Month = Me.Month + iMonth
        ' A single wrap is enough, because the remainder is below 12.
        If Me.Month > 12 Then
            Me.Month = Me.Month - 12
            Me.Year = Me.Year + 1
        End If
        ' A day past the end of the new month becomes its last day.
        Me.Day = Min(Me.Day, NumberOfMonthDays(Me.Month, Me.Year))
    End Sub

    Public Sub DiffMonth(ByVal MonthToSubtract As Integer)
        ' This Sub Diffs Months

        Dim iMonth As Integer = MonthToSubtract Mod 12
        Dim iYear As Integer = Int(MonthToSubtract / 12)
        If iYear >= 1 Then
            DiffYear(iYear)
        End If

        Me.Month = Me.Month - iMonth

        If Me.Month < 1 Then
            Me.Month = Me.Month + 12
            Me.Year = Me.Year - 1
        End If
        Me.Day = Min(Me.Day, NumberOfMonthDays(Me.Month, Me.Year))

    End Sub

    Public Sub AddYear(ByVal YearToAdd As Integer)

        'Adds Year to Shamsi Date!

        Year = Year + YearToAdd
    End Sub

    Public Sub DiffYear(ByVal YearToSubtract As Integer)

        'Subtracts Year from Shamsi Date!

        Year = Year - YearToSubtract

    End Sub

End Class
