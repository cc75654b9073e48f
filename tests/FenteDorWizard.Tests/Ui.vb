Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the wizard's forms on one UI thread with a message loop, as the add-in's host does. Modal
''' dialogs (message boxes, the evaluation notice) are answered by a timer, and their text is kept
''' in Shown. Mono's registry goes to a test folder before the trial check first reads it.
''' </summary>
Friend Module Ui
    Friend ReadOnly Shown As New List(Of String)
    Friend Answer As DialogResult = DialogResult.OK
    Private Host As Form

    Sub New()
        Dim root As String = Path.Combine(Path.GetTempPath(), "wizard-tests-" & Process.GetCurrentProcess().Id)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(root, "registry"))
    End Sub

    Private Sub EnsureStarted()
        If Host IsNot Nothing Then Return
        Dim ready As New ManualResetEvent(False)
        Dim t As New Thread(Sub() UiThread(ready))
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        ready.WaitOne()
    End Sub

    Private Sub UiThread(ByVal ready As ManualResetEvent)
        Host = New Form()
        Dim handle As IntPtr = Host.Handle
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler timer.Tick, AddressOf AnswerDialogs
        timer.Start()
        ready.Set()
        Application.Run()
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.Visible Then
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Shown.Add(If(text Is Nothing, f.GetType().Name, CStr(text.GetValue(f))))
                f.DialogResult = Answer
            End If
        Next
    End Sub

    ''' <summary>Runs the action on the UI thread and lets the forms process their messages.</summary>
    Friend Sub Run(ByVal action As Action)
        EnsureStarted()
        Host.Invoke(Sub()
                        action()
                        Application.DoEvents()
                    End Sub)
    End Sub

    ''' <summary>Clicks a button as a user would, then returns the dialogs it raised.</summary>
    Friend Function Click(ByVal button As Button) As List(Of String)
        Shown.Clear()
        Run(Sub() button.PerformClick())
        Return New List(Of String)(Shown)
    End Function

    ''' <summary>Starts the wizard of the given type with Program.Main, as the add-in does.</summary>
    Friend Sub Start(ByVal type As FenteDor.Wizard.Program.WizardEnum, ByVal project As String, Optional ByVal path As String = "")
        Reset()
        FenteDor.Wizard.Program.WizardType = type
        FenteDor.Wizard.Program.ProjectName = project
        Run(Sub() FenteDor.Wizard.Program.Main(path))
    End Sub

    ''' <summary>Closes the wizard (its first screen closes all others) so each test starts anew.</summary>
    Friend Sub Reset()
        Shown.Clear()
        Answer = DialogResult.OK
        Run(Sub()
                If FenteDor.Wizard.Program.ConnectionBuilderInstance IsNot Nothing Then
                    FenteDor.Wizard.Program.ConnectionBuilderInstance.Close()
                End If
            End Sub)
    End Sub

    ''' <summary>The wizard's visible screens, by type name.</summary>
    Friend Function VisibleScreens() As List(Of String)
        Dim names As New List(Of String)
        Run(Sub()
                For Each f As Form In Application.OpenForms
                    If f.Visible AndAlso f IsNot Host Then names.Add(f.GetType().Name)
                Next
            End Sub)
        Return names
    End Function

    ''' <summary>The folder of the wizard's assembly, where it keeps Projects and Templates.</summary>
    Friend Function WizardDirectory() As String
        Return FenteDor.Wizard.UtilityManager.GetAssemblyDirectory()
    End Function
End Module
