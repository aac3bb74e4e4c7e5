Imports Xunit

Public Class LectorBaseDatosTests

    ''' <summary>
    ''' A dump of over 110 lines, since Leer looks at no line before the hundredth.
    ''' </summary>
    Private Shared Function Dump(completo As Boolean) As String
        ' The 110 filler lines come before the two INSERT lines that Leer parses. The completion
        ' footer is added only when completo is True.
        Dim lineas As New List(Of String)
        For i = 1 To 110
            lineas.Add("-- relleno " & i)
        Next
        lineas.Add("INSERT INTO `empresa` VALUES (1,'Empresa Uno','Calle 1');")
        lineas.Add("INSERT INTO `opcionessistema` VALUES (1,'x','3.2.1.45','17','y');")
        ' This 3000-character line adds bulk to the file, so the size check reads a non-zero
        ' Tamanio.
        lineas.Add(New String("z"c, 3000))
        If completo Then lineas.Add("-- Dump completed on 2026-03-04 13:14:15")
        Dim archivo = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(archivo, lineas)
        Return archivo
    End Function

    <Fact>
    Public Sub LeeVersionEmpresaFechaYTamanioDeUnDumpCompleto()
        Dim lector As New LectorBaseDatos(Dump(True))
        lector.Leer()
        Assert.True(lector.Completo)
        Assert.Equal(30201045, lector.VersionCodigo)
        Assert.Equal(17, lector.IDVersionBD)
        Assert.Equal("Empresa Uno", lector.NombrePrimerEmpresa)
        ' The dump's date and time are taken from the footer line.
        Assert.Equal(#2026-03-04 13:14:15#, lector.FechaHoraDump)
        Assert.Equal(5, lector.Tamanio)
    End Sub

    <Fact>
    Public Sub UnDumpCortadoQuedaIncompletoYUnoQueFaltaDejaLosValoresPorDefecto()
        Dim cortado As New LectorBaseDatos(Dump(False))
        cortado.Leer()
        ' Without the footer the dump is incomplete and has no date, but the version is still read
        ' from the INSERT line.
        Assert.False(cortado.Completo)
        Assert.Equal(30201045, cortado.VersionCodigo)
        Assert.Equal(Nothing, cortado.FechaHoraDump)

        ' Leer on a file that does not exist throws nothing. Every value keeps its default: no
        ' version, an empty company name and size 0.
        Dim falta As New LectorBaseDatos(IO.Path.Combine(IO.Path.GetTempPath(), "no-existe.sql"))
        falta.Leer()
        Assert.False(falta.Completo)
        Assert.Null(falta.VersionCodigo)
        Assert.Equal("", falta.NombrePrimerEmpresa)
        Assert.Equal(0, falta.Tamanio)
    End Sub

End Class
