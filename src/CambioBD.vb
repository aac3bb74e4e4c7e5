' Maps one row of the cambiobd table, holding a command text tied to a numeric version code and a
' date; only rows with RStatus = 1 are loaded. BuscarTodosLinq gives a queryable over those rows,
' and Clone creates a new instance and fills it through Clonar.
Imports System.ComponentModel.DataAnnotations
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq


<ActiveRecord("cambiobd", Where:="RStatus = 1")>
Public Class CambioBD
    Inherits BackupStudioAR
    Implements ICloneable

#Region "Atributos"
    <Display(Name:="Cód. Versión", Order:=-1)>
    <[Property]>
    Public Property VersionCodigo As Integer
    <Display(Name:="Fecha")>
    <DisplayFormat(DataFormatString:="dd/MM/yyyy", ApplyFormatInEditMode:=True)>
    <[Property]>
    Public Property Fecha As Date
    ''' <summary>
    ''' Not mapped: only VersionCodigo is stored, and this property reads and writes that value
    ''' through the UtilidadesPCL conversions.
    ''' </summary>
    <Display(Name:="Versión")>
    Public Property VersionString As String
        Get
            Return UtilidadesPCL.ConvertirEnVersionString(VersionCodigo)
        End Get
        Set(value As String)
            VersionCodigo = UtilidadesPCL.ConvertirEnVersionCodigo(value)
        End Set
    End Property
    <[Property]>
    Public Property Comando As String
#End Region

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of CambioBD)
        Return ActiveRecordLinq.AsQueryable(Of CambioBD)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New CambioBD
        Clonar(out)
        Return out
    End Function

    ''' <summary>
    ''' Copies every field, ID included, into an existing instance, so the copy identifies the same
    ''' row.
    ''' </summary>
    Public Sub Clonar(out As CambioBD)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.Comando = Comando
        out.Fecha = Fecha
        out.VersionCodigo = VersionCodigo
    End Sub

End Class
