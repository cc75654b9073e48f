' Appends one exception record to an XML log file. Publish loads the file named at construction,
' or starts an empty ExceptionLog root, then adds an Exception element with the exception's public
' properties and any extra information and saves the whole document back to the same path. Only
' the outermost exception is written in full; its inner exception adds just its message. Failures,
' including an unreadable file or a Nothing exception, are added to the exceptions collection
' instead of being thrown.
Imports RalvoRix.Common
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Collections.Specialized

Namespace Exception

    Friend NotInheritable Class XmlPublisher

        Private _logFile As String

        ''' <summary>
        ''' With this constructor _logFile stays Nothing: File.Exists returns False, a new root is
        ''' started, and Save then fails, so the error is recorded.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal logFile As String)
            _logFile = logFile
        End Sub

        Public Sub Publish(ByVal exception As System.Exception, ByVal additionalInfo As NameValueCollection, ByVal exceptions As ExceptionCollection)

            Dim currentException As System.Exception = exception
            Dim element As XmlElement
            Dim exceptionElement As XmlElement
            Dim xmlDoc As New XmlDocument
            ' With no resolver, Load fetches no external DTDs or entities that the file refers to.
            xmlDoc.XmlResolver = Nothing

            Try

                ' The file is read and rewritten in full on every call, so each call costs time in
                ' proportion to the log's size. A file whose root is not ExceptionLog is still
                ' extended under its own root.
                If File.Exists(_logFile) Then
                    xmlDoc.Load(_logFile)
                Else
                    xmlDoc.LoadXml("<ExceptionLog/>")
                End If

                ' AppendChild has already attached the element, so the second call moves the same
                ' node to the end again and leaves a single copy.
                exceptionElement = CType(xmlDoc.DocumentElement.AppendChild(xmlDoc.CreateElement("Exception")), XmlElement)
                xmlDoc.DocumentElement.AppendChild(exceptionElement)

                Dim properties() As PropertyInfo = currentException.GetType().GetProperties()
                Dim propertyInfo As PropertyInfo

                For Each propertyInfo In properties

                    ' Other properties become elements named after the property and holding
                    ' ToString of the value. For example, an ArgumentException with ParamName "id"
                    ' gets <ParamName>id</ParamName>, and Nothing values are skipped. Four of the
                    ' five excluded names are written by the branches below; HelpLink is not
                    ' written at all.
                    If propertyInfo.Name <> "InnerException" AndAlso propertyInfo.Name <> "TargetSite" AndAlso propertyInfo.Name <> "StackTrace" AndAlso propertyInfo.Name <> "HelpLink" AndAlso propertyInfo.Name <> "Source" AndAlso propertyInfo.GetValue(currentException, Nothing) IsNot Nothing Then
                        element = xmlDoc.CreateElement(propertyInfo.Name.Replace(" ", "_"))
                        element.AppendChild(xmlDoc.CreateTextNode(propertyInfo.GetValue(currentException, Nothing).ToString))
                        exceptionElement.AppendChild(element)
                    End If

                    ' TargetSite is reduced to the method's name and written as MethodName.
                    If propertyInfo.Name = "TargetSite" AndAlso currentException.TargetSite IsNot Nothing Then
                        element = xmlDoc.CreateElement("MethodName")
                        element.AppendChild(xmlDoc.CreateTextNode(currentException.TargetSite.Name))
                        exceptionElement.AppendChild(element)
                    End If

                    ' Only the inner exception's Message is kept; its other properties, its stack
                    ' trace and any deeper inner exceptions are not written.
                    If propertyInfo.Name = "InnerException" AndAlso currentException.InnerException IsNot Nothing Then
                        element = xmlDoc.CreateElement("InnerException")
                        element.AppendChild(xmlDoc.CreateTextNode(currentException.InnerException.Message))
                        exceptionElement.AppendChild(element)
                    End If

                    If propertyInfo.Name = "StackTrace" AndAlso currentException.StackTrace IsNot Nothing Then
                        element = xmlDoc.CreateElement("StackTrace")
                        element.AppendChild(xmlDoc.CreateTextNode(currentException.StackTrace.ToString))
                        exceptionElement.AppendChild(element)
                    End If

                    If propertyInfo.Name = "Source" AndAlso currentException.Source IsNot Nothing Then
                        element = xmlDoc.CreateElement("Source")
                        element.AppendChild(xmlDoc.CreateTextNode(currentException.Source))
                        exceptionElement.AppendChild(element)
                    End If

                Next propertyInfo

                ' Extra information goes under one AdditionalInfo child of this record.
                If additionalInfo IsNot Nothing AndAlso additionalInfo.Count > 0 Then

                    Dim infoElement As XmlElement = xmlDoc.CreateElement("AdditionalInfo")
                    exceptionElement.AppendChild(infoElement)

                    Dim i As Integer
                    ' Only the first value of each key is written. A Nothing key is skipped, a
                    ' Nothing value is written empty, and characters of a key that are invalid in
                    ' an element name are encoded.
                    For i = 0 To additionalInfo.Count - 1
                        Dim key As String = additionalInfo.GetKey(i)
                        Dim value() As String = additionalInfo.GetValues(i)
                        If key Is Nothing Then Continue For
                        If value Is Nothing Then value = New String() {String.Empty}

                        element = xmlDoc.CreateElement(XmlConvert.EncodeLocalName(key.Replace(" ", "_")))
                        element.AppendChild(xmlDoc.CreateTextNode(value(0)))
                        infoElement.AppendChild(element)
                    Next

                End If

                ' Saves to the same path, creating the file if it was absent.
                xmlDoc.Save(_logFile)

            Catch ex As System.Exception

                ' Errors are recorded with this label and the method returns normally, so callers
                ' learn of a failure only through the collection.
                Dim objException As ExceptionService = CommonService.BuildException(ex, "XmlPublisher:Publish")
                exceptions.Add(objException)

            End Try

        End Sub

    End Class

End Namespace
