Option Strict On

Imports RalvoRix.Exception
Imports RalvoRix.Common
Imports RalvoRix.Data
Imports RalvoRix.Enum

Imports System.Data
Imports System.Xml
Imports System.Xml.Schema

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Xml.Serialization

Imports System.Web.Mail
Imports System.Web

Imports System.Xml.Xsl
Imports System.Xml.XPath

Namespace Xml

    ''' <summary>
    ''' Static helpers that serialize objects to files or strings, validate XML against an XSD and
    ''' apply XSLT, plus internal routines that read and write DataSet contents as .xml files named
    ''' after a command. Each public method first throws ApplicationException when CommonService
    ''' reports both Evaluation and HasExpired. After that, most failures are caught and added to
    ''' the caller's exceptions collection, and the method returns Nothing or False instead of
    ''' throwing.
    ''' </summary>
    Public Class XmlService
        Inherits System.MarshalByRefObject

        Private Shared validationError As RalvoRix.Exception.ExceptionService = Nothing
        ''' <summary>
        ''' Shared by all callers. ValidationHandler fills it while Validate runs, and Validate
        ''' copies the entries out and resets it to Nothing, so each call starts empty.
        ''' </summary>
        Private Shared _exceptions As RalvoRix.Exception.ExceptionCollection

        ''' <summary>
        ''' Private, because every member is Shared and the class is never instantiated.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        Shared Sub New()
            CommonService.IsEvaluation()
        End Sub

