' Maps zip history records to the ziphistorico table, filtered to RStatus 1, with name, timestamp,
' checksum, completeness and size in KB, plus a Clonar that copies every field including the base
' audit columns. It also defines BackupStudioAR, the shared base that sets RStatus to 1 on
' construction and stamps the modification time on each SaveAndFlush.
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

<ActiveRecord("ziphistorico",Where:="RStatus = 1")>
Public Class ZipHistorico
    Inherits BackupStudioAR
    Implements ICloneable

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of ZipHistorico)
        Return ActiveRecordLinq.AsQueryable(Of ZipHistorico)()
    End Function

    <[Property]> Public Property Nombre As String
    <[Property], DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)> Public Property FechaHora As Date
    <[Property], [Display](Order:=-1)> Public Property Checksum As String
    <[Property], [Display](Name:="Completo")> Public Property EsCompleto As Boolean
    <[Property], [Display](Name:="Tamaño")> Public Property TamanioKB As Integer

#Region "Interface ICloneable"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New ZipHistorico
        Clonar(out)
        Return out
    End Function

    Public Overloads Sub Clonar(ByVal out As ZipHistorico)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus

        out.Nombre = Nombre
        out.FechaHora = FechaHora
        out.Checksum = Checksum
        out.EsCompleto = EsCompleto
        out.TamanioKB = TamanioKB
    End Sub
#End Region

End Class

<[DataContract], ActiveRecord>
Public Class BackupStudioAR
    Inherits ActiveRecordBase

    ''' <summary>
    ''' Sets FHModificacion from the system time in user info before flushing, since it is the only
    ''' audit column this mapping updates.
    ''' </summary>
    Public Overrides Sub SaveAndFlush()
        Me.FHModificacion = InfoUsuario.Instance.FechaHoraSistema
        MyBase.SaveAndFlush()
    End Sub

    Sub New()
        ' New records start with RStatus 1, matching the subclasses' Where filter so they stay
        ' visible after saving.
        RStatus = 1
    End Sub

    <PrimaryKey(PrimaryKeyType.Identity), [Property](Column:="ID"), [DataMember], [Display](Order:=-1)> Public Property ID As Integer
    ''' <summary>
    ''' Insert and Update are both False, so this mapping never writes the value and only reads it.
    ''' </summary>
    <[Property](Column:="FH_Creacion", Insert:=False, Update:=False), [DataMember], [Display](Order:=-1), DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)> Public Property FHCreacion As Date
    <[Property](Column:="FH_Modificacion", Insert:=False, Update:=True), [DataMember], [Display](Order:=-1), DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)> Public Property FHModificacion As Date?
    <[Property](Column:="RStatus"), [DataMember], [Display](Order:=-1)> Public Property RStatus As Short
End Class
