' Data contract carrying requested package IDs, an optional package type and a Boolean Ultimo
' flag.
Imports System.Runtime.Serialization

<DataContract>
Public Class SolicitudObtenerPaquetesDescarga

    <DataMember> Public Property IDs As List(Of Integer)
    <DataMember> Public Property Tipo As PaqueteDescarga.TipoPaquete?
    <DataMember> Public Property Ultimo As Boolean

End Class
