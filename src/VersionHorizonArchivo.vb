' Maps one file of versionhorizonarchivo, linked to a VersionHorizon row through IDVersionHorizon,
' with a name and a checksum; no RStatus filter applies, so all rows load. BuscarTodosLinq queries
' the table and Clone copies through Clonar.
Imports System.ComponentModel.DataAnnotations
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq

<ActiveRecord("versionhorizonarchivo")>
Public Class VersionHorizonArchivo
    Inherits BackupStudioAR
    Implements ICloneable

#Region "Atributos"
    <Display(Order:=-1)>
    <[Property]>
    Public Property IDVersionHorizon As Integer
    <[Property]>
    Public Property Nombre As String
    <[Property]>
    Public Property Checksum As String
#End Region

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of VersionHorizonArchivo)
        Return ActiveRecordLinq.AsQueryable(Of VersionHorizonArchivo)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New VersionHorizonArchivo
        Clonar(out)
        Return out
    End Function

    ''' <summary>
    ''' Copies every field including ID, so the result points at the same row as the source.
    ''' </summary>
    Public Sub Clonar(out As VersionHorizonArchivo)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDVersionHorizon = IDVersionHorizon
        out.Nombre = Nombre
        out.Checksum = Checksum
    End Sub

End Class
