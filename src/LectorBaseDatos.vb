' Extracts facts from a SQL dump text file: its size, a version code and database version ID from
' the opcionessistema insert, the first empresa name, and whether the last line is a
' dump-completed trailer, with that trailer's date and time. Call Leer after construction; a
' missing file leaves every property at its default.
Imports System.IO

Public Class LectorBaseDatos
    Public Property Completo As Boolean
    Public Property VersionCodigo As Integer?
    Public Property IDVersionBD As Integer?
    Public Property NombrePrimerEmpresa As String = ""
    Public Property FechaHoraDump As DateTime
    Public Property Tamanio As Integer

    Private _direccion As String
    Public Sub New(ByVal pDireccion As String)
        _direccion = pDireccion
    End Sub

    Public Sub Leer()
        If File.Exists(_direccion) = False Then Exit Sub

        ' Size in KB, rounded to nearest with ties to even: 1536 bytes gives 1.5, stored as 2;
        ' 2560 bytes gives 2.5, also stored as 2.
        Tamanio = New FileInfo(_direccion).Length / 1024

        Dim numLinea As Integer = 0
        Dim linea As String
        Dim lineaAnterior As String
        Using sr As New StreamReader(_direccion)
            Dim encontrados As Boolean
            Do While sr.EndOfStream = False
                lineaAnterior = linea
                linea = sr.ReadLine

                numLinea += 1

                If numLinea = 13035 Then
                    Debug.Write("")
                End If

                ' The first 99 lines and any line under five characters are never inspected.
                If numLinea < 100 Then Continue Do

                If linea.Length < 5 Then Continue Do

                If VersionCodigo Is Nothing AndAlso (linea.StartsWith("INSERT INTO `opcionessistema` VALUES (") OrElse linea.StartsWith("NSERT INTO `opcionessistema` VALUES (")) Then
                    Dim campos As String() = linea.Split(",")
                    For Each campo In campos
                        If encontrados Then
                            If Convert.ToInt32(campo.Replace("'", "")) > 1 Then
                                Me.IDVersionBD = Convert.ToInt32(campo.Replace("'", ""))
                            End If

                            Exit For
                        End If

                        If campo.Replace("'", "").Split(".").Count = 4 Then
                            VersionCodigo = ConvertirEnVersionCodigo(campo.Replace("'", ""))
                            encontrados = True
                        End If
                    Next
                    If encontrados = False Then
                    End If
                ElseIf String.IsNullOrWhiteSpace(NombrePrimerEmpresa) AndAlso (linea.StartsWith("INSERT INTO `empresa` VALUES (") OrElse linea.StartsWith("NSERT INTO `empresa` VALUES (")) Then
                    ' Second comma-separated value, unquoted: VALUES (1,'Sur',...) yields Sur.
                    NombrePrimerEmpresa = linea.Split(",")(1).Replace("'", "")
                Else
                    Continue Do
                End If
            Loop
            ' An empty file never enters the loop, so linea is Nothing here and becomes an empty
            ' string before the trailer check.
            If linea Is Nothing Then
                If lineaAnterior Is Nothing Then
                    linea = ""
                Else
                    linea = lineaAnterior
                End If
            End If
        End Using

        ' Tokens that parse as a date/time set the time part if they contain a colon, else the
        ' date part; unparsable tokens leave dtParseado at DateTime.MinValue and are skipped.
        If linea.Contains("Dump completed") Then
            Dim campos As String() = linea.Split(" ")
            For Each campo In campos
                Dim dtParseado As DateTime
                DateTime.TryParse(campo, dtParseado)
                If dtParseado <> Nothing Then
                    If campo.Contains(":") Then
                        FechaHoraDump = New DateTime(FechaHoraDump.Year, FechaHoraDump.Month, FechaHoraDump.Day, dtParseado.Hour, dtParseado.Minute, dtParseado.Second)
                    Else
                        FechaHoraDump = New DateTime(dtParseado.Year, dtParseado.Month, dtParseado.Day, FechaHoraDump.Hour, FechaHoraDump.Minute, FechaHoraDump.Second)
                    End If
                End If

            Next
            Completo = True
        End If

    End Sub
End Class
