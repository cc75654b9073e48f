' Stand-in for Visual Studio's web site automation (VsWebSite): the assembly, project and web
' references of a web site. Only the members that the add-in calls.
Imports EnvDTE

Namespace VsWebSite

    Public Class VSWebSite
        Private ReadOnly _References As AssemblyReferences
        Private ReadOnly _WebReferences As WebReferences

        Friend Sub New(ByVal Project As Project)
            _References = New AssemblyReferences(Project)
            _WebReferences = New WebReferences(Project)
        End Sub

        Public ReadOnly Property References() As AssemblyReferences
            Get
                Return _References
            End Get
        End Property

        Public ReadOnly Property WebReferences() As WebReferences
            Get
                Return _WebReferences
            End Get
        End Property
    End Class

    ''' <summary>A web site references an assembly by a copy in its Bin folder, a project by the solution.</summary>
    Public Class AssemblyReferences
        Private ReadOnly Project As Project

        Friend Sub New(ByVal Project As Project)
            Me.Project = Project
        End Sub

        Public Sub AddFromFile(ByVal Path As String)
            Project.ProjectItems.AddFolder("Bin").ProjectItems.AddFromFileCopy(Path)
        End Sub

        Public Sub AddFromProject(ByVal pProject As Project)
            Project.ProjectReferences.Add(pProject)
        End Sub
    End Class

    ''' <summary>A web reference is the folder App_WebReferences\Name with a .discomap naming the service.</summary>
    Public Class WebReferences
        Private ReadOnly Project As Project

        Friend Sub New(ByVal Project As Project)
            Me.Project = Project
        End Sub

        Public Sub Add(ByVal URL As String, ByVal Name As String)
            If Name = String.Empty Then Name = New Uri(URL).Host
            Dim Folder As ProjectItem = Project.ProjectItems.AddFolder("App_WebReferences").ProjectItems.AddFolder(Name)
            IO.File.WriteAllText(IO.Path.Combine(Folder.Path, Name & ".discomap"), "<DiscoveryClientResultsFile><Results><DiscoveryClientResult url=""" & URL & """ /></Results></DiscoveryClientResultsFile>")
            Folder.ProjectItems.Add(Name & ".discomap", False)
        End Sub
    End Class

End Namespace
