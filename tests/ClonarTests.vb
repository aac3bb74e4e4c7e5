Imports System.Reflection
Imports Castle.ActiveRecord
Imports Xunit

Public Class ClonarTests

    Public Shared ReadOnly Property Registros As IEnumerable(Of Object())
        Get
            Return From t In GetType(BackupStudioAR).Assembly.GetTypes()
                   Where t.IsSubclassOf(GetType(BackupStudioAR))
                   Select New Object() {t}
        End Get
    End Property

    Private Shared Function Mapeadas(tipo As Type) As IEnumerable(Of PropertyInfo)
        Return tipo.GetProperties().Where(Function(p) p.IsDefined(GetType(PropertyAttribute)) AndAlso Not p.IsDefined(GetType(BelongsToAttribute)))
    End Function

    Private Shared Function Valor(tipo As Type) As Object
        tipo = If(Nullable.GetUnderlyingType(tipo), tipo)
        If tipo.IsEnum Then Return [Enum].ToObject(tipo, 2)
        If tipo Is GetType(String) Then Return "texto"
        If tipo Is GetType(Date) Then Return #2026-05-06 07:08:09#
        If tipo Is GetType(Byte()) Then Return New Byte() {1, 2, 3}
        Return Convert.ChangeType(42, tipo)
    End Function

    ''' <summary>
    ''' Every mapped field, the identity and the audit fields included, reaches the copy.
    ''' </summary>
    <Theory, MemberData(NameOf(Registros))>
    Public Sub CloneCopiaCadaCampoMapeado(tipo As Type)
        Dim original = Activator.CreateInstance(tipo)
        For Each p In Mapeadas(tipo)
            p.SetValue(original, If(p.PropertyType Is GetType(Boolean), Not p.GetValue(original), Valor(p.PropertyType)))
        Next
        Dim copia = DirectCast(original, ICloneable).Clone()
        Assert.IsType(tipo, copia)
        For Each p In Mapeadas(tipo)
            Assert.Equal(p.GetValue(original), p.GetValue(copia))
        Next
    End Sub

    ''' <summary>
    ''' A parent is cloned into a target that has none, copied into the target's own when it has
    ''' one, and cleared when the source has none.
    ''' </summary>
    <Theory>
    <InlineData(GetType(RegistroLog), NameOf(RegistroLog.Cliente))>
    <InlineData(GetType(ClientePrograma), NameOf(ClientePrograma.UltimoHistoricoCompleto))>
    <InlineData(GetType(UnidadControl), NameOf(UnidadControl.UltimoHistoricoCompleto))>
    Public Sub ClonarCopiaElPadreAnidado(tipo As Type, nombre As String)
        Dim padre = tipo.GetProperty(nombre)
        Dim original = Activator.CreateInstance(tipo)
        padre.SetValue(original, Activator.CreateInstance(padre.PropertyType))
        padre.GetValue(original).ID = 9

        Dim copia = DirectCast(original, ICloneable).Clone()
        Assert.NotSame(padre.GetValue(original), padre.GetValue(copia))
        Assert.Equal(9, padre.GetValue(copia).ID)

        Dim propio = Activator.CreateInstance(padre.PropertyType)
        Dim destino = Activator.CreateInstance(tipo)
        padre.SetValue(destino, propio)
        original.Clonar(destino)
        Assert.Same(propio, padre.GetValue(destino))
        Assert.Equal(9, propio.ID)

        padre.SetValue(original, Nothing)
        original.Clonar(destino)
        Assert.Null(padre.GetValue(destino))
    End Sub

    <Theory>
    <InlineData(GetType(PaqueteDescargaConDatosAdicionales), NameOf(PaqueteDescargaConDatosAdicionales.PaqueteDescarga))>
    <InlineData(GetType(VersionHorizonConDatosAdicionales), NameOf(VersionHorizonConDatosAdicionales.Version))>
    <InlineData(GetType(VersionActualizadorConDatosAdicionales), NameOf(VersionActualizadorConDatosAdicionales.Version))>
    <InlineData(GetType(VersionBackupStudioConDatosAdicionales), NameOf(VersionBackupStudioConDatosAdicionales.Version))>
    Public Sub ConDatosAdicionalesCopiaSuRegistroYArchivosNuevos(tipo As Type, nombre As String)
        Dim registro = tipo.GetProperty(nombre)
        Dim original = Activator.CreateInstance(tipo)
        registro.SetValue(original, Activator.CreateInstance(registro.PropertyType))
        registro.GetValue(original).ID = 4
        Dim archivo As New Archivo With {.ID = 5, .Nombre = "a.zip", .Checksum = "c"}
        original.Archivos = New List(Of Archivo) From {archivo}

        Dim copia = original.Clone()
        Assert.NotSame(registro.GetValue(original), registro.GetValue(copia))
        Assert.Equal(4, registro.GetValue(copia).ID)
        Assert.NotSame(original.Archivos, copia.Archivos)
        Dim archivoCopia As Archivo = Assert.Single(copia.Archivos)
        Assert.NotSame(archivo, archivoCopia)
        Assert.Equal({5, "a.zip", "c"}, New Object() {archivoCopia.ID, archivoCopia.Nombre, archivoCopia.Checksum})

        Dim propio = Activator.CreateInstance(registro.PropertyType)
        Dim destino = Activator.CreateInstance(tipo)
        registro.SetValue(destino, propio)
        original.Clonar(destino)
        Assert.Same(propio, registro.GetValue(destino))
        Assert.Equal(4, propio.ID)

        original.Archivos = Nothing
        registro.SetValue(original, Nothing)
        original.Clonar(destino)
        Assert.Null(destino.Archivos)
        Assert.Null(registro.GetValue(destino))
    End Sub

End Class
