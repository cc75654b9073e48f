Imports RalvoRix.Data
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService
Imports Xunit

''' <summary>
''' SQL Server and Oracle are not on these machines: a call through DataService reports the
''' provider's own error in the ExceptionCollection. (No test creates an OleDb connection: on
''' Mono its finalizer ends the process.)
''' </summary>
Public Class ProviderErrorTests
    Inherits TestBase

    ''' <summary>
    ''' Every test uses the same text, and AssertProviderError checks that it is copied into the
    ''' reported error.
    ''' </summary>
    Private Function Scalar(ByVal provider As ProviderEnum, ByVal connection As String) As DBScalarCommand
        Dim c As New DBScalarCommand
        c.ProviderType = provider
        c.ConnectionString = connection
        c.CommandText = "SELECT 1"
        Return c
    End Function

    Private Sub AssertProviderError()
        ' IsType needs exactly DBExceptionService, and the first error must be the provider's
        ' report, not a later one.
        Dim reported As DBExceptionService = Assert.IsType(Of DBExceptionService)(Errors(0))
        Assert.Equal("SELECT 1", reported.CommandText)
        Assert.NotEmpty(reported.Message)
    End Sub

    <Fact>
    Public Sub SqlServerReportsItsConnectionError()
        ' Port 1 on loopback with a one-second timeout makes the connection fail quickly; the call
        ' returns Nothing instead of throwing.
        Dim value As Object = New DataService().ExecuteScalarCommand(Scalar(ProviderEnum.SQLServer, "Server=127.0.0.1,1;Database=Shop;User ID=sa;Password=x;Connect Timeout=1"), Errors)
        Assert.Null(value)
        AssertProviderError()
    End Sub

    <Fact>
    Public Sub OracleReportsItsClientError()
        ' The same rule holds for Oracle: Nothing comes back, and a DBExceptionService carries the
        ' command text.
        Dim value As Object = New DataService().ExecuteScalarCommand(Scalar(ProviderEnum.ORACLE, "Data Source=Shop;User Id=scott;Password=x"), Errors)
        Assert.Null(value)
        AssertProviderError()
    End Sub

    <Fact>
    Public Sub OleDbTransferOfNoTableReportsOnlyThat()
        Dim transfer As New DBTransferCommand
        transfer.ProviderType = ProviderEnum.OLEDB
        ' A null table must yield False and exactly one error, which has only its own message.
        Assert.False(New DataService().ExecuteDTSCommand(transfer, Nothing, Errors))
        Assert.Equal("The data table supplied is null", Assert.IsType(Of DBExceptionService)(Assert.Single(Errors)).Message)
    End Sub

    <Fact>
    Public Sub OleDbUpdateThatCannotBeBuiltMarksTheCommandFailed()
        Dim update As New DBSelectCommand
        update.ProviderType = ProviderEnum.OLEDB
        update.TableName = "Customer"
        ' Preset to Success so that the Fail afterwards shows the call itself marked the command.
        update.TransactionStatus = TransactionStatus.Success
        Assert.False(New DataService().ExecuteUpdateCommand(update, New DataSet, Errors))
        Assert.Equal(TransactionStatus.Fail, update.TransactionStatus)
        ' Reset because the first call left Fail; the DataTable overload must set Fail again on
        ' its own.
        update.TransactionStatus = TransactionStatus.Success
        Assert.False(New DataService().ExecuteUpdateCommand(update, New DataTable, Errors))
        Assert.Equal(TransactionStatus.Fail, update.TransactionStatus)
    End Sub
End Class
