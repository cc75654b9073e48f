' Shows a dialog with an evaluation notice. The Load handler puts the notice text into
' lblEvaluation. The dialog closes when the form, lblEvaluation, label1 or label2 is clicked, or
' when Escape is released. Nothing in the form returns a result or keeps any state besides its
' designer controls.
Partial Friend Class EvaluationForm

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub 'New

	Private Sub label1_Click(ByVal sender As Object, ByVal e As System.EventArgs)

	End Sub

	Private Sub Evaluation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim strInfo As String = "Thank you for choosing to evaluate FenteDor .NET 2007."
		strInfo += " This version of the software is for Evaluation Purposes only "
		strInfo += " and may be used for up 15 days to determine if it meets your "
		strInfo += " requirements. "
		strInfo += Environment.NewLine
		strInfo += Environment.NewLine
		strInfo += "Warning: The evaluation copy can only be used to generate code against a provided access database "
		strInfo += " and the Northwind database in SQL Server. "
		strInfo += "To license the software or to obtain information "
		strInfo += "during the evaluation process please visit our web site at www.codegen-vendor.example or email us at sales@codegen-vendor.example "
		strInfo += Environment.NewLine
		strInfo += Environment.NewLine
		strInfo += Environment.NewLine
		strInfo += Environment.NewLine
		strInfo += "Copyright © 1996-2007 Example Software Ltd. All Rights Reserved"
		lblEvaluation.Text = strInfo


	End Sub

	''' <summary>
	''' This handler and the three below all just call Close, so a click on any of these controls
	''' dismisses the dialog.
	''' </summary>
	Private Sub lblEvaluation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblEvaluation.Click
		Me.Close()
	End Sub

	Private Sub label1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles label1.Click
		Me.Close()
	End Sub

	Private Sub label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles label2.Click
		Me.Close()
	End Sub

	Private Sub Evaluation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Only Escape closes the form and other keys are ignored. The empty Catch discards any
	''' exception raised while closing.
	''' </summary>
	Private Sub Evaluation_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
		Try
			If e.KeyCode = Keys.Escape Then
				Me.Close()
			End If
		Catch
		End Try
	End Sub

End Class
