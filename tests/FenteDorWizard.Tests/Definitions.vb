Imports System.IO
Imports System.Xml.Serialization
Imports FenteDor.Wizard

''' <summary>Saved definitions (DataEntry, Lookup, Login) as the wizard writes them.</summary>
Friend Module Definitions

    ''' <summary>
    ''' The fixed values (server dbserver, database Northwind, user sa, Custom security, timeout 7)
    ''' are what the start tests expect to see on the first screen after a definition is opened.
    ''' </summary>
    Friend Function Connection() As ConnectionManager
        Return New ConnectionManager With {.Provider = EnumerationManager.ProviderType.SQLServer, .DataSource = "dbserver",
            .Database = "Northwind", .UserID = "sa", .Security = EnumerationManager.SecurityType.Custom, .ConnectionTimeout = 7}
    End Function

    ''' <summary>
    ''' Writes a definition with the given root element (DataSource, Lookup or LoginDataSource).
    ''' A DataSource reads its table through a Table select command keyed on the table's ID.
    ''' </summary>
    Friend Function Write(ByVal root As String, ByVal name As String) As String
        ' Typed as Object because each branch builds a different manager type; the serializer
        ' below uses the runtime type.
        Dim definition As Object
        Select Case root
            Case "DataSource"
                Dim selectCommand As New CommandManager With {.ObjectName = name, .TableBaseName = name, .CommandText = "select * from " & name}
                selectCommand.ParameterList.Add(New ParameterManager With {.Name = "@ID", .SourceColumn = "ID", .SqlDataType = SqlDbType.Int, .Direction = ParameterDirection.Input})
                definition = New DataSourceManager With {.Name = name, .DLClass = New DLClassManager With {.Connection = Connection(), .SelectCommand = selectCommand}}
            Case "Lookup"
                ' The lookup keeps the LPClass it was created with, and only that object's
                ' connection is set.
                Dim lookup As New LPClassManager With {.Name = name}
                lookup.LPClass.Connection = Connection()
                definition = lookup
            ' Any root other than DataSource or Lookup produces a login definition.
            Case Else
                definition = New LoginDataSourceManager With {.Name = name, .DLClass = New DLLoginClassManager With {.Connection = Connection()}}
        End Select
        Dim folder As String = Path.Combine(Path.GetTempPath(), "wizard-definitions")
        Directory.CreateDirectory(folder)
        ' Files are named root-name.xml in one shared temp folder, so a second write with the same
        ' root and name replaces the first.
        Dim file As String = Path.Combine(folder, root & "-" & name & ".xml")
        Using writer As New StreamWriter(file)
            ' The serializer is built for the runtime type, not for Object, so it writes that
            ' type's elements.
            Dim serializer As New XmlSerializer(definition.GetType())
            serializer.Serialize(writer, definition)
        End Using
        ' Callers copy the returned path into a project folder or pass it straight to Main.
        Return file
    End Function

End Module
