Imports System.Text
Imports System.Reflection

''' <summary>
''' Formats an exception chain and any additional name/value pairs into one text body and mails
''' it.
''' </summary>
Friend NotInheritable Class EmailPublisher

#Region " Fields "

    Private _from As String
    Private _to As String
    Private _host As String
    Private _subject As String

    ''' <summary>
    ''' Drawn on the line under each section heading.
    ''' </summary>
    Private Const TEXT_SEPARATOR As String = _
                 "*********************************************"

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Leaves all fields Nothing. SendMail then takes the overload without a host, because VB
    ''' compares Nothing equal to String.Empty.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal from As String, _
                   ByVal [to] As String, _
                   ByVal host As String, _
                   ByVal subject As String)

        _from = from
        _to = [to]
        _host = host
        _subject = subject

    End Sub

#End Region

#Region " Public Publish Method "

    ''' <summary>
    ''' Additional info is written first, then one numbered block per exception. The outermost
    ''' exception is 1, its InnerException is 2, and so on.
    ''' </summary>
    Public Sub Publish(ByVal exception As ExceptionManager, _
                       ByVal additionalInfo As System.Collections.Specialized.NameValueCollection)

        'Exceptions References work like a linked list.
        'In order to get the Original Exception that was thrown 
        'in the subroutines were we are handling the exception,
        ' you need to follow the reference.
        'The InnerException reference will allow us to follow the
        'linked list.

        Dim currentExceptionCounter As Integer = 0

        Dim publisherException As Exception = exception

        ' StringBuilder is a convenient class that allows us to work 
        'with strings efficiently.
        ' This class is located within the Text Namespace
        Dim innerMessage As New StringBuilder


        ' Write the Additional Information (if any).
        If Not additionalInfo Is Nothing Then
            ' Produces a newline, "General Information ", a newline, the separator, a newline
            ' and "Additional Info:". Each key then follows on its own line.
            innerMessage.AppendFormat("" + _
                                    "{0}General Information {0}{1}{0}Additional Info:", _
                                    Environment.NewLine, TEXT_SEPARATOR)

            Dim key As String
            ' Enumerating a NameValueCollection yields its keys. Get joins multiple values for
            ' one key with commas.
            For Each key In additionalInfo

                innerMessage.AppendFormat("{0}{1}: {2}", _
                                          Environment.NewLine, key, _
                                          additionalInfo.Get(key))

            Next
        End If

        'Write Main Exception Information 
        ' If no Exception has been provided,
        'then inform the caller.
        If exception Is Nothing Then

            innerMessage.AppendFormat("{0}{0}No Exception object has " + _
                                      "been provided.{0}", Environment.NewLine)

        Else 'Loop through the Full Exception (Original Details)
            ' Do...Loop While runs the body at least once, which is safe only because the
            ' Nothing case is handled above.
            Do
                currentExceptionCounter = currentExceptionCounter + 1

                innerMessage.AppendFormat("" + _
                                          "{0}{0}{1}) Exception Information{0}{2}", _
                                          Environment.NewLine, _
                                          currentExceptionCounter.ToString, _
                                          TEXT_SEPARATOR)

                innerMessage.AppendFormat("{0}Exception Type: {1}", _
                                          Environment.NewLine, _
                                          publisherException.GetType.FullName)

                'Reflection is a way to loop through the Properties of the Exception
                Dim pi As PropertyInfo
                ' Covers every public instance property, including Message, StackTrace and
                ' InnerException. A getter that throws surfaces as TargetInvocationException
                ' and stops the report.
                For Each pi In publisherException.GetType.GetProperties

                    ' GetValue is called twice per property, once for the null test and once
                    ' for the text.
                    If pi.GetValue(publisherException, Nothing) Is Nothing Then

                        innerMessage.AppendFormat("{0}{1}: NULL", _
                                                  Environment.NewLine, pi.Name)

                    Else

                        innerMessage.AppendFormat("{0}{1}: {2}", _
                                                  Environment.NewLine, pi.Name, _
                                                  pi.GetValue(publisherException, Nothing))

                    End If

                Next

                'Move Reference to the next Exception
                publisherException = publisherException.InnerException
            Loop While Not publisherException Is Nothing
        End If

        SendMail(innerMessage.ToString())

    End Sub

#End Region

#Region " Private Methods "

    Private Sub SendMail(ByVal body As String)

        Dim email As New EmailManager()

        ' True for both Nothing and an empty string, so an omitted Host attribute in
        ' configuration falls back to the overload without a host.
        If _host = String.Empty Then
            email.Send(_from, _to, _subject, body)
        Else
            email.Send(_from, _to, _subject, body, _host)
        End If

    End Sub

#End Region

End Class
