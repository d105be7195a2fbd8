' Holds one building enclosure surface, given as 3D vertices, and turns it into comma-separated
' records for a simulation input file. calcular must run first: it passes Vertices to Convertir
' and stores the 2D outline, origin, rounded tilt and azimuth, and the perimeter for EXTERIOR
' surfaces. Area, poligonos and chequeanodos then work on Lista2D. chequeanodos removes
' near-coincident points from Lista2D in place, which changes what the other two return. ToString
' picks the record kind and construction name from Adyacente and tipo.
Imports System.Globalization

Imports ConversorEP_CTE1.Geometria
Namespace HeatTransfer
Public Class ThermalSurface

    'cerramiento
    Public Nombre, tipo, Construccion As String
    ' zona y zona cte
    Public Zona, ZonaCTE As String
    'adyacente o internivelo 

    Public Adyacente As String

    Public Vertices As List(Of Vertex3D) 'vertices en 3D

    'lista 2D 
    Public Lista2D As New List(Of Vertex2D)
    'tilt y azimuth
    Public tilt As Double
    Public azimuth As Double

    Public origen3D As Vertex3D 'punto origen 3D
    Public origen2d As Vertex2D
    ''' <summary>
    ''' Stays 0 unless calcular runs while Adyacente is EXTERIOR.
    ''' </summary>
    Public perimetro As Double = 0

    ''' <summary>
    ''' When True, a CV surface writes AUTOCALCULATE in ToString instead of its angles and origin.
    ''' </summary>
    Public esorigen As Boolean = False

    Public Sub calcular()

        Dim conv As New Convertir(Vertices)

        tilt = Math.Round(conv.tiltangle, 2)
        azimuth = Math.Round(conv.azimuthangle, 2)

        origen2d = conv.Origen2D


        origen3D = conv.origen3d
        Lista2D = conv.Lista2D
        Vertices = conv.ListaV
        ' For other adjacencies, perimetro keeps its previous value, which is 0 by default.
        If Adyacente = "EXTERIOR" Then
            perimetro = conv.perim()
        End If


    End Sub
    ''' <summary>
    ''' Shoelace formula over Lista2D: the copy is extended with the first two vertices so that each
    ''' vertex i adds X(i)*(Y(next)-Y(previous)) with wrap-around. For the square
    ''' (0,0),(1,0),(1,1),(0,1) the terms are 1, 1, 0 and 0, giving 2/2 = 1. The result is positive
    ''' for counter-clockwise order and negative for clockwise order; fewer than two vertices makes
    ''' reading vertex 1 fail.
    ''' </summary>
    Public Function Area() As Double
        Dim Lista As List(Of Vertex2D)
        Dim suma As Double
        'usar una lista temporal para no perder el valor de la lista 2d
        Lista = New List(Of Vertex2D)
        suma = 0
        For i = 0 To Lista2D.Count - 1
            Lista.Add(Lista2D(i))
        Next
        Lista.Add(Lista2D(0))
        Lista.Add(Lista2D(1))
        For i = 1 To Lista.Count - 2
            Dim k As Integer = i + 1
            Dim l As Integer = i - 1
            suma = suma + Lista(i).X * (Lista(k).Y - Lista(l).Y)
        Next

        Area = suma / 2
    End Function
    Public Overloads Function ToString(ByVal estandar As Boolean, ByVal ZP As Double) As String
        Dim Text As String = ""
        Dim Nombrecerramiento As String = "OPAQUE"
        Dim construct As String = Construccion
        ' Height of the origin above the reference level ZP; for example, Z 6.0 with ZP 3.0 gives
        ' 3.
        Dim Zmax As Double = origen3D.Z - ZP

        If estandar = True Then
            If Adyacente = "EXTERIOR" Or Adyacente = "ZONA COMUN" Then
                If tipo = "CV" Then
                    construct = "Cubierta-Exterior"
                ElseIf tipo = "SU" Then
                    construct = "Suelo-Exterior"
                Else
                    construct = "Fachada-Exterior"
                End If
            ElseIf Adyacente = "ADIABATICO" Then
                If tipo = "CV" Then
                    construct = "Cubierta-Interior"
                Else
                    construct = "Fachada-Interior"
                End If
            ElseIf tipo = "SU" Then
                construct = "Terreno"
            ElseIf Adyacente = ZonaCTE Then 'el adyacente de una zona del contorno que no sea zona comun
                construct = "Fachada-Exterior"
            Else
                construct = "Fachada"
            End If

        End If

        If Adyacente = "EXTERIOR" Or Adyacente = "ZONA COMUN" Then 'cerramiento exterior y zonas comunes
            If tipo = "CV" Then
                Text = "BUILDINGSURFACE:DETAILED," & Nombre & ","
            Else
                Text = "SHADING:BUILDING:DETAILED," & Nombre & ","
            End If
        ElseIf Adyacente = "ADIABATICO" Then 'para los interiores
            Text = "INTERNALMASS," & Nombre & ","
        ElseIf Adyacente = ZonaCTE Then ' zona del cte distinta 
            Text = "SHADING:ZONE:DETAILED," & Nombre & "," & Nombrecerramiento & "," & "SOMBRA" & ","
        Else 'caso de otra zona de edificio puede ser cv, su o fach
            Text = "SHADINGPROPERTY:REFLECTANCE," & Nombre & "," & Nombrecerramiento & "," & Adyacente & ","
        End If

        ' Every prefix above already ends in a comma, so this leaves one empty field before the
        ' construction name.
        Text = Text & "," & construct & ",A,"
        If tipo <> "CV" Then
            Text = Text & origen3D.Xstr.PadRight(7, " "c) & "," & origen3D.Ystr.PadRight(7, " "c) & "," & Zmax.ToString(CultureInfo.InvariantCulture).PadRight(7, " "c) & ","
        End If
        ' CV writes azimuth and tilt before the origin, while other types write the origin first.
        If tipo = "CV" Then
            If esorigen = True Then
                Text = Text & "AUTOCALCULATE,"
            Else
                Text = Text & azimuth.ToString(CultureInfo.InvariantCulture).PadRight(7, " "c) & "," & tilt.ToString(CultureInfo.InvariantCulture).PadRight(7, " "c) & ","
                Text = Text & origen3D.Xstr.PadRight(7, " "c) & "," & origen3D.Ystr.PadRight(7, " "c) & "," & Zmax.ToString(CultureInfo.InvariantCulture).PadRight(7, " "c) & ","
            End If
        Else
            Text = Text & azimuth.ToString(CultureInfo.InvariantCulture).PadRight(7, " "c) & "," & tilt.ToString(CultureInfo.InvariantCulture).PadRight(7, " "c) & ","
        End If

        ' SU records omit the 0 field and the name field.
        If tipo <> "SU" Then
            Text = Text & "0," & Nombre & ","
        End If
        Text = Text & construct & "," & construct & ",N,"

        Return Text
    End Function
    Public Function poligonos() As String
        Dim texto As String
        Dim i As Integer = 1
        texto = "BASESURFACEPOLYGON," & Nombre & ","

        For Each v In Lista2D
            texto = texto & i.ToString() & "," & v.Xstr & "," & v.Ystr & ","
            i += 1
        Next

        texto = texto & "N;"
        Return texto
    End Function
    ''' <summary>
    ''' Squared distances under 0.0001 mean points closer than 0.01. The indices of points that
    ''' coincide with their predecessor are removed, plus 0 when the last point meets the first.
    ''' Removal goes from the highest index down so that earlier removals do not shift later
    ''' indices. Returns False when fewer than three points remain; an empty Lista2D fails at the
    ''' closing check.
    ''' </summary>
    Public Function chequeanodos() As Boolean
        Dim Vacier As New List(Of Integer) 'todas las posiciones con valor cero
        Dim dist As Double

        'distancias 
        For i = 1 To Lista2D.Count - 1
            dist = (Lista2D(i).X - Lista2D(i - 1).X) ^ 2 + (Lista2D(i).Y - Lista2D(i - 1).Y) ^ 2
            If dist < 0.0001 Then
                Vacier.Add(i)
            End If
        Next
        'último con el primero 
        dist = (Lista2D(Lista2D.Count - 1).X - Lista2D(0).X) ^ 2 + (Lista2D(Lista2D.Count - 1).Y - Lista2D(0).Y) ^ 2
        If dist < 0.0001 Then
            Vacier.Add(0)
        End If
        'invertir la lista porque debemos eliminar primero los últimos vacios
        Vacier.Sort()
        Vacier.Reverse()
        For j = 0 To Vacier.Count - 1
            Lista2D.RemoveAt(Vacier(j))
        Next
        If Lista2D.Count < 3 Then 'añadido
            Return False
        End If
        Return True
    End Function
End Class
End Namespace
