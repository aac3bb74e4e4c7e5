' Maps a row of versionhorizon with a single name; with no Where filter on the mapping,
' BuscarTodosLinq returns rows regardless of RStatus.
Imports System.ComponentModel.DataAnnotations
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq

<ActiveRecord("versionhorizon")>
Public Class VersionHorizon
    Inherits BackupStudioAR
    Implements ICloneable

#Region "ATRIBUTOS"
    <[Property]>
    Public Property Nombre As String
#End Region

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of VersionHorizon)
        Return ActiveRecordLinq.AsQueryable(Of VersionHorizon)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New VersionHorizon
        Clonar(out)
        Return out
    End Function

    ''' <summary>
    ''' Writes all fields, ID and timestamps included, into an existing instance; Clone passes it a
    ''' new one.
    ''' </summary>
    Public Sub Clonar(out As VersionHorizon)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.Nombre = Nombre
    End Sub

End Class
