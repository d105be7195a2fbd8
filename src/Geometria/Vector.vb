' Converts a 3D polygon, such as a window outline, into 2D coordinates within its own plane.
' Vertex3D and Vertex2D hold points and read or write each coordinate as an invariant-culture
' string, and vector supplies differences, unit vectors and point conversion. Each Convertir
' constructor stores the 3D list and runs cvb2, which picks in-plane axes from the normal, fills
' Lista2D and the tilt and azimuth angles, then calls ai to make the polygon counterclockwise and
' start it at its lowest, then leftmost, vertex. Afterwards Lista2D, ListaV, Origen2D, origen3d
' and, with a base point, vectorVentana all share that start and orientation.
Option Strict On

Imports System.Math

Namespace Geometria

    Public Structure Vertex3D
        Public Property X As Double
        Public Property Xstr As String
            Get
                ' The getter rounds to five decimals and formats with the invariant culture, so
                ' the decimal separator is always a dot.
                Return Math.Round(X, 5).ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(value As String)
                ' The setter parses with the invariant culture and multiplies the value by
                ' DefaultScale before storing it.
                X = Global.GlobalValues.DefaultValues.DefaultScale * Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
        Public Property Y As Double
        Public Property Ystr As String
            Get
                Return Math.Round(Y, 5).ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(value As String)
                Y = Global.GlobalValues.DefaultValues.DefaultScale * Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
        Public Property Z As Double
        Public Property Zstr As String
            Get
                Return Math.Round(Z, 5).ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(value As String)
                Z = Global.GlobalValues.DefaultValues.DefaultScale * Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
        Public Sub New(s As String)
            ' Expects "x, y, z" separated by commas; fewer than three parts throws
            ' IndexOutOfRangeException, and a part that does not parse throws FormatException.
            Dim vs As String() = s.Split(","c)
            ' Going through the string setters means each coordinate is multiplied by
            ' DefaultScale.
            Xstr = vs(0).Trim
            Ystr = vs(1).Trim
            Zstr = vs(2).Trim
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure
    Public Structure Vertex2D
        Public Property X As Double
        Public Property Xstr As String
            Get
                Return Math.Round(X, 5).ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(value As String)
                ' Unlike Vertex3D, the 2D setters apply no scale factor.
                X = Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
        Public Property Y As Double
        Public Property Ystr As String
            Get
                Return Math.Round(Y, 5).ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
            Set(value As String)
                Y = Double.Parse(value, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property
        Public Sub New(s As String)
            Dim vs As String() = s.Split(","c)
            Xstr = vs(0).Trim
            Ystr = vs(1).Trim
        End Sub
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
        ''' <summary>
        ''' Euclidean distance in the plane, e.g. (0,0) to (3,4) gives 5.
        ''' </summary>
        Public Function dist(v2 As Vertex2D) As Double
            Return Math.Sqrt(Math.Pow(Me.X - v2.X, 2) + Math.Pow(Me.Y - v2.Y, 2))
        End Function
    End Structure
    Public Structure vector
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Sub New(punto As Vertex3D)
            X = punto.X
            Y = punto.Y
            Z = punto.Z
        End Sub
        Public Sub New(x0 As Double, y0 As Double, z0 As Double)
            X = x0
            Y = y0
            Z = z0
        End Sub
        Public Sub New(punto1 As Vertex3D, punto2 As Vertex3D)
            X = punto2.X - punto1.X
            Y = punto2.Y - punto1.Y
            Z = punto2.Z - punto1.Z
        End Sub
        ''' <summary>
        ''' Uses only its arguments, not this instance, and gives the same result as the two-point
        ''' constructor: punto2 minus punto1.
        ''' </summary>
        Public Function crear(punto1 As Vertex3D, punto2 As Vertex3D) As vector
            crear.X = punto2.X - punto1.X
            crear.Y = punto2.Y - punto1.Y
            crear.Z = punto2.Z - punto1.Z
        End Function
        Public Function unitvector(vector As vector) As vector
            Dim vunit As vector = New vector(0, 0, 0)
            Dim modulo As Double
            modulo = Math.Sqrt(Math.Pow(vector.X, 2) + Math.Pow(vector.Y, 2) + Math.Pow(vector.Z, 2))
            ' A zero-length input leaves the result as the zero vector instead of dividing by
            ' zero.
            If modulo <> 0 Then
                vunit.X = vector.X / modulo
                vunit.Y = vector.Y / modulo
                vunit.Z = vector.Z / modulo
            End If
            Return (vunit)
        End Function
        Public Function topoint(vect As vector) As Vertex3D
            Dim punto As Vertex3D = New Vertex3D(vect.X, vect.Y, vect.Z)
            Return punto
        End Function
    End Structure
    Partial Public Class Convertir
        ''' <summary>
        ''' lista de vertices en 3d
        ''' </summary>
        ''' <remarks>La lista llega inalterada, y se modifica en la misma lista</remarks>
        Public ListaV As New List(Of Vertex3D)
        ''' <summary>
        ''' lista de vertices en 2d
        ''' </summary>
        Public Lista2D As New List(Of Vertex2D)

        ''' <summary>
        ''' Holds the 2D coordinates of the start vertex as they were before ai moved it to (0,0).
        ''' </summary>
        Public Origen2D As New Vertex2D


        ''' <summary>
        ''' pasa la lista de vertices a 2d, sirve para ventanas horizontales o verticales
        ''' </summary>
        ''' <param name="lv">lista de vertices 3d </param>
        Public Sub New(lv As List(Of Vertex3D))
            ' ListaV refers to the caller's list, so the in-place Reverse in ai changes that list;
            ' desplazar later replaces ListaV with a new list, so the caller sees any reversal but
            ' not the rotation.
            ListaV = lv
            cvb2(False)
        End Sub
        Public Sub New(lv As List(Of Vertex3D), base3d As Vertex3D)
            ListaV = lv
            ' Stores the base point here; cvb2(True) later overwrites it with origen3d minus this
            ' point, expressed in the plane axes.
            vectorVentana = base3d
            cvb2(True)
        End Sub
        ''' <summary>
        ''' desplaza una lista circularmente
        ''' </summary>
        Private Function desplazar(Of tipo)(punto As List(Of tipo), a As Integer) As List(Of tipo)
            Dim i As Integer
            Dim nuevalista As New List(Of tipo)
            Dim nuevosuno As Integer
            For i = 0 To punto.Count - 1
                nuevosuno = a
                If a > punto.Count - 1 Then nuevosuno -= punto.Count
                nuevalista.Add(punto(nuevosuno))
                a += 1
            Next
            Return nuevalista
        End Function

        ''' <summary>
        ''' calcula el producto vectorial de dos vectores
        ''' </summary>
        ''' <param name="vector1">primer vector</param>
        ''' <param name="vector2">segundo vector</param>
        Public Function prodvect(vector1 As vector, vector2 As vector) As vector
            Dim vprod As vector = New vector(0, 0, 0)
            ' Order matters: prodvect(b, a) gives the negated result of prodvect(a, b).
            vprod.X = vector1.Y * vector2.Z - vector1.Z * vector2.Y
            vprod.Y = vector1.Z * vector2.X - vector1.X * vector2.Z
            vprod.Z = vector1.X * vector2.Y - vector1.Y * vector2.X
            Return vprod
        End Function

        ''' <summary>
        ''' cambia un punto al sistema de ccordenadas absoluto
        ''' </summary>
        ''' <param name="punto">punto a cambiar de sistema</param>
        ''' <returns>punto en un sistema absoluto</returns>
        Public Function cambiosist(punto As Vertex3D) As Vertex3D
            'coordenadas mundiales
            Dim newx As New vector(1, 0, 0)
            Dim newy As New vector(0, 1, 0)
            Dim newz As New vector(0, 0, 1)
            ' With the world unit axes each dot product returns the matching coordinate, so the
            ' point comes back unchanged.
            Return cambiosist(punto, newx, newy, newz)
        End Function
        ''' <summary>
        ''' cambia un punto a otro sistema de coordenads
        ''' </summary>
        ''' <param name="punto">punto a cambiar</param>
        ''' <param name="x">vector x del nuevo sistema de coordenadas</param>
        ''' <param name="y">vector y del nuevo sistema de coordenadas</param>
        ''' <param name="z">vector z del nuevo sistema de coordenadas</param>
        Public Function cambiosist(punto As Vertex3D, x As vector, y As vector, z As vector) As Vertex3D
            cambiosist = New Vertex3D
            ' Each new coordinate is the dot product of the point with one axis, so the result
            ' equals the point's coordinates in that frame only when x, y and z are orthonormal.
            cambiosist.X = punto.X * x.X + punto.Y * x.Y + punto.Z * x.Z
            cambiosist.Y = punto.X * y.X + punto.Y * y.Y + punto.Z * y.Z
            cambiosist.Z = punto.X * z.X + punto.Y * z.Y + punto.Z * z.Z
        End Function
        ''' <summary>
        ''' cambia un punto a otro sistema de coordenadas en 2d
        ''' </summary>
        Public Function cambiosist2D(punto As Vertex3D, x As vector, y As vector, z As vector) As Vertex2D
            cambiosist2D = New Vertex2D
            ' Only the projections onto x and y are kept, dropping the component along the normal.
            cambiosist2D.X = punto.X * x.X + punto.Y * x.Y + punto.Z * x.Z
            cambiosist2D.Y = (punto.X * y.X + punto.Y * y.Y + punto.Z * y.Z)
        End Function

        Private Function PdVector(a As Vertex3D, b As Vertex3D, c As Vertex3D) As Double
            ' This is the Z component of (b - a) × (c - a): positive when a, b, c turn
            ' counterclockwise and zero when they are collinear; the 3D overload also reads only X
            ' and Y.
            Return (b.X - a.X) * (c.Y - a.Y) - (c.X - a.X) * (b.Y - a.Y)
        End Function
        Private Function PdVector(a As Vertex2D, b As Vertex2D, c As Vertex2D) As Double
            Return (b.X - a.X) * (c.Y - a.Y) - (c.X - a.X) * (b.Y - a.Y)
        End Function

        Private Sub cvb2(Optional lunos As Boolean = False)
            Dim vector1 As New vector(0, 0, 0)
            Dim vector3 As New vector(0, 0, 0)
            Dim vector4 As New vector(0, 0, 0)
            Dim vector5 As New vector(0, 0, 1)
            Dim vectoraux As New vector(0, 0, 0)
            Dim listal As New List(Of Vertex3D)
            ' vector1 becomes the unit vector of vectornormal's result and serves as the
            ' out-of-plane axis.
            vector1 = vector1.unitvector(vectornormal(ListaV))
            ' Z × n equals (-n.Y, n.X, 0), a horizontal in-plane axis; for n = (1,0,0) it is
            ' (0,1,0).
            vector3 = vector3.unitvector(prodvect(vector5, vector1))

            Dim plano As Boolean = True
            Dim zzz As Integer
            For zzz = 0 To ListaV.Count - 2
                ' The polygon counts as horizontal only when every consecutive pair of vertices
                ' differs in Z by at most 0.01.
                If Math.Abs(ListaV(zzz).Z - ListaV(zzz + 1).Z) > 0.01 Then plano = False
            Next
            If plano Then
                vector3 = New vector(1, 0, 0)
                vector4 = New vector(0, 1, 0)
                vector1 = New vector(0, 0, 1)
                tiltangle = 0
                ' A horizontal polygon gets fixed angles and the world X and Y axes, so its 2D
                ' points are just X and Y.
                azimuthangle = 180
                Dim i As Integer
                For i = 0 To ListaV.Count - 1
                    Lista2D.Add(New Vertex2D(ListaV(i).X, ListaV(i).Y))
                Next
                ai()

                If lunos Then
                    ' origen3d is set by ai, so this must run after ai; the offset is origen3d
                    ' minus the base point.
                    vectorVentana.X = origen3d.X - vectorVentana.X
                    vectorVentana.Y = origen3d.Y - vectorVentana.Y
                    vectorVentana.Z = origen3d.Z - vectorVentana.Z
                    vectorVentana = cambiosist(vectorVentana, vector3, vector4, vector1)
                End If
            Else
                vectoraux.X = vector1.X
                vectoraux.Y = vector1.Y
                vectoraux.Z = 0
                ' The normal's horizontal direction; if the normal is vertical this stays zero, so
                ' the Acos below gives 90.
                vectoraux = vectoraux.unitvector(vectoraux)


                ' Tilt in degrees from 0 to 180: a vertical wall with n.Z = 0 gives 90.
                tiltangle = Math.Acos(vector1.Z) * 180 / Math.PI
                azimuthangle = Math.Acos(vectoraux.Y) * 180 / Math.PI
                ' Acos alone only spans 0 to 180, so a negative X mirrors the angle, e.g. n =
                ' (-1,0,0) gives 270 and n = (1,0,0) gives 90.
                If vectoraux.X < 0 Then azimuthangle = 360 - azimuthangle

                ' n × vector3 completes the frame; for n = (1,0,0) and vector3 = (0,1,0) it is
                ' (0,0,1), so 2D X runs along world Y and 2D Y runs upward.
                vector4 = prodvect(vector1, vector3)
                Lista2D.Clear()
                Dim i As Integer
                For i = 0 To ListaV.Count - 1
                    Lista2D.Add(cambiosist2D(ListaV(i), vector3, vector4, vector1))
                Next
                ai()

                If lunos Then
                    vectorVentana.X = origen3d.X - vectorVentana.X
                    vectorVentana.Y = origen3d.Y - vectorVentana.Y
                    vectorVentana.Z = origen3d.Z - vectorVentana.Z
                    vectorVentana = cambiosist(vectorVentana, vector3, vector4, vector1)
                End If
            End If
        End Sub
        Public tiltangle As Double
        Public azimuthangle As Double
        Public vectorVentana As Vertex3D

        ''' <summary>
        ''' ajusta la posicion inicial de la ventana y da sentido de ser necedsaria
        ''' </summary>
        Private Sub ai()
            Dim i As Integer
            Dim f As Double
            Dim N0 As Integer = 0
            Dim aux As Vertex2D
            Dim Xorigen2d As Double = Lista2D(N0).X
            Dim Yorigen2d As Double = Lista2D(N0).Y
            For i = 1 To Lista2D.Count - 1
                ' Picks the lowest vertex, breaking ties by lowest X, after rounding to four
                ' decimals so near-equal values tie.
                If Math.Round(Lista2D(i).Y, 4) > Math.Round(Yorigen2d, 4) Then Continue For
                If Math.Round(Lista2D(i).Y, 4) = Math.Round(Yorigen2d, 4) Then
                    If Math.Round(Lista2D(i).X, 4) > Math.Round(Xorigen2d, 4) Then Continue For
                End If
                N0 = i
                Xorigen2d = Lista2D(i).X
                Yorigen2d = Lista2D(i).Y
            Next
            ' The neighbours wrap around at both ends of the list; with N0 = 0 index 1 is read, so
            ' at least two vertices are needed.
            If N0 = 0 Then
                f = PdVector(Lista2D(Lista2D.Count - 1), Lista2D(0), Lista2D(1))
            ElseIf N0 = Lista2D.Count - 1 Then
                f = PdVector(Lista2D(N0 - 1), Lista2D(N0), Lista2D(0))
            Else
                f = PdVector(Lista2D(N0 - 1), Lista2D(N0), Lista2D(N0 + 1))
            End If

            ' The lowest-left vertex is always a convex corner, so the sign of its turn gives the
            ' winding; e.g. (1,0),(1,1),(0,1),(0,0) picks N0 = 3 and f = 1, so the order is left
            ' as is.
            If f < 0 Then
                Lista2D.Reverse()
                ListaV.Reverse()
                ' After reversal the same vertex sits at the mirrored index, e.g. four vertices
                ' with N0 = 1 gives 2.
                N0 = (Lista2D.Count - N0 - 1)
            End If

            For i = 0 To Lista2D.Count - 1
                aux = Lista2D(i)
                ' Translates so the chosen vertex becomes (0,0); the square above becomes
                ' (0,0),(1,0),(1,1),(0,1) after the shift.
                aux.X -= Xorigen2d
                aux.Y -= Yorigen2d
                Lista2D(i) = aux
            Next
            Lista2D = desplazar(Of Vertex2D)(Lista2D, N0)
            ' Both lists are rotated by the same N0 so that each 2D vertex still matches its 3D
            ' vertex by index.
            ListaV = desplazar(Of Vertex3D)(ListaV, N0)
            Origen2D.X = Xorigen2d
            Origen2D.Y = Yorigen2d
            origen3d = ListaV(0)
        End Sub
        Public origen3d As Vertex3D

        ''' <summary>
        ''' calcula el perimetro de la ventana
        ''' </summary>
        ''' <returns>perimetro</returns>
        Public Function perim() As Double
            Dim ll As Integer = Lista2D.Count - 1
            ' Starts with the closing edge from the last vertex back to the first, then adds each
            ' remaining edge; a unit square gives 4, and a single vertex gives 0.
            Dim p As Double = Math.Sqrt(Math.Pow(Lista2D(0).X - Lista2D(ll).X, 2) + Math.Pow(Lista2D(0).Y - Lista2D(ll).Y, 2))
            Dim i As Integer
            For i = 1 To ll
                p += Math.Sqrt(Math.Pow(Lista2D(i).X - Lista2D(i - 1).X, 2) + Math.Pow(Lista2D(i).Y - Lista2D(i - 1).Y, 2))
            Next
            Return p
        End Function

    End Class

End Namespace
