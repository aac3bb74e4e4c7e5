Imports System.Runtime.Serialization
Imports Xunit

Public Class DataContractTests

    ''' <summary>
    ''' Writes the value to memory and rewinds to position 0 before reading. Without the rewind,
    ''' ReadObject would start at the end of the stream. The result is a fresh object built from the
    ''' XML.
    ''' </summary>
    Private Shared Function IdaYVuelta(Of T)(valor As T) As T
        Dim serializador As New DataContractSerializer(GetType(T))
        Using flujo As New IO.MemoryStream
            serializador.WriteObject(flujo, valor)
            flujo.Position = 0
            Return serializador.ReadObject(flujo)
        End Using
    End Function

    <Fact>
    Public Sub SolicitudYRegistroPasanPorElSerializadorSinCambios()
        Dim solicitud = IdaYVuelta(New SolicitudObtenerPaquetesDescarga With {.IDs = New List(Of Integer) From {3, 8}, .Tipo = PaqueteDescarga.TipoPaquete.VersionBackupStudio, .Ultimo = True})
        Assert.Equal({3, 8}, solicitud.IDs)
        Assert.Equal(PaqueteDescarga.TipoPaquete.VersionBackupStudio, solicitud.Tipo)
        Assert.True(solicitud.Ultimo)

        ' The identity, audit and status fields must also survive serialization. RStatus is
        ' compared as 3S because it is a Short.
        Dim zip = IdaYVuelta(New ZipHistorico With {.ID = 12, .FHCreacion = #2026-01-02 03:04:05#, .FHModificacion = #2026-02-03 04:05:06#, .RStatus = 3})
        Assert.Equal(12, zip.ID)
        Assert.Equal(#2026-01-02 03:04:05#, zip.FHCreacion)
        Assert.Equal(#2026-02-03 04:05:06#, zip.FHModificacion.Value)
        Assert.Equal(3S, zip.RStatus)
    End Sub

End Class
