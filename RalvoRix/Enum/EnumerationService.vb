' Declares the enumerations shared across the library as nested types of one serializable
' MarshalByRefObject class. Callers name them as EnumerationService members or import the class,
' as the data services do. Members use the default 0-based Integer values, except the three
' exception enums, which each start at 1001.
Imports System

Namespace [Enum]

<Serializable()> _
Public Class EnumerationService
    Inherits MarshalByRefObject

#Region "Enumerations"

    'Serialisation format
    <Serializable()> _
    Public Enum SerialisationFormat
        Xml
        Soap
        Binary
    End Enum


    'DB commands type
    <Serializable()> _
    Public Enum CommandEnum
        ''' <summary>
        ''' Sql is 0 and StoredProcedure is 1. The SqlServerService builders map them to
        ''' CommandType.Text and CommandType.StoredProcedure.
        ''' </summary>
        Sql
        StoredProcedure
    End Enum

    'HTTP request method
    <Serializable()> _
    Public Enum HttpMethod
        Post
        [Get]
    End Enum

    'DB provider type
    Public Enum ProviderEnum
        OLEDB
        ODBC
        SQLServer
        ORACLE
        [XML]
    End Enum

    'Log event message type
    <Serializable()> _
    Public Enum LogEventMessageType
        Performance
        [Error]
        Debug
        Trace
        Counter
        Info
    End Enum

    'Transaction outcome
    <Serializable()> _
    Public Enum TransactionStatus
        Fail
        Success
    End Enum

#End Region

#Region "Hidden Enumeration"

    'Exception log destinations
    <Serializable()> _
    Private Enum ExceptionLogDestination
        ''' <summary>
        ''' ExceptionLogDestination and ActionType are Private, so only code inside
        ''' EnumerationService can use them.
        ''' </summary>
        LogEvent
        Database
        XMLFile
    End Enum


    'DB action type
    <Serializable()> _
    Private Enum ActionType
        Insert
        Update
        Delete
        Other
    End Enum

#End Region

#Region "Email Enumerations"

    <Serializable()> _
    Public Enum EmaiEncoding
        ASCII
        UNICODE
        UTF7
        UTF8
    End Enum

    <Serializable()> _
    Public Enum EmailFormat
        Text
        Html
    End Enum

    <Serializable()> _
    Public Enum EmailPriority
        Low
        Normal
        High
    End Enum

#End Region

#Region "Cryptography"
    <Serializable()> _
    Public Enum CryptoProvider
        Rijndael
        DES
        RC2
        TrippleDES
    End Enum

#End Region


#Region "Business Rules"

    'Validation rules types 
    <Serializable()> _
    Public Enum DBRuleEnum
        ''' <summary>
        ''' Values run in order from IsNotNull = 0 to CustomRule = 10. Inserting a member shifts the
        ''' numbers of every member after it.
        ''' </summary>
        IsNotNull
        IsNumeric
        IsEmail
        IsDate
        DefaultValue
        MaxValue
        MinValue
        MaxLength
        MinLength
        RegExpresion
        CustomRule
    End Enum

    'Error numbers passed to BuildRuleException by the data services
    Public Enum ExceptionNumberType
        ''' <summary>
        ''' The number is stored in DBExceptionService.ErrorNumber by BuildRuleException. The three
        ''' exception enums all use 1001, so a stored number alone cannot tell which enum it came
        ''' from.
        ''' </summary>
        GeneralException = 1001
    End Enum

    Public Enum ExceptionCodeEnum
        CONFIGURATION_SETTING = 1001
    End Enum

    Public Enum RuleException
        EMPTY_RULE = 1001
    End Enum

#End Region


End Class
End Namespace
