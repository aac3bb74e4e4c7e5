' Maps registrolog entries: a client number, a login, a timestamp and text, with the Cliente
' loaded read-only from IDCliente and its name exposed for display. Only RStatus = 1 rows load,
' and Clonar deep-copies the loaded Cliente besides the scalar fields.
Imports Castle.ActiveRecord
Imports System.ComponentModel.DataAnnotations

<ActiveRecord("registrolog", Where:="RStatus = 1")> _
Public Class RegistroLog
    Inherits BackupStudioAR
    Implements ICloneable


#Region "Campos"

#Region "Hijos"

#End Region

#End Region

#Region "Propiedades Auxiliares"


#End Region

#Region "Propiedades ActiveRecord"

    <[Property](), Display(Order:=-1)> _
    Public Property IDCliente As Integer

    ''' <summary>
    ''' Insert and Update are off, so the stored client comes only from IDCliente; setting Cliente
    ''' alone does not change it.
    ''' </summary>
    <BelongsTo(Column:="IDCliente", Update:=False, Insert:=False), Display(AutoGenerateField:=False)>
    Public Property Cliente As Cliente

    <Display(Name:="Cliente")>
    Public ReadOnly Property ClienteNombre As String
        Get
            ' Returns an empty string rather than Nothing when no client is loaded, so the display
            ' column shows no null.
            If Me.Cliente Is Nothing Then Return ""
            Return Me.Cliente.Nombre
        End Get
    End Property

    <[Property](), Display(Name:="Usuario")> _
    Public Property Login As String

    <[Property](), Display(Name:="Fecha/Hora")> _
    <DisplayFormat(DataFormatString:="dd/MM/yyyy HH:mm:ss", ApplyFormatInEditMode:=True)>
    Public Property FechaHora As Date

    <[Property]()> _
    Public Property Texto As String


#Region "Propiedades con Padres"

#End Region

#End Region

    Public Shared Function BuscarTodosLinq() As NHibernate.Linq.NhQueryable(Of RegistroLog)
        Return Framework.ActiveRecordLinq.AsQueryable(Of RegistroLog)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cln As New RegistroLog

        Clonar(cln)

        Return cln
    End Function

    Public Sub Clonar(ByVal out As RegistroLog)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDCliente = IDCliente
        ' Copies into out's existing Cliente when both exist, otherwise assigns a fresh clone, or
        ' Nothing when this entry has no client.
        If Cliente IsNot Nothing And out.Cliente IsNot Nothing Then
            Cliente.Clonar(out.Cliente)
        ElseIf Cliente IsNot Nothing Then
            out.Cliente = Cliente.Clone
        Else
            out.Cliente = Nothing
        End If
        out.Login = Login
        out.FechaHora = FechaHora
        out.Texto = Texto

    End Sub
End Class
