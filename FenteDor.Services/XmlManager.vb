Imports System.Xml.Xsl
Imports RalvoRix.Xml

''' <summary>
''' Transforms and (de)serialises the definition files of the add-in and the wizard, through
''' RalvoRix.Xml.XmlService. A failed transform or serialisation is thrown to the caller; a failed
''' DeSerialize returns Nothing.
''' </summary>
Public Class XmlManager

    Public Shared Sub Transform(ByVal XmlFile As String, ByVal XslFile As String, ByVal OutputFile As String)
        Dim exceptions As New RalvoRix.Exception.ExceptionCollection
        XmlService.Transform(XmlFile, XslFile, OutputFile, exceptions)
        If exceptions.Count > 0 Then UtilityManager.ThrowLast(exceptions)
    End Sub

    ''' <summary>
    ''' The same transform with stylesheet parameters, which XmlService does not take.
    ''' </summary>
    Public Shared Sub Transform(ByVal XmlFile As String, ByVal XslFile As String, ByVal OutputFile As String, ByVal Arguments As XsltArgumentList)
        Dim xslt As New XslTransform
        xslt.Load(XslFile)
        Using writer As New IO.StreamWriter(OutputFile)
            xslt.Transform(New System.Xml.XPath.XPathDocument(XmlFile), Arguments, writer, Nothing)
        End Using
    End Sub

    Public Shared Sub Serialize(ByVal filePath As String, ByVal objectType As Object, ByVal format As EnumerationManager.SerialisationFormatType)
        Dim exceptions As New RalvoRix.Exception.ExceptionCollection
        XmlService.Serialize(filePath, objectType, CType(format, EnumerationManager.SerialisationFormat), exceptions)
        If exceptions.Count > 0 Then UtilityManager.ThrowLast(exceptions)
    End Sub

    Public Shared Function DeSerialize(ByVal filePath As String, ByVal objectType As Object, ByVal format As EnumerationManager.SerialisationFormatType) As Object
        Return XmlService.DeSerialize(filePath, objectType, CType(format, EnumerationManager.SerialisationFormat), New RalvoRix.Exception.ExceptionCollection)
    End Function

End Class
