' Shows one ExceptionManager's details in a dialog. On load, the rich text box gets a summary: the
' message, the header of the inner-exception text and any extra name/value pairs. The window is
' set to the compact 488x300 size. The details button toggles a 600-high size and fills the tree
' view with the stack frames as a nested chain. Every display method reads the two fields set by
' the public constructor, and errors in the event handlers are swallowed.
Imports System.Text

Friend Class ExceptionMessageBox
    ''' <summary>
    ''' Holds the message, inner-exception and stack text shown here. Only the public constructor
    ''' sets it, so the parameterless one leaves it Nothing.
    ''' </summary>
    Private Exception As ExceptionManager
    ''' <summary>
    ''' Extra name/value pairs listed under Additional Info. This may be Nothing, which
    ''' DisplayMessage checks before use.
    ''' </summary>
    Private MoreInfo As Collections.Specialized.NameValueCollection
#Region "Contructor Methods"
    Private Sub New()
        'Do NOT delete this contructor. 
        'It is used by VB.Net to initialize objects 
        'It will not be used in our code though
        InitializeComponent()
    End Sub
    Public Sub New(ByVal currentException As ExceptionManager, ByVal Caption As String, ByVal AdditionalInfo As System.Collections.Specialized.NameValueCollection)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        If Caption <> String.Empty Then Me.Text = Caption
        Exception = currentException
        MoreInfo = AdditionalInfo
    End Sub
#End Region

    Private Sub ExceptionMessageBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            DisplayMessage()
            ' Starts in the compact height, so the details button's first click expands the form.
            Me.Size = New System.Drawing.Size(488, 300)
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub tvwView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwView.AfterSelect
        Try
            Select Case e.Node.Tag
                Case "Message"
                    DisplayMessage()
                Case "StackTrace"
                    rtfDetails.Text = Exception.StackTrace
                Case "InnerException"
                    ' InnerException is the inner exception's full ToString text, so this view
                    ' shows it whole, stack frames included.
                    rtfDetails.Text = Exception.InnerException
            End Select
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub DisplayMessage()
        Dim sbMessage As New StringBuilder
        sbMessage.Append("The following exception has occured: " + Environment.NewLine)
        sbMessage.Append("---Error message: " + Exception.Message + Environment.NewLine)

        If Not Exception.InnerException Is Nothing And Exception.InnerException <> String.Empty Then
            ' InnerException holds the inner exception's full ToString text, so only the part
            ' before the first "  at " frame is shown (Mono indents frames by two spaces, .NET by three).
            Dim i As Integer = Exception.InnerException.IndexOf("  at ")
            If Exception.InnerException.Substring(0, i) <> String.Empty Then
                sbMessage.Append(Environment.NewLine + "---Detail message: ")
                sbMessage.Append(Exception.InnerException.Substring(0, i))
            End If
        End If

        If Not MoreInfo Is Nothing AndAlso MoreInfo.Count > 0 Then
            sbMessage.Append(Environment.NewLine + "---Additional Info: ")
            ' Get(i) returns all values of a key joined by commas, so a repeated key shows on one
            ' line.
            For i As Integer = 0 To MoreInfo.Count - 1
                Dim Name As String = MoreInfo.GetKey(i)
                Dim Value As String = MoreInfo.Get(i)

                sbMessage.Append(Environment.NewLine + vbTab + Name + ": " + Value)
            Next
        End If
        rtfDetails.Text = sbMessage.ToString()
    End Sub
    Private Sub DisplayStack()
        Dim node As TreeNode = Nothing
        Dim Sep() As String = {"  at "}
        ' Splitting on "  at " leaves the text before the first frame in element 0, which the loop
        ' skips by stopping at 1. Frames are walked from last to first, so the outermost caller
        ' becomes the root and the throwing method the deepest node.
        Dim lines As String() = Exception.StackTrace.Split(Sep, StringSplitOptions.None)
        Dim line As String
        Dim i As Integer

        tvwView.Nodes.Clear()
        For i = lines.Length - 1 To 1 Step -1
            line = lines(i)

            ' Frames whose text starts with "System." are left out of the tree.
            If line.Substring(0, 7) <> "System." Then
                If tvwView.Nodes.Count = 0 Then
                    ' node keeps the last frame added, so each later frame nests under the
                    ' previous one.
                    node = tvwView.Nodes.Add(line.Trim)
                Else
                    node = node.Nodes.Add(line.Trim)
                End If
            End If
        Next

        tvwView.Nodes.Item(0).ExpandAll()
    End Sub
    Private Sub DetailsToolStrip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsToolStrip.Click
        Try
            ' 520 lies between the 300 and 600 heights, so each click toggles the size. The tree
            ' is rebuilt on every expand.
            If Me.Height < 520 Then
                Me.Size = New System.Drawing.Size(488, 600)
                DisplayStack()
            Else
                Me.Size = New System.Drawing.Size(488, 300)
            End If
        Catch ex As System.Exception
        End Try
    End Sub
End Class
