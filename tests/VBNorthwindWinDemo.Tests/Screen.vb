Imports System.Security.Principal

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests put in place of the database (OleDb/Jet is not on Mono, and no test may create
''' an OleDb object): the logged-in user, the lookup lists, a search result; and the hands of the
''' user for the modal dialogs a screen opens while a test acts on it.
''' </summary>
Friend Class Screen
    Implements IDisposable

    ''' <summary>How message boxes are answered, and the login dialog.</summary>
    Public Answer As DialogResult = DialogResult.No
    Public LoginAnswer As DialogResult = DialogResult.OK
    ''' <summary>The file the save dialog is given.</summary>
    Public SaveAs As String
    Public ReadOnly Seen As New List(Of String)
    Public ReadOnly Errors As New List(Of String)
    Private ReadOnly mTimer As New Timer With {.Interval = 100}

    Public Sub New(ParamArray roles() As String)
        Csla.ApplicationContext.User = New GenericPrincipal(New GenericIdentity("tester"), roles)
        AddHandler mTimer.Tick, AddressOf AnswerDialogs
        mTimer.Start()
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not dialog.Modal Then Continue For
            If dialog.Name = "ExceptionMessageBox" Then
                Errors.Add(dialog.Controls("rtfDetails").Text)
                dialog.Close()
            ElseIf dialog.Name = "LoginForm" Then
                Seen.Add("LoginForm")
                dialog.DialogResult = LoginAnswer
            ElseIf dialog.Text = "Save As" Then
                dialog.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType() Is GetType(ComboBox)).ElementAt(1).Text = SaveAs
                dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
            ElseIf dialog.GetType().Name = "MessageBoxForm" Then
                Seen.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog)))
                dialog.DialogResult = Answer
            End If
        Next
    End Sub

    ''' <summary>A control or component of a screen, by the name of its field.</summary>
    Public Shared Function Find(ByVal screen As Object, ByVal name As String) As Object
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim field As FieldInfo = screen.GetType().GetField(name, flags)
        If field IsNot Nothing Then Return field.GetValue(screen)
        Return screen.GetType().GetProperty(name, flags).GetValue(screen)
    End Function

    ''' <summary>The open screen of that name.</summary>
    Public Shared Function Opened(ByVal name As String) As Form
        Return Application.OpenForms(name)
    End Function

    ''' <summary>Clicks a menu item of a screen's menu strip, by name.</summary>
    Public Shared Sub Click(ByVal screen As Form, ByVal name As String)
        Dim items As IEnumerable(Of ToolStripItem) = screen.MainMenuStrip.Items.Cast(Of ToolStripItem)
        items = items.Concat(items.OfType(Of ToolStripMenuItem).SelectMany(Function(menu) menu.DropDownItems.Cast(Of ToolStripItem)))
        items.First(Function(item) item.Name = name).PerformClick()
    End Sub

    ''' <summary>Runs a private member of a screen, as its event would.</summary>
    Public Shared Sub Run(ByVal target As Object, ByVal name As String)
        Dim m As MethodInfo = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic)
        m.Invoke(target, If(m.GetParameters().Length = 2, {Nothing, EventArgs.Empty}, Nothing))
    End Sub

    Public Shared Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(target, value)
    End Sub

    ''' <summary>Fills the cache of a lookup list (EmployeesList and the like) with key/value pairs.</summary>
    Public Shared Sub Lookup(Of T)(ParamArray pairs() As Object)
        Dim list As Object = Activator.CreateInstance(GetType(T), True)
        GetType(T).GetProperty("IsReadOnly").SetValue(list, False)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            CType(list, IList).Add(New Csla.NameValueListBase(Of Integer, String).NameValuePair(CInt(pairs(i)), CStr(pairs(i + 1))))
        Next
        GetType(T).GetProperty("IsReadOnly").SetValue(list, True)
        GetType(T).GetField("mList", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, list)
    End Sub

    ''' <summary>A search result of one table with the given columns and rows.</summary>
    Public Shared Function Result(ByVal columns As String, ParamArray rows()() As Object) As DataSet
        Dim table As New DataTable("Table")
        Dim names() As String = columns.Split(","c)
        For i As Integer = 0 To names.Length - 1
            table.Columns.Add(names(i), rows(0)(i).GetType())
        Next
        For Each row As Object() In rows
            table.Rows.Add(row)
        Next
        Dim ds As New DataSet
        ds.Tables.Add(table)
        Return ds
    End Function

    ''' <summary>Writes a value into a bound control and on to the object it is bound to.</summary>
    Public Shared Sub Type(ByVal screen As Form, ByVal box As String, ByVal text As String)
        Dim control As Control = CType(Find(screen, box), Control)
        control.Text = text
        control.DataBindings("Text").WriteValue()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            open.Dispose()
        Next
    End Sub
End Class
