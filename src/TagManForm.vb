''' <summary>
''' Declares a public class with no members, fields or behavior.
''' </summary>
Public Class TagManForm
End Class
