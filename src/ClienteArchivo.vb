' Maps clientearchivo rows that pair an IDCliente number with a name, limited by the mapping to
' rows with RStatus 1. Clone and Clonar give a field-by-field copy, including the inherited ID and
' audit fields.
Imports Castle.ActiveRecord

<ActiveRecord("clientearchivo", Where:="RStatus = 1")> _
Public Class ClienteArchivo
    Inherits BackupStudioAR
    Implements ICloneable


#Region "Campos"

#Region "Hijos"

#End Region

#End Region

#Region "Propiedades Auxiliares"


#End Region

#Region "Propiedades ActiveRecord"

    <[Property]()> _
    Public Property IDCliente As Integer

    <[Property]()> _
    Public Property Nombre As String


#Region "Propiedades con Padres"

#End Region

#End Region

    Public Shared Function BuscarTodosLinq() As NHibernate.Linq.NhQueryable(Of ClienteArchivo)
        Return Framework.ActiveRecordLinq.AsQueryable(Of ClienteArchivo)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cln As New ClienteArchivo

        Clonar(cln)

        Return cln
    End Function

    ''' <summary>
    ''' Overwrites every mapped field of out with this instance's values, so out must not be
    ''' Nothing.
    ''' </summary>
    Public Sub Clonar(ByVal out As ClienteArchivo)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDCliente = IDCliente
        out.Nombre = Nombre

    End Sub
End Class
