' Starts the wizard by checking an evaluation period against dates kept in the local-machine
' registry. If that period is over it shows an evaluation form; otherwise it opens the connection
' builder form, optionally seeded with a command path. Shared fields hold one slot for each wizard
' form, plus the command and stylesheet directories resolved at start-up. A shared constructor
' fills the sample table and key lists only in evaluation mode. CreateNewProject lays out a folder
' tree for a new project.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32

''' <summary>
''' Holds only shared members, except CreateNewProject; the private constructor blocks creation from
''' outside the class.
''' </summary>
Public NotInheritable Class Program

    Public Enum WizardEnum
        Datasource
        Project
        Table
    End Enum

    Public Shared WizardType As WizardEnum = WizardEnum.Datasource

    Friend Shared Evaluation As Boolean = True
    ''' <summary>
    ''' Set to True by HasExpired each time it reports an expired period.
    ''' </summary>
    Friend Shared Expired As Boolean = False
    Friend Shared NumberOfTimesUsed As Integer = 0
    Friend Shared CommandStoragePath As String = String.Empty
    Friend Shared StylesheetPath As String = String.Empty
    Friend Shared ConnectionBuilderInstance As ConnectionBuilderForm = Nothing
    Friend Shared TableXSDMappingInstance As TableXSDMappingForm = Nothing
    Friend Shared CommandBuilderInstance As CommandBuilderForm = Nothing
    Friend Shared SingleSelectionInstance As SingleSelectionForm = Nothing
    Friend Shared TableListInstance As TableListForm = Nothing
    Friend Shared TableRelationsInstance As TableRelationsForm = Nothing
    Friend Shared ParameterBuilderInstance As ParameterBuilderForm = Nothing
    Friend Shared BLMappingBuilderInstance As BLMappingBuilderForm = Nothing
    Friend Shared BLRulesBuilderInstance As BLRulesBuilderForm = Nothing
    Friend Shared ClassPropertiesInstance As ClassPropertiesForm = Nothing
    Friend Shared BLRoleInstance As BLRoleBuilderForm = Nothing
    Friend Shared FinishInstance As FinishForm = Nothing
    Friend Shared SearchScreenBuilderInstance As SearchScreenBuilderForm = Nothing
    Friend Shared DataEntryFormBuilderInstance As DataEntryFormBuilderForm = Nothing
    Friend Shared LookupBuilderInstance As LookupBuilderForm = Nothing
    Friend Shared SingleLookupSelectionInstance As SingleLookupSelectionForm = Nothing
    Friend Shared LookupFinishInstance As LookupFinishForm = Nothing
    Friend Shared LoginBuilderInstance As LoginBuilderForm = Nothing
    Friend Shared LookupListInstance As LookupListForm = Nothing
    Friend Shared TableCreationFormInstance As TableCreationForm = Nothing
    Friend Shared TableXSDRelationsInstance As TableXSDRelationsForm = Nothing
    Friend Shared RolesBuilderInstance As RolesBuilderForm = Nothing
    Friend Shared ChildDataSourceInstance As ChildDataSourceFormBuilder = Nothing

    Public Shared ProjectName As String = String.Empty
    ''' <summary>
    ''' Filled only by the shared constructor and only in evaluation mode; otherwise the two
    ''' properties below return Nothing.
    ''' </summary>
    Private Shared mNortwindTables As System.Collections.Specialized.StringCollection
    Private Shared mNorthwindKeys As System.Collections.Specialized.StringCollection

    Private Sub New()
    End Sub

    <STAThread()> _
    Public Shared Sub Main(ByVal CommandPath As String)
        ' Any exception from the evaluation check is swallowed and start-up continues; HasExpired
        ' itself returns False on failure, so a failing registry read does not stop the wizard.
        Try
            If IsEvaluation() AndAlso HasExpired() Then
                ShowEval()
                Exit Sub
            Else
                If IsEvaluation() Then

                End If
            End If

        Catch ex As Exception

        End Try

        Try

            ' Both directories are resolved before any form is built, so forms created afterwards
            ' can read them from these shared fields.
            CommandStoragePath = UtilityManager.GetCommandsDirectory()
            StylesheetPath = UtilityManager.GetStylesheetsDirectory()
            ' In VB, Nothing compares equal to String.Empty, so both a missing and an empty
            ' command path use the parameterless form constructor; any other value is passed to
            ' the form.
            If (CommandPath = String.Empty) Then
                ConnectionBuilderInstance = New ConnectionBuilderForm()
            Else
                ConnectionBuilderInstance = New ConnectionBuilderForm(CommandPath)
            End If
            ConnectionBuilderInstance.TopMost = True
            ConnectionBuilderInstance.Show()

        Catch ex As Exception
            ' Errors while building or showing the first form are only reported in a message box.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Public Shared Function IsEvaluation() As Boolean
        Return Evaluation
    End Function

    ''' <summary>
    ''' Shows the evaluation form modally and disposes it once it closes; any error is ignored.
    ''' </summary>
    Public Shared Sub ShowEval()
        Try
            Dim NewForm As New EvaluationForm()
            NewForm.ShowDialog()
            NewForm.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the period is over, reading the TORVITOR key first and the EVOLUTION key
    ''' as a fallback. For either key, a last-used date later than today counts as expired, and so
    ''' does a start date more than 45 days back. A start 46 days ago gives 46 &gt; 45, which is
    ''' expired, while exactly 45 days is still allowed. When neither key exists the keys are
    ''' created and False is returned; any exception also returns False.
    ''' </summary>
    Public Shared Function HasExpired() As Boolean
        'we do a test to see if the evaluation period has expired
        Try
            Dim Exceptions As New RalvoRix.Exception.ExceptionCollection
            Dim Result As RegistryKey = RalvoRix.Common.RegistryService.OpenLocalMachineSubKey("SOFTWARE", "TORVITOR", Exceptions)
            If Result Is Nothing Then
                'if the software has been uninstalled and installed again, the registry does not contain
                'the last access date.  A new test start date can not be generated for security reasons.
                'this situation must be handled manually.
                'check if it has not been removed under evolution
                Result = RalvoRix.Common.RegistryService.OpenLocalMachineSubKey("SOFTWARE", "EVOLUTION", Exceptions)
                If Result Is Nothing Then
                    RalvoRix.Common.RegistryService.CreateRalvoRixKeys(Exceptions)
                    Return False
                Else
                    Dim evolutionStartDate As DateTime = RalvoRix.Common.RegistryService.GetRalvoRixStartDate("EVOLUTION", Exceptions)
                    Dim LastUsedDate As DateTime = RalvoRix.Common.RegistryService.GetRalvoRixLastDate("EVOLUTION", Exceptions)
                    If LastUsedDate > Date.Today Then
                        Expired = True
                        Return True
                    End If
                    Dim daysE As Double = RalvoRix.Common.DateTimeService.DiffDays(evolutionStartDate, Date.Today, Exceptions)
                    If daysE > 45 Then
                        Expired = True
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                Dim startDate As DateTime = RalvoRix.Common.RegistryService.GetRalvoRixStartDate("TORVITOR", Exceptions)
                Dim LastUsedDate As DateTime = RalvoRix.Common.RegistryService.GetRalvoRixLastDate("TORVITOR", Exceptions)
                If LastUsedDate > Date.Today Then
                    Expired = True
                    Return True
                End If
                Dim days As Double = RalvoRix.Common.DateTimeService.DiffDays(startDate, Date.Today, Exceptions)
                If days > 45 Then
                    Expired = True
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs once before the first use of any shared member, after the field initializers, so
    ''' Evaluation is already True. Each list gets six entries, and each table name shares its index
    ''' with its key column: Categories with CategoryID, and so on down to Suppliers with
    ''' SupplierID.
    ''' </summary>
    Shared Sub New()
        If IsEvaluation() Then
            mNortwindTables = New System.Collections.Specialized.StringCollection
            With mNortwindTables
                .Add("Categories")
                .Add("Customers")
                .Add("Employees")
                .Add("Orders")
                .Add("Products")
                .Add("Suppliers")
            End With
            mNorthwindKeys = New System.Collections.Specialized.StringCollection
            With mNorthwindKeys
                .Add("CategoryID")
                .Add("CustomerID")
                .Add("EmployeeID")
                .Add("OrderID")
                .Add("ProductID")
                .Add("SupplierID")
            End With
        End If
    End Sub

    Public Shared ReadOnly Property NorthwindTables() As System.Collections.Specialized.StringCollection
        Get
            Return mNortwindTables
        End Get
    End Property

    Public Shared ReadOnly Property NorthwindKeys() As System.Collections.Specialized.StringCollection
        Get
            Return mNorthwindKeys
        End Get
    End Property

    
    ''' <summary>
    ''' Asks for a project name, then creates the project folder with DataEntry, Login and Lookup
    ''' subfolders under the projects directory. A cancelled input box returns an empty string, so
    ''' it is treated like an empty name and returns False, as does an existing folder, with nothing
    ''' created. On an exception the message is shown and the function ends without a Return, so it
    ''' yields False.
    ''' </summary>
    Public Function CreateNewProject() As Boolean
        Dim ProjectRoot As String
        Dim DataEntryFolder As String
        Dim LoginFolder As String
        Dim LookupFolder As String
        Dim ProjName As String
        Dim CodegenDir As String

        Try
            ProjName = InputBox("Enter the name of the project", "New Project")
            If ProjName = String.Empty Then Return False

            CodegenDir = UtilityManager.GetProjectsDirectory()
            ' Paths are joined with a backslash, so the name "Shop" gives <projects>\Shop,
            ' <projects>\Shop\DataEntry, and so on.
            ProjectRoot = CodegenDir & "\" & ProjName
            DataEntryFolder = CodegenDir & "\" & ProjName & "\DataEntry"
            LoginFolder = CodegenDir & "\" & ProjName & "\Login"
            LookupFolder = CodegenDir & "\" & ProjName & "\Lookup"

            ' Only the root folder is tested; CreateDirectory also makes any missing parent
            ' folders, so the four create calls succeed in any order.
            If IO.Directory.Exists(ProjectRoot) Then
                MessageBox.Show("The project exists already.")
                Return False
            End If


            IO.Directory.CreateDirectory(ProjectRoot)
            IO.Directory.CreateDirectory(DataEntryFolder)
            IO.Directory.CreateDirectory(LoginFolder)
            IO.Directory.CreateDirectory(LookupFolder)
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    
End Class
