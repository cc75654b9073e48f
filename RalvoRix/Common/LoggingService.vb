' Writes, clears and deletes Windows event logs through System.Diagnostics.EventLog, and registers
' event sources. The shared constructor runs CommonService.IsEvaluation once, before any shared
' member is first used. Each failure is turned into an ExceptionService by
' CommonService.BuildException and appended to the caller's ExceptionCollection, so that
' collection must not be Nothing. The detailed LogEvent overload stops there and swallows the
' error. Every other member then rethrows it as an ArgumentException with an empty message and the
' original as its inner exception.
Imports System
Imports System.Text
Imports RalvoRix.Exception
Namespace Common
	Public Class LoggingService

		Shared Sub New()
			CommonService.IsEvaluation()
		End Sub

		''' <summary>
		''' The private constructor stops callers from creating instances and makes the same check
		''' as the shared constructor.
		''' </summary>
		Private Sub New()
			CommonService.IsEvaluation()
		End Sub

        ''' <summary>
        ''' Joins machine name, user name, class, method, event type and message into one XML-shaped
        ''' string and writes it as a single entry with event ID 0. The values are concatenated
        ''' exactly as they arrive.
        ''' </summary>
        Public Shared Sub LogEvent(ByVal logName As String, ByVal message As String, ByVal className As String, ByVal methodName As String, ByVal eventType As System.Diagnostics.EventLogEntryType, ByVal exceptions As ExceptionCollection)
            Try
                Using log As New System.Diagnostics.EventLog(logName)

					Dim xmlLog As New StringBuilder("<FullEntry>")
					xmlLog.Append("<MachineName>" & System.Environment.MachineName & "</MachineName>")
					xmlLog.Append("<UserName>" & System.Environment.UserName & "</UserName>")
					xmlLog.Append("<ClassName>" & className & "</ClassName>")
					xmlLog.Append("<MethodName>" & methodName & "</MethodName>")
					' Converting the enum with CType gives its numeric value as text, so
					' EventLogEntryType.Error is stored as 1 and Warning as 2.
					xmlLog.Append("<EventType>" & CType(eventType, String) & "</EventType>")
					xmlLog.Append("<Message>" & message & "</Message>")
					xmlLog.Append("</FullEntry>")

					' logName serves as both the source name and the log name. The source is
					' registered on first use, which needs the right to create it; if that fails,
					' control goes to the Catch block and no entry is written.
					If Not System.Diagnostics.EventLog.SourceExists(logName) Then
                        System.Diagnostics.EventLog.CreateEventSource(logName, logName)
                    End If
                    log.Source = logName
                    log.WriteEntry(xmlLog.ToString(), eventType, 0)
                    log.Close()
                End Using
            Catch ex As System.Exception
                ' Here the error is only recorded, so the caller has to inspect the collection to
                ' learn that the entry was not written.
                Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
                exceptions.Add(e)
                e = Nothing
            End Try
		End Sub

        ''' <summary>
        ''' Uses the same entry format as the detailed overload, without the class and method
        ''' elements.
        ''' </summary>
        Public Shared Sub LogEvent(ByVal logName As String, ByVal message As String, ByVal eventType As System.Diagnostics.EventLogEntryType, ByVal exceptions As ExceptionCollection)
            Try
                Using log As New System.Diagnostics.EventLog(logName)

                    Dim xmlLog As New StringBuilder("<FullEntry>")
                    xmlLog.Append("<MachineName>" & System.Environment.MachineName & "</MachineName>")
                    xmlLog.Append("<UserName>" & System.Environment.UserName & "</UserName>")
                    xmlLog.Append("<EventType>" & CType(eventType, String) & "</EventType>")
                    xmlLog.Append("<Message>" & message & "</Message>")
                    xmlLog.Append("</FullEntry>")

                    If Not System.Diagnostics.EventLog.SourceExists(logName) Then
                        System.Diagnostics.EventLog.CreateEventSource(logName, logName)
                    End If
                    log.Source = logName
                    log.WriteEntry(xmlLog.ToString(), eventType, 0)
                    log.Close()
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
                exceptions.Add(e)
                e = Nothing
                Throw New ArgumentException("", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Removes every entry from the named log on the local machine but keeps the log itself.
        ''' </summary>
        Public Shared Sub ClearLogEntries(ByVal logName As String, ByVal exceptions As ExceptionCollection)
            Try
                Using log As New System.Diagnostics.EventLog()
                    log.Log = logName
                    log.Clear()
                End Using
            Catch ex As System.Exception
                Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
                exceptions.Add(e)
                e = Nothing
				Throw New ArgumentException("", ex)
            End Try
        End Sub

        Public Shared Sub DeleteLog(ByVal logName As String, ByVal exceptions As ExceptionCollection)
            Try
                ' Removes the whole log from the local machine, not just its entries.
                System.Diagnostics.EventLog.Delete(logName)
            Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
            End Try
        End Sub

        ''' <summary>
        ''' Registers logSource against logName only when the source does not exist yet. An existing
        ''' source stays mapped to its current log, and no entry is written.
        ''' </summary>
        Public Shared Sub CreateNewLogEnrty(ByVal logSource As String, ByVal logName As String, ByVal exceptions As ExceptionCollection)
            Try
                Dim log As New System.Diagnostics.EventLog()
                If Not System.Diagnostics.EventLog.SourceExists(logSource) Then
                    System.Diagnostics.EventLog.CreateEventSource(logSource, logName)
                End If
                log.Source = logSource
            Catch ex As System.Exception
				Dim e As ExceptionService = CommonService.BuildException(ex, "ConversionService:ConvertByteArrayToStringArray")
				exceptions.Add(e)
				e = Nothing
				Throw New ArgumentException("", ex)
            End Try
        End Sub
	End Class
End Namespace
