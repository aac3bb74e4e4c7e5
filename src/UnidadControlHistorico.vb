' Maps unidadcontrolhistorico rows with a file timestamp, checksum, size in KB, completeness flag,
' dump timestamp, version code and database version ID, plus the zip record reached through
' IDZipHistorico. Several columns match what LectorBaseDatos reads: Tamanio, Completo,
' FechaHoraDump, VersionCodigo, IDVersionBD. VersionString is an unmapped text view of
' VersionCodigo, and only RStatus = 1 rows load.
Imports Castle.ActiveRecord
Imports System.ComponentModel.DataAnnotations

<ActiveRecord("unidadcontrolhistorico", Where:="RStatus = 1")> _
Public Class UnidadControlHistorico
    Inherits BackupStudioAR
    Implements ICloneable

#Region "Campos"

#Region "Hijos"

#End Region

#End Region

#Region "Propiedades Auxiliares"

    ''' <summary>
    ''' Loaded through IDZipHistorico; with Insert and Update off, only IDZipHistorico decides which
    ''' zip record is stored.
    ''' </summary>
    <Display(AutoGenerateField:= False)>
    <BelongsTo(Column:="IDZipHistorico", Update:=False, Insert:=False)>
    Public Property ZipHistorico As ZipHistorico

    <Display(Name:= "Fecha Zip")>
    <DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)>
    Public ReadOnly Property ZipHistoricoFecha As Date?
        Get
            If ZipHistorico Is Nothing Then Return Nothing

            Return ZipHistorico.FechaHora
        End Get
    End Property

#End Region

#Region "Propiedades ActiveRecord"

    <[Property](), Display(Order:=-1)> _
    Public Property IDUnidadControl As Integer

    <[Property](), Display(Order:=-1)> _
    Public Property IDZipHistorico As Integer

    <[Property](), Display(Name:="Fecha Archivo")> _
    <DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)>
    Public Property FechaHora As Date?

    <[Property](), Display(Name:="Checksum", Order:=-1)> _
    Public Property Checksum As String

    <[Property](), Display(Name:= "Tamaño")> _
    <DisplayFormat(DataFormatString:="n0", ApplyFormatInEditMode:=True)>
    Public Property TamanioKB As Integer

    <[Property](), Display(Name:= "Completo")> _
    Public Property EsCompleto As Boolean

    <[Property](), Display(Name:= "Fecha Dump")>
    <DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)>
    Public Property FechaHoraDump As Date?

    <[Property](), Display(Name:= "Cód. Versión", Order:=-1)>
    Public Property VersionCodigo As Integer?

    ''' <summary>
    ''' Not mapped: reads and writes pass through VersionCodigo via ConvertirEnVersionString and
    ''' ConvertirEnVersionCodigo, so it persists only as the integer code.
    ''' </summary>
    <Display(Name:= "Versión")>
    Public Property VersionString As String
        Get
            Return If(VersionCodigo.HasValue, ConvertirEnVersionString(VersionCodigo.Value), Nothing)
        End Get
        Set(value As String)
            ' Nothing or an empty string clears the code instead of converting; whitespace still
            ' goes to the converter.
            If String.IsNullOrEmpty(value) Then
                VersionCodigo = Nothing
            Else
                VersionCodigo = ConvertirEnVersionCodigo(value)
            End If
        End Set
    End Property

    <[Property](), Display(Name:= "Versión BD")> _
    Public Property IDVersionBD As Integer?

#End Region

    Public Shared Function BuscarTodosLinq() As NHibernate.Linq.NhQueryable(Of UnidadControlHistorico)
        Return Framework.ActiveRecordLinq.AsQueryable(Of UnidadControlHistorico)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cln As New UnidadControlHistorico

        Clonar(cln)

        Return cln
    End Function

    ''' <summary>
    ''' Copies keys and scalar columns but not the loaded ZipHistorico object, so ZipHistoricoFecha
    ''' on the copy returns Nothing unless ZipHistorico is assigned; VersionString follows from the
    ''' copied VersionCodigo.
    ''' </summary>
    Public Sub Clonar(ByVal out As UnidadControlHistorico)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDUnidadControl = IDUnidadControl
        out.IDZipHistorico = IDZipHistorico
        out.FechaHora = FechaHora
        out.Checksum = Checksum
        out.TamanioKB = TamanioKB
        out.FechaHoraDump = FechaHoraDump
        out.EsCompleto = EsCompleto
        out.VersionCodigo = VersionCodigo
        out.IDVersionBD = IDVersionBD

    End Sub
End Class
