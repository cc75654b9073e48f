Imports System.Diagnostics

''' <summary>
''' Writes a published exception, with its additional info, to the event log as one error entry.
''' </summary>
Friend NotInheritable Class LogPublisher

    Private _logName As String
    Private _source As String

    Public Sub New(ByVal logName As String, ByVal source As String)
        _logName = logName
        _source = source
    End Sub

    Public Sub Publish(ByVal exception As ExceptionManager, ByVal additionalInfo As Collections.Specialized.NameValueCollection)
        If Not EventLog.SourceExists(_source) Then EventLog.CreateEventSource(_source, _logName)
        EventLog.WriteEntry(_source, ExceptionPublisher.SerializeToXml(exception, additionalInfo).OuterXml, EventLogEntryType.Error)
    End Sub

End Class
