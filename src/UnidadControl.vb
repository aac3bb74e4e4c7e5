' Persists control-unit records in the unidadcontrol table, loading only rows whose RStatus is 1,
' and offers a LINQ query root over them. The last complete history entry is linked through
' IDUltimoHistoricoCompleto. Read-only properties expose that entry's dump date, version string
' and database version for display, and give empty values when no entry is loaded. Clonar copies
' the base audit fields and its own fields into an existing instance, reusing or cloning the
' history entry.
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports System.ComponentModel.DataAnnotations
Imports NHibernate.Linq

<ActiveRecord("unidadcontrol",Where:="RStatus = 1")>
Public Class UnidadControl
    Inherits BackupStudioAR
    Implements ICloneable

    ''' <summary>
    ''' Returns a queryable over mapped rows, and the class-level Where filter keeps rows whose
    ''' RStatus is not 1 out of every result.
    ''' </summary>
    Public Shared Function BuscarTodosLinq() As NhQueryable(Of UnidadControl)
        Return ActiveRecordLinq.AsQueryable(Of UnidadControl)()
    End Function

    ''' <summary>
    ''' Numbering starts at 1, so CoVest, MultiConta and RRHH are 2, 3 and 4, stored as Short.
    ''' </summary>
    Public Enum ArchivoTipo As Short
        Horizon = 1
        CoVest
        MultiConta
        RRHH
    End Enum

    <[Property], [Display](Order:=-1)> Public Property IDUnidadControl As Integer?
    <[Property], [Display](Order:=-1)> Public Property IDClientePrograma As Integer?
    <[Property]> Public Property Direccion As String

    <[Property], [Display](Order:=-1)> Public Property IDUltimoHistoricoCompleto As Integer?
    ''' <summary>
    ''' Insert and Update are False, so changing the link means setting IDUltimoHistoricoCompleto,
    ''' not this reference.
    ''' </summary>
    <BelongsTo(Column:="IDUltimoHistoricoCompleto", Insert:=False, Update:=False), [Display](AutoGenerateField:=False)>
    Public Property UltimoHistoricoCompleto As UnidadControlHistorico
    <[Display](Name:="Últ. Fecha"), DisplayFormat(DataFormatString:="dd/MM/yyyy", ApplyFormatInEditMode:=True)>
    Public ReadOnly Property UltimoHistoricoCompletoFechaDump As Date?
        Get
            ' The Date? cast keeps the missing case as Nothing rather than a default date.
            Return If(UltimoHistoricoCompleto IsNot Nothing, UltimoHistoricoCompleto.FechaHoraDump, CType(Nothing, Date?))
        End Get
    End Property
    <[Display](Name:="Últ. Versión")>
    Public ReadOnly Property UltimoHistoricoCompletoVersionString As String
        Get
            Return If(UltimoHistoricoCompleto IsNot Nothing, UltimoHistoricoCompleto.VersionString, "")
        End Get
    End Property
    <[Display](Name:="Últ. V. BD")>
    Public ReadOnly Property UltimoHistoricoCompletoVersionBD As Integer?
        Get
            Return If(UltimoHistoricoCompleto IsNot Nothing, UltimoHistoricoCompleto.IDVersionBD, CType(Nothing, Integer?))
        End Get
    End Property

    <[Property], [Display](Order:=-1), DisplayFormat(DataFormatString:="dd/MM/yyyy", ApplyFormatInEditMode:=True)> Public Property FechaInicial As Date?
    <[Property], [Display](Order:=-1), DisplayFormat(DataFormatString:="dd/MM/yyyy", ApplyFormatInEditMode:=True)> Public Property FechaFinal As Date?
    <[Property], [Display](Order:=-1)> Public Property TipoArchivo As ArchivoTipo?

#Region "Interface ICloneable"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New UnidadControl
        Clonar(out)
        Return out
    End Function

    Public Overloads Sub Clonar(ByVal out As UnidadControl)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus

        out.IDUnidadControl = IDUnidadControl
        out.IDClientePrograma = IDClientePrograma
        out.Direccion = Direccion
        out.IDUltimoHistoricoCompleto = IDUltimoHistoricoCompleto
        ' And evaluates both sides. When both entries exist, the target's history object is
        ' overwritten in place, otherwise a new clone is assigned.
        If UltimoHistoricoCompleto IsNot Nothing And out.UltimoHistoricoCompleto IsNot Nothing Then
            UltimoHistoricoCompleto.Clonar(out.UltimoHistoricoCompleto)
        ElseIf UltimoHistoricoCompleto IsNot Nothing Then
            out.UltimoHistoricoCompleto = UltimoHistoricoCompleto.Clone
        Else
            out.UltimoHistoricoCompleto = Nothing
        End If
        out.FechaInicial = FechaInicial
        out.FechaFinal = FechaFinal
        out.TipoArchivo = TipoArchivo
    End Sub
#End Region

End Class
