''' <summary>
''' The products search screen, which exists only in C# (CNorthwindTierDemo/Forms), as a form of this program:
''' MainForm opens it as a default form instance like its other screens.
''' </summary>
Public Class ProductsSearchForm
    Inherits Global.ProductsSearchForm
End Class
