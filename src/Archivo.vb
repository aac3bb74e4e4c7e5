' Maps archivo table rows holding a name and a checksum; the mapping's Where clause hides every
' row whose RStatus is not 1. Clone creates an empty instance and fills it through Clonar.
Imports Castle.ActiveRecord
Imports System.ComponentModel.DataAnnotations

<ActiveRecord("archivo", Where:="RStatus = 1")> _
Public Class Archivo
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
    Public Property Nombre As String

    <[Property](), Display(Name:="Checksum", Order:=-1)> _
    Public Property Checksum As String


#Region "Propiedades con Padres"

#End Region

#End Region

    ''' <summary>
    ''' Returns an NHibernate LINQ query root over Archivo, so callers compose filters that run in
    ''' the database under the RStatus = 1 restriction.
    ''' </summary>
    Public Shared Function BuscarTodosLinq() As NHibernate.Linq.NhQueryable(Of Archivo)
        Return Framework.ActiveRecordLinq.AsQueryable(Of Archivo)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim cln As New Archivo

        Clonar(cln)

        Return cln
    End Function

    ''' <summary>
    ''' Copies the inherited ID too, so the copy stands for the same row.
    ''' </summary>
    Public Sub Clonar(ByVal out As Archivo)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.Nombre = Nombre
        out.Checksum = Checksum

    End Sub
End Class
