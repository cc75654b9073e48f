''' <summary>
''' A wizard form whose only code runs the designer's component setup.
''' </summary>
Public Class TableXSDMappingForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

End Class
