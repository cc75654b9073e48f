Imports System
Imports RalvoRix.Exception
Imports RalvoRix.Log
Imports System.Web
Imports System.Web.Mail
Imports RalvoRix.Compiler.Rule
Imports System.Security.Cryptography
Imports System.Xml.Schema
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports RalvoRix.[Enum].EnumerationService

Namespace Data
''' <summary>
''' Execute commands against a Oracle Database
''' </summary>
''' <remarks></remarks>
Friend Class OracleService

#Region "Class Methods"


#End Region

End Class
End Namespace
