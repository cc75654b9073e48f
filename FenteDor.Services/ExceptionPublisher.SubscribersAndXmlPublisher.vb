Imports System.Collections.Specialized
Imports System.IO
Imports System.Reflection
Imports System.Xml

#Region " ExceptionSubscriber"

'''<summary>
''' Represents the base class for exception subscribers.
''' </summary>
''' <remarks>
''' There are two types of publishers supported by this framework, polling and active. In an 
''' active publisher, exceptions are published by client applications to subscribers. In a polling
''' publisher, a subscriber polls a system for errors and handles any errors that are found.
''' In a polling publisher, it is the developer's responsibility to cleanup the exceptions once
''' they have been processed.
''' </remarks>
<Serializable()> _
Public MustInherit Class ExceptionSubscriber

	''' <summary>
	''' Stays Nothing unless a subclass or caller assigns it; XmlSubscriber sets an empty
	''' collection.
	''' </summary>
	Private _additionalInfo As NameValueCollection

#Region " Constructors & Destructors "

	''' <summary>Creates a new instance of the exception subscriber.</summary>
	Public Sub New()
	End Sub	'New

#End Region ' Constructors & Destructors

#Region " Public Properties "

	''' <summary>
	''' Gets or sets any name value pairs passed to the publisher.
	''' </summary>
	''' <remarks>
	''' Usually this collection will be empty, but it can be used to pass additional
	''' information from the publisher to the client.
	''' </remarks>
	''' <value>The additional info.</value>
	Public Property AdditionalInfo() As NameValueCollection
		Get
			Return Me._additionalInfo
		End Get
		Set(ByVal Value As NameValueCollection)
			Me._additionalInfo = Value
		End Set
	End Property


#End Region ' Public Properties

End Class

#End Region ' ExceptionSubscriber

#Region " ExceptionSubscriberCollection"

'''<summary>
''' Represents a list of exception subscribers. A client can add or remove any exception 
''' subscribers to this collection and these subscribers will be notified when there is an
''' error.
''' </summary>
''' <remarks>
''' There are two types of subscribers supported by this framework, polling and active. In
''' an active publisher, exceptions are published to subscribers by client applications. In a polling
''' publisher, a subscriber polls a system for errors and handles any errors that are found. In 
''' a polling publisher, it is the developer's responsibility to cleanup the exceptions once
''' they have been processed.
''' </remarks>
Public Class ExceptionSubscriberCollection : Inherits CollectionBase

   Default Public Property Item(ByVal index As Integer) As ExceptionSubscriber
      Get
         ' The cast cannot fail because OnValidate only admits ExceptionSubscriber instances.
         Return CType(MyBase.List(index), ExceptionSubscriber)
      End Get
      Set(ByVal value As ExceptionSubscriber)
         MyBase.List(index) = value
      End Set
   End Property

   Public Function Add(ByVal value As ExceptionSubscriber) As Integer
      Return MyBase.List.Add(value)
   End Function

   Public Function IndexOf(ByVal value As ExceptionSubscriber) As Integer
      Return MyBase.List.IndexOf(value)
   End Function

   Public Sub Insert(ByVal index As Integer, ByVal value As ExceptionSubscriber)
      MyBase.List.Insert(index, value)
   End Sub

   Public Sub Remove(ByVal value As ExceptionSubscriber)
      MyBase.List.Remove(value)
   End Sub

   Public Function Contains(ByVal value As ExceptionSubscriber) As Boolean
      Return MyBase.List.Contains(value)
   End Function

   Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
      If TypeOf value Is ExceptionSubscriber Then
      Else
         Throw New ArgumentException("value must be of type ExceptionSubscriber.", "value")
      End If
   End Sub

   Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
      If TypeOf value Is ExceptionSubscriber Then
      Else
         Throw New ArgumentException("value must be of type ExceptionSubscriber.", "value")
      End If
   End Sub

   Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
      If TypeOf newValue Is ExceptionSubscriber Then
      Else
         Throw New ArgumentException("value must be of type ExceptionSubscriber.", "value")
      End If
   End Sub

   ''' <summary>
   ''' CollectionBase calls this before insert, set and remove through either the typed members or
   ''' IList. Nothing fails the TypeOf test, so null entries are rejected.
   ''' </summary>
   Protected Overrides Sub OnValidate(ByVal value As [Object])
      If TypeOf value Is ExceptionSubscriber Then
      Else
         Throw New ArgumentException("value must be of type ExceptionSubscriber.", "value")
      End If
   End Sub

End Class

#End Region ' ExceptionSubscriberCollection

#Region " XmlPublisher"

'''<summary>
''' Represents an exception publisher that publishes exceptions to the file system as
''' an XML file.
''' </summary>
''' <remarks>
''' There are two types of publishers supported by this framework, polling and active. In
''' an active publisher, exceptions are published by client applications. In a polling
''' publisher, a subscriber polls a system for errors and handles any errors that are found. In 
''' a polling publisher, it is the developer's responsibility to cleanup the exceptions once
''' they have been processed.
''' </remarks>
Friend NotInheritable Class XmlPublisher

	Private _logFile As String

