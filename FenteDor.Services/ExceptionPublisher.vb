' Serves as the shared entry point for showing and logging exceptions. Each Display overload wraps
' a System.Exception into an ExceptionManager through BuildException and shows it modally in
' ExceptionMessageBox. Publish reads the "FenteDor/ExceptionLog" configuration section and builds
' a subscriber for each log target marked "Yes". It then hands the list to the private Publish
' overloads, which dispatch each subscriber to its database, XML file, email or event log
' publisher. SerializeToXml turns an exception chain and extra info into an XML document. The
' shared handler links these paths: configuration replaces it in Publish, and BuildException reads
' its Environment.
Imports System.Exception
Imports System.Xml
Imports FenteDor.Configuration


Public Class ExceptionPublisher : Inherits MarshalByRefObject
    ''' <summary>
    ''' Starts as a default-constructed handler and keeps that value until a Publish call finds the
    ''' configuration section.
    ''' </summary>
    Private Shared handler As New ExceptionLogHandler()

    ''' <summary>
    ''' Runs once, before the first use of any shared member. Exit Sub ends only this constructor,
    ''' and any exception from the evaluation checks is swallowed, so the class stays usable either
    ''' way.
    ''' </summary>
    Shared Sub New()
        Try
            If UtilityManager.IsEvaluation Then
                If UtilityManager.HasExpired Then
                    MessageBox.Show("The evaluation copy of FenteDor has expired. Please contact the vendor.", "FenteDor")
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Public methods"
    ''' <summary>
    ''' When an owner is given, the dialog is tied to that form. ShowDialog blocks until the user
    ''' closes it, and Finally disposes the form even when building or showing it fails.
    ''' </summary>
    Public Shared Sub Display(ByVal Owner As Form, ByVal Caption As String, ByVal currentException As System.Exception, ByVal AdditionalInfo As System.Collections.Specialized.NameValueCollection)
        Dim msgbox As ExceptionMessageBox = Nothing
        Try
            Dim ex As ExceptionManager = BuildException(currentException, AdditionalInfo)
            msgbox = New ExceptionMessageBox(ex, Caption, AdditionalInfo)
            If Not Owner Is Nothing Then msgbox.Owner = Owner
            msgbox.ShowDialog()
        Catch ex As Exception
            'We have to eat this exception so that we don't 
            'prevent the actual exception from bubbling up
        Finally
            If Not msgbox Is Nothing Then msgbox.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Same as the owner overload but lets the dialog pick its own owner. The same additional info
    ''' feeds both the ExceptionManager fields and the Additional Info section.
    ''' </summary>
    Public Shared Sub Display(ByVal currentException As System.Exception, ByVal Caption As String, ByVal AdditionalInfo As System.Collections.Specialized.NameValueCollection)
        Dim msgbox As ExceptionMessageBox = Nothing
        Try
            Dim ex As ExceptionManager = BuildException(currentException, AdditionalInfo)
            msgbox = New ExceptionMessageBox(ex, Caption, AdditionalInfo)
            msgbox.ShowDialog()
        Catch ex As Exception
            'We have to eat this exception so that we don't 
            'prevent the actual exception from bubbling up
        Finally
            If Not msgbox Is Nothing Then msgbox.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Passing Nothing means no Additional Info section and no MethodName or ClassName in the built
    ''' exception.
    ''' </summary>
    Public Shared Sub Display(ByVal currentException As System.Exception, ByVal Caption As String)
        Dim msgbox As ExceptionMessageBox = Nothing
        Try
            Dim ex As ExceptionManager = BuildException(currentException, Nothing)
            msgbox = New ExceptionMessageBox(ex, Caption, Nothing)
            msgbox.ShowDialog()
        Catch ex As Exception
            'We have to eat this exception so that we don't 
            'prevent the actual exception from bubbling up
        Finally
            If Not msgbox Is Nothing Then msgbox.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Nothing is logged when the configuration section is missing. Enable is compared
    ''' case-insensitively with "false", so any other value, blank included, turns logging on. Each
    ''' subscribe flag must equal "Yes" exactly, case included.
    ''' </summary>
    Public Shared Sub Publish(ByVal currentException As System.Exception, ByVal AdditionalInfo As Collections.Specialized.NameValueCollection)
        Dim exManager As ExceptionManager
        Dim subscribers As New ExceptionSubscriberCollection()

        ' The shared handler is reread from configuration on every call and replaced when the section
        ' is present; BuildException reads its Environment, so this also sets the value later Display
        ' calls pass to ExceptionManager.
        Dim configHandler As ExceptionLogHandler = CType(System.Configuration.ConfigurationManager.GetSection("FenteDor/ExceptionLog"), ExceptionLogHandler)
        If Not configHandler Is Nothing Then handler = configHandler
        If Not configHandler Is Nothing AndAlso handler.Enable.ToLower <> "false" Then
            ' The configured Environment reaches the ExceptionManager twice: through
            ' handler.Environment in its constructor and as CurrentEnvironment.
            exManager = BuildException(currentException, AdditionalInfo, handler.Environment)

            'Read from the configuration file to see which subscriber is enable
            If handler.DatabaseLog.DBSubscribe = "Yes" Then
                Dim dbSubscriber As New DatabaseSubscriber()

                dbSubscriber.ConnectionString = handler.DatabaseLog.ConnectionString
                dbSubscriber.LogTable = handler.DatabaseLog.LogTable
                ' "OLEDB" selects Access and "ODBC" an ODBC driver; any other provider, blank
                ' included, selects SQL Server.
                If handler.DatabaseLog.Provider = "OLEDB" Then dbSubscriber.Provider = EnumerationManager.ProviderType.OLEDB Else dbSubscriber.Provider = EnumerationManager.ProviderType.SQLServer
                If handler.DatabaseLog.Provider = "ODBC" Then dbSubscriber.Provider = EnumerationManager.ProviderType.ODBC
                dbSubscriber.AdditionalInfo = AdditionalInfo

                subscribers.Add(dbSubscriber)
            End If

            If handler.EmailLog.EmailSubscribe = "Yes" Then
                Dim emailSubscriber As New EmailSubscriber()

                emailSubscriber.To = handler.EmailLog.To
                emailSubscriber.From = handler.EmailLog.From
                emailSubscriber.Subject = handler.EmailLog.Subject
                emailSubscriber.Host = handler.EmailLog.Host
                emailSubscriber.AdditionalInfo = AdditionalInfo

                subscribers.Add(emailSubscriber)
            End If

            If handler.XmlLog.XmlSubscribe = "Yes" Then
                Dim xmlSubscriber As New XmlSubscriber()

                xmlSubscriber.XmlFile = handler.XmlLog.XmlFilePath
                xmlSubscriber.AdditionalInfo = AdditionalInfo

                subscribers.Add(xmlSubscriber)
            End If

            If handler.EventLog.EventLogSubscribe = "Yes" Then
                Dim eventLogSubscriber As New EventLogSubscriber

                eventLogSubscriber.ApplicationName = handler.EventLog.EventLogApplication
                eventLogSubscriber.AdditionalInfo = AdditionalInfo

                subscribers.Add(eventLogSubscriber)
            End If

            ' Subscribers run in the order added: database, email, XML, then event log. The
            ' Boolean result is discarded, and exceptions from a publisher are not caught here, so
            ' they reach the caller.
            Publish(exManager, subscribers)
        End If
    End Sub
    Public Shared Sub Publish(ByVal currentException As System.Exception)
        Publish(currentException, Nothing)
    End Sub
