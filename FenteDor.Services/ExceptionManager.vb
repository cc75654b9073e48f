' An exception type based on ApplicationException that carries the runtime context it was raised
' in: machine, thread and Windows identity, app domain, assembly, an environment label and OS
' version, plus string slots for message, stack trace, inner exception, class and method. Both
' constructors route the context values through InitializeEnvironmentInformation, and the public
' properties let callers read or overwrite every value afterwards. GetObjectData writes the
' context values into serialization info ahead of the base exception data.
Imports System.Xml.Serialization
Imports System.Diagnostics


<Serializable()> Public Class ExceptionManager
    Inherits System.ApplicationException

    Private _message As String
    Private _stackTrace As String
    Private _innerException As String
    Private _className As String
    Private _methodName As String
    Private _machineName As String
    Private _appDomainName As String
    Private _threadIdentity As String
    Private _windowsIdentity As String
    ''' <summary>
    ''' Set when the instance is created, in local time; neither constructor changes it, so it
    ''' records creation time unless a caller sets CreatedDateTime.
    ''' </summary>
    Private _createdDateTime As DateTime = DateTime.Now
    Private _assemblyName As String
    Private _environment As String
    Private _opSystemVersion As String

    ''' <summary>
    ''' Writes eight values: machine, creation time, app domain, both identities, assembly,
    ''' environment and OS version. Message, stack trace, inner exception, class and method strings
    ''' held here are not added. The attribute requires the serialization-formatter permission of
    ''' callers.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        info.AddValue("MachineName", _machineName, GetType(System.String))
        info.AddValue("CreatedDateTime", _createdDateTime)
        info.AddValue("AppDomainName", _appDomainName, GetType(System.String))
        info.AddValue("ThreadIdentity", _threadIdentity, GetType(System.String))
        info.AddValue("WindowsIdentity", _windowsIdentity, GetType(System.String))
        info.AddValue("AssemblyName", _assemblyName, GetType(System.String))
        info.AddValue("CurrentEnvironment", _environment, GetType(System.String))
        info.AddValue("OpSystemVersion", _opSystemVersion, GetType(System.String))
        ' The base call runs after the custom values, so the standard exception fields land in the
        ' same SerializationInfo.
        MyBase.GetObjectData(info, context)
    End Sub

    'Default constructor for use with construtor chaining and it initializes some of the environment information
    Public Sub New()
        ' Every value passed here is read from the current runtime; _opSystemVersion is not
        ' assigned by this constructor, only by the parameterized one.
        InitializeEnvironmentInformation(System.Environment.MachineName, _
            System.Threading.Thread.CurrentPrincipal.Identity.Name, _
            System.Security.Principal.WindowsIdentity.GetCurrent().Name, _
            System.AppDomain.CurrentDomain.FriendlyName, _
            System.Reflection.Assembly.GetExecutingAssembly().FullName, _
                    CurrentEnvironment)
    End Sub

    ''' <summary>
    ''' Callers supply all six context values; they are stored as given, Nothing included.
    ''' </summary>
    Public Sub New(ByVal machine As String, ByVal threadIdentity As String, _
                    ByVal windowsIdentity As String, _
                    ByVal applicationDomain As String, ByVal assembly_name As String, _
                    ByVal currentEnvironment As String)


        ' Set before InitializeEnvironmentInformation because that method leaves the OS version
        ' untouched.
        _opSystemVersion = System.Environment.OSVersion.VersionString
        InitializeEnvironmentInformation(machine, threadIdentity, windowsIdentity, applicationDomain, assembly_name, currentEnvironment)
    End Sub

    ''' <summary>
    ''' Declared without Overrides, so this String property and the StackTrace and InnerException
    ''' ones below hide the base Exception members; code holding the object typed as Exception reads
    ''' the base values, not these fields.
    ''' </summary>
    Public Property Message() As String
        Get
            Return _message
        End Get
        Set(ByVal Value As String)
            _message = Value
        End Set
    End Property

    Public Property StackTrace() As String
        Get
            Return _stackTrace
        End Get
        Set(ByVal Value As String)
            _stackTrace = Value
        End Set
    End Property

    Public Property InnerException() As String
        Get
            Return _innerException
        End Get
        Set(ByVal Value As String)
            _innerException = Value
        End Set
    End Property

    Public Property ClassName() As String
        Get
            Return _className
        End Get
        Set(ByVal Value As String)
            _className = Value
        End Set
    End Property

    Public Property MethodName() As String
        Get
            Return _methodName
        End Get
        Set(ByVal Value As String)
            _methodName = Value
        End Set
    End Property

    Public Property MachineName() As String
        Get
            Return _machineName
        End Get
        Set(ByVal Value As String)
            _machineName = Value
        End Set
    End Property

    Public Property CreatedDateTime() As DateTime
        Get
            Return _createdDateTime
        End Get
        Set(ByVal Value As DateTime)
            _createdDateTime = Value
        End Set
    End Property

    Public Property AppDomainName() As String
        Get
            Return _appDomainName
        End Get
        Set(ByVal Value As String)
            _appDomainName = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _threadIdentity, which GetObjectData stores under the key "ThreadIdentity", not
    ''' under this property's name.
    ''' </summary>
    Public Property ThreadIdentityName() As String
        Get
            Return _threadIdentity
        End Get
        Set(ByVal Value As String)
            _threadIdentity = Value
        End Set
    End Property

    Public Property WindowsIdentityName() As String
        Get
            Return _windowsIdentity
        End Get
        Set(ByVal Value As String)
            _windowsIdentity = Value
        End Set
    End Property

    Public Property AssemblyName() As String
        Get
            Return _assemblyName
        End Get
        Set(ByVal Value As String)
            _assemblyName = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _environment, serialized under the key "CurrentEnvironment".
    ''' </summary>
    Public Property CurrentEnvironment() As String
        Get
            Return _environment
        End Get
        Set(ByVal Value As String)
            _environment = Value
        End Set
    End Property
    Public Property OpSystemVersion() As String
        Get
            Return _opSystemVersion
        End Get
        Set(ByVal Value As String)
            _opSystemVersion = Value
        End Set
    End Property


    ''' <summary>
    ''' Copies the six arguments straight into their fields with no checks; creation time and OS
    ''' version are left as they were.
    ''' </summary>
    Private Sub InitializeEnvironmentInformation(ByVal machine As String, ByVal threadIdentity As String, _
                                                  ByVal windowsIdentity As String, _
                                                  ByVal applicationDomain As String, ByVal assembly_name As String, _
                                                  ByVal currentEnvironment As String)
        Try
            _machineName = machine
            _threadIdentity = threadIdentity
            _windowsIdentity = windowsIdentity
            _appDomainName = applicationDomain
            _assemblyName = assembly_name
            _environment = currentEnvironment
        Catch ex As Exception
            'do nothing
        End Try
    End Sub
End Class
