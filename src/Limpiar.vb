' Reads a text file in the system's default code page and returns its content with trailing
' comments cut off and blank lines dropped. dejarmateriales does the same, but it first requires
' the opening line to contain Version, and it leaves that line out of its result.
Imports System.IO

Public Class Limpiar
    Public Shared Function comentarios(ByVal fichero As String) As String
        Dim cadena As String
        Dim reader As TextReader = New StreamReader(fichero, System.Text.Encoding.Default)
        Dim writer As TextWriter = New StringWriter()

        While reader.Peek <> -1
            Dim i As Integer

            cadena = reader.ReadLine.Trim
            ' Only a ! at position 2 or later cuts the line, so a line starting with ! is kept
            ' whole, while "Zone, !- name" becomes "Zone, " with its trailing space.
            i = cadena.IndexOf("!")
            If i > 1 Then
                cadena = cadena.Remove(i)
            End If
            If cadena.Length > 0 Then
                writer.WriteLine(cadena)
            End If
        End While
        reader.Close()
        writer.Close()
        Return writer.ToString
    End Function
    Public Shared Function dejarmateriales(ByVal fichero As String) As String
        Dim cadena As String
        Dim reader As TextReader = New StreamReader(fichero, System.Text.Encoding.Default)
        Dim writer As TextWriter = New StringWriter()
        ' An empty file makes ReadLine return Nothing and Trim throw, so the input needs at least
        ' one line.
        cadena = reader.ReadLine.Trim
        Dim anterior As String = cadena
        If Not cadena.Contains("Version,") Then
            reader.Close()
            Return ""
        End If
        While reader.Peek <> -1
            Dim i As Integer
            cadena = reader.ReadLine.Trim
            i = cadena.IndexOf("!")
            If i > 1 Then
                If cadena.ToLower.StartsWith("!- ") AndAlso anterior = "" Then
                    writer.WriteLine(cadena.Substring(i, cadena.IndexOf("!- ") - i) & "---------------------------------------")
                End If
                cadena = cadena.Remove(i)
            End If
            If cadena.Length > 0 Then
                writer.WriteLine(cadena)
            End If
            anterior = cadena
        End While
        reader.Close()
        writer.Close()
        Return writer.ToString
    End Function
End Class
