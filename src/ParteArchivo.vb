' Maps partearchivo rows holding an IDArchivo number and a byte array, with the usual RStatus = 1
' filter and a Clone that delegates to Clonar.
Imports Castle.ActiveRecord
Imports System.ComponentModel.DataAnnotations

<ActiveRecord("partearchivo", Where:="RStatus = 1")> _
Public Class ParteArchivo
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
    Public Property IDArchivo As Integer

    <[Property](), Display(Order:=-1)> _
    Public Property Bytes As Byte()


#Region "Propiedades con Padres"

#End Region

#End Region

    Public Shared Function BuscarTodosLinq() As NHibernate.Linq.NhQueryable(Of ParteArchivo)
        Return Framework.ActiveRecordLinq.AsQueryable(Of ParteArchivo)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cln As New ParteArchivo

        Clonar(cln)

        Return cln
    End Function

    Public Sub Clonar(ByVal out As ParteArchivo)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.IDArchivo = IDArchivo
        ' Assigns the same array reference, so the copy and the original share their bytes;
        ' changing an element through one shows in the other.
        out.Bytes = Bytes

    End Sub
End Class
