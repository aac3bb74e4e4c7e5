Imports Castle.ActiveRecord
Imports Xunit

''' <summary>
''' Runs against the database that preparar-bd.sh readies, with the same settings.
''' </summary>
Public Class BaseDatosTests

    ''' <summary>
    ''' Runs once, before the class is first used. It maps every type that ClonarTests.Registros
    ''' yields, taking the Type from the single element of each row, with the same
    ''' environment-backed settings as the example program.
    ''' </summary>
    Shared Sub New()
        Dim ajuste = Function(nombre As String, porDefecto As String) If(Environment.GetEnvironmentVariable(nombre), porDefecto)
        ActiveRecordStarter.Initialize(New Dictionary(Of String, String) From {
            {"connection.connection_string", UtilidadesPCL.ObtenerODBCConnectionString(ajuste("BD_SERVIDOR", "localhost"), ajuste("BD_PUERTO", "3306"), ajuste("BD_USUARIO", "backupstudio"), ajuste("BD_CONTRASENIA", "backupstudio"), ajuste("BD_NOMBRE", "backupstudio"))},
            {"dialect", "NHibernate.Dialect.MySQL5Dialect"},
            {"connection.driver_class", "NHibernate.Driver.MySqlConnector.MySqlConnectorDriver, NHibernate.Driver.MySqlConnector"}},
            ClonarTests.Registros.Select(Function(r) CType(r(0), Type)).ToArray())
    End Sub

    ''' <summary>
    ''' Saves the record, then reads it back through the query given, filtered by the ID the save
    ''' assigned. SingleOrDefault returns Nothing when the query hides the row, and the RStatus test
    ''' depends on that.
    ''' </summary>
    Private Shared Function Guardado(Of T As BackupStudioAR)(registro As T, todos As IQueryable(Of T)) As T
        registro.SaveAndFlush()
        Return todos.Where(Function(r) r.ID = registro.ID).SingleOrDefault()
    End Function

    <Fact>
    Public Sub CadaRegistroSeGuardaYSeLeeConBuscarTodosLinq()
        ' PuertoBD is never set here, so the asserted 3306 is a default that the record or its
        ' table supplies.
        Dim elCliente = Guardado(New Cliente With {.Nombre = "Cliente Uno"}, Cliente.BuscarTodosLinq())
        Assert.Equal("Cliente Uno", elCliente.Nombre)
        Assert.Equal(3306, elCliente.PuertoBD)
        Dim zip = Guardado(New ZipHistorico With {.FechaHora = #2026-01-01#, .EsCompleto = True, .TamanioKB = 7}, ZipHistorico.BuscarTodosLinq())
        Assert.True(zip.EsCompleto)
        Dim historico = Guardado(New UnidadControlHistorico With {.IDZipHistorico = zip.ID, .VersionCodigo = 30201045}, UnidadControlHistorico.BuscarTodosLinq())
        Assert.Equal(30201045, historico.VersionCodigo)
        Assert.Equal(UnidadControl.ArchivoTipo.RRHH, Guardado(New UnidadControl With {.TipoArchivo = UnidadControl.ArchivoTipo.RRHH, .FechaInicial = #2026-02-03#}, UnidadControl.BuscarTodosLinq()).TipoArchivo)
        ' The byte array has to survive the round trip, and Assert.Equal compares it element by
        ' element.
        Assert.Equal({1, 2}, Guardado(New ParteArchivo With {.Bytes = {1, 2}}, ParteArchivo.BuscarTodosLinq()).Bytes)
        Assert.Equal(PaqueteDescarga.TipoPaquete.VersionActualizador, Guardado(New PaqueteDescarga With {.Tipo = PaqueteDescarga.TipoPaquete.VersionActualizador}, PaqueteDescarga.BuscarTodosLinq()).Tipo)
        Assert.Equal("texto", Guardado(New RegistroLog With {.IDCliente = elCliente.ID, .FechaHora = #2026-01-01#, .Texto = "texto"}, RegistroLog.BuscarTodosLinq()).Texto)
        Assert.Equal("SELECT 1", Guardado(New CambioBD With {.Fecha = #2026-01-01#, .Comando = "SELECT 1"}, CambioBD.BuscarTodosLinq()).Comando)
        Assert.True(Guardado(New ClientePrograma With {.IDCliente = elCliente.ID, .EsOpcional = True, .TipoArchivo = UnidadControl.ArchivoTipo.CoVest}, ClientePrograma.BuscarTodosLinq()).EsOpcional)
        ' Each remaining type is saved with no fields set. NotNull only checks that such a row is
        ' stored and can be found again by its ID.
        Assert.NotNull(Guardado(New Archivo, Archivo.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New ClienteArchivo, ClienteArchivo.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New PaqueteDescargaArchivo, PaqueteDescargaArchivo.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionActualizador, VersionActualizador.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionActualizadorArchivo, VersionActualizadorArchivo.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionBackupStudio, VersionBackupStudio.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionBackupStudioArchivo, VersionBackupStudioArchivo.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionHorizon, VersionHorizon.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionHorizonArchivo, VersionHorizonArchivo.BuscarTodosLinq()))
    End Sub

    <Fact>
    Public Sub ElFiltroRStatusOcultaFilasSalvoEnLasVersiones()
        ' The ZipHistorico row with RStatus 0 is saved, but the query returns Nothing, so its
        ' mapping's where clause hides the row. The VersionHorizon row comes back, so that mapping
        ' has no such filter.
        Assert.Null(Guardado(New ZipHistorico With {.RStatus = 0, .FechaHora = #2026-01-01#}, ZipHistorico.BuscarTodosLinq()))
        Assert.NotNull(Guardado(New VersionHorizon With {.RStatus = 0}, VersionHorizon.BuscarTodosLinq()))
    End Sub

    <Fact>
    Public Sub AlActualizarSeEscribeFHModificacionYFHCreacionVieneDeLaBase()
        ' The in-memory object is kept so that its own FHModificacion can be compared with the
        ' value read back.
        Dim zip As New ZipHistorico With {.FechaHora = #2026-01-01#}
        Dim leido = Guardado(zip, ZipHistorico.BuscarTodosLinq())
        ' After the first insert FHModificacion is still Nothing. FHCreacion is filled by the
        ' database, not left as the default Date.
        Assert.Null(leido.FHModificacion)
        Assert.NotEqual(Nothing, leido.FHCreacion)

        ' SaveOrUpdate on the same object, which now has an ID, updates its row instead of
        ' inserting a new one.
        zip.Nombre = "cambiado"
        leido = Guardado(zip, ZipHistorico.BuscarTodosLinq())
        Assert.Equal("cambiado", leido.Nombre)
        ' The stored modification time may trail the in-memory one by up to a second, but never
        ' exceed it.
        Assert.InRange(leido.FHModificacion.Value, zip.FHModificacion.Value.AddSeconds(-1), zip.FHModificacion.Value)
        ' The in-memory stamp was set during the save, so it lies within the last minute of the
        ' system clock.
        Assert.InRange(zip.FHModificacion.Value, InfoUsuario.Instance.FechaHoraSistema.AddMinutes(-1), InfoUsuario.Instance.FechaHoraSistema)
    End Sub

    <Fact>
    Public Sub UnRegistroLeidoTraeASusPadres()
        Dim elCliente = Guardado(New Cliente With {.Nombre = "Cliente Dos"}, Cliente.BuscarTodosLinq())
        ' ClienteNombre is filled on read from the linked Cliente row.
        Assert.Equal("Cliente Dos", Guardado(New RegistroLog With {.IDCliente = elCliente.ID, .FechaHora = #2026-01-01#}, RegistroLog.BuscarTodosLinq()).ClienteNombre)

        Dim zip = Guardado(New ZipHistorico With {.FechaHora = #2026-04-05 06:07:08#}, ZipHistorico.BuscarTodosLinq())
        Dim historico = Guardado(New UnidadControlHistorico With {.IDZipHistorico = zip.ID, .FechaHoraDump = #2026-04-05 01:02:03#, .VersionCodigo = 30201045, .IDVersionBD = 17}, UnidadControlHistorico.BuscarTodosLinq())
        ' ZipHistoricoFecha is the linked zip's FechaHora.
        Assert.Equal(#2026-04-05 06:07:08#, historico.ZipHistoricoFecha.Value)

        Dim unidad = Guardado(New UnidadControl With {.IDUltimoHistoricoCompleto = historico.ID}, UnidadControl.BuscarTodosLinq())
        Assert.Equal(#2026-04-05 01:02:03#, unidad.UltimoHistoricoCompletoFechaDump.Value)
        Assert.Equal("3.2.1.45", unidad.UltimoHistoricoCompletoVersionString)
        Assert.Equal(17, unidad.UltimoHistoricoCompletoVersionBD)
        Assert.Equal(historico.ID, Guardado(New ClientePrograma With {.IDUltimoHistoricoCompleto = historico.ID}, ClientePrograma.BuscarTodosLinq()).UltimoHistoricoCompleto.ID)

        ' Without a linked history, every derived field is Nothing except the version text, which
        ' is an empty string.
        Dim sinHistorico = Guardado(New UnidadControl, UnidadControl.BuscarTodosLinq())
        Assert.Null(sinHistorico.UltimoHistoricoCompletoFechaDump)
        Assert.Equal("", sinHistorico.UltimoHistoricoCompletoVersionString)
        Assert.Null(sinHistorico.UltimoHistoricoCompletoVersionBD)
        Assert.Null(Guardado(New ClientePrograma, ClientePrograma.BuscarTodosLinq()).UltimoHistoricoCompleto)
    End Sub

End Class
