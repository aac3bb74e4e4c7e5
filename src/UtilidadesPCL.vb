''' <summary>
''' Converts between dotted four-part version strings and a packed integer code, builds an ODBC
''' connection string, and computes a file's MD5 checksum. The version pair uses fixed digit widths
''' of 2, 2, 2 and 3. The two conversions therefore invert each other while each part fits its
''' width.
''' </summary>
Public Class UtilidadesPCL
    Public Shared Function ConvertirEnVersionString(ByVal pCodigo As Integer) As String
        Dim VersionStr As String = pCodigo.ToString()
        ' Left-pads the code to nine digits so the fixed slices line up; for example, 10203004
        ' becomes 010203004.
        Do While VersionStr.Length < 9
            VersionStr = "0" + VersionStr
        Loop
        ' Convert.ToInt32 drops each slice's leading zeros, so 010203004 yields 1.2.3.4.
        Return String.Format("{0}.{1}.{2}.{3}", Convert.ToInt32(VersionStr.Substring(0, 2)).ToString, Convert.ToInt32(VersionStr.Substring(2, 2)).ToString, Convert.ToInt32(VersionStr.Substring(4, 2)).ToString, Convert.ToInt32(VersionStr.Substring(6, 3)).ToString)
    End Function

    Public Shared Function ConvertirEnVersionCodigo(ByVal pString As String) As Integer
        ' The input needs at least four dot-separated parts, or the indexing throws; parts after
        ' the fourth are ignored.
        Dim VersionCodigo As String = pString.Split(".")(0)
        Dim VersionCodigoMenores As String = pString.Split(".")(1)
        Dim VersionCodigoRevision As String = pString.Split(".")(2)
        Dim VersionCodigoCompilacion As String = pString.Split(".")(3)
        ' Padding only widens, so a part longer than its width shifts all later digits and can
        ' push the code past Int32 range.
        Do While VersionCodigo.Length < 2
            VersionCodigo = "0" + VersionCodigo
        Loop
        Do While VersionCodigoMenores.Length < 2
            VersionCodigoMenores = "0" + VersionCodigoMenores
        Loop
        Do While VersionCodigoRevision.Length < 2
            VersionCodigoRevision = "0" + VersionCodigoRevision
        Loop
        Do While VersionCodigoCompilacion.Length < 3
            VersionCodigoCompilacion = "0" + VersionCodigoCompilacion
        Loop
        Dim Codigo As String = String.Format("{0}{1}{2}{3}", VersionCodigo, VersionCodigoMenores, VersionCodigoRevision, VersionCodigoCompilacion)
        Return Convert.ToInt32(Codigo)
    End Function

    Public Shared Function ObtenerODBCConnectionString(ByVal pServidor As String, ByVal pPuerto As String, ByVal pUsuario As String, ByVal pContrasenia As String, ByVal pBaseDatos As String) As String
        ' Values are placed as given, with no quoting or escaping.
        Return String.Format("Server={0};Port={1};Uid={2};Pwd={3};Database={4}", pServidor, pPuerto, pUsuario, pContrasenia, pBaseDatos)
    End Function

    Public Shared Function CalcularMD5Checksum(fileName As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            ' The stream and hasher are disposed even if hashing throws.
            Using stream As IO.FileStream = IO.File.OpenRead(fileName)
                Dim hash As Byte() = md5.ComputeHash(stream)
                ' Lowercase hex with the dashes removed: 32 characters for MD5's 16 bytes.
                Return BitConverter.ToString(hash).Replace("-", "").ToLowerInvariant
            End Using
        End Using
    End Function

End Class
