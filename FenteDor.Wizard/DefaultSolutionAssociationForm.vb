''' <summary>
''' Declares a form class whose shown code adds no members or handlers.
''' </summary>
Public Class DefaultSolutionAssociationForm

End Class
