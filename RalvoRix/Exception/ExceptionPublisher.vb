' Routes one exception to configured subscribers. The collection overload checks each subscriber's
' runtime type and hands it to the matching typed overload. That overload copies the subscriber's
' settings into a database, XML-file, e-mail or event-log publisher and calls its Publish. All the
' overloads and publisher calls share one exceptions collection, and failures are added to it as
' ExceptionService entries instead of being thrown, so True means the collection is empty
' afterwards. The typed overloads first throw if the evaluation period has ended. A private
' routine can also turn an exception and its inner chain into nested XML.
Imports RalvoRix.Common
Imports System.Xml
Imports System.Reflection
Imports System.Collections.Specialized

Namespace Exception

    ''' <summary>
    ''' Inherits MarshalByRefObject, so a caller in another application domain works with one
    ''' instance through a proxy rather than a copy.
    ''' </summary>
    Public Class ExceptionPublisher
        Inherits MarshalByRefObject

        Public Sub New()
            CommonService.IsEvaluation()
        End Sub

        ''' <summary>
        ''' Publishes to each subscriber in order and returns True only when the exceptions
        ''' collection is empty at the end. Because the test covers the whole collection, entries
        ''' the caller put there before the call also give False. A failure recorded at one
        ''' subscriber does not stop the later ones; only an exception escaping a typed overload,
        ''' such as the expiry error, ends the loop through the Catch. The exceptions argument must
        ''' not be Nothing, since every failure path adds to it.
        ''' </summary>
        Public Function Publish(ByVal exception As System.Exception, ByVal subscribers As ExceptionSubscriberCollection, ByVal exceptions As ExceptionCollection) As Boolean
            Dim bValue As Boolean = False

            Try

                ' Nothing or an empty collection is recorded in exceptions and returns False.
                If subscribers Is Nothing OrElse subscribers.Count = 0 Then
                    Dim ex As New ExceptionService
                    ex.Message = "The Exception publisher must have at least one subscriber"
                    ex.RuleViolation = True
                    ex.MethodName = "ExceptionPublisher.Publish"
                    exceptions.Add(ex)
                    Return False
                End If

                Dim subscriber As ExceptionSubscriber
                For Each subscriber In subscribers

                    ' TypeOf also matches subclasses, and a subscriber of none of the four types
                    ' is skipped without any entry. The CType cast gives the argument the static
                    ' type that selects the matching typed overload.
                    If TypeOf (subscriber) Is DatabaseSubscriber Then
                        bValue = Publish(exception, CType(subscriber, DatabaseSubscriber), exceptions)
                    End If

                    If TypeOf (subscriber) Is XmlSubscriber Then
                        bValue = Publish(exception, CType(subscriber, XmlSubscriber), exceptions)
                    End If

                    ' As with the other three calls, the outcome is taken from the exceptions
                    ' collection after the loop, not from this return value.
                    If TypeOf (subscriber) Is EmailSubscriber Then
                        Publish(exception, CType(subscriber, EmailSubscriber), exceptions)
                    End If

                    If TypeOf (subscriber) Is WindowsLogSubscriber Then
                        Publish(exception, CType(subscriber, WindowsLogSubscriber), exceptions)
                    End If

                Next subscriber

                If exceptions.Count > 0 Then Return False

                Return True

            Catch ex As System.Exception

                ' Anything escaping the loop, including the expiry ApplicationException from a
                ' typed overload, is wrapped by CommonService.BuildException with this label and
                ' recorded instead of rethrown.
                Dim objException As ExceptionService = CommonService.BuildException(ex, "ExceptionManager:PublishToLog")
                exceptions.Add(objException)

                Return False

            End Try

        End Function

        ''' <summary>
        ''' Hands the exception and the subscriber's AdditionalInfo to a LogPublisher built from
        ''' ApplicationName, and returns True only if the collection is empty afterwards.
        ''' </summary>
        Public Function Publish(ByVal exception As System.Exception, ByVal subscriber As WindowsLogSubscriber, ByVal exceptions As ExceptionCollection) As Boolean

            ' This check sits before the Try, so when called directly the expiry error reaches the
            ' caller rather than being recorded; through the collection overload it is caught and
            ' recorded there.
            If CommonService.Evaluation AndAlso CommonService.HasExpired() Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try

                'Get all the values from the Logger object and add it to the LogPublisher. That would minimize 
                'the number of errors while calling the constructor of Log publisher.
                Dim eventName As String = subscriber.ApplicationName
                Dim additionalInfo As System.Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo
                ' ApplicationName is passed as both constructor arguments, and a Nothing name is
                ' passed on unchanged.
                Dim logPublisher As New LogPublisher(eventName, eventName)
                logPublisher.Publish(exception, additionalInfo, exceptions)

                If exceptions.Count > 0 Then Return False

                Return True

            Catch ex As System.Exception

                Dim objException As ExceptionService = CommonService.BuildException(ex, "ExceptionManager:PublishToLog")
                exceptions.Add(objException)

                Return False

            End Try


        End Function

        ''' <summary>
        ''' Builds an EmailPublisher from the subscriber's From, To, Host and Subject and passes it
        ''' the exception and AdditionalInfo. None of these values is checked here, so problems with
        ''' them surface from EmailPublisher, and anything it throws is recorded by the Catch.
        ''' </summary>
        Public Function Publish(ByVal exception As System.Exception, ByVal subscriber As EmailSubscriber, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation AndAlso CommonService.HasExpired() Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try

                'Get all the values from the Logger object and add it to the EmailPublisher. That would minimize 
                'the number of errors while calling the constructor of EmailPublisher.
                Dim fromAddress As String = subscriber.From
                Dim toAddress As String = subscriber.To
                Dim host As String = subscriber.Host
                Dim subject As String = subscriber.Subject
                Dim additionalInfo As System.Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo
                Dim mailPublisher As New EmailPublisher(fromAddress, toAddress, host, subject)

                mailPublisher.Publish(exception, additionalInfo, exceptions)

                If exceptions.Count > 0 Then Return False

                Return True

            Catch ex As System.Exception

                Dim objException As ExceptionService = CommonService.BuildException(ex, "ExceptionManager:PublishToLog")
                exceptions.Add(objException)

                Return False

            End Try


        End Function

        ''' <summary>
        ''' Checks that a connection string and a table name are set, then writes the exception
        ''' through a DatabasePublisher, with AdditionalInfo first flattened into one XML string. A
        ''' failed check adds a RuleViolation entry and returns False before any publisher is
        ''' created.
        ''' </summary>
        Public Function Publish(ByVal exception As System.Exception, ByVal subscriber As DatabaseSubscriber, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation AndAlso CommonService.HasExpired() Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Try

                Dim connectionString As String = subscriber.ConnectionString
                Dim tableName As String = subscriber.TableName
                ' The provider is used as set on the subscriber; no value is rejected here.
                Dim provider As RalvoRix.[Enum].EnumerationService.ProviderEnum = subscriber.Provider
                Dim xmlDoc As New XmlDocument
                Dim additionalInfo As System.Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo

                ' In Visual Basic, Nothing = String.Empty is True, so an unset connection string
                ' or table name is also recorded in exceptions and returns False here.
                If connectionString = String.Empty Then
                    Dim ex As New ExceptionService
                    ex.Message = "Connection string is required"
                    ex.RuleViolation = True
                    ex.MethodName = "ExceptionPublisher.Publish"
                    exceptions.Add(ex)
                    Return False
                End If

                If tableName = String.Empty Then
                    Dim ex As New ExceptionService
                    ex.Message = "Table name is required"
                    ex.RuleViolation = True
                    ex.MethodName = "ExceptionPublisher.Publish"
                    exceptions.Add(ex)
                    Return False
                End If

                ' Created only after both required values have passed their checks.
                Dim dbPublisher As New DatabasePublisher(connectionString, tableName, provider)

                ' Nothing or an empty AdditionalInfo skips the XML and passes String.Empty as the
                ' extra-information argument instead.
                If additionalInfo Is Nothing = False AndAlso additionalInfo.Count > 0 Then

                    Dim tempElement As XmlElement
                    Dim i As Integer
                    Dim parentElement As XmlElement

                    ' Builds one AdditionalInfo element with a child per key holding that key's
                    ' first value as text. For example, "User Id"="7" and "Region"="EU" give
                    ' <AdditionalInfo><User_Id>7</User_Id><Region>EU</Region></AdditionalInfo>,
                    ' and a second value added under "User Id" is left out.
                    parentElement = xmlDoc.CreateElement("AdditionalInfo")
                    xmlDoc.AppendChild(parentElement)

                    For i = 0 To additionalInfo.Count - 1
                        Dim key As String = additionalInfo.GetKey(i)
                        Dim value() As String = additionalInfo.GetValues(i)
                        ' GetKey returns Nothing for an entry stored under a Nothing key, which
                        ' has no usable element name. For other keys, spaces become underscores
                        ' and EncodeLocalName escapes any remaining characters an XML name can't
                        ' hold, so every string key yields a valid element.
                        If key Is Nothing Then Continue For
                        If value Is Nothing Then value = New String() {String.Empty}

                        'Custom data.
                        tempElement = xmlDoc.CreateElement(XmlConvert.EncodeLocalName(key.Replace(" ", "_")))
                        tempElement.AppendChild(xmlDoc.CreateTextNode(value(0)))
                        parentElement.AppendChild(tempElement)

                    Next

                    ' OuterXml turns the whole document into one string; the DatabasePublisher
                    ' receives this text, not the XmlDocument.
                    dbPublisher.Publish(exception, xmlDoc.OuterXml, exceptions)

                    If exceptions.Count > 0 Then Return False

                    Return True

                Else
                    ' In both branches, success depends only on whether the collection is empty
                    ' after the publisher returns.
                    dbPublisher.Publish(exception, String.Empty, exceptions)

                    If exceptions.Count > 0 Then Return False

                    Return True

                End If

            Catch ex As System.Exception

                ' The PublishToDatabase label sets these entries apart from those of the
                ' event-log, e-mail and collection overloads, which all use PublishToLog.
                Dim objException As ExceptionService = CommonService.BuildException(ex, "ExceptionManager:PublishToDatabase")
                exceptions.Add(objException)

                Return False

            End Try


        End Function

        ''' <summary>
        ''' Appends the exception to the file named by XmlFile through an XmlPublisher. Subscriber
        ''' fields are read and the publisher is built before the Try, so a Nothing subscriber
        ''' raises NullReferenceException to the caller. XmlPublisher.Publish records its own
        ''' failures, so this Catch only sees what escapes it.
        ''' </summary>
        Public Function Publish(ByVal exception As System.Exception, ByVal subscriber As XmlSubscriber, ByVal exceptions As ExceptionCollection) As Boolean

            If CommonService.Evaluation AndAlso CommonService.HasExpired() Then
                Throw New ApplicationException("The evaluation copy has expired.")
            End If

            Dim xmlFile As String = subscriber.XmlFile

            Dim additionalInfo As System.Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo

            Dim xmlDoc As New XmlDocument
            Dim exceptionBlockPublisher As New XmlPublisher(xmlFile)

            Try

                exceptionBlockPublisher.Publish(exception, additionalInfo, exceptions)

                If exceptions.Count > 0 Then Return False

                Return True

            Catch ex As System.Exception

                Dim objException As ExceptionService = CommonService.BuildException(ex, "ExceptionManager:PublishToXml")
                exceptions.Add(objException)

                Return False

            End Try


        End Function

        ''' <summary>
        ''' Sends an exception straight to a LogPublisher built with "Application" for both
        ''' arguments, with no subscriber involved; as a Friend member it can be called only from
        ''' within this assembly.
        ''' </summary>
        Friend Sub PublishInternalException(ByVal exception As System.Exception, ByVal additionalInfo As System.Collections.Specialized.NameValueCollection, ByVal exceptions As ExceptionCollection)
            'Set the event log name and the publisher to be the same name.
            Dim logPublisher As New LogPublisher("Application", "Application")
            logPublisher.Publish(exception, additionalInfo, exceptions)
        End Sub

        ''' <summary>
        ''' Builds a document whose Root holds an optional AddInfo element and then the exception
        ''' chain as nested Exception elements, each inner exception inside the element of the one
        ''' that wraps it. For an exception A wrapping B the result is
        ''' Root/Exception(A)/Exception(B), each element carrying its own ExceptionType attribute.
        ''' </summary>
        Private Function SerializeToXml(ByVal exception As System.Exception, ByVal additionalInfo As System.Collections.Specialized.NameValueCollection) As System.Xml.XmlDocument

            Dim parentElement As XmlElement
            Dim infoElement As XmlElement
            Dim attribute As XmlAttribute
            Dim rootElement As XmlElement
            Dim key As String
            Dim stackElement As XmlElement
            Dim stackText As XmlText

            Try

                Dim parentName As String = "Root"
                Dim infoName As String = "AddInfo"
                Dim exceptionName As String = "Exception"
                Dim stackTrace As String = "StrackTrace"

                Dim xmlDoc As New XmlDocument

                rootElement = xmlDoc.CreateElement(parentName)
                xmlDoc.AppendChild(rootElement)

                ' Keys become attributes on AddInfo, and Get joins several values under one key
                ' with commas, so "a"="1" and "a"="2" give a="1,2". Spaces become underscores but
                ' names are not otherwise encoded, so a Nothing key or one that is not a valid XML
                ' name throws, and the Catch passes that on.
                If additionalInfo Is Nothing = False AndAlso additionalInfo.Count > 0 Then

                    infoElement = xmlDoc.CreateElement(infoName)

                    For Each key In additionalInfo
                        attribute = xmlDoc.CreateAttribute(key.Replace(" ", "_"))
                        attribute.Value = additionalInfo.Get(key)
                        infoElement.Attributes.Append(attribute)
                    Next

                    rootElement.AppendChild(infoElement)

                End If

                ' A Nothing exception still yields one empty Exception element under Root.
                If exception Is Nothing Then

                    parentElement = xmlDoc.CreateElement(exceptionName)
                    rootElement.AppendChild(parentElement)

                Else

                    Dim childElement As XmlElement = Nothing
                    Dim tempException As System.Exception = exception
                    Dim propertyInfo As PropertyInfo

                    'Put all the exceptions in the xml doc.
                    Do

                        ' Each pass writes tempException and then moves to its InnerException. The
                        ' loop tests at the bottom, so it runs at least once, which needs the
                        ' Nothing case handled above.
                        parentElement = xmlDoc.CreateElement(exceptionName)
                        attribute = xmlDoc.CreateAttribute("ExceptionType")
                        attribute.Value = tempException.GetType.FullName
                        parentElement.Attributes.Append(attribute)

                        For Each propertyInfo In tempException.GetType().GetProperties

                            ' Each public property with a non-Nothing value becomes an attribute
                            ' holding its ToString, except InnerException, which is shown by
                            ' nesting, and StackTrace, which is written as a child element below.
                            If propertyInfo.Name <> "InnerException" AndAlso propertyInfo.Name <> "StackTrace" AndAlso propertyInfo.GetValue(tempException, Nothing) IsNot Nothing Then

                                ' A property named AdditionalInformation on an ExceptionService
                                ' becomes its own AddInfo child, with the same key rules as the
                                ' top-level one, rather than an attribute.
                                If propertyInfo.Name = "AdditionalInformation" AndAlso TypeOf tempException Is ExceptionService Then

                                    Dim collection As Collections.Specialized.NameValueCollection

                                    If propertyInfo.GetValue(tempException, Nothing) IsNot Nothing Then

                                        collection = CType(propertyInfo.GetValue(tempException, Nothing), Collections.Specialized.NameValueCollection)
                                        If collection.Count > 0 Then

                                            infoElement = xmlDoc.CreateElement(infoName)

                                            For Each key In collection
                                                attribute = xmlDoc.CreateAttribute(key.Replace(" ", "_"))
                                                attribute.Value = collection.Get(key)
                                                infoElement.Attributes.Append(attribute)
                                            Next

                                            parentElement.AppendChild(infoElement)

                                        End If

                                    End If

                                Else
                                    ' If an attribute of this name is already on the element,
                                    ' Append replaces the earlier one.
                                    attribute = xmlDoc.CreateAttribute(propertyInfo.Name)
                                    attribute.Value = propertyInfo.GetValue(tempException, Nothing).ToString
                                    parentElement.Attributes.Append(attribute)
                                End If

                            End If

                        Next propertyInfo

                        If tempException.StackTrace Is Nothing = False Then

                            stackElement = xmlDoc.CreateElement(stackTrace)
                            stackText = xmlDoc.CreateTextNode(tempException.StackTrace.ToString)
                            stackElement.AppendChild(stackText)
                            parentElement.AppendChild(stackElement)

                        End If

                        ' The first element goes under Root; each later one is nested in the
                        ' element written for the exception that wrapped it.
                        If childElement Is Nothing Then
                            rootElement.AppendChild(parentElement)
                        Else
                            childElement.AppendChild(parentElement)
                        End If

                        childElement = parentElement
                        tempException = tempException.InnerException

                    Loop While tempException Is Nothing = False

                End If

                Return xmlDoc

            Catch ex As System.Exception
                ' Any failure leaves the method as an exception, so no partly built document is
                ' returned.
                Throw ex
            End Try

        End Function

    End Class

End Namespace
