' Maps one row of the cliente table with a name, a Controlar flag, two folder paths and the
' settings of a database connection; rows whose RStatus is not 1 are filtered out of every load.
' The constructor fills defaults for a new record, BuscarTodosLinq queries the table, and Clone
' builds a fresh instance that Clonar fills.
Imports System.ComponentModel.DataAnnotations
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq

<ActiveRecord("cliente", Where:="RStatus = 1")>
Public Class Cliente
    Inherits BackupStudioAR
    Implements ICloneable

#Region "Atributos"
    <[Property]>
    Public Property Nombre As String
    <Display(Order:=-1)>
    <[Property]>
    Public Property Controlar As Boolean
    <Display(Order:=-1)>
    <[Property]>
    Public Property DireccionActualizacion As String
    <Display(Order:=-1)>
    <[Property]>
    Public Property DireccionVersionesAnteriores As String
    <Display(Order:=-1)>
    <[Property]>
    Public Property ServidorBD As String
    <Display(Order:=-1)>
    <[Property]>
    Public Property UsuarioBD As String
    <Display(Order:=-1)>
    <[Property]>
    Public Property PuertoBD As Integer
    ''' <summary>
    ''' Hidden from generated display fields, while still persisted like the other columns.
    ''' </summary>
    <Display(AutoGenerateField:=False)>
    <[Property]>
    Public Property ContraseniaBD As String
    <Display(Order:=-1)>
    <[Property]>
    Public Property NombreBDPrincipal As String
#End Region

    ''' <summary>
    ''' Defaults apply only to objects created in code; when the ORM loads a row, the mapped column
    ''' values replace them.
    ''' </summary>
    Public Sub New()
        Controlar = True
        DireccionActualizacion = "C:\Sistema\Actualizaciones"
        DireccionVersionesAnteriores = "C:\Sistema\Versiones Anteriores"
        ServidorBD = "localhost"
        UsuarioBD = "root"
        PuertoBD = 3306
        ContraseniaBD = "CONTRASENIA_BD_PLACEHOLDER"
        NombreBDPrincipal = "horizon"
    End Sub

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of Cliente)
        Return ActiveRecordLinq.AsQueryable(Of Cliente)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New Cliente
        Clonar(out)
        Return out
    End Function

    ''' <summary>
    ''' Overwrites all fields of out, including ID and the database password, so the copy refers to
    ''' the same row as the source.
    ''' </summary>
    Public Sub Clonar(out As Cliente)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.Nombre = Nombre
        out.Controlar = Controlar
        out.DireccionActualizacion = DireccionActualizacion
        out.DireccionVersionesAnteriores = DireccionVersionesAnteriores
        out.ServidorBD = ServidorBD
        out.UsuarioBD = UsuarioBD
        out.PuertoBD = PuertoBD
        out.ContraseniaBD = ContraseniaBD
        out.NombreBDPrincipal = NombreBDPrincipal
    End Sub

End Class
