' Stand-in for the COM library MSDASC (the OLE DB "Data Link" dialog), which exists on Windows only.
' It holds only the members the wizard calls (ConnectionManager.BuildOleDBConnectionString); opening
' the dialog reports that it is not available here.

Public Interface DataLinks
    Function PromptNew() As Object
End Interface

Public Class DataLinksClass
    Implements DataLinks

    Public Function PromptNew() As Object Implements DataLinks.PromptNew
        Throw New NotSupportedException("The OLE DB Data Link dialog (MSDASC) is not available here: it is a Windows COM component.")
    End Function
End Class
