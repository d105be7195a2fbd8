' Represents one floor level by its one-based position, elevation and height, plus an outline that
' callers fill after construction. It turns these into a pair of header lines, a label and a
' numbered vertex listing. Each method only reads the fields, so the order of calls does not
' matter.
Imports ConversorEP_CTE1.Geometria

Namespace HeatTransfer

    Public Class planta

        Public Posicion As Integer
        Public Z As Double
        Public Altura As Double
        Public Lista2D As List(Of Geometria.Vertex2D)
        Public Sub New(ByVal _Z As Double, ByVal pos As Integer, ByVal alt As Double)
            Lista2D = New List(Of Geometria.Vertex2D)
            ' Turns the caller's zero-based index into a one-based position, so index 0 becomes
            ' floor 1.
            Me.Posicion = pos + 1
            Me.Z = _Z
            Me.Altura = alt
        End Sub
        Public Overrides Function ToString() As String
            Dim z0 As String
            Dim alturastr As String
            z0 = ""

            alturastr = Me.Altura.ToString(Globalization.CultureInfo.InvariantCulture)
            ' Only floors above the first refer to the one below them, so position 3 writes
            ' plenumID=2.
            If Me.Posicion > 1 Then
                z0 = " plenumID=" & (Me.Posicion - 1).ToString("D") & " plenumheight="
            End If
            Return "    \" & Me.Posicion.ToString("D") & vbTab & "floor_to_floor_height=" & Me.Z.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf &
                "    " & vbTab & "net_floor_to_ceiling_height=" & alturastr & vbTab & "default_ceiling_to_floor_height=" & alturastr & vbTab & "floor_type=5" & vbTab & "roof_type=5" & z0 & vbTab & "return_ratio=0.1" & vbCrLf
        End Function
        Public Function nombre() As String
            Dim cadena As String
            cadena = "Plento" & Me.Posicion.ToString("D")

            Return cadena
        End Function
        Public Function poligonosplanta() As String
            Dim cadena As String
            Dim i As Integer = 1
            cadena = "!-" & "Plenum" & Me.Posicion.ToString("D") & vbCrLf
            ' Every vertex gets its own header, index line and coordinate line, numbered from 1 in
            ' list order. An empty outline writes just the opening label and the closing
            ' semicolon.
            For Each pto As Geometria.Vertex2D In Me.Lista2D
                cadena += "!-" & "Plenum" & Me.Posicion.ToString("D") & vbTab & "Poligono " & i.ToString & vbCrLf
                cadena += "\" & i.ToString & vbTab & "coordenadas en metros" & vbCrLf
                cadena += vbTab & "  " & pto.Xstr & vbTab & pto.Ystr & vbCrLf
                i += 1
            Next
            cadena += ";" & vbCrLf
            Return cadena
        End Function
      
    End Class
End Namespace
