Imports System.Reflection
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

        Private Const TEXT_SEPARATOR As String = "*********************************************"

        Public Sub New(ByVal logName As String, ByVal source As String)
            Me._logName = logName
            Me._source = source
        End Sub

        ''' <summary>
        ''' Publish the application's exception and all additional string values
        ''' to the event log. Failures are recorded in exceptions, never thrown.
        ''' </summary>
        Public Sub Publish(ByVal exception As System.Exception, ByVal additionalInfo As Collections.Specialized.NameValueCollection, ByVal exceptions As ExceptionCollection)
            Dim ex As System.Exception = exception
            Dim nestingLevel As Integer = 1

            Try
                Dim entry As New System.Text.StringBuilder()

                If (additionalInfo IsNot Nothing) Then
                    entry.AppendFormat("{0}General Information {0}{1}{0}Additional Info:", Environment.NewLine, TEXT_SEPARATOR)
                    For Each strKey As String In additionalInfo
                        entry.AppendFormat("{0}{1}: {2}", Environment.NewLine, strKey, additionalInfo.Get(strKey))
                    Next
                End If

                If (exception Is Nothing) Then
                    entry.AppendFormat("{0}{0}No Exception object has been provided.{0}", Environment.NewLine)
                End If

                Do While Not (ex Is Nothing)
                    entry.AppendFormat("{0}{0}{1}) Exception Information{0}{2}", Environment.NewLine, nestingLevel.ToString, TEXT_SEPARATOR)
                    entry.AppendFormat("{0}Exception Type: {1}", Environment.NewLine, ex.GetType().FullName)
                    For Each info As PropertyInfo In ex.GetType().GetProperties
                        If (Not info.Name = "InnerException") AndAlso Not (info.Name = "StackTrace") Then
                            entry.AppendFormat("{0}{1}: {2}", Environment.NewLine, info.Name, info.GetValue(ex, Nothing))
                        End If
                    Next info
                    If Not (ex.StackTrace Is Nothing) Then
                        entry.AppendFormat("{0}{0}StackTrace Information{0}{1}{0}{2}", Environment.NewLine, TEXT_SEPARATOR, ex.StackTrace)
                    End If
                    ex = ex.InnerException
                    nestingLevel += 1
                Loop

                Me.WriteToLog(entry.ToString(), exceptions)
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
