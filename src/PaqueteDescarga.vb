' Maps a row of paquetedescarga with a kind, a name and a version text, loading only rows whose
' RStatus is 1; BuscarTodosLinq queries it and Clone copies it through Clonar.
Imports Castle.ActiveRecord
Imports Castle.ActiveRecord.Framework
Imports NHibernate.Linq

<ActiveRecord("paquetedescarga", Where:="RStatus = 1")>
Public Class PaqueteDescarga
    Inherits BackupStudioAR
    Implements ICloneable

    ''' <summary>
    ''' Backed by a 16-bit integer; a new record starts as PaqueteDescarga (0).
    ''' </summary>
    Public Enum TipoPaquete As Int16
        PaqueteDescarga = 0
        VersionHorizon = 1
        VersionActualizador = 2
        VersionBackupStudio = 3
    End Enum

    <[Property]>
    Public Property Tipo As TipoPaquete = TipoPaquete.PaqueteDescarga
    <[Property]>
    Public Property Nombre As String
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, unlike Nombre.
    ''' </summary>
    <[Property]>
    Public Property Version As String = ""

    Public Shared Function BuscarTodosLinq() As NhQueryable(Of PaqueteDescarga)
        Return ActiveRecordLinq.AsQueryable(Of PaqueteDescarga)()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New PaqueteDescarga
        Clonar(out)
        Return out
    End Function

    Public Sub Clonar(out As PaqueteDescarga)
        out.ID = ID
        out.FHCreacion = FHCreacion
        out.FHModificacion = FHModificacion
        out.RStatus = RStatus
        out.Tipo = Tipo
        out.Nombre = Nombre
        out.Version = Version
    End Sub

End Class
