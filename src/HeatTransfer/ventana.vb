' Holds a window given by 3D vertices and writes it as a fenestration record. calcular, given the
' base point of the window's surface, must run before ToStringret because it fills Altura, Anchura
' and origen.
Imports System.Globalization
Imports ConversorEP_CTE1.Geometria
Namespace HeatTransfer
Public Class ventana

    Public Nombre As String
    Public Base As String

    Public Altura As Double 'en z
    Public Anchura As Double 'en y


    Public Vertices As List(Of Vertex3D)

    Public origen As Vertex2D 'punto origen 2D
    Public material As String 'define el material de la ventana

    Public Sub calcular(ByVal puntoBase As Vertex3D)

        Dim conv As New Convertir(Vertices, puntoBase)

        ' Height is the last point's Y minus the first point's Y, and width is the second point's
        ' X minus the first point's X. For example, (0,0),(1.2,0),(1.2,1.5),(0,1.5) gives a window
        ' 1.2 wide and 1.5 high.
        Altura = Math.Round(conv.Lista2D(conv.Lista2D.Count - 1).Y - conv.Lista2D(0).Y, 3)
        Anchura = Math.Round(conv.Lista2D(1).X - conv.Lista2D(0).X, 3)

        Vertices = conv.ListaV
        Me.origen.X = conv.vectorVentana.X
        Me.origen.Y = conv.vectorVentana.Y

    End Sub
    Public Overloads Function ToStringret(ByVal ret As Double, ByVal estandar As Boolean) As String
        Dim Text As String
        Dim Tipo As String = Me.material
        ' With estandar set, the material is replaced by the fixed name Vidrio.
        If estandar = True Then
            Tipo = "Vidrio"
        End If
        Text = "FENESTRATIONSURFACE:DETAILED," & Nombre & ","
        Text = Text & origen.Xstr.PadRight(4, " "c) & "," & origen.Ystr.PadRight(4, " "c) & "," & "0,"
        Text = Text & ret.ToString(CultureInfo.InvariantCulture).PadRight(4, " "c) & "," & Altura.ToString(CultureInfo.InvariantCulture).PadRight(4, " "c) & ","
        Text = Text & Anchura.ToString(CultureInfo.InvariantCulture).PadRight(4, " "c) & "," & Tipo & ",,,,,"

        Return Text
    End Function
End Class
End Namespace
