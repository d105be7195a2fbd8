Option Strict On

Namespace Geometria

    Partial Public Class Convertir
        ''' <summary>
        ''' Normal of a planar polygon by Newell's method, so every vertex counts and not only the
        ''' first three. Vertices counter-clockwise seen from outside give an outward normal. Its
        ''' length is twice the area; cvb2 makes it a unit vector.
        ''' </summary>
        Public Function vectornormal(lista As List(Of Vertex3D)) As vector
            Dim normal As New vector(0, 0, 0)
            For i As Integer = 0 To lista.Count - 1
                Dim a As Vertex3D = lista(i)
                Dim b As Vertex3D = lista((i + 1) Mod lista.Count)
                normal.X += (a.Y - b.Y) * (a.Z + b.Z)
                normal.Y += (a.Z - b.Z) * (a.X + b.X)
                normal.Z += (a.X - b.X) * (a.Y + b.Y)
            Next
            Return normal
        End Function
    End Class

End Namespace
