''' <summary>
''' The start of the program: MainForm, its login dialog and its menus.
''' </summary>
Public Class MainFormTests

    ''' <summary>
    ''' On Mono the maximized MainForm, closed by Application.Exit while it loads, throws
    ''' ObjectDisposedException from Show; DoEvents then takes the quit message that Exit posted.
    ''' </summary>
    <Fact>
    Public Sub StartOpensLoginFirstAndEndsUnlessLoginIsOK()
        Using screen As New Screen() With {.LoginAnswer = DialogResult.Cancel}
            Dim main As New MainForm
            Record.Exception(Sub() main.Show())
            Application.DoEvents()
            Assert.Equal({"LoginForm"}, screen.Seen)
            Assert.True(main.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub MenusArrangeWindowsReportMissingToolsAndExit()
        Using screen As New Screen("BROWSE")
            Dim main As New MainForm
            main.Show()
            Assert.Equal({"LoginForm"}, screen.Seen)
            Dim first As New Form With {.MdiParent = main}
            Dim second As New Form With {.MdiParent = main}
            first.Show()
            second.Show()

            Screen.Click(main, "mnuTileVertical")
            Assert.Equal(first.Top, second.Top)
            Assert.NotEqual(first.Left, second.Left)
            Screen.Click(main, "mnuCascade")
            Assert.True(second.Top > first.Top AndAlso second.Left > first.Left)

            File.Delete("ExceptionLog.xml")
            Screen.Click(main, "mnuNotepad")
            Assert.Single(screen.Errors)
            Assert.Contains("MethodName: mnuNotepad_Click", screen.Errors(0))
            Assert.Contains("<MethodName>mnuNotepad_Click</MethodName>", File.ReadAllText("ExceptionLog.xml"))

            Screen.Click(main, "mnuAbout")
            Screen.Click(main, "mnuContent")
            Assert.Single(screen.Errors)

            Screen.Click(main, "mnuExit")
            Assert.True(main.IsDisposed)
        End Using
    End Sub

End Class
