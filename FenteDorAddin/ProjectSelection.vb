''' <summary>
''' Dialog whose OK and Cancel buttons only set the matching DialogResult and close, reading no
''' input themselves.
''' </summary>
Public Class ProjectSelection

	Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
		DialogResult = DialogResult.OK
		Me.Close()
	End Sub

	Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
		DialogResult = DialogResult.Cancel
		Me.Close()
	End Sub

End Class
