' Stand-in for Visual Studio's project automation for Visual Basic and C# projects (VSLangProj,
' VSLangProj80): the references a project file lists, and web references. Only the members that
' the add-in calls.
Imports EnvDTE

Namespace VSLangProj

    Public Class VSProject
        Friend ReadOnly Project As Project
        Private ReadOnly _References As References

        Friend Sub New(ByVal Project As Project)
            Me.Project = Project
            _References = New References(Project)
        End Sub

        Public ReadOnly Property References() As References
            Get
                Return _References
            End Get
        End Property
    End Class

    ''' <summary>References are written into the project file when the project is saved.</summary>
    Public Class References
        Private ReadOnly Project As Project

        Friend Sub New(ByVal Project As Project)
            Me.Project = Project
        End Sub

        Public Sub Add(ByVal Bstr As String)
            Project.References.Add(Bstr)
        End Sub

        Public Sub AddProject(ByVal pProject As Project)
            Project.ProjectReferences.Add(pProject)
        End Sub
    End Class

End Namespace

Namespace VSLangProj80

    Public Class VSProject2
        Inherits VSLangProj.VSProject

        Friend Sub New(ByVal Project As Project)
            MyBase.New(Project)
        End Sub

        ''' <summary>
        ''' Adds the folder Web References\host with a Reference.map that names the service. The
        ''' proxy class is not generated: that is the work of the host's code generator.
        ''' </summary>
        Public Function AddWebReference(ByVal bstrUrl As String) As ProjectItem
            Dim Folder As ProjectItem = Project.ProjectItems.AddFolder("Web References").ProjectItems.AddFolder(New Uri(bstrUrl).Host)
            Dim Map As String = IO.Path.Combine(Folder.Path, "Reference.map")
            IO.File.WriteAllText(Map, "<DiscoveryClientResultsFile><Results><DiscoveryClientResult url=""" & bstrUrl & """ /></Results></DiscoveryClientResultsFile>")
            Folder.ProjectItems.Add("Reference.map", False)
            Return Folder
        End Function
    End Class

End Namespace
