''' <summary>
''' Groups nested enumerations that select the output language, the application kind, the data
''' provider and the content type.
''' </summary>
Public Class Enumeration
	Public Enum LanguageEnum
		VisualBasic
		CSharp
	End Enum

	Public Enum ApplicationEnum
		[Web]
		[Win]
		[Tier]
	End Enum

    Public Enum ProviderEnum As Integer
        ''' <summary>
        ''' Only SQLServer is set explicitly; each later member counts up by one, so Oracle is 1 and
        ''' XML is 7.
        ''' </summary>
        SQLServer = 0
        Oracle
        OLEDB
        ODBC
        Access
        Excel
        Text
        XML
    End Enum

    Public Enum ContentTypeEnum
        Command
        Stylesheet
    End Enum



End Class
