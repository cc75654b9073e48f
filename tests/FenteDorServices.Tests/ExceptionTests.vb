Imports System.Collections.Specialized
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ExceptionTests

    ''' <summary>
    ''' Builds and actually throws a two-level exception, an ApplicationException wrapping an
    ''' InvalidOperationException, so both carry stack traces for the display and publish tests.
    ''' </summary>
    Private Shared Function Thrown() As Exception
        Try
            Try
                Throw New InvalidOperationException("inner failure")
            Catch inner As Exception
                Throw New ApplicationException("outer failure", inner)
            End Try
        Catch ex As Exception
            Return ex
        End Try
        Return Nothing
    End Function

    <Fact>
    Public Sub DisplayShowsMessageDetailInfoAndStack()
        Dim text As String = Nothing, frames As Integer
        ' Display shows a modal dialog and does not return until it closes. A Windows Forms timer
        ' ticks on the same UI thread during that modal loop, so it can read and close the box.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim box As Form = Application.OpenForms("ExceptionMessageBox")
                                   ' Ticks every 200 ms until the box exists.
                                   If box Is Nothing Then Return
                                   ' Stops the timer first so the tick cannot run again while the
                                   ' box is closing.
                                   timer.Stop()
                                   text = box.Controls("rtfDetails").Text
                                   ' The tree is counted only after the Details click;
                                   ' GetNodeCount(True) includes nested frame nodes.
                                   CType(box.Controls("ToolStrip1"), ToolStrip).Items("DetailsToolStrip").PerformClick()
                                   frames = CType(box.Controls("tvwView"), TreeView).GetNodeCount(True)
                                   box.Close()
                               End Sub
        timer.Start()
        ' The collection entry is expected to appear in the details as "Contact: Help Desk".
        ExceptionPublisher.Display(Nothing, "Test", Thrown(), New NameValueCollection From {{"Contact", "Help Desk"}})
        timer.Dispose()
        ' The error line comes from the outer exception's message, and the detail line from the
        ' inner exception's type and message.
        Assert.Contains("---Error message: outer failure", text)
        Assert.Contains("---Detail message: System.InvalidOperationException: inner failure", text)
        Assert.Contains("Contact: Help Desk", text)
        Assert.True(frames > 0)
    End Sub

    <Fact>
    Public Sub DisplayShowsItsDialogAfterAPublishWithoutTheConfigSection()
        File.WriteAllText("nosection.config", "<configuration/>")
        ' The new domain shares the test's ApplicationBase, so it can load these assemblies, but
        ' it reads a configuration with no FenteDor section.
        Dim domain As AppDomain = AppDomain.CreateDomain("nosection", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = Path.GetFullPath("nosection.config")})
        Dim run As NoSection = CType(domain.CreateInstanceAndUnwrap(GetType(NoSection).Assembly.FullName, GetType(NoSection).FullName), NoSection)
        Assert.True(run.PublishThenDisplay())
        AppDomain.Unload(domain)
    End Sub

    ''' <summary>Runs in a domain whose configuration has no FenteDor/ExceptionLog section.</summary>
    Public Class NoSection : Inherits MarshalByRefObject
        Public Function PublishThenDisplay() As Boolean
            Dim shown As Boolean
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       Dim box As Form = Application.OpenForms("ExceptionMessageBox")
                                       If box Is Nothing Then Return
                                       timer.Stop()
                                       shown = True
                                       box.Close()
                                   End Sub
            timer.Start()
            ' Publish runs first, and Display must still show its box afterward.
            ExceptionPublisher.Publish(Thrown())
            ExceptionPublisher.Display(Thrown(), "Test")
            timer.Dispose()
            Return shown
        End Function
    End Class

    <Fact>
    Public Sub PublishWritesToEverySinkOfTheConfigSection()
        Dim eventLogDir As String = Path.GetFullPath("eventlog")
        ' Mono reads MONO_EVENTLOG_TYPE and writes local event log entries as files under this
        ' folder, which the final asserts search.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & eventLogDir)
        ' Removes earlier outputs so the asserts see only this publish.
        File.Delete("exceptionlog.xml")
        File.Delete("exceptionlog.db")
        Dim connectionString As String = "Driver=SQLite3;Database=exceptionlog.db"
        ' The columns carry no types, which SQLite accepts. LogID as INTEGER PRIMARY KEY gets its
        ' value assigned automatically.
        DataManager.ExecuteNonQuery(New Odbc.OdbcCommand("CREATE TABLE ExceptionLog (LogID INTEGER PRIMARY KEY, ShortMessage, DetailMessage, StackTrace, " &
            "MachineName, AppDomainName, AssemblyName, ThreadIdentityName, WindowsIdentityName, AdditionalInfo, Environment, OpSystemVersion, DateCreated)",
            New Odbc.OdbcConnection(connectionString)))
        ' A loopback listener on port 25 stands in for the mail server.
        Dim smtp As New TcpListener(IPAddress.Loopback, 25)
        ' Another test run may hold port 25 (System.Web.Mail's fixed port) for a moment.
        For attempt As Integer = 1 To 60
            Try
                smtp.Start()
                Exit For
            Catch ex As SocketException When attempt < 60
                Threading.Thread.Sleep(500)
            End Try
        Next
        ' AcceptTcpClient blocks, so the listener runs on its own task while Publish sends.
        Dim mail As Task(Of String) = Task.Run(Function() ReceiveMail(smtp))

        ' The keys are not valid XML names and get encoded: "Order Id" becomes Order_Id, the
        ' leading digit of "2nd Try" becomes _x0032_, and a Nothing value gives an empty element.
        ExceptionPublisher.Publish(Thrown(), New NameValueCollection From {{"Order Id", "7"}, {"2nd Try", "yes"}, {"Note", Nothing}})

        Dim xml As String = File.ReadAllText("exceptionlog.xml")
        Assert.Contains("<Message>outer failure</Message>", xml)
        Assert.Contains("<Order_Id>7</Order_Id>", xml)
        Dim row As DataRow = DataManager.GetDatset(New Odbc.OdbcCommand("SELECT * FROM ExceptionLog", New Odbc.OdbcConnection(connectionString))).Tables(0).Rows(0)
        Assert.Equal("outer failure", row("ShortMessage"))
        Assert.Equal("<AdditionalInfo><Order_Id>7</Order_Id><_x0032_nd_Try>yes</_x0032_nd_Try><Note></Note></AdditionalInfo>", row("AdditionalInfo"))
        Assert.Equal("Test", row("Environment"))
        ' Result waits for ReceiveMail, which returns after QUIT or a closed connection.
        Assert.Contains("Subject: Exception", mail.Result)
        Assert.Contains("Message: outer failure", mail.Result)
        Assert.Contains(Directory.GetFiles(eventLogDir, "*.log", SearchOption.AllDirectories), Function(entry) File.ReadAllText(entry).Contains("outer failure"))
        Assert.NotNull(System.Configuration.ConfigurationManager.GetSection("FenteDor/ExceptionLog"))
    End Sub

    ''' <summary>A one-message SMTP listener: returns what the client sent after DATA.</summary>
    Private Shared Function ReceiveMail(ByVal listener As TcpListener) As String
        Dim message As New Text.StringBuilder
        Using client As TcpClient = listener.AcceptTcpClient()
            Dim reader As New StreamReader(client.GetStream())
            Dim writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
            Dim line As String = "", data As Boolean
            ' SMTP clients wait for a 220 greeting before sending commands.
            writer.WriteLine("220 localhost")
            Do Until line Is Nothing OrElse line.StartsWith("QUIT")
                line = reader.ReadLine()
                ' In data mode every line is collected until a lone ".", which ends the message
                ' and gets 250.
                If data Then
                    If line = "." Then data = False : writer.WriteLine("250 OK") Else message.AppendLine(line)
                ElseIf line IsNot Nothing Then
                    ' Commands get 354 for DATA, 221 for QUIT and 250 for anything else.
                    data = line.StartsWith("DATA")
                    writer.WriteLine(If(data, "354 go on", If(line.StartsWith("QUIT"), "221 bye", "250 OK")))
                End If
            Loop
        End Using
        ' Stops the listener so port 25 is free for a later run.
        listener.Stop()
        Return message.ToString
    End Function

End Class
