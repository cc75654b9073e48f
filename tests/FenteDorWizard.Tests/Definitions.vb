Imports System.IO
Imports System.Xml.Serialization
Imports FenteDor.Wizard

''' <summary>Saved definitions (DataEntry, Lookup, Login) as the wizard writes them.</summary>
Friend Module Definitions

    Friend Function Connection() As ConnectionManager
        Return New ConnectionManager With {.Provider = EnumerationManager.ProviderType.SQLServer, .DataSource = "dbserver",
            .Database = "Northwind", .UserID = "sa", .Security = EnumerationManager.SecurityType.Custom, .ConnectionTimeout = 7}
    End Function

    ''' <summary>Writes a definition with the given root element (DataSource, Lookup or LoginDataSource).</summary>
    Friend Function Write(ByVal root As String, ByVal name As String) As String
        Dim definition As Object
        Select Case root
            Case "DataSource"
                definition = New DataSourceManager With {.Name = name, .DLClass = New DLClassManager With {.Connection = Connection()}}
            Case "Lookup"
                Dim lookup As New LPClassManager With {.Name = name}
                lookup.LPClass.Connection = Connection()
                definition = lookup
            Case Else
                Dim login As New LoginDataSourceManager With {.Name = name, .DLClass = New DLLoginClassManager With {.Connection = Connection()}}
                definition = login
        End Select
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wizard-definitions")
        Directory.CreateDirectory(folder)
        Dim file As String = Path.Combine(folder, root & "-" & name & ".xml")
        Using writer As New StreamWriter(file)
            Dim serializer As New XmlSerializer(definition.GetType())
            serializer.Serialize(writer, definition)
        End Using
        Return file
    End Function

End Module
