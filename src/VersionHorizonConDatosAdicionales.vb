''' <summary>
''' Bundles a VersionHorizon with its Archivo list and deep-copies both. When out already holds a
''' version, Clonar writes into that object instead of replacing it; otherwise out gets a fresh
''' clone or Nothing. Archivos becomes a new list of Archivo copies, or Nothing when the source list
''' is Nothing.
''' </summary>
Public Class VersionHorizonConDatosAdicionales
    Implements ICloneable

#Region "VARIABLES GLOBALES"
    Public Property Version As VersionHorizon
    Public Property Archivos As List(Of Archivo)
#End Region

#Region "FUNCIONES"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New VersionHorizonConDatosAdicionales
        Clonar(out)
        Return out
    End Function

    Public Sub Clonar(out As VersionHorizonConDatosAdicionales)
        If Me.Version IsNot Nothing And out.Version IsNot Nothing Then
            Me.Version.Clonar(out.Version)
        ElseIf Me.Version IsNot Nothing Then
            out.Version = Me.Version.Clone
        Else
            out.Version = Nothing
        End If
        If Me.Archivos IsNot Nothing Then
            out.Archivos = New List(Of Archivo)
            For Each a In Me.Archivos
                Dim aClon As New Archivo
                a.Clonar(aClon)
                out.Archivos.Add(aClon)
            Next
        Else
            out.Archivos = Nothing
        End If
    End Sub
#End Region

End Class
