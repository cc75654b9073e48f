' Defines a serializable ApplicationException that carries error details set by the publishing
' code, such as message, method name, rule-violation flag, numbers, stack and source text. It also
' holds environment facts captured when it is created. The parameterless constructor reads the
' machine name, the thread principal's name, the Windows identity, the application-domain name and
' this assembly's full name, while the other constructor takes them as given. GetObjectData adds
' those environment values to the base serialization data.
Imports RalvoRix.Common
Imports System.Runtime.Serialization
Imports System.Security.Permissions

Namespace Exception

    <Serializable()> _
    Public Class ExceptionService
        Inherits ApplicationException

        #Region " Private Variables "

        ''' <summary>
        ''' Backs the Message property below; the base exception's own message is stored separately
        ''' and is not changed by it.
        ''' </summary>
        Private _message As String
        Private _stackTrace As String
        Private _source As String
        Private _methodName As String
        Private _lineNumber As Integer
        Private _number As Integer
        Private _ruleViolation As Boolean
        Private _machineName As String
        Private _appDomainName As String
        Private _threadIdentity As String
        Private _windowsIdentity As String
        ''' <summary>
        ''' Filled from local time when the instance is constructed; CreatedDateTime can overwrite
        ''' it.
        ''' </summary>
        Private _createdDateTime As DateTime = DateTime.Now
        Private _assemblyName As String

        #End Region

        #Region " Constructors "

        ''' <summary>
        ''' Writes the six environment fields under the names shown and then the base exception's
        ''' data. _message, _methodName, _ruleViolation, _lineNumber, _number, _stackTrace and
        ''' _source are not written, so they are absent from the serialized form. The attribute
        ''' demands SerializationFormatter permission from callers.
        ''' </summary>
        <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            info.AddValue("machineName", _machineName, GetType(System.String))
            info.AddValue("createdDateTime", _createdDateTime)
            info.AddValue("appDomainName", _appDomainName, GetType(System.String))
            info.AddValue("threadIdentity", _threadIdentity, GetType(System.String))
            info.AddValue("windowsIdentity", _windowsIdentity, GetType(System.String))
            info.AddValue("assemblyName", _assemblyName, GetType(System.String))
            MyBase.GetObjectData(info, context)
        End Sub

        Public Sub New()
            CommonService.IsEvaluation()
            ' GetExecutingAssembly is the assembly containing this class, so AssemblyName names
            ' this library, not the code that failed. The two identity names can differ: the first
            ' is the principal set on the thread, the second the operating-system account of the
            ' process or thread.
            InitializeEnvironmentInformation(System.Environment.MachineName, System.Threading.Thread.CurrentPrincipal.Identity.Name, System.Security.Principal.WindowsIdentity.GetCurrent.Name, System.AppDomain.CurrentDomain.FriendlyName, System.Reflection.Assembly.GetExecutingAssembly.FullName)
        End Sub

        ''' <summary>
        ''' Takes the five environment values from the caller, for example to record another
        ''' machine's details; none is checked.
        ''' </summary>
        Public Sub New(ByVal machineName As String, ByVal threadIdentity As String, ByVal windowsIdentity As String, ByVal applicationDomain As String, ByVal assemblyName As String)
            CommonService.IsEvaluation()
            InitializeEnvironmentInformation(machineName, threadIdentity, windowsIdentity, applicationDomain, assemblyName)
        End Sub

        ''' <summary>
        ''' Copies the five values unchanged, Nothing included.
        ''' </summary>
        Private Sub InitializeEnvironmentInformation(ByVal machineName As String, ByVal threadIdentity As String, ByVal windowsIdentity As String, ByVal applicationDomain As String, ByVal assemblyName As String)
            Try
                _machineName = machineName
                _threadIdentity = threadIdentity
                _windowsIdentity = windowsIdentity
                _appDomainName = applicationDomain
                _assemblyName = assemblyName
            Catch
                'we just ignore exceptions that could occur here, since this
                'method is only trying to add richness to the Exception Block
            End Try
        End Sub

        #End Region

        #Region " Properties "

        Public Property LineNumber() As Integer
            Get
                Return _lineNumber
            End Get
            Set(ByVal Value As Integer)
                _lineNumber = Value
            End Set
        End Property

        Public Property ErrorNumber() As Integer
            Get
                Return _number
            End Get
            Set(ByVal Value As Integer)
                _number = Value
            End Set
        End Property

        ''' <summary>
        ''' Declared without Overrides, so it hides Exception.Message instead of replacing it. Code
        ''' holding the object as System.Exception reads the base message, not the value set here.
        ''' </summary>
        Public Property Message() As String
            Get
                Return _message
            End Get
            Set(ByVal Value As String)
                _message = value
            End Set
        End Property

        ''' <summary>
        ''' ErrorStack and ErrorSource are plain strings set by callers, separate from the
        ''' StackTrace and Source that the runtime fills in.
        ''' </summary>
        Public Property ErrorStack() As String
            Get
                Return _stackTrace
            End Get
            Set(ByVal Value As String)
                _stackTrace = Value
            End Set
        End Property

        Public Property ErrorSource() As String
            Get
                Return _source
            End Get
            Set(ByVal Value As String)
                _source = Value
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

        ''' <summary>
        ''' ExceptionPublisher sets this to True for its own input checks, such as a missing
        ''' subscriber, connection string or table name, which sets those entries apart from caught
        ''' runtime errors.
        ''' </summary>
        Public Property RuleViolation() As Boolean
            Get
                Return _ruleViolation
            End Get
            Set(ByVal Value As Boolean)
                _ruleViolation = Value
            End Set
        End Property

        Public Property MachineName() As String
            Get
                Return _machineName
            End Get
            Set(ByVal Value As String)
                _machineName = value
            End Set
        End Property

        Public Property CreatedDateTime() As DateTime
            Get
                Return _createdDateTime
            End Get
            Set(ByVal Value As DateTime)
                _createdDateTime = value
            End Set
        End Property

        Public Property AppDomainName() As String
            Get
                Return _appDomainName
            End Get
            Set(ByVal Value As String)
                _appDomainName = value
            End Set
        End Property

        Public Property ThreadIdentityName() As String
            Get
                Return _threadIdentity
            End Get
            Set(ByVal Value As String)
                _threadIdentity = value
            End Set
        End Property

        Public Property WindowsIdentityName() As String
            Get
                Return _windowsIdentity
            End Get
            Set(ByVal Value As String)
                _windowsIdentity = value
            End Set
        End Property

        Public Property AssemblyName() As String
            Get
                Return _assemblyName
            End Get
            Set(ByVal Value As String)
                _assemblyName = value
            End Set
        End Property

        #End Region

    End Class

End Namespace
