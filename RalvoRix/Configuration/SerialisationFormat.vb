Imports System
Imports System.IO
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters.Soap
Imports RalvoRix.Configuration.ConfigCollection
Imports RalvoRix.[Enum].EnumerationService
Imports RalvoRix.Log
Imports RalvoRix.Exception
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Schema
Imports System.Web
Imports System.Web.Mail
Imports System.Web.Caching
Imports System.Reflection.Assembly
Imports System.Security.Cryptography


Namespace Configuration
Partial Friend Class Serialisation

#Region "Dynamic Serialising Methods"

    ''' <summary>
    ''' Deserialise a data structure from the supplied object
    ''' </summary>
    ''' <param name="xmlObject">An XmlDocument object created from a configuration file</param>
    ''' <returns>BaseCollection  structure</returns>
    ''' <remarks>The function accepts an XmlDocument object and converts it to an object 
    ''' using XMLSerialization serialization</remarks>
    Public Shared Function DynamicDeserialise(ByVal xmlObject As System.Xml.XmlNode, ByVal t As System.Type) As Object
        ' Reads the XML of xmlObject as t with a serializer built for t. xmlObject must therefore
        ' hold XML that serializer accepts; otherwise Deserialize throws and the exception reaches
        ' the caller.
        Try
            'Create xml serializer
            Dim xSerial As XmlSerializer = New XmlSerializer(t)

            'Deserialise object from the node
            Return xSerial.Deserialize(New XmlNodeReader(xmlObject))
        Catch sysExc As System.Exception
            Throw sysExc
        End Try
    End Function


    ''' <summary>
    ''' Serialise a data structure to a file based on the object type
    ''' </summary>
    ''' <param name="sourceObject">An object to be serialised (must be serialisable)</param>
    ''' <returns>XmlDocument structure</returns>
    ''' <remarks>The function accepts a serialisable object and converts it to an 
    ''' XmlDocument object using XML serialization</remarks>
    Public Shared Function DynamicSerialise(ByVal sourceObject As Object) As XmlDocument
        ' A Nothing sourceObject throws NullReferenceException at GetType, and that exception
        ' propagates to the caller.
        Dim memStream As MemoryStream
        Dim buffer As Byte()
        Dim xdoc As XmlDocument
        Dim targetDataList As XmlDataDocument
        Dim xrdr As XmlReader
        Dim objType As Type
        Try
            'Create a memory stream
            memStream = New MemoryStream

            'Create XmlSerializer, nb the type being passed through is the 
            'root object (this is normally the top level object on the form).
            Dim xSerial As XmlSerializer = New XmlSerializer(sourceObject.GetType)

            'Serialise object to the stream
            xSerial.Serialize(memStream, sourceObject)
            buffer = memStream.GetBuffer()
            ' The stream is rewound so the reader starts at the beginning of the serialised output
            ' rather than at its end.
            memStream.Position = 0

            targetDataList = New XmlDataDocument
            'Create an XmlReader using the serialised object
            xrdr = New XmlTextReader(memStream)

            'Read the contents of the stream to the document
            targetDataList.Load(xrdr)


            xdoc = New XmlDocument
            'Convert xmlDataDocument to xmlDocument
            xdoc.InnerXml = targetDataList.InnerXml
            memStream.Close()
            xrdr.Close()
            Return xdoc
        Catch oExc As System.Exception
            'The serialisation failed, throw a Serialisation exception
            Throw oExc
        Finally
            memStream = Nothing
            targetDataList = Nothing
            xrdr = Nothing
            objType = Nothing
        End Try
    End Function
#End Region


End Class
End Namespace