#End Region

#Region "Private methods"
    ''' <summary>
    ''' A private constructor means no instances are created; every public member is shared.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Each subscriber is tested against all four types by its runtime type. The result comes only
    ''' from database and XML subscribers, and those overloads always return True. So it is False
    ''' when the list holds neither type and True otherwise.
    ''' </summary>
    Private Shared Function Publish(ByVal exception As ExceptionManager, ByVal subscribers As ExceptionSubscriberCollection) As Boolean
        Dim result As Boolean = False

        For Each subscriber As ExceptionSubscriber In subscribers
            If TypeOf subscriber Is DatabaseSubscriber Then
                Dim dbSubs As DatabaseSubscriber = CType(subscriber, DatabaseSubscriber)
                result = Publish(exception, dbSubs)
            End If
            If TypeOf subscriber Is XmlSubscriber Then
                Dim xmlSubs As XmlSubscriber = CType(subscriber, XmlSubscriber)
                result = Publish(exception, xmlSubs)
            End If
            If TypeOf subscriber Is EmailSubscriber Then
                Dim emailSubs As EmailSubscriber = CType(subscriber, EmailSubscriber)
                Publish(exception, emailSubs)
            End If
            If TypeOf subscriber Is EventLogSubscriber Then
                Dim eventlogSubs As EventLogSubscriber = CType(subscriber, EventLogSubscriber)
                Publish(exception, eventlogSubs)
            End If
        Next

        Return result
    End Function

    Private Shared Function Publish(ByVal exception As ExceptionManager, ByVal subscriber As EventLogSubscriber) As Boolean
        Dim ApplicationName As String = subscriber.ApplicationName
        Dim AdditionalInfo As Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo

        ' The configured application name is passed for both LogPublisher arguments.
        Dim publisher As New LogPublisher(ApplicationName, ApplicationName)
        publisher.Publish(exception, AdditionalInfo)

        Return True
    End Function
    Private Shared Function Publish(ByVal exception As ExceptionManager, ByVal subscriber As EmailSubscriber) As Boolean
        Dim AddressFrom As String = subscriber.From
        Dim AddressTo As String = subscriber.To
        Dim Host As String = subscriber.Host
        Dim Subject As String = subscriber.Subject
        Dim AdditionalInfo As Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo

        Dim publisher As New EmailPublisher(AddressFrom, AddressTo, Host, Subject)
        publisher.Publish(exception, AdditionalInfo)

        Return True
    End Function
    ''' <summary>
    ''' Additional info reaches the database as one XML string, with one child element per key. For
    ''' example, a key of "Order Id" with value 7 becomes
    ''' &lt;AdditionalInfo&gt;&lt;Order_Id&gt;7&lt;/Order_Id&gt;&lt;/AdditionalInfo&gt;.
    ''' </summary>
    Private Shared Function Publish(ByVal exception As ExceptionManager, ByVal subscriber As DatabaseSubscriber) As Boolean
        Dim connectionString As String = subscriber.ConnectionString
        Dim tableName As String = subscriber.LogTable
        Dim provider As EnumerationManager.ProviderType = subscriber.Provider
        Dim xmlDoc As New XmlDocument
        Dim AdditionalInfo As Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo
        Dim publisher As New DatabasePublisher(connectionString, tableName, provider)
        If Not AdditionalInfo Is Nothing AndAlso AdditionalInfo.Count > 0 Then
            Dim xnRoot As XmlElement = xmlDoc.CreateElement("AdditionalInfo")
            xmlDoc.AppendChild(xnRoot)

            For i As Integer = 0 To AdditionalInfo.Count - 1
                Dim parameter As String = AdditionalInfo.GetKey(i)
                Dim values As String() = AdditionalInfo.GetValues(i)
                ' Entries with a null key are skipped, and a key with no values gets empty element
                ' text.
                If parameter Is Nothing Then Continue For
                If values Is Nothing Then values = New String() {String.Empty}

                ' Spaces become underscores first, then EncodeLocalName escapes any other
                ' characters invalid in an XML name. Only the key's first value is written.
                Dim xnElement As XmlElement = xmlDoc.CreateElement(XmlConvert.EncodeLocalName(parameter.Replace(" ", "_")))
                xnElement.AppendChild(xmlDoc.CreateTextNode(values(0)))
                xnRoot.AppendChild(xnElement)
            Next

            publisher.Publish(exception, xmlDoc.OuterXml)

            Return True
        Else
            ' Without additional info the publisher receives an empty string rather than an empty
            ' XML document.
            publisher.Publish(exception, String.Empty)

            Return True
        End If
    End Function
    Private Shared Function Publish(ByVal exception As ExceptionManager, ByVal subscriber As XmlSubscriber) As Boolean
        Dim XmlFile As String = subscriber.XmlFile
        Dim AdditionalInfo As Collections.Specialized.NameValueCollection = subscriber.AdditionalInfo

        Dim xmlDoc As New XmlDocument
        Dim publisher As New XmlPublisher(XmlFile)
        publisher.Publish(exception, AdditionalInfo)

        Return True
    End Function
    Private Shared Sub PublishInternalException(ByVal exception As ExceptionManager, ByVal additionalInfo As Collections.Specialized.NameValueCollection)
        ' Writes to the event source and log both named "Application".
        Dim publisher As New LogPublisher("Application", "Application")
        publisher.Publish(exception, additionalInfo)
    End Sub
    ''' <summary>
    ''' Builds a Root element with an optional AddInfo element carrying the pairs as attributes,
    ''' then an Exception element. Each inner exception nests inside its parent's Exception element.
    ''' Every public property with a non-null value becomes an attribute holding its ToString text.
    ''' </summary>
    Friend Shared Function SerializeToXml(ByVal exception As ExceptionManager, ByVal additionalInfo As Collections.Specialized.NameValueCollection) As XmlDocument
        Dim FenteDorRoot As String = "Root"
        Dim AddInfo As String = "AddInfo"
        Dim ExRoot As String = "Exception"
        Dim StrackTrace As String = "StrackTrace"

        Dim xmlDoc As New XmlDocument
        Dim rootNode As XmlElement = xmlDoc.CreateElement(FenteDorRoot)
        xmlDoc.AppendChild(rootNode)

        'Handle additional information if there is any first
        If Not additionalInfo Is Nothing AndAlso additionalInfo.Count > 0 Then
            Dim addInfoNode As XmlElement = xmlDoc.CreateElement(AddInfo)

            ' Enumerating a NameValueCollection yields its keys, and Get(key) joins a repeated
            ' key's values with commas into one attribute.
            For Each key As String In additionalInfo
                If key Is Nothing Then Continue For
                Dim xa As XmlAttribute = xmlDoc.CreateAttribute(XmlConvert.EncodeLocalName(key.Replace(" ", "_")))
                xa.Value = additionalInfo.Get(key)
                addInfoNode.Attributes.Append(xa)
            Next

            rootNode.AppendChild(addInfoNode)
        End If


        'Then start handling the exception in XML format
        If exception Is Nothing Then
            Dim xnExceptionRoot As XmlElement = xmlDoc.CreateElement(ExRoot)
            rootNode.AppendChild(xnExceptionRoot)
        Else
            'An exception may have an inner exception, do a loop to handle all of them
            Dim xex As System.Exception = exception
            Dim xnParent As XmlElement = Nothing

            Do
                'Handle exception details
                Dim xnException As XmlElement = xmlDoc.CreateElement(ExRoot)

                Dim xa As XmlAttribute = xmlDoc.CreateAttribute("ExceptionType")
                xa.Value = xex.GetType.FullName
                xnException.Attributes.Append(xa)

                'Only the ExceptionManager object will have the "AdditionalInformation" propert
                Dim prInfos As Reflection.PropertyInfo() = xex.GetType.GetProperties()
                For Each pi As Reflection.PropertyInfo In prInfos
                    'Handle AdditionalInformation separately, because it's a collection, 
                    'not a simple property. The collection itself contains a group of properties
                    If Not pi.GetValue(xex, Nothing) Is Nothing Then
                        ' On an ExceptionManager, the AdditionalInformation collection becomes a
                        ' child AddInfo element instead of an attribute. On other types, a
                        ' property of that name falls to the plain attribute branch.
                        If pi.Name = "AdditionalInformation" AndAlso TypeOf xex Is ExceptionManager Then
                            If Not pi.GetValue(xex, Nothing) Is Nothing Then
                                Dim infoCollection As Collections.Specialized.NameValueCollection = CType(pi.GetValue(xex, Nothing), Collections.Specialized.NameValueCollection)

                                If infoCollection.Count > 0 Then
                                    Dim xnAddInfo As XmlElement = xmlDoc.CreateElement(AddInfo)

                                    For Each key As String In infoCollection
                                        ' Here keys only have spaces replaced with underscores;
                                        ' EncodeLocalName is not applied as it is for the
                                        ' top-level AddInfo.
                                        xa = xmlDoc.CreateAttribute(key.Replace(" ", "_"))
                                        xa.Value = infoCollection.Get(key)
                                        xnAddInfo.Attributes.Append(xa)
                                    Next

                                    xnException.AppendChild(xnAddInfo)
                                End If
                            End If
                        Else
                            xa = xmlDoc.CreateAttribute(pi.Name)
                            xa.Value = pi.GetValue(xex, Nothing).ToString
                            xnException.Attributes.Append(xa)
                        End If
                    End If
                Next

                ' The first exception attaches to Root and each later one to the previous element,
                ' so nesting depth mirrors the inner-exception chain.
                If xnParent Is Nothing Then
                    rootNode.AppendChild(xnException)
                Else
                    xnParent.AppendChild(xnException)
                End If

                xnParent = xnException
                xex = xex.InnerException
            Loop While Not xex Is Nothing
        End If

        Return xmlDoc
    End Function

    ''' <summary>
    ''' The result is typed Object and converted to ExceptionManager by the callers. It records the
    ''' machine name, the thread principal's and Windows identity's names, the app domain name and
    ''' the executing assembly's full name. The Display overloads omit CurrentEnvironment, so it is
    ''' an empty string for them.
    ''' </summary>
    Private Shared Function BuildException(ByVal currentException As System.Exception, ByVal AdditionalInfo As Collections.Specialized.NameValueCollection, Optional ByVal CurrentEnvironment As String = "") As Object
        Dim exManager As New ExceptionManager(Environment.MachineName, Threading.Thread.CurrentPrincipal.Identity.Name, System.Security.Principal.WindowsIdentity.GetCurrent.Name, AppDomain.CurrentDomain.FriendlyName, System.Reflection.Assembly.GetExecutingAssembly.FullName, handler.Environment)
        exManager.Message = currentException.Message
        exManager.CurrentEnvironment = CurrentEnvironment
        If Not currentException.InnerException Is Nothing Then
            ' The whole ToString text is kept, including the inner exception's own stack frames,
            ' which ExceptionMessageBox later trims at the first "  at ".
            exManager.InnerException = currentException.InnerException.ToString()
        Else
            exManager.InnerException = String.Empty
        End If
        ' StackTrace is Nothing for an exception that was never thrown, so an empty string is
        ' stored in its place.
        If Not currentException.StackTrace Is Nothing Then
            exManager.StackTrace = currentException.StackTrace.ToString()
        Else
            exManager.StackTrace = String.Empty
        End If

        If Not AdditionalInfo Is Nothing AndAlso AdditionalInfo.Count > 0 Then
            For i As Integer = 0 To AdditionalInfo.Count - 1
                Dim Name As String = AdditionalInfo.GetKey(i)
                Dim Value As String = AdditionalInfo.Get(i)

                ' Only the exact keys "MethodName" and "ClassName" are copied into fields. All
                ' pairs still travel separately to the subscribers and the dialog.
                If Name = "MethodName" Then
                    exManager.MethodName = Value
                End If
                If Name = "ClassName" Then
                    exManager.ClassName = Value
                End If
            Next
        End If

        Return exManager
    End Function

#End Region
End Class
