Imports System.IO
Imports System.Xml
Imports RalvoRix.Exception
Imports RalvoRix.Enum.EnumerationService
Imports Xunit

''' <summary>
''' ExceptionPublisher.Publish to each kind of subscriber.
''' </summary>
Public Class ExceptionPublisherTests
    Inherits TestBase

    Private ReadOnly Publisher As New ExceptionPublisher
    ''' <summary>
    ''' An outer failure wraps an inner one, so each subscriber test can check that both messages
    ''' are published.
    ''' </summary>
    Private ReadOnly Failure As New ApplicationException("Order failed", New InvalidOperationException("Stock is empty"))

    ''' <summary>
    ''' Adds one additional-info pair to the subscriber and wraps it in a one-item collection; each
    ''' Publish call gets a fresh call to this.
    ''' </summary>
    Private Function Subscribers(ByVal subscriber As ExceptionSubscriber) As ExceptionSubscriberCollection
        subscriber.AdditionalInfo.Add("User Name", "jo")
        Dim list As New ExceptionSubscriberCollection
        list.Add(subscriber)
        Return list
    End Function

    <Fact>
    Public Sub PublishesToAnXmlFile()
        Dim subscriber As New XmlSubscriber
        subscriber.XmlFile = Path.Combine(Folder, "errors.xml")
        Assert.True(Publisher.Publish(Failure, Subscribers(subscriber), Errors), Messages())
        ' A second publish to the same file must add an entry rather than replace the first, so
        ' the log holds two entries in publish order.
        Assert.True(Publisher.Publish(New System.Exception("Second"), Subscribers(subscriber), Errors))

        Dim log As New XmlDocument
        log.Load(subscriber.XmlFile)
        Dim entries As XmlNodeList = log.SelectNodes("/ExceptionLog/Exception")
        Assert.Equal(2, entries.Count)
        Assert.Equal("Order failed", entries(0).SelectSingleNode("Message").InnerText)
        Assert.Equal("Stock is empty", entries(0).SelectSingleNode("InnerException").InnerText)
        ' The key's space turns into an underscore, since an XML element name cannot hold a space.
        Assert.Equal("jo", entries(0).SelectSingleNode("AdditionalInfo/User_Name").InnerText)
    End Sub

    <Fact>
    Public Sub PublishesByEmail()
        ' Using stops the listener on port 25 even when an assertion fails, so later tests can
        ' bind the port again.
        Using sink As New SmtpSink
            Dim subscriber As New EmailSubscriber
            subscriber.From = "app@example.com"
            subscriber.To = "admin@example.com"
            subscriber.Host = "127.0.0.1"
            subscriber.Subject = "Failure"
            Assert.True(Publisher.Publish(Failure, Subscribers(subscriber), Errors), Messages())
            ' The sink stores a message when the terminating dot arrives, before it sends the
            ' reply that lets the send finish, so the mail is already stored when Publish returns.
            Dim mail As String = sink.Mails(0)
            Assert.Contains("Subject: Failure", mail)
            Assert.Contains("User Name: jo", mail)
            ' The body is expected in numbered sections and must carry the inner exception's
            ' message as well.
            Assert.Contains("2) Exception Information", mail)
            Assert.Contains("Stock is empty", mail)
        End Using
    End Sub

    <Fact>
    Public Sub PublishesToADatabaseTable()
        Dim subscriber As New DatabaseSubscriber
        subscriber.ConnectionString = Db("log")
        subscriber.TableName = "ExceptionLog"
        subscriber.Provider = ProviderEnum.ODBC

        ' Without the table the provider's error is reported and False returned.
        Assert.False(Publisher.Publish(Failure, Subscribers(subscriber), Errors))
        ' The failure comes back through Errors, and the provider's message names the missing
        ' table.
        Assert.Contains("ExceptionLog", Messages())
        ' Cleared so that later Messages() calls show only what the following publishes report.
        Errors.Clear()

        ' SQLite accepts columns without types; the seventeen names must match, exactly as
        ' written, the ones the publisher inserts into.
        Sql(subscriber.ConnectionString, "CREATE TABLE ExceptionLog(DateCreated, Message, Source, MethodName, StackTrace, ErrorNumber, LineNumber, RuleViolation, ServerName, CommanText, CommanName, MachineName, AppDomainName, AssemblyName, ThreadIndentity, WindowsIndentity, AdditionalInfo)")
        Assert.True(Publisher.Publish(Failure, Subscribers(subscriber), Errors), Messages())
        ' A database failure carries command text; the plain failure leaves that column NULL, and
        ' the queries below use this to tell the two rows apart.
        Dim dbFailure As New DBExceptionService
        dbFailure.Message = "Deadlock"
        dbFailure.CommandText = "UPDATE Stock SET Qty = ?"
        Assert.True(Publisher.Publish(dbFailure, Subscribers(subscriber), Errors), Messages())

        Assert.Equal("Order failed", CStr(Sql(subscriber.ConnectionString, "SELECT Message FROM ExceptionLog WHERE CommanText IS NULL")))
        Assert.Equal("Deadlock", CStr(Sql(subscriber.ConnectionString, "SELECT Message FROM ExceptionLog WHERE CommanText = ?", dbFailure.CommandText)))
        ' Both rows hold the same additional info, stored as XML with the key as the element name;
        ' MAX only reduces them to one value.
        Assert.Contains("<User_Name>jo</User_Name>", CStr(Sql(subscriber.ConnectionString, "SELECT MAX(AdditionalInfo) FROM ExceptionLog")))
    End Sub

    <Fact>
    Public Sub PublishesToTheEventLog()
        Dim logDir As String = Path.Combine(Folder, "eventlog")
        ' Mono's event log reads MONO_EVENTLOG_TYPE, and the local: form keeps entries as files
        ' under the given folder; Finally clears it for the other tests.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & logDir)
        Try
            Dim subscriber As New WindowsLogSubscriber
            subscriber.ApplicationName = "RalvoRixTests"
            Assert.True(Publisher.Publish(Failure, Subscribers(subscriber), Errors), Messages())
            ' Entries sit in subfolders, hence AllDirectories; the last file listed is taken as
            ' this publish's entry.
            Dim entries() As String = Directory.GetFiles(logDir, "*", SearchOption.AllDirectories)
            Dim text As String = File.ReadAllText(entries(entries.Length - 1))
            Assert.Contains("Order failed", text)
            Assert.Contains("User Name: jo", text)
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub ReportsMissingSubscribersAndSettings()
        Assert.False(Publisher.Publish(Failure, New ExceptionSubscriberCollection, Errors))
        Assert.False(Publisher.Publish(Failure, Subscribers(New DatabaseSubscriber), Errors))
        ' Each failed publish adds exactly one error: first the empty collection's, then the
        ' missing connection string's.
        Assert.Equal(2, Errors.Count)
        Assert.Equal("Connection string is required", CType(Errors(1), ExceptionService).Message)
    End Sub
End Class