#Region "Validation"

        ''' <summary>
        ''' Attached by Validate and raised once per schema event reported by the reader. It creates
        ''' the shared collection on first use and appends one ExceptionService with the message,
        ''' the line number and the exception's SourceUri. e.Severity is not checked, so warnings
        ''' are recorded the same way as errors.
        ''' </summary>
        Private Shared Sub ValidationHandler(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
            If _exceptions Is Nothing Then
                _exceptions = New Exception.ExceptionCollection
            End If

            validationError = New RalvoRix.Exception.ExceptionService
            validationError.Message = e.Message
            validationError.LineNumber = e.Exception.LineNumber
            validationError.Source = e.Exception.SourceUri
            _exceptions.Add(validationError)
        End Sub

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Writes the object passed as objectType to a new file at filePath in the chosen format;
        ''' File.Create overwrites an existing file. No value is returned, so callers must check
        ''' exceptions to learn of a failure.
        ''' </summary>
        Public Shared Sub Serialize(ByVal filePath As String, ByVal objectType As Object, ByVal format As RalvoRix.Enum.EnumerationService.SerialisationFormat, ByVal exceptions As RalvoRix.Exception.ExceptionCollection)
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim oFileStream As System.IO.FileStream = Nothing
            Dim xmlSerializer As XmlSerializer = Nothing

            Try
                Dim formatter As IFormatter
                CommonService.IsEvaluation()

                ' A format value that matches no Case creates no file and records nothing.
                Select Case format

                    Case RalvoRix.Enum.EnumerationService.SerialisationFormat.Soap
                        formatter = New SoapFormatter
                        oFileStream = File.Create(filePath)
                        formatter.Serialize(oFileStream, objectType)
                    Case RalvoRix.Enum.EnumerationService.SerialisationFormat.Binary
                        formatter = (New BinaryFormatter)
                        oFileStream = File.Create(filePath)
                        formatter.Serialize(oFileStream, objectType)
                    Case RalvoRix.Enum.EnumerationService.SerialisationFormat.Xml
                        ' XmlSerializer is built from the object's runtime type, so a Nothing
                        ' argument fails here and the Catch records it.
                        xmlSerializer = New XmlSerializer(objectType.GetType)
                        oFileStream = File.Create(filePath)
                        xmlSerializer.Serialize(oFileStream, objectType)

                End Select
            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
            Finally
                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                    oFileStream = Nothing
                End If
                xmlSerializer = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Reads an object back from filePath. For Xml, objectType only supplies its runtime type,
        ''' so it must be a non-null instance of the expected class. For Soap and Binary its value
        ''' is replaced by whatever the stream holds. Returns Nothing when the file is missing or
        ''' reading fails.
        ''' </summary>
        Public Shared Function DeSerialize(ByVal filePath As String, ByVal objectType As Object, ByVal format As RalvoRix.Enum.EnumerationService.SerialisationFormat, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Object
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim formatter As IFormatter
            Dim oFileStream As System.IO.FileStream = Nothing
            Dim xmlSerializer As XmlSerializer = Nothing
            Try
                CommonService.IsEvaluation()
                ' A missing file is reported as rule exception 1000, not as a caught error. The
                ' Return still runs Finally, where oFileStream is Nothing.
                If File.Exists(filePath) Then
                    oFileStream = File.Open(filePath, FileMode.Open)
                Else
                    Dim exService As RalvoRix.Exception.ExceptionService
                    exService = RalvoRix.Common.CommonService.BuildRuleException(1000, "File does not exist", "XmlService", "XmlService:Deserialise")
                    exceptions.Add(exService)
                    Return Nothing
                End If

                ' A format value that matches no Case returns the objectType argument unchanged.
                Select Case format
                    Case RalvoRix.Enum.EnumerationService.SerialisationFormat.Soap
                        formatter = New SoapFormatter
                        objectType = formatter.Deserialize(oFileStream)

                    Case RalvoRix.Enum.EnumerationService.SerialisationFormat.Binary
                        formatter = (New BinaryFormatter)
                        objectType = formatter.Deserialize(oFileStream)

                    Case RalvoRix.Enum.EnumerationService.SerialisationFormat.Xml
                        xmlSerializer = New XmlSerializer(objectType.GetType)
                        objectType = xmlSerializer.Deserialize(oFileStream)
                End Select

                Return objectType
            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
                Return Nothing
            Finally
                If Not oFileStream Is Nothing Then
                    oFileStream.Close()
                    oFileStream = Nothing
                End If
                xmlSerializer = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Serializes to an XML string through an XmlTextWriter over a StringWriter. Because
        ''' StringWriter reports UTF-16, the XML declaration names utf-16.
        ''' </summary>
        Public Shared Function Serialize(ByVal objectType As Object, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim xmlSerializer As XmlSerializer
            Dim stringWriter As New System.IO.StringWriter

            Dim xmlWriter As New XmlTextWriter(stringWriter)

            Try
                CommonService.IsEvaluation()
                xmlSerializer = New XmlSerializer(objectType.GetType)
                xmlSerializer.Serialize(xmlWriter, objectType)

                ' The string is captured before Finally closes the writer. On failure the method
                ' returns Nothing and the error goes into exceptions.
                Return stringWriter.ToString()
            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
                Return Nothing
            Finally
                xmlWriter.Close()
                xmlSerializer = Nothing
                xmlWriter = Nothing
                stringWriter = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Parses xmlString into a new object of the same runtime type as objectType, which must
        ''' therefore be a non-null instance. Malformed XML or a type mismatch returns Nothing and
        ''' adds the error to exceptions.
        ''' </summary>
        Public Shared Function DeSerialize(ByVal xmlString As String, ByVal objectType As Object, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Object
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim xmlSerializer As XmlSerializer = Nothing
            Dim stringReader As System.IO.StringReader = Nothing
            Dim xmlTextReader As XmlTextReader = Nothing
            Try
                CommonService.IsEvaluation()
                stringReader = New System.IO.StringReader(xmlString)
                xmlTextReader = New XmlTextReader(stringReader)
                ' With no resolver, the reader does not fetch external resources such as a DTD
                ' referenced by the string.
                xmlTextReader.XmlResolver = Nothing
                xmlSerializer = New XmlSerializer(objectType.GetType)
                Return xmlSerializer.Deserialize(xmlTextReader)

            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
                Return Nothing
            Finally
                xmlTextReader.Close()
                xmlSerializer = Nothing
                xmlTextReader = Nothing
                stringReader = Nothing
            End Try

        End Function

#End Region

#Region "Validate against an XSD"

        ''' <summary>
        ''' Reads all of XmlFile through a schema-validating reader against XsdFile. True means no
        ''' validation event fired. Otherwise the events collected in _exceptions are copied into
        ''' exceptions and False is returned. A file or schema that cannot be opened or parsed is
        ''' caught and also gives False.
        ''' </summary>
        Public Shared Function Validate(ByVal XmlFile As String, ByVal XsdFile As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Try
                CommonService.IsEvaluation()
                Dim xmlValidatingReader As XmlValidatingReader
                Dim XmlTextReader As New XmlTextReader(XmlFile)
                Dim xmlReader As XmlReader
                Dim xmlSchema As XmlSchemaCollection

                ' Validation happens only as nodes are read, which is why the empty loop below is
                ' needed.
                xmlValidatingReader = New System.Xml.XmlValidatingReader(XmlTextReader)
                xmlSchema = New XmlSchemaCollection

                'add a schema to the validating reader
                xmlSchema.Add(Nothing, XsdFile)
                ' The schema is added with a Nothing namespace, so its target namespace comes from
                ' the XSD itself.
                xmlValidatingReader.Schemas.Add(xmlSchema)

                'setup the validator as a schema validator
                xmlValidatingReader.ValidationType = ValidationType.Schema

                'add the handler that collects validation errors
                AddHandler xmlValidatingReader.ValidationEventHandler, AddressOf ValidationHandler

                'check the validity of the document
                xmlReader = xmlValidatingReader
                ' Reading to the end drives validation. Because a handler is attached, each
                ' problem raises an event instead of throwing, so the loop completes.
                While xmlReader.Read()
                    'empty loop
                End While

                xmlValidatingReader.Close()
                XmlTextReader.Close()

                ' _exceptions stays Nothing when no event fired, because ValidationHandler creates
                ' it only on first use; that case returns True.
                If Not _exceptions Is Nothing Then
                    If _exceptions.Count > 0 Then
                        For Each exService As RalvoRix.Exception.ExceptionService In _exceptions
                            exceptions.Add(exService)
                        Next exService
                        Return False
                    End If
                End If

                Return True
            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
                Return False
            Finally
                ' Runs on every path, so entries from one call never appear in the next call's
                ' result.
                _exceptions = Nothing
            End Try

        End Function

#End Region

#Region "Transform"

        ''' <summary>
        ''' Applies XslFile to XmlFile and returns the indented output as a string. The source
        ''' document is loaded before the Try, so a missing or malformed XmlFile throws to the
        ''' caller. Stylesheet and transform errors are recorded and return Nothing.
        ''' </summary>
        Public Shared Function Transform(ByVal XmlFile As String, ByVal XslFile As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As String
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim xpathDoc As XPathDocument = New XPathDocument(XmlFile)
            Dim xslTransform As XslTransform = New XslTransform

            Try
                CommonService.IsEvaluation()
                'load the stylesheet
                xslTransform.Load(XslFile)

                'setup a stream and a writer. The writer takes its input from the 
                'transformation and outputs to the stream. 
                Dim stream As Stream = New MemoryStream
                ' A Nothing encoding makes the writer emit UTF-8 without an encoding attribute,
                ' which the StreamReader's default decoding reads back.
                Dim writer As XmlTextWriter = New XmlTextWriter(stream, Nothing)
                Dim result As String
                Dim streamRead As StreamReader

                writer.Formatting = Formatting.Indented

                xslTransform.Transform(xpathDoc, Nothing, writer, Nothing)

                'flush the writer ensuring that all content is written
                writer.Flush()
                ' Flush pushes buffered output into the stream, and writing left the position at
                ' the end. Without both steps, ReadToEnd would return partial or empty text.
                stream.Position = 0

                'finally, use a stream reader to read the result from the stream
                streamRead = New StreamReader(stream)
                result = streamRead.ReadToEnd()

                ' The result is already read into a string, so closing the writer here does not
                ' affect it.
                writer.Close()

                Return result


            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
                Return Nothing
            Finally
                xpathDoc = Nothing
                xslTransform = Nothing
            End Try

        End Function

        ''' <summary>
        ''' Writes the transform result to OutputFile through the path-based Transform overload.
        ''' Unreadable input files are caught here and added to exceptions.
        ''' </summary>
        Public Shared Sub Transform(ByVal XmlFile As String, ByVal XslFile As String, ByVal OutputFile As String, ByVal exceptions As RalvoRix.Exception.ExceptionCollection)
            If CommonService.Evaluation Then
                If CommonService.HasExpired Then
                    Throw New ApplicationException("The evaluation copy has expired.")
                End If
            End If

            Dim xslTransform As XslTransform = New XslTransform

            Try
                CommonService.IsEvaluation()
                'load the stylesheet
                xslTransform.Load(XslFile)

                'now transform the document and save the output.
                xslTransform.Transform(XmlFile, OutputFile, Nothing)

            Catch ex As System.Exception
                Dim exService As RalvoRix.Exception.ExceptionService
                exService = RalvoRix.Common.CommonService.BuildException(ex, "XmlService:Serialize")
                exceptions.Add(exService)
            Finally
                xslTransform = Nothing
            End Try

        End Sub

#End Region

#Region "Internals"

        ''' <summary>
        ''' Saves dataSet as data-only XML. ConnectionString is used as a directory and CommandText
        ''' plus .xml as the file name; ConnectionString data with CommandText Orders gives
        ''' data\Orders.xml on Windows. True means SaveXml returned without throwing. Anything
        ''' SaveXml adds to exceptions does not change the result.
        ''' </summary>
        Friend Shared Function ExecuteUpdateCommand(ByVal DBcommand As RalvoRix.Data.DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Dim exService As DBExceptionService
            Try
                Dim xmlFile As String = Path.Combine(DBcommand.ConnectionString, DBcommand.CommandText & ".xml")
                Dim xsdFile As String = Path.Combine(DBcommand.ConnectionString, DBcommand.CommandText & ".xsd")
                Dim dataService As New DataService
                'do we need to save the dataset schema, or should one already be in existance.
                dataService.SaveXml(dataSet, xmlFile, XmlWriteMode.IgnoreSchema, exceptions)
                Return True
            Catch ex As System.Exception
                exService = BuildException(ex, DBcommand, "XmlService::ExecuteSelectCommand")
                exceptions.Add(exService)
                exService = Nothing
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Same as the DataSet overload, but saves a single DataTable to the same command-named
        ''' file.
        ''' </summary>
        Friend Shared Function ExecuteUpdateCommand(ByVal DBcommand As RalvoRix.Data.DBSelectCommand, ByVal dataTable As DataTable, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Dim exService As DBExceptionService
            Try
                Dim xmlFile As String = Path.Combine(DBcommand.ConnectionString, DBcommand.CommandText & ".xml")
                Dim xsdFile As String = Path.Combine(DBcommand.ConnectionString, DBcommand.CommandText & ".xsd")
                Dim dataService As New DataService
                'do we need to save the dataset schema, or should one already be in existance.
                dataService.SaveXml(dataTable, xmlFile, XmlWriteMode.IgnoreSchema, exceptions)
                Return True
            Catch ex As System.Exception
                exService = BuildException(ex, DBcommand, "XmlService::ExecuteSelectCommand")
                exceptions.Add(exService)
                exService = Nothing
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Loads dataSet from the command-named .xml file, first applying the matching .xsd when
        ''' one exists. A missing .xml file adds rule exception 1000 and returns False.
        ''' </summary>
        Friend Shared Function ExecuteSelectCommand(ByVal DBcommand As RalvoRix.Data.DBSelectCommand, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Dim exService As DBExceptionService
            Try
                Dim xmlFile As String = Path.Combine(DBcommand.ConnectionString, DBcommand.CommandText & ".xml")
                Dim xsdFile As String = Path.Combine(DBcommand.ConnectionString, DBcommand.CommandText & ".xsd")

                'do not throw an error here simply return false to indicate that
                'the xml file could not be found
                If Not File.Exists(xmlFile) Then
                    Dim ruleException As RalvoRix.Exception.ExceptionService
                    ruleException = CommonService.BuildRuleException(1000, "The path for the xml file is invalid", "XmlService", "ExecuteSelectCommand")
                    exceptions.Add(ruleException)
                    Return False
                End If

                ' Reading the schema first gives the tables their declared columns and types.
                ' Without it, ReadXml infers the schema and makes every inferred column a string.
                If File.Exists(xsdFile) Then
                    dataSet.ReadXmlSchema(xsdFile)
                End If

                dataSet.ReadXml(xmlFile)

                Return True
            Catch ex As System.Exception
                exService = BuildException(ex, DBcommand, "XmlService::ExecuteSelectCommand")
                exceptions.Add(exService)
                exService = Nothing
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Fills one dataSet from several command files. The schema comes only from the first
        ''' command's .xsd, which must exist; a missing one is caught and reported against
        ''' Commands(0). Each command's .xml file is then loaded in list order.
        ''' </summary>
        Friend Shared Function ExecuteSelectPackage(ByVal package As RalvoRix.Data.DBSelectPackage, ByVal dataSet As DataSet, ByVal exceptions As RalvoRix.Exception.ExceptionCollection) As Boolean
            Dim exService As DBExceptionService
            Try
                Dim xsdFile As String = Path.Combine(package.Commands(0).ConnectionString, package.Commands(0).CommandText & ".xsd")
                Dim command As RalvoRix.Data.DBSelectCommand
                Dim commandFile As String

                dataSet.ReadXmlSchema(xsdFile)

                ' The XmlDataDocument is synchronized with dataSet, so XML loaded into it fills
                ' the dataset's tables according to the schema read above.
                Dim xmlDataDocument As New XmlDataDocument(dataSet)

                For Each command In package.Commands
                    commandFile = Path.Combine(command.ConnectionString, command.CommandText & ".xml")
                    xmlDataDocument.Load(commandFile)
                Next command

                Return True
            Catch ex As System.Exception
                exService = BuildException(ex, package.Commands(0), "XmlService::ExecuteSelectCommand")
                exceptions.Add(exService)
                exService = Nothing
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Turns a caught exception and its command into a DBExceptionService with RuleViolation
        ''' False. CommandText is left unset when methodName contains BuildBatchCommand. Every
        ''' caller in this file passes a name without it, so here CommandText is always copied.
        ''' </summary>
        Private Shared Function BuildException(ByVal ex As System.Exception, ByVal DBcommand As RalvoRix.Data.DBCommand, ByVal methodName As String) As DBExceptionService
            Dim DBexception As New DBExceptionService

            If methodName.IndexOf("BuildBatchCommand") = -1 Then
                DBexception.CommandText = DBcommand.CommandText
            End If

            DBexception.CommandName = DBcommand.Name
            DBexception.ErrorSource = ex.Source
            DBexception.ErrorStack = ex.StackTrace
            DBexception.MethodName = methodName
            DBexception.Message = ex.Message
            DBexception.RuleViolation = False

            Return DBexception
        End Function


#End Region

    End Class

End Namespace
