Imports Xunit

Public Class HijriSHTests

    <Fact>
    Public Sub GregorianToShamsi()
        Dim hd As New HijriSH(#4/26/1982#)
        Assert.Equal(1361, hd.GetShamsiYear)
        Assert.Equal(2, hd.GetShamsiMonth)
        Assert.Equal(6, hd.GetShamsiDay)
        Assert.Equal("1361/02/06", hd.GetShamsiDate(HijriSH.DateFormat.ShortDate))
        Assert.Equal("1361/02/06", hd.ToString())

        ' Before Nowruz the solar year is the one before; 1403 is leap and 2025 is not.
        hd.SetGregorianDate = #1/1/2025#
        Assert.Equal("1403/10/12", hd.ToString())
        ' After a leap solar year in a leap Gregorian year, Nowruz is 21 March.
        hd.SetGregorianDate = #3/20/1992#
        Assert.Equal("1370/12/30", hd.ToString())
        hd.SetGregorianDate = #3/21/1992#
        Assert.Equal("1371/01/01", hd.ToString())
        ' Nowruz falls on 20 March in 2029 and on 21 March in 1958, common years both.
        hd.SetGregorianDate = #1/1/2029#
        Assert.Equal("1407/10/12", hd.ToString())
        hd.SetGregorianDate = #1/1/1959#
        Assert.Equal("1337/10/11", hd.ToString())
    End Sub

    <Fact>
    Public Sub LongDate()
        Dim hd As New HijriSH(#4/26/1982#)
        Assert.Equal("دوشنبه  6 ارديبهشت 1361", hd.GetShamsiDate(HijriSH.DateFormat.LongDate))
        ' A year after 1380 counts the leap years forward: 15 December 2026 is a Tuesday.
        hd.SetGregorianDate = #12/15/2026#
        Assert.Equal(4, hd.DayOfWeek())
    End Sub

    <Fact>
    Public Sub ShamsiToGregorian()
        Dim hd As New HijriSH
        hd.SetShamsiDate = "1361/02/06"
        Assert.Equal(#4/26/1982#, hd.GetGregorianDate)
        hd.SetShamsiDate = ""
        Assert.Equal(#4/26/1982#, hd.GetGregorianDate)
        hd.SetShamsiDate = "1371/01/01"
        Assert.Equal(#3/21/1992#, hd.GetGregorianDate)
        hd.SetShamsiDate = "1408/01/01"
        Assert.Equal(#3/20/2029#, hd.GetGregorianDate)
        ' 1403 starts in the leap year 2024: 11 Dey is 31 December, and Esfand falls in 2025.
        hd.SetShamsiDate = "1403/10/11"
        Assert.Equal(#12/31/2024#, hd.GetGregorianDate)
        hd.SetShamsiDate = "1403/12/30"
        Assert.Equal(#3/20/2025#, hd.GetGregorianDate)
    End Sub

    <Fact>
    Public Sub CalendarFacts()
        Dim hd As New HijriSH
        hd.SetShamsiDate = "1404/07/01"
        Assert.Equal(187, hd.DayOfYear())
        Assert.True(hd.ShamsiIsLeap(1403))
        Assert.False(hd.ShamsiIsLeap(1404))
        Assert.Equal(30, hd.NumberOfMonthDays(12, 1403))
        Assert.Equal(29, hd.NumberOfMonthDays(12, 1404))
    End Sub

    <Fact>
    Public Sub Arithmetic()
        Dim hd As New HijriSH
        hd.SetShamsiDate = "1403/12/25"
        hd.AddDay(10)
        Assert.Equal("1404/01/05", hd.ToString())
        Assert.Equal(#3/25/2025#, hd.GetGregorianDate)

        hd.SetShamsiDate = "1403/05/10"
        hd.AddMonth(20)
        Assert.Equal("1405/01/10", hd.ToString())
        hd.DiffMonth(20)
        Assert.Equal("1403/05/10", hd.ToString())

        hd.AddYear(3)
        Assert.Equal("1406/05/10", hd.ToString())
        hd.DiffYear(5)
        Assert.Equal("1401/05/10", hd.ToString())

        ' A day past the end of the new month becomes its last day.
        hd.SetShamsiDate = "1403/06/31"
        hd.AddMonth(1)
        Assert.Equal("1403/07/30", hd.ToString())
        Assert.Equal(#10/21/2024#, hd.GetGregorianDate)
        hd.SetShamsiDate = "1405/01/31"
        hd.DiffMonth(1)
        Assert.Equal("1404/12/29", hd.ToString())
        hd.SetShamsiDate = "1403/06/31"
        hd.AddDay(1)
        Assert.Equal("1403/07/01", hd.ToString())
    End Sub

End Class
