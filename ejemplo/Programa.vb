Imports BackupStudioPCL
Imports Castle.ActiveRecord

''' <summary>
''' Reads mysqldump files, checks them and records their history in the database that
''' preparar-bd.sh readies, then lists every history stored.
''' </summary>
Module Programa

    ''' <summary>
    ''' Prints the usage line and returns 1 when no dump path is given; otherwise it stores two
    ''' linked records per dump, lists the stored histories and returns 0.
    ''' </summary>
    Function Main(archivos As String()) As Integer
        If archivos.Length = 0 Then
            Console.WriteLine("Uso: dotnet run --project ejemplo -- dump1.sql [dump2.sql ...]")
            Return 1
        End If

        ' Each setting comes from the environment variable of that name. GetEnvironmentVariable
        ' returns Nothing for an unset variable, so If falls back to the default; with BD_PUERTO
        ' unset, for example, the port is 3306.
        Dim ajuste = Function(nombre As String, porDefecto As String) If(Environment.GetEnvironmentVariable(nombre), porDefecto)
        ' This must run before any SaveAndFlush or query, because both open their sessions from
        ' the factory it builds. Only the two record types listed here are mapped.
        ActiveRecordStarter.Initialize(New Dictionary(Of String, String) From {
            {"connection.connection_string", UtilidadesPCL.ObtenerODBCConnectionString(ajuste("BD_SERVIDOR", "localhost"), ajuste("BD_PUERTO", "3306"), ajuste("BD_USUARIO", "backupstudio"), ajuste("BD_CONTRASENIA", "backupstudio"), ajuste("BD_NOMBRE", "backupstudio"))},
            {"dialect", "NHibernate.Dialect.MySQL5Dialect"},
            {"connection.driver_class", "NHibernate.Driver.MySqlConnector.MySqlConnectorDriver, NHibernate.Driver.MySqlConnector"}},
            GetType(ZipHistorico), GetType(UnidadControlHistorico))

        For Each archivo In archivos
            Dim lector As New LectorBaseDatos(archivo)
            lector.Leer()
            ' Nombre keeps the file name without its folder. Completeness and size are read from
            ' the reader, so Leer must have run first.
            Dim zip As New ZipHistorico With {.Nombre = IO.Path.GetFileName(archivo), .FechaHora = Date.Now, .Checksum = UtilidadesPCL.CalcularMD5Checksum(archivo), .EsCompleto = lector.Completo, .TamanioKB = lector.Tamanio}
            ' The zip is saved before the history is built because the history's IDZipHistorico
            ' takes zip.ID, which the identity key sets on insert.
            zip.SaveAndFlush()
            Dim historico As New UnidadControlHistorico With {.FechaHora = zip.FechaHora, .Checksum = zip.Checksum, .EsCompleto = lector.Completo, .TamanioKB = lector.Tamanio,
                .FechaHoraDump = lector.FechaHoraDump, .VersionCodigo = lector.VersionCodigo, .IDVersionBD = lector.IDVersionBD, .IDZipHistorico = zip.ID}
            historico.SaveAndFlush()
        Next

        ' Lists every stored history, including those from earlier runs, ordered by ID.
        For Each historico In UnidadControlHistorico.BuscarTodosLinq().OrderBy(Function(h) h.ID)
            Console.WriteLine("Versión {0}, BD {1}, zip del {2}, dump del {3}, completo: {4}",
                              historico.VersionString, historico.IDVersionBD, historico.ZipHistoricoFecha, historico.FechaHoraDump, historico.EsCompleto)
        Next
        Return 0
    End Function

End Module
