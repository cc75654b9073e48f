Option Explicit On 
Option Strict On

Imports RalvoRix.Exception

Namespace Common

#Region " T:RalvoRix.Common.DateTimeService "

''' <summary>
''' Date arithmetic helpers; only the instance constructor runs the evaluation check, so calls to
''' the Shared methods do not trigger it.
''' </summary>
Public Class DateTimeService
    Inherits System.MarshalByRefObject

    Sub New()
        ' Runs on every new instance, so each one advances the evaluation count when evaluation is
        ' on.
        Common.CommonService.IsEvaluation()
    End Sub

#Region " | Methods | "

   

    ' Shared Function
    '*******************************************************************************************
    Shared Function DiffDays(ByVal day1 As Date, ByVal day2 As Date, ByVal exceptions As ExceptionCollection) As Double

        Try
            ' OLE Automation dates count days as a Double, so the result is fractional and
            ' negative when day2 is earlier: 06:00 one day to 18:00 the next gives 1.5. HasExpired
            ' uses this to measure the trial length.
            Return day2.ToOADate - day1.ToOADate

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

   
    Private Function AddWeekDay(ByVal date_param As Date, ByVal days As Integer) As Date
        Dim week_days() As DayOfWeek = {DayOfWeek.Saturday, DayOfWeek.Sunday}
        Dim val As Integer = -1
        Dim tmp As Date = date_param
        Dim index As Integer
        Do
            index = Array.IndexOf(week_days, tmp.DayOfWeek)
            If index = val Then
                days = days - 1
            End If
            If days = 0 Then
                Exit Do
            End If
            tmp = tmp.AddDays(val + 2)
        Loop
        Return tmp
    End Function

    ' Shared Function
    '*******************************************************************************************
   Shared Function DaysInMonth(ByVal year As Integer, ByVal month As Integer) As Integer
        ' Throws ArgumentOutOfRangeException when month is outside 1 to 12 or year outside 1 to
        ' 9999.
        Return Date.DaysInMonth(year, month)
    End Function


    ' Shared Function
    '*******************************************************************************************
    Shared Function DiffMinutes(ByVal day1 As Date, ByVal day2 As Date, ByVal exceptions As ExceptionCollection) As Double

        Try

            ' Scales by 1440 minutes per day, so 1.5 days gives 2160; the result is not rounded.
            Return (day2.ToOADate - day1.ToOADate) * 1440

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    ' Shared Function
    '*******************************************************************************************
    Shared Function DiffSeconds(ByVal day1 As Date, ByVal day2 As Date, ByVal exceptions As ExceptionCollection) As Double

        Try

            ' Floor rounds toward negative infinity: 90.7 seconds gives 90, but -0.5 gives -1.
            Return Math.Floor((day2 - day1).TotalSeconds)

        Catch ex As System.Exception

            Dim xgException As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertStringToInteger")
            exceptions.Add(xgException)
            xgException = Nothing
            Throw New ArgumentException("", ex)

        End Try

    End Function

    ' Shared Function
    '*******************************************************************************************
    Shared Function DiffWeeks(ByVal day1 As Date, ByVal day2 As Date) As Double
        Dim totalWeeks As Double = (day2.ToOADate - day1.ToOADate) / 7
        ' Whole weeks, floored: 10 days gives 1, and -3 days gives -1.
        Return Math.Floor(totalWeeks)
    End Function

    ' Shared Function
    '*******************************************************************************************
    Shared Function YearsBetweenDates(ByVal beginDate As Date, ByVal endDate As Date) As Integer
        ' Arguments in either order give the same non-negative count.
        If endDate < beginDate Then Return YearsBetweenDates(endDate, beginDate)
        Dim years As Integer = endDate.Year - beginDate.Year
        ' Takes one off when the anniversary in the end year is not yet reached, so the day before
        ' the fifth anniversary gives 4; AddYears moves 29 February to 28 February in common
        ' years.
        If beginDate.AddYears(years) > endDate Then years -= 1
        Return years
    End Function


#End Region

End Class
#End Region

End Namespace
