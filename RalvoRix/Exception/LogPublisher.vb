Imports System.Diagnostics
Imports RalvoRix.Common

Namespace Exception
    ''' <summary>
    ''' Represents the LogPublisher. This objects create and publish the error
    ''' information to the Windows event log.
    ''' </summary>
    Friend NotInheritable Class LogPublisher
        Private _logName As String
        Private _source As String

        Public Sub New(ByVal logName As String, ByVal source As String)
            Me._logName = logName
            Me._source = source
        End Sub

        ''' <summary>
        ''' Publish the application's exception and all additional string values
        ''' to the event log. Failures are recorded in exceptions, never thrown.
        ''' </summary>
        Public Sub Publish(ByVal exception As System.Exception, ByVal additionalInfo As Collections.Specialized.NameValueCollection, ByVal exceptions As ExceptionCollection)
            Try
                Me.WriteToLog(EmailPublisher.BuildBody(exception, additionalInfo), exceptions)
            Catch publishError As System.Exception
                exceptions.Add(CommonService.BuildException(publishError, "LogPublisher:Publish"))
            End Try
        End Sub

        ''' <summary>
        ''' Writes the entry as an error under the source, registering the source for the log first.
        ''' </summary>
        Private Sub WriteToLog(ByVal entry As String, ByVal exceptions As ExceptionCollection)
            Try
                If Not EventLog.SourceExists(_source) Then
                    EventLog.CreateEventSource(_source, _logName)
                End If
                Dim log As New EventLog(_logName)
                log.Source = _source
                log.WriteEntry(entry, EventLogEntryType.Error)
                log.Close()
            Catch ex As System.Exception
                exceptions.Add(CommonService.BuildException(ex, "LogPublisher:WriteToLog"))
            End Try
        End Sub
    End Class
End Namespace
