''' <summary>
''' Base form of every wizard screen (here and in the add-in): a header label (lblMessage) and
''' a bottom strip (GroupBox1) with the Previous, Next, Finish and Cancel buttons. The screens
''' place their own controls between the two and handle the buttons' Click events.
''' </summary>
Public Class WizardTemplate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets a derived screen attach Click handlers with a Handles clause, and Protected
    ''' Friend opens these fields to derived forms and to the same assembly.
    ''' </summary>
    Protected Friend WithEvents lblMessage As System.Windows.Forms.Label
    Protected Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Protected Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Protected Friend WithEvents btnNext As System.Windows.Forms.Button
    Protected Friend WithEvents bntFinish As System.Windows.Forms.Button
    Protected Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        Me.lblMessage = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.bntFinish = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        ' Layout of the form and the strip is held until the ResumeLayout calls at the end, so the
        ' sizes, anchors and adds below are applied together.
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.White
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Padding = New System.Windows.Forms.Padding(10)
        Me.lblMessage.Size = New System.Drawing.Size(563, 69)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnPrevious)
        Me.GroupBox1.Controls.Add(Me.btnNext)
        Me.GroupBox1.Controls.Add(Me.bntFinish)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        ' The strip starts at 321 and is 48 high, so it ends at 369, the form's client height.
        ' Changing either value means moving the other to match.
        Me.GroupBox1.Location = New System.Drawing.Point(0, 321)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(563, 48)
        Me.GroupBox1.TabStop = False
        '
        'the buttons, right-aligned in the strip
        '
        Me.btnPrevious.Name = "btnPrevious"
        ' The ampersand makes the next letter the Alt access key, so Alt+P, Alt+N, Alt+F and Alt+C
        ' press these buttons.
        Me.btnPrevious.Text = "< &Previous"
        ' The buttons are 75 wide and 81 apart (229, 310, 391, 472), which leaves 6 pixel gaps.
        ' Cancel ends at 547, 16 pixels inside the 563 wide strip.
        Me.btnPrevious.Location = New System.Drawing.Point(229, 15)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Text = "&Next >"
        Me.btnNext.Location = New System.Drawing.Point(310, 15)
        Me.bntFinish.Name = "bntFinish"
        Me.bntFinish.Text = "&Finish"
        Me.bntFinish.Location = New System.Drawing.Point(391, 15)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.Location = New System.Drawing.Point(472, 15)
        For Each button As System.Windows.Forms.Button In New System.Windows.Forms.Button() {btnPrevious, btnNext, bntFinish, btnCancel}
            button.Size = New System.Drawing.Size(75, 23)
            ' Each button keeps its offset from the strip's right edge if the strip's width
            ' changes.
            button.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Next
        '
        'WizardTemplate
        '
        Me.ClientSize = New System.Drawing.Size(563, 369)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblMessage)
        ' A fixed border and no maximize box keep the client area at 563 by 369, so the absolute
        ' coordinates above stay valid.
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
