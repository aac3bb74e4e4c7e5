''' <summary>
''' Pairs a full path with a Backups list that starts out empty.
''' </summary>
Public Class Zip

    Public Property DireccionCompleta As String
    Public Property Backups As List(Of Backup) = New List(Of Backup)

End Class
