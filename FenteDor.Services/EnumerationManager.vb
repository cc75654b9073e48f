''' <summary>
''' The enumerations of the services. HttpMethod, EmaiEncoding, EmailFormat and EmailPriority are
''' RalvoRix's own, reached through this class.
''' </summary>
<Serializable()> _
Public Class EnumerationManager
    Inherits RalvoRix.Enum.EnumerationService

    'Log database provider (FenteDor/ExceptionLog DatabaseLog Provider)
    Public Enum ProviderType
        OLEDB = ProviderEnum.OLEDB
        ODBC = ProviderEnum.ODBC
        SQLServer = ProviderEnum.SQLServer
    End Enum

    'Command section of a definition file; each name is the section's element name
    Public Enum CommandActionType
        SelectCommand
        InsertCommand
        UpdateCommand
        DeleteCommand
    End Enum

    'Serialisation format of XmlManager
    Public Enum SerialisationFormatType
        XML = SerialisationFormat.Xml
    End Enum

End Class
