' Maps one file of versionbackupstudioarchivo, keyed to its parent by IDVersionBackupStudio and
' holding a name and checksum. The mapping has no RStatus filter, so every row is visible to
' BuscarTodosLinq; Clone creates a new instance and Clonar fills it.
Imports System.ComponentModel.DataAnnotations
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq

<ActiveRecord("versionbackupstudioarchivo")>
Public Class VersionBackupStudioArchivo
    Inherits BackupStudioAR
    Implements ICloneable

#Region "Atributos"
    ''' <summary>
    ''' Parent key mapped as a plain integer column rather than an object reference.
    ''' </summary>
    <Display(Order:=-1)>
    <[Property]>
    Public Property IDVersionBackupStudio As Integer
    <[Property]>
    Public Property Nombre As String
    <[Property]>
    Public Property Checksum As String
#End Region

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of VersionBackupStudioArchivo)
        Return ActiveRecordLinq.AsQueryable(Of VersionBackupStudioArchivo)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New VersionBackupStudioArchivo
        Clonar(out)
        Return out
    End Function

    Public Sub Clonar(out As VersionBackupStudioArchivo)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDVersionBackupStudio = IDVersionBackupStudio
        out.Nombre = Nombre
        out.Checksum = Checksum
    End Sub

End Class
