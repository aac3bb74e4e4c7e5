''' <summary>
''' Declares a public class with no members or behaviour.
''' </summary>
Public Class Backup

End Class
