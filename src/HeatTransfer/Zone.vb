' Models one zone as a 2D outline shifted by an origin, a running floor area and usage settings,
' and renders them as text. The constructor passes the outline to actualizazona, which can be
' called again to replace it without touching Area, while SumaArea grows Area by further amounts.
' ToString, poligonoszona and calculaArea read the state those calls leave behind. ToString turns
' the usage enum into strings through three lookup tables indexed by the enum's integer value.
' altura, volumen, renh, pilares and the three power figures are never set here, so callers assign
' them before ToString.
Namespace HeatTransfer


    ''' <summary>
    ''' Holds one zone's outline, sizes and usage settings, and writes them out as text blocks.
    ''' </summary>
    Public Class Zone
        Public Nombre As String
        ''' <summary>
        ''' Each value is used directly as a position in the three 34-entry lookup tables below, so
        ''' values must stay within 0 to 33 or the lookups throw IndexOutOfRangeException. Positions
        ''' 0, 14 and 28 hold empty strings, and no member uses them.
        ''' </summary>
        Public Enum intens
            residencial = 13        ' residencial
            Nresidencial = 27       ' no residencial

            baja8 = 1
            media8 = 2
            alta8 = 3
            baja12 = 4
            media12 = 5
            alta12 = 6
            baja16 = 7
            media16 = 8
            alta16 = 9
            baja24 = 10
            media24 = 11
            alta24 = 12
            estanqueidad1 = 29
            estanqueidad2 = 30
            estanqueidad3 = 31
            estanqueidad4 = 32
            estanqueidad5 = 33
            ' nresidencial
            Nbaja8 = 15
            Nmedia8 = 16
            Nalta8 = 17
            Nbaja12 = 18
            Nmedia12 = 19
            Nalta12 = 20
            Nbaja16 = 21
            Nmedia16 = 22
            Nalta16 = 23
            Nbaja24 = 24
            Nmedia24 = 25
            Nalta24 = 26

        End Enum
        ''' <summary>
        ''' Holds copies already offset by the origin. calculaArea needs at least two of them, and
        ''' poligonoszona treats the list as a closed ring.
        ''' </summary>
        Public Lista2D As List(Of Geometria.Vertex2D)
        ''' <summary>
        ''' Replaced on every actualizazona call, whereas Area starts at the same value and only
        ''' grows through SumaArea.
        ''' </summary>
        Public areapoligono As Double
        Public Origen As Geometria.Vertex3D
        Public Area As Double
        Public altura As Double
        Public volumen As Double
        Public retranqueo As Double
        Public multiplicador As Integer
        Public bloque As String
        Public ZoneName As String
        Public intensidad As intens
        Public renh As Double
        Public pilares As Integer
        Public higro As Integer
        Public Power As Double
        Public VeeiObj As Double
        Public VeeiRef As Double
        ''' <summary>
        ''' A zone from its first floor: the outline in a list of its own, and the usage settings at
        ''' the form's defaults (row 1 is the plain residential use).
        ''' </summary>
        Public Sub New(ByVal nom As String, ByVal alt As Double, ByVal ori2d As Geometria.Vertex2D, ByVal vert As List(Of Geometria.Vertex2D), ByVal a As Double, ByVal orig As Geometria.Vertex3D)
            Nombre = nom
            ' Must exist before actualizazona runs, because that method clears and refills the
            ' list but never creates it.
            Lista2D = New List(Of Geometria.Vertex2D)
            actualizazona(alt, ori2d, vert, a, orig)
            Area = a
            bloque = ""
            ZoneName = ""
            retranqueo = 1.5
            multiplicador = 1
            higro = 3
            ' The integer 1 converts to the member baja8, which reads position 1 of each lookup
            ' table.
            intensidad = 1
        End Sub
        ''' <summary>
        ''' Offsets each vertex by ori2d, so origin (10, 5) and vertex (2, 3) give (12, 8). New
        ''' vertices are built, so later changes to the caller's vertices do not reach Lista2D.
        ''' </summary>
        Public Sub actualizazona(ByVal alt As Double, ByVal ori2d As Geometria.Vertex2D, ByVal vert As List(Of Geometria.Vertex2D), ByVal a As Double, ByVal orig As Geometria.Vertex3D)
            areapoligono = a
            Origen = orig
            Me.Lista2D.Clear()
            For i As Integer = 0 To vert.Count - 1
                Me.Lista2D.Add(New Geometria.Vertex2D(ori2d.X + vert(i).X, ori2d.Y + vert(i).Y))
            Next
        End Sub
        Public Sub SumaArea(ByVal a As Double)
            Area += a
        End Sub
        Public Overrides Function ToString() As String
            Dim cadena As String
            Dim iluminanciastr As String
            Dim multiplicadorstr As String
            Dim renhstr As String
            Dim higrostr As String
            Dim pilaresstr As String
            Dim flexibletxt As String
            Dim solartxt As String
            Dim iluminanciaiicstr As String

            iluminanciastr = Iluminancia(intensidad)
            iluminanciaiicstr = IluminanciaIIC(intensidad)
            multiplicadorstr = multiplicador.ToString
            flexibletxt = ""
            pilaresstr = pilares.ToString
            ' F2 fixes two decimals in the current culture, and the Replace turns a comma decimal
            ' mark into a dot, so 0.5 prints as 0.50 under any regional settings.
            renhstr = renh.ToString("F2").Replace(",", ".")
            solartxt = ""
            higrostr = higro.ToString
            cadena = "!-" & Me.Nombre & vbCrLf
            ' The height uses general formatting, so its decimals vary: 3 prints as 3 and 2.75 as
            ' 2.75, with a comma turned into a dot.
            cadena = cadena & "  " & Me.altura.ToString.Replace(",", ".") & ", !- Altura" & vbCrLf
            cadena = cadena & "GlobalGeometryRules," & vbCrLf
            cadena = cadena & "    " & Me.Nombre & "," & vbCrLf
            cadena = cadena & "    " & "Paletizada," & vbCrLf
            cadena = cadena & "  " & TipoMeter(Me.intensidad) & "," & vbCrLf
            ' The second lookup is written twice, and pilares ends this group with a semicolon
            ' rather than a comma.
            cadena = cadena & "    About," & vbCrLf &
                "      " & iluminanciastr & "," & vbCrLf &
                "      " & iluminanciaiicstr & "," & vbCrLf &
                "      " & iluminanciaiicstr & "," & vbCrLf &
                "      " & multiplicadorstr & "," & vbCrLf &
                "      " & flexibletxt & "," & vbCrLf &
                "      " & pilaresstr & ";" & vbCrLf
            ' Rounded to two decimals and formatted invariantly, so an area of 12.3456 prints as
            ' 12.35 with a dot on any machine.
            cadena = cadena & "    Area," & vbCrLf & "      " & Math.Round(Me.Area, 2).ToString(Globalization.CultureInfo.InvariantCulture) & "," & vbCrLf &
                "    Volumen," & vbCrLf & "      " & Math.Round(Me.volumen, 2).ToString(Globalization.CultureInfo.InvariantCulture) & ";" & vbCrLf & vbCrLf
            ' solartxt is empty, so this group opens with a bare comma. The power figures use
            ' fixed two-decimal invariant formatting, so 0 prints as 0.00.
            cadena = cadena & "    " & solartxt & "," & vbCrLf &
                "    " & higrostr & ";" & vbCrLf & vbCrLf &
                vbTab & "Power," & vbCrLf & vbTab & "  " & Me.Power.ToString("F2", Globalization.CultureInfo.InvariantCulture) & ";" & vbCrLf & vbCrLf &
                vbTab & "VeeiObj," & vbCrLf & vbTab & "  " & Me.VeeiObj.ToString("F2", Globalization.CultureInfo.InvariantCulture) & ";" & vbCrLf & vbCrLf &
                vbTab & "VeeiRef," & vbCrLf & vbTab & "  " & Me.VeeiRef.ToString("F2", Globalization.CultureInfo.InvariantCulture) & ";" & vbCrLf & vbCrLf

            If iluminanciastr <> "estanqueidad" & vbTab & "estanqueidad" Then
                cadena = cadena & "ZoneProperty:UserViewFactors: BySurfaceName," & vbCrLf & vbTab & "Iluminancia," & vbCrLf & vbTab & "  " & renhstr & vbCrLf
            End If
            cadena = cadena & "    " & ";" & vbCrLf & vbCrLf

            Return cadena
        End Function
        Public Function poligonoszona() As String
            Dim cadena As String
            Dim i As Integer = 1
            cadena = "!-" & Me.Nombre & vbCrLf
            For j As Integer = 0 To Lista2D.Count - 1
                Dim k As Integer = j + 1
                ' The last vertex is paired with the first, so the outline is treated as closed.
                If k = Lista2D.Count Then
                    k = 0
                End If

                ' A vertex whose dist to the next is under 0.05 is dropped, keeping the later one.
                ' i only counts written vertices, so if the second and third vertices are 0.01
                ' apart, the output is numbered 1 to 3 and omits the second.
                If Lista2D(k).dist(Lista2D(j)) < 0.05 Then Continue For
                cadena += "\" & i.ToString & vbTab & "Coordenates" & vbCrLf & vbTab & "\X=" & Lista2D(j).Xstr & vbTab & "Y=" & Lista2D(j).Ystr & vbCrLf
                i += 1
            Next
            cadena += "!- -------------------------------------------------" & vbCrLf
            Return cadena
        End Function
        ''' <summary>
        ''' Returns the signed shoelace area, positive for counterclockwise vertices and negative
        ''' for clockwise. The local Area hides the field, which stays unchanged.
        ''' </summary>
        Public Function calculaArea() As Double
            Dim Area As Double
            Dim lista As List(Of Geometria.Vertex2D)
            lista = New List(Of Geometria.Vertex2D)
            Area = 0.0
            For i As Integer = 0 To Me.Lista2D.Count - 1
                lista.Add(Lista2D(i))
            Next
            ' Appending the first two vertices gives every original vertex, the first included,
            ' neighbours at i-1 and i+1. With fewer than two vertices, Lista2D(1) throws.
            lista.Add(Me.Lista2D(0))
            lista.Add(Me.Lista2D(1))
            ' For the square (0,0), (1,0), (1,1), (0,1), the terms are 1*(1-0), 1*(1-0), 0 and 0,
            ' so the sum is 2 and the result is 1.
            For i As Integer = 1 To lista.Count - 2
                Dim ip1 As Integer = i + 1
                Dim im1 As Integer = i - 1
                Area += lista(i).X * (lista(ip1).Y - lista(im1).Y)

            Next
            Return Area / 2
        End Function
        ' ----------------------------------------
        ' Definición de los tipos de intensidad de uso
        ' ----------------------------------------
        Private Function Iluminancia(ByVal a As intens) As String
            ' Position n is returned for enum value n, so inserting or moving an entry changes the
            ' string for every later member.
            Dim diccionario() As String = {"", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad", "", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad"}
            Return diccionario(a)

        End Function
        ''' <summary>
        ''' Same layout as Iluminancia. Apart from the empty positions, only positions 29 to 33, the
        ''' estanqueidad members, hold the same string in both tables.
        ''' </summary>
        Private Function IluminanciaIIC(ByVal a As intens) As String
            Dim diccionario() As String = {"", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "Iluminancia", "Iluminancia",
                                          "Iluminancia", "", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad"}
            Return diccionario(a)

        End Function

        ''' <summary>
        ''' A change to the enum values has to be mirrored in this table and the two above, which
        ''' share its 34-position layout.
        ''' </summary>
        Private Function TipoMeter(ByVal a As intens) As String
            Dim TipoMeterTxt() As String = {"", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "TotalBuildingArea", "TotalBuildingArea",
                                          "TotalBuildingArea", "", "estanqueidad",
                                          "estanqueidad", "estanqueidad", "estanqueidad",
                                          "estanqueidad"}
            Return TipoMeterTxt(a)

        End Function
    End Class
End Namespace
