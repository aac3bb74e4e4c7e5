''' <summary>
''' Bundles a BackupStudio version with its files and copies them deeply. In Clonar, a Version
''' already present on the target receives the source's values in place, and a missing one gets a
''' clone. A Nothing source list yields Nothing, and otherwise each Archivo is copied into a new
''' instance in a new list.
''' </summary>
Public Class VersionBackupStudioConDatosAdicionales
    Implements ICloneable

    Public Property Version As VersionBackupStudio
    Public Property Archivos As List(Of Archivo)

#Region "Interface ICloneable"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New VersionBackupStudioConDatosAdicionales
        Clonar(out)
        Return out
    End Function

    Public Overloads Sub Clonar(ByVal out As VersionBackupStudioConDatosAdicionales)
        If Version IsNot Nothing And out.Version IsNot Nothing Then
            Version.Clonar(out.Version)
        ElseIf Version IsNot Nothing Then
            out.Version = Version.Clone
        Else
            out.Version = Nothing
        End If
        If Archivos IsNot Nothing Then
            out.Archivos = New List(Of Archivo)
            For Each unArchivo As Archivo In Archivos
                Dim aClon As Archivo = New Archivo
                unArchivo.Clonar(aClon)
                out.Archivos.Add(aClon)
            Next
        Else
            out.Archivos = Nothing
        End If
    End Sub
#End Region

End Class
