' Wraps the Visual Studio automation model (EnvDTE) to create and save a solution, add class
' library, Windows and web application projects from templates, and add assembly, project and web
' references to a project. The shared ProjectLanguage value picks the template language, so set it
' before calling the Create functions. No exception escapes these helpers: each one shows it in a
' message box instead, and the Create functions then return False. The IsWebProject flag picks
' which object model Project.Object is treated as.
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports System.IO

Public Class Solution
    ''' <summary>
    ''' The member names themselves become the language string passed to GetProjectTemplate through
    ''' ToString.
    ''' </summary>
    Public Enum LanguageEnum
        VisualBasic
        CSharp
    End Enum
    ''' <summary>
    ''' Shared by every caller and read by each Create function; it is VisualBasic, the first
    ''' member, until it is assigned.
    ''' </summary>
    Public Shared ProjectLanguage As LanguageEnum
#Region "Methods"
    ''' <summary>
    ''' Creates the solution and then saves it under Location joined to Name, so "C:\Work" and
    ''' "Demo" gives "C:\Work\Demo".
    ''' </summary>
    Public Shared Sub CreateSolution(ByVal SolutionObject As Solution2, ByVal Location As String, ByVal Name As String)
        Try
            SolutionObject.Create(Location, Name)
            SaveSolution(SolutionObject, Location & "\" & Name)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Every project is saved before the solution file itself is written to FullName.
    ''' </summary>
    Public Shared Sub SaveSolution(ByVal SolutionObject As Solution2, ByVal FullName As String)
        Try
            Dim project As Project
            For Each project In SolutionObject.Projects
                project.Save()
            Next
            SolutionObject.SaveAs(FullName)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True even when Name is empty and nothing is created; it returns False only after a
    ''' caught exception.
    ''' </summary>
    Public Shared Function CreateClassLibrary(ByVal SolutionObject As Solution2, ByVal Location As String, ByVal Name As String) As Boolean
        Try
            If (Name <> String.Empty) Then
                Dim dtp As String
                dtp = SolutionObject.GetProjectTemplate("ClassLibrary.zip", ProjectLanguage.ToString)
                ' The project goes into the subfolder Location\Name under the name Name, and False
                ' adds it to the open solution instead of replacing it.
                SolutionObject.AddFromTemplate(dtp, Location & "\" & Name, Name, False)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function
    'If the name is blank, don't create.
    Public Shared Function CreateWindowsApplication(ByVal SolutionObject As Solution2, ByVal Location As String, ByVal Name As String) As Boolean
        Try
            If (Name <> String.Empty) Then
                Dim dtp As String
                ' As in CreateClassLibrary, only the template file differs.
                dtp = SolutionObject.GetProjectTemplate("WindowsApplication.zip", ProjectLanguage.ToString)
                SolutionObject.AddFromTemplate(dtp, Location & "\" & Name, Name, False)
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function
    
    Public Shared Function CreateWebApplication(ByVal SolutionObject As Solution2, ByVal Location As String, ByVal Name As String) As Boolean
        Try
            If (Name <> String.Empty) Then
                Dim dtp As String
                ' Web templates sit under a "Web\" folder, for example "Web\CSharp".
                dtp = SolutionObject.GetProjectTemplate("WebApplication.zip", "Web\" & ProjectLanguage.ToString)
                If Location.Contains("http") Then 'The location is a url
                    SolutionObject.AddFromTemplate(dtp, Location & "/" & Name, Name, False)
                Else
                    SolutionObject.AddFromTemplate(dtp, Location & "\" & Name, Name, False)
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' IsWebProject must match the project kind, because Proj.Object is assigned to a VSProject or
    ''' a VSWebSite, and a mismatch ends in the message box.
    ''' </summary>
    Public Shared Sub AddReference(ByVal Proj As Project, ByVal AssemblyPath As String, ByVal IsWebProject As Boolean)
        Dim objReferences As References
        Dim objVSProject As VSProject
        Dim objWebSite As VsWebSite.VSWebSite
        Try
            If IsWebProject = False Then
                objVSProject = Proj.Object
                objReferences = objVSProject.References
                objReferences.Add(AssemblyPath)
            Else
                objWebSite = Proj.Object
                objWebSite.References.AddFromFile(AssemblyPath)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same branching as the assembly overload, but it references another project in place of a
    ''' file.
    ''' </summary>
    Public Shared Sub AddReference(ByVal Proj As Project, ByVal ProjRef As Project, ByVal IsWebProject As Boolean)
        Dim objReferences As References
        Dim objVSProject As VSProject
        Dim objWebSite As VsWebSite.VSWebSite
        Try
            If IsWebProject = False Then
                objVSProject = Proj.Object
                objReferences = objVSProject.References
                objReferences.AddProject(ProjRef)
            Else
                objWebSite = Proj.Object
                objWebSite.References.AddFromProject(ProjRef)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Only the non-web branch uses WebFolder, which renames the reference item it creates; the web
    ''' site branch passes an empty string instead.
    ''' </summary>
    Public Shared Sub AddWebReference(ByVal Proj As Project, ByVal WebFolder As String, ByVal WebUrl As String, ByVal IsWebProject As Boolean)
        Dim objRefItem As ProjectItem
        Dim objVSProject2 As VSLangProj80.VSProject2
        Dim objWebSite As VsWebSite.VSWebSite
        Try
            If IsWebProject = False Then
                objVSProject2 = Proj.Object
                objRefItem = objVSProject2.AddWebReference(WebUrl)
                objRefItem.Name = WebFolder
            Else
                objWebSite = Proj.Object
                objWebSite.WebReferences.Add(WebUrl, "")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
#End Region
End Class
