' Writes a named shading surface as text, one numbered block per 3D vertex with its X, Y and Z,
' closed by a semicolon line.
Namespace HeatTransfer
    
    Public Class sombra

        Public Nombre As String
        ''' <summary>
        ''' No constructor creates this list, so a caller must assign it before ToString, whose For
        ''' Each would otherwise fail on Nothing.
        ''' </summary>
        Public lista As List(Of Geometria.Vertex3D)
        Public Overrides Function ToString() As String
            Dim cadena As String
            cadena = "!-" & Me.Nombre & vbCrLf
            Dim i As Integer = 1
            For Each v As Geometria.Vertex3D In Me.lista
                cadena = cadena & vbTab & "  " & Me.Nombre & vbTab & "Vertice " & i.ToString & vbTab & vbCrLf
                cadena = cadena & vbTab & "  \" & i.ToString & vbTab & "Coordenadas" & vbCrLf
                cadena = cadena & vbTab & "  " & "\X=" & v.Xstr & vbTab & "Y=" & v.Ystr & vbTab & "\Z=" & v.Zstr & vbCrLf
                i += 1
            Next
            cadena = cadena & ";" & vbCrLf
            Return cadena

        End Function
    End Class
End Namespace
