''' <summary>
''' Declares a public class that has no fields, properties or methods of its own.
''' </summary>
Public Class StoredProcedures
End Class
