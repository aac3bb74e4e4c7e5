Imports System.Reflection
Imports Castle.ActiveRecord
Imports Xunit

''' <summary>
''' Checks Clone and Clonar by reflection across the record types.
''' </summary>
Public Class ClonarTests

    ''' <summary>
    ''' Yields each type in BackupStudioAR's assembly that derives from it, excluding BackupStudioAR
    ''' itself, as a one-element row for MemberData. BaseDatosTests reuses the same list as the
    ''' types to map.
    ''' </summary>
    Public Shared ReadOnly Property Registros As IEnumerable(Of Object())
        Get
            Return From t In GetType(BackupStudioAR).Assembly.GetTypes()
                   Where t.IsSubclassOf(GetType(BackupStudioAR))
                   Select New Object() {t}
        End Get
    End Property

    ''' <summary>
    ''' BelongsToAttribute derives from PropertyAttribute, so IsDefined would also match the links
    ''' to other records. Those links are excluded here because the nested-record theory checks
    ''' them.
    ''' </summary>
    Private Shared Function Mapeadas(tipo As Type) As IEnumerable(Of PropertyInfo)
        Return tipo.GetProperties().Where(Function(p) p.IsDefined(GetType(PropertyAttribute)) AndAlso Not p.IsDefined(GetType(BelongsToAttribute)))
    End Function

    ''' <summary>
    ''' Nullable types are unwrapped first, so an Integer? property gets 42 as an Integer. Enums get
    ''' the member whose value is 2, and other numeric types get 42 converted, for example 42S for
    ''' Short.
    ''' </summary>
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
            ' Booleans are flipped from their current value rather than set to a fixed one. The
            ' flipped value differs from the default, so the copy matches only if that field is
            ' really copied.
            p.SetValue(original, If(p.PropertyType Is GetType(Boolean), Not p.GetValue(original), Valor(p.PropertyType)))
        Next
        ' IsType checks the exact runtime type, so a copy of a base type would fail.
        Dim copia = DirectCast(original, ICloneable).Clone()
        Assert.IsType(tipo, copia)
        For Each p In Mapeadas(tipo)
            Assert.Equal(p.GetValue(original), p.GetValue(copia))
        Next
    End Sub

    ''' <summary>
    ''' A nested record is cloned into a target that has none, copied into the target's own when it
    ''' has one, and cleared when the source has none; Archivos, where a class has them, come as new
    ''' copies.
    ''' </summary>
    <Theory>
    <InlineData(GetType(RegistroLog), NameOf(RegistroLog.Cliente))>
    <InlineData(GetType(ClientePrograma), NameOf(ClientePrograma.UltimoHistoricoCompleto))>
    <InlineData(GetType(UnidadControl), NameOf(UnidadControl.UltimoHistoricoCompleto))>
    <InlineData(GetType(PaqueteDescargaConDatosAdicionales), NameOf(PaqueteDescargaConDatosAdicionales.PaqueteDescarga))>
    <InlineData(GetType(VersionHorizonConDatosAdicionales), NameOf(VersionHorizonConDatosAdicionales.Version))>
    <InlineData(GetType(VersionActualizadorConDatosAdicionales), NameOf(VersionActualizadorConDatosAdicionales.Version))>
    <InlineData(GetType(VersionBackupStudioConDatosAdicionales), NameOf(VersionBackupStudioConDatosAdicionales.Version))>
    Public Sub ClonarCopiaElRegistroAnidado(tipo As Type, nombre As String)
        Dim anidado = tipo.GetProperty(nombre)
        Dim conArchivos = tipo.GetProperty("Archivos") IsNot Nothing
        Dim original = Activator.CreateInstance(tipo)
        ' The nested record is built with its parameterless constructor and given ID 9. Because
        ' original is typed Object, .ID, .Archivos, .Clone and .Clonar are late-bound calls.
        anidado.SetValue(original, Activator.CreateInstance(anidado.PropertyType))
        anidado.GetValue(original).ID = 9
        Dim archivo As New Archivo With {.ID = 5, .Nombre = "a.zip", .Checksum = "c"}
        If conArchivos Then original.Archivos = New List(Of Archivo) From {archivo}

        ' Clone must produce a new nested instance that carries the same ID.
        Dim copia = original.Clone()
        Assert.NotSame(anidado.GetValue(original), anidado.GetValue(copia))
        Assert.Equal(9, anidado.GetValue(copia).ID)
        If conArchivos Then
            Dim archivoCopia As Archivo = Assert.Single(copia.Archivos)
            Assert.NotSame(archivo, archivoCopia)
            Assert.Equal({5, "a.zip", "c"}, New Object() {archivoCopia.ID, archivoCopia.Nombre, archivoCopia.Checksum})
        End If

        ' Here the target already holds its own nested record, and Clonar must copy into that
        ' instance rather than replace it.
        Dim propio = Activator.CreateInstance(anidado.PropertyType)
        Dim destino = Activator.CreateInstance(tipo)
        anidado.SetValue(destino, propio)
        original.Clonar(destino)
        Assert.Same(propio, anidado.GetValue(destino))
        Assert.Equal(9, propio.ID)

        ' Once the source's nested record and Archivos are cleared, Clonar must clear the target's
        ' as well.
        anidado.SetValue(original, Nothing)
        If conArchivos Then original.Archivos = Nothing
        original.Clonar(destino)
        Assert.Null(anidado.GetValue(destino))
        If conArchivos Then Assert.Null(destino.Archivos)
    End Sub

End Class
