''' <summary>
''' Pairs a PaqueteDescarga with a list of Archivo objects and gives a deep copy of both. Clonar
''' reuses out's existing package object when both sides have one, otherwise assigns a new clone or
''' Nothing; the file list is always rebuilt as a new list of copied Archivo items, or set to
''' Nothing when the source list is Nothing.
''' </summary>
Public Class PaqueteDescargaConDatosAdicionales
    Implements ICloneable

#Region "VARIABLES GLOBALES"
    Public Property PaqueteDescarga As PaqueteDescarga
    Public Property Archivos As List(Of Archivo)
#End Region

#Region "FUNCIONES"
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim out As New PaqueteDescargaConDatosAdicionales
        Clonar(out)
        Return out
    End Function

    Public Sub Clonar(out As PaqueteDescargaConDatosAdicionales)
        If Me.PaqueteDescarga IsNot Nothing And out.PaqueteDescarga IsNot Nothing Then
            Me.PaqueteDescarga.Clonar(out.PaqueteDescarga)
        ElseIf Me.PaqueteDescarga IsNot Nothing Then
            out.PaqueteDescarga = Me.PaqueteDescarga.Clone
        Else
            out.PaqueteDescarga = Nothing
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
