' Maps clienteprograma rows: a client number, a name, a file type, a database name, an optional
' flag and a nullable key to the latest complete UnidadControlHistorico, plus the object loaded
' for that key. Only RStatus = 1 rows are visible, and Clone delegates to Clonar, which here also
' deep-copies the referenced history record.
Imports Castle.ActiveRecord
Imports System.ComponentModel.DataAnnotations

<ActiveRecord("clienteprograma", Where:="RStatus = 1")> _
Public Class ClientePrograma
    Inherits BackupStudioAR
    Implements ICloneable


#Region "Campos"

#Region "Hijos"

#End Region

#End Region

#Region "Propiedades Auxiliares"


#End Region

#Region "Propiedades ActiveRecord"

    <[Property], Display(Order:=-1)> _
    Public Property IDCliente As Integer

    <[Property], Display(Order:=-1)> _
    Public Property Nombre As String

    <[Property], Display(Order:=-1)> _
    Public Property TipoArchivo As UnidadControl.ArchivoTipo

    <[Property], Display(Name:="Base Datos")> _
    Public Property NombreBD As String

    ''' <summary>
    ''' Nothing when no complete history is recorded; this column, not UltimoHistoricoCompleto, is
    ''' what gets written to the database.
    ''' </summary>
    <[Property](), Display(Order:=-1)> _
    Public Property IDUltimoHistoricoCompleto As Integer?

    ''' <summary>
    ''' Read-only association loaded through IDUltimoHistoricoCompleto; with Insert and Update off,
    ''' assigning it never changes the stored key.
    ''' </summary>
    <BelongsTo(Column:="IDUltimoHistoricoCompleto", Update:=False, Insert:=False), Display(AutoGenerateField:=False)>
    Public Property UltimoHistoricoCompleto As UnidadControlHistorico

    <[Property](), Display(Order:=-1)> _
    Public Property EsOpcional As Boolean


#Region "Propiedades con Padres"

#End Region

#End Region

    Public Shared Function BuscarTodosLinq() As NHibernate.Linq.NhQueryable(Of ClientePrograma)
        Return Framework.ActiveRecordLinq.AsQueryable(Of ClientePrograma)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cln As New ClientePrograma

        Clonar(cln)

        Return cln
    End Function

    Public Sub Clonar(ByVal out As ClientePrograma)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDCliente = IDCliente
        out.Nombre = Nombre
        out.TipoArchivo = TipoArchivo
        out.NombreBD = NombreBD
        out.IDUltimoHistoricoCompleto = IDUltimoHistoricoCompleto
        ' Reuses a history object already on out by copying into it; otherwise clones a new one,
        ' or clears it when the source has none.
        If UltimoHistoricoCompleto IsNot Nothing And out.UltimoHistoricoCompleto IsNot Nothing Then
            UltimoHistoricoCompleto.Clonar(out.UltimoHistoricoCompleto)
        ElseIf UltimoHistoricoCompleto IsNot Nothing Then
            out.UltimoHistoricoCompleto = UltimoHistoricoCompleto.Clone
        Else
            out.UltimoHistoricoCompleto = Nothing
        End If
        out.EsOpcional = EsOpcional

    End Sub
End Class
