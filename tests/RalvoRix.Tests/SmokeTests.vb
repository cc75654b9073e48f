Imports Xunit
Imports RalvoRix.Common

Public Class SmokeTests
    <Fact>
    Public Sub DiffDaysCountsDays()
        Assert.Equal(3.0, DateTimeService.DiffDays(#1/1/2020#, #1/4/2020#, New RalvoRix.Exception.ExceptionCollection()))
    End Sub
End Class
