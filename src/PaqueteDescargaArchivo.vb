' Maps one file entry of paquetedescargaarchivo, linked to its package by IDPaqueteDescarga and
' carrying a name and a checksum; only rows with RStatus = 1 load. BuscarTodosLinq returns the
' queryable and Clone copies through Clonar.
Imports System.ComponentModel.DataAnnotations
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq

<ActiveRecord("paquetedescargaarchivo", Where:="RStatus = 1")>
Public Class PaqueteDescargaArchivo
    Inherits BackupStudioAR
    Implements ICloneable

#Region "Atributos"
    ''' <summary>
    ''' Key of the owning PaqueteDescarga row, mapped as a plain integer column rather than an
    ''' object reference.
    ''' </summary>
    <Display(Order:=-1)>
    <[Property]>
    Public Property IDPaqueteDescarga As Integer
    <[Property]>
    Public Property Nombre As String
    <[Property]>
    Public Property Checksum As String
#End Region

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of PaqueteDescargaArchivo)
        Return ActiveRecordLinq.AsQueryable(Of PaqueteDescargaArchivo)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New PaqueteDescargaArchivo
        Clonar(out)
        Return out
    End Function

    Public Sub Clonar(out As PaqueteDescargaArchivo)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDPaqueteDescarga = IDPaqueteDescarga
        out.Nombre = Nombre
        out.Checksum = Checksum
    End Sub

End Class
