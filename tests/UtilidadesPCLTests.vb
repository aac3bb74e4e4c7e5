Imports Xunit

Public Class UtilidadesPCLTests

    <Fact>
    Public Sub VersionCodigoYTextoSeConviertenEnAmbosSentidos()
        Assert.Equal("3.2.1.45", UtilidadesPCL.ConvertirEnVersionString(30201045))
        Assert.Equal(30201045, UtilidadesPCL.ConvertirEnVersionCodigo("3.2.1.45"))
        ' A code shorter than nine digits is padded with zeros; one-digit parts are padded back.
        Assert.Equal("0.1.0.7", UtilidadesPCL.ConvertirEnVersionString(100007))
        Assert.Equal(100007, UtilidadesPCL.ConvertirEnVersionCodigo("0.1.0.7"))

        Dim cambio As New CambioBD With {.VersionString = "12.0.3.100"}
        ' Setting VersionString stores the code: 12, 00, 03, 100 joins into 120003100.
        Assert.Equal(120003100, cambio.VersionCodigo)
        Assert.Equal("12.0.3.100", cambio.VersionString)

        Dim historico As New UnidadControlHistorico With {.VersionString = "3.2.1.45"}
        Assert.Equal(30201045, historico.VersionCodigo)
        Assert.Equal("3.2.1.45", historico.VersionString)
        ' An empty string leaves both the code and the text as Nothing.
        historico.VersionString = ""
        Assert.Null(historico.VersionCodigo)
        Assert.Null(historico.VersionString)
    End Sub

    <Fact>
    Public Sub CadenaDeConexionLlevaSusCincoValores()
        ' The keys appear in the order Server, Port, Uid, Pwd, Database.
        Assert.Equal("Server=db.local;Port=3307;Uid=ana;Pwd=s3creta;Database=horizon",
                     UtilidadesPCL.ObtenerODBCConnectionString("db.local", "3307", "ana", "s3creta", "horizon"))
    End Sub

    <Fact>
    Public Sub ChecksumEsElMD5DelArchivoEnHexadecimal()
        Dim archivo = IO.Path.GetTempFileName()
        IO.File.WriteAllText(archivo, "abc")
        ' WriteAllText writes UTF-8 without a byte order mark, so the file holds exactly the three
        ' bytes of "abc". The checksum is the standard MD5 of that input, in lowercase
        ' hexadecimal.
        Assert.Equal("900150983cd24fb0d6963f7d28e17f72", UtilidadesPCL.CalcularMD5Checksum(archivo))
        IO.File.Delete(archivo)
    End Sub

End Class