#Region " Constructors & Destructors "

	''' <summary>Creates a new instance of the publisher class.</summary>
	Public Sub New()
	End Sub	'New

	''' <summary>Creates a new instance of the publisher class.</summary>
	''' <param name="logFile"></param>
	Public Sub New(ByVal logFile As String)
		' With the parameterless constructor the path stays Nothing until set, and Publish needs a
		' path to save to.
		Me._logFile = logFile
	End Sub	'New

#End Region ' Constructors & Destructors

#Region " Public Methods "


	''' <summary>Publishes the specified exception.</summary>
	''' <param name="exception">The exception.</param>
	''' <param name="additionalInfo">The additional info.</param>
	Public Sub Publish(ByVal exception As ExceptionManager, ByVal additionalInfo As NameValueCollection)
		' Reflection below uses the runtime type, so public properties declared on derived
		' exception types are logged too.
		Dim ex As Exception = exception

		Dim fileXml As New XmlDocument
		Dim currentPi As Reflection.PropertyInfo
		Dim newElement As XmlElement
		' A missing file starts a fresh ExceptionLog root; Save at the end then creates the file.
		Dim logFileExists As Boolean = IO.File.Exists(Me._logFile)
		Dim exceptionElement As XmlElement

		' The whole log is read into memory and rewritten on every call, so the cost of publishing
		' grows with the file's size.
		If logFileExists Then
			' Load the XmlDocument with the XML from the file
			fileXml.Load(Me._logFile)
		Else
			' Load the XmlDocument with a node so that the AppendChild function below will work
			fileXml.LoadXml("<ExceptionLog/>")
		End If

      exceptionElement = CType(fileXml.DocumentElement.AppendChild(fileXml.CreateElement("Exception")), XmlElement)
		' The element is already the last child from the line above, and appending an existing
		' child moves it to the end, so the entry stays last in document order.
		fileXml.DocumentElement.AppendChild(exceptionElement)

		' Get all the properties on the exception object
		Dim arrayPi As Reflection.PropertyInfo() = ex.GetType.GetProperties

		' Loop through all the properties
		For Each currentPi In arrayPi

			' Certain properties will have a bad effect on both the XmlDocument and the actual app 
			' if they become part of the XML, so remove them.
			If currentPi.Name <> "TargetSite" AndAlso currentPi.Name <> "HelpLink" AndAlso currentPi.Name <> "Source" Then
				' Only add to the collection if there is something present
				If Not currentPi.GetValue(ex, Nothing) Is Nothing Then
					newElement = fileXml.CreateElement(currentPi.Name.Replace(" ", "_"))
					' Each value is logged as its ToString text, so a nested exception's whole
					' ToString text becomes one text node.
					newElement.AppendChild(fileXml.CreateTextNode(currentPi.GetValue(ex, Nothing).ToString))
					exceptionElement.AppendChild(newElement)
				End If
			End If
		Next currentPi

		' Add the additional info
		If Not additionalInfo Is Nothing AndAlso additionalInfo.Count > 0 Then
			Dim xnAddinInfo As XmlElement = fileXml.CreateElement("AdditionalInfo")
			exceptionElement.AppendChild(xnAddinInfo)

			Dim cnt As Integer
			Dim key As String
			Dim values As String()

			' Count is the number of distinct keys, not of values, so each key yields one element.
			For cnt = 0 To additionalInfo.Count - 1
				key = additionalInfo.GetKey(cnt)
				values = additionalInfo.GetValues(cnt)
				If key Is Nothing Then Continue For
				If values Is Nothing Then values = New String() {String.Empty}

				' Create a new XmlElement.
				newElement = fileXml.CreateElement(XmlConvert.EncodeLocalName(key.Replace(" ", "_")))
				' Only the first value of each key is written, so a key holding "a" and "b" is
				' logged as "a". Markup characters in the text are escaped when saved.
				newElement.AppendChild(fileXml.CreateTextNode(values(0)))

				xnAddinInfo.AppendChild(newElement)
			Next cnt
		End If

		' Replace the file with its new contents
		fileXml.Save(Me._logFile)

	End Sub	'Publish

#End Region ' Public Methods

End Class

#End Region ' XmlPublisher

#Region " XmlSubscriber"

'''<summary>
''' Represents an exception subscriber that logs exceptions to the file system as an
''' XML file.
''' </summary>
''' <remarks>
''' There are two types of subscribers supported by this framework, polling and active. In
''' an active subscriber, exceptions are published by client applications. In a polling
''' subscriber, the subscriber pulls the exceptions from a system. In 
''' a polling subscriber, it is the developer's responsibility to cleanup the exceptions once
''' they have been processed.
''' </remarks>
<Serializable()> _
Public Class XmlSubscriber : Inherits ExceptionSubscriber

	Private _xmlFile As String

#Region " Constructors & Destructors "

	''' <summary>Creates a new instance of the exception subscriber.</summary>
	Public Sub New()
      MyBase.New()

      ' Starts empty rather than Nothing so callers can add pairs without creating the collection
      ' first.
      Me.AdditionalInfo = New System.Collections.Specialized.NameValueCollection

	End Sub	'New

#End Region

#Region " Public Properties "

	''' <summary>
	''' Gets or sets the XML file storing the exceptions.
	''' </summary>
	''' <value>The XML file to log errors to.</value>
	Public Property XmlFile() As String
		Get
			Return Me._xmlFile
		End Get
		Set(ByVal Value As String)
			Me._xmlFile = Value
		End Set
	End Property

#End Region ' Public Properties

End Class

#End Region ' XmlSubscriber
