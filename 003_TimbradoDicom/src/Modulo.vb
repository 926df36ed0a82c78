Imports System.IO

Module Modulo
    ''' <summary>
    ''' Appends one string pair to a flat JSON object. For example, ("A","1") gives {"A":"1"}, and
    ''' then ("B","2", that) gives {"A":"1","B":"2"}. A quote or backslash in Valor is escaped.
    ''' </summary>
    Public Function jlJSON(ByVal Nombre As String, ByVal Valor As String, Optional ByVal Cadena As String = "") As String
        If Cadena = Space(0) Then
            Cadena = "{"
        ElseIf Right(Cadena, 1) = "}" Then
            Cadena = Left(Cadena, Cadena.Length - 1) & ","
        End If
        Cadena = Cadena & """" & Nombre & """" & ":" & """" & Replace(Replace(Valor, "\", "\\"), """", "\""") & """" & "}"
        Return Cadena
    End Function
    ''' <summary>
    ''' The whole file is read into memory. The returned stream is left positioned at its end.
    ''' </summary>
    Function FileToMemory(ByVal Filename As String) As MemoryStream
        Dim ms As New MemoryStream()
        Dim fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
        Dim datos(fs.Length() - 1) As Byte

        fs.Read(datos, 0, datos.Length())
        fs.Close()
        ms.Write(datos, 0, datos.Length())
        Return ms
    End Function

End Module
