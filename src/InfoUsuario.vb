''' <summary>
''' The user's session information; FechaHoraSistema is the system's current date and time.
''' </summary>
Public Class InfoUsuario

    Public Shared ReadOnly Property Instance As New InfoUsuario

    Public ReadOnly Property FechaHoraSistema As Date
        Get
            Return Date.Now
        End Get
    End Property

End Class
