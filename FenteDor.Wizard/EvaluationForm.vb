''' <summary>
''' Shows an evaluation notice that is built when the form loads, then dismisses itself when the
''' user clicks the form, the notice label, label1 or the link label, or presses Escape. Clicking
''' the link also asks the shell to open a web page, and any failure there is ignored.
''' </summary>
Friend Class EvaluationForm

    ''' <summary>
    ''' InitializeComponent must run first, because the Load handler writes to lblEvaluation and
    ''' LinkLabel1.
    ''' </summary>
    Public Sub New()


        InitializeComponent()

    End Sub

    Private Sub label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Builds the notice by appending pieces. Each pair of NewLine calls leaves a blank line
    ''' between paragraphs.
    ''' </summary>
    Private Sub Evaluation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me
            Dim message As String = "Thank you for choosing to evaluate FenteDor .NET 2007."
            message &= " This version of the software is for Evaluation Purposes only "
            message &= " and may be used to determine if it meets your "
            message &= " requirements. "
            message &= Environment.NewLine
            message &= Environment.NewLine
            message &= "Warning: The evaluation copy can only be used to generate code against an Access database "
            message &= " provided with the software and the Northwind database in SQL Server. "

            message &= "To license the software or to obtain information "
            message &= "during the evaluation process please visit our web site at www.ralvorix.co.uk or email us at sales@ralvorix.co.uk "
            message &= Environment.NewLine
            message &= Environment.NewLine
            message &= Environment.NewLine
            message &= Environment.NewLine
            message &= "Copyright © 1996-2007 MELRADEX Ltd. All Rights Reserved"

            lblEvaluation.Text = message

            ' This sets data on the first entry of the link label's Links collection, so that
            ' collection must hold at least one link.
            LinkLabel1.Links(0).LinkData = "www.ralvorix.co.uk"""
        End With
    End Sub

    Private Sub lblEvaluation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEvaluation.Click
        Me.Close()
    End Sub

    Private Sub label1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles label1.Click
        Me.Close()
    End Sub

    Private Sub label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Evaluation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only Escape closes the form, and all other keys are ignored. Any exception raised by Close
    ''' is swallowed.
    ''' </summary>
    Private Sub Evaluation_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            If e.KeyCode = Keys.Escape Then
                Me.Close()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Process.Start hands the address to the shell's default handler. Exceptions, such as when no
    ''' handler exists, are discarded.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            Dim url As String
            url = "http://www.ralvorix.co.uk"
            System.Diagnostics.Process.Start(url)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A click on the link label raises this event as well as LinkClicked, so the page launches and
    ''' the form closes.
    ''' </summary>
    Private Sub LinkLabel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        Me.Close()
    End Sub
End Class
