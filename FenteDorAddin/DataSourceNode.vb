''' <summary>
''' A Windows Forms tree node extended with a kind from NodeEnum and a project name, both plain
''' stored values with no checks; until set, a node reports Folder, the enum's first member, and a
''' null name.
''' </summary>
Public Class DataSourceNode
	Inherits System.Windows.Forms.TreeNode

#Region " Private "
	Private s As System.Windows.Forms.TreeNode
	Private mNodeType As NodeEnum
	Private mProjectName As String

#Region " Node Type Enum"

	''' <summary>
	''' Values follow declaration order from zero, so inserting a member shifts every later value.
	''' </summary>
	Public enum NodeEnum
		Folder
		LookupFolder
		DataEntryFolder
		LoginFolder
		MiscFolder
		VBFolder
		CSharpFolder
		ProjectsFolder
		XSLFOlder
		Template
		DataEntry
		Lookup
		Login
		WinMainForm
		WinLoginForm
		WinConfig
		WebLoginForm
		WebMasterPage
		WebPrintPage
		WebConfig
		WebSiteMap
		WebGlobal
		ProjectFolder
		Roles
		SQLFolder
		SQL
		References
	End Enum

#End Region
#End Region


#Region " Public Properties "

	Public Property NodeType() As NodeEnum
		Get
			Return mNodeType
		End Get
		Set(ByVal Value As NodeEnum)
			mNodeType = Value
		End Set
	End Property

	Public Property ProjectName() As String
		Get
			Return mProjectName
		End Get
		Set(ByVal Value As String)
			mProjectName = Value
		End Set
	End Property

#End Region


	Public Sub New()
		MyBase.New()

	End Sub

End Class
