' Reads a building model held in one text string and builds the in-memory thermal model: surfaces,
' windows, zones, storeys, shadows, materials, constructions and glazing. It then writes that
' model out as text blocks. generarCerramientos must run first, since it fills Listaht, the site
' angle and the coordinates. generarVentanas and GenerarZonas look up those surfaces.
' alturayvolumen writes into the zones that GenerarZonas keys as "'_Zona" plus an id, and
' renovacionmedia then averages over those zones. Renombrar, CTEenvolvente and cerramientosacadena
' all share the same ThermalSurface and ventana objects and change their names in place, and
' provincia relies on the latitud, longitud and altitud read earlier.
Imports ConversorEP_CTE1.Geometria
Namespace HeatTransfer
''' <summary>
''' Keeps the whole parsed model in public collections and fields, so the order of calls decides
''' what each method finds.
''' </summary>
Public Class Listado
    ''' <summary>
    ''' Surfaces keyed by the name they were read with. Renombrar later changes Nombre but never the
    ''' key, so windows still find their base through the old name.
    ''' </summary>
    Public Listaht As Dictionary(Of String, ThermalSurface)
    Public Listavent As Dictionary(Of String, ventana)
    Public listaZonas As Dictionary(Of String, Zone)
    ''' <summary>
    ''' Storeys keyed by floor height. Zones and surfaces are matched to a storey by exact Double
    ''' equality with this key.
    ''' </summary>
    Public listaplantas As Dictionary(Of Double, planta)
    Public listasombras As List(Of sombra)
    Public ListaMateriales As List(Of material)
    Public ListaConstrucciones As List(Of construccion)
    Public ListaVidrios As List(Of vidrio)
    Public norte As Double
    Public latitud As Double
    Public longitud As Double
    Public altitud As Double
    Public localidad As String
    Public zonaclim As String 'nueva propiedad para CTE
    Public ispeninsular As String 'nueva propiedad para CTE
    Public renmedia As Double
    ''' <summary>
    ''' Set by generarVentanas even when no window is kept.
    ''' </summary>
    Public ventanasgeneradas As Boolean 'bandera para indicar si se han generado ya las ventanas
    ''' <summary>
    ''' Guards cerramientosacadena, so materials and constructions are parsed only once per
    ''' instance.
    ''' </summary>
    Public generados As Boolean   'bandera para indicar si se han generado ya las construcciones
    ''' <summary>
    ''' Concatenated shadow text. An empty value makes GenerarSombras parse again.
    ''' </summary>
    Public listasombrasgen As String  'cadena con la lista de sombras (tambien es bandera)

    ''' <summary>
    ''' Creates every collection empty, so the generate methods can add to them without null checks.
    ''' </summary>
    Sub New()
        Listaht = New Dictionary(Of String, ThermalSurface)
        Listavent = New Dictionary(Of String, ventana)
        listaZonas = New Dictionary(Of String, Zone)
        listaplantas = New Dictionary(Of Double, planta)
        listasombras = New List(Of sombra)
        ListaMateriales = New List(Of material)
        ListaConstrucciones = New List(Of construccion)
        ListaVidrios = New List(Of vidrio)
        ventanasgeneradas = False
        generados = False
        listasombrasgen = ""

    End Sub

    ''' <summary>
    ''' Sets renmedia to the volume-weighted mean of the zone air changes. For example, renh 1 over
    ''' 100 m3 and renh 2 over 300 m3 give (100 + 600) / 400 = 1.75. With no zones, or a total
    ''' volume of zero, the Double division yields NaN. Any tipo other than "INDIVIDUAL", compared
    ''' case-sensitively, copies the mean into every zone.
    ''' </summary>
    Public Sub renovacionmedia(ByVal tipo As String)

        Dim sumaea As Double = 0.0
        Dim sumav As Double = 0.0
        For Each Z As Zone In listaZonas.Values
            sumaea = sumaea + Z.renh * Z.volumen
            sumav = sumav + Z.volumen
        Next
        renmedia = sumaea / sumav

        If tipo <> "INDIVIDUAL" Then 'si no es individual se establece la renovacion media de la zona a todas las zonas
            For Each Z As Zone In listaZonas.Values
                Z.renh = renmedia
            Next
        End If

    End Sub

    ''' <summary>
    ''' Parses surfaces in two passes over the same text. The first pass only gathers partner names,
    ''' north angle and location, so that the second pass already knows every zone-facing pair
    ''' before it decides which surfaces to keep.
    ''' </summary>
    Public Sub generarCerramientos(ByVal strfichero As String)

        Dim st As IO.TextReader = New IO.StringReader(strfichero)
        Dim linea As String = ""
        Dim linea0 As String
        Dim separador() As String
        Dim ancho As Integer
        Dim vert As Vertex3D

        Dim elemento As ThermalSurface
        Dim listavertices As List(Of Vertex3D)
        ' techos and nomtechos are parallel lists. nomtechos(k) is the zone that the surface named
        ' in techos(k) should report as its adjacency.
        Dim techos As New List(Of String)
        Dim nomtechos As New List(Of String)
        ' Removes a quoted segment starting with '_ and its trailing comma from the construction
        ' field. The .* is greedy, so it runs to the last matching quote-comma.
        Dim r As New Text.RegularExpressions.Regex("('_.*') ?,")
        ' First pass. Only exterior-typed records facing a zone are registered here, and the
        ' partner name is taken from field 6.
        While (st.Peek <> -1)
            linea0 = st.ReadLine.Trim
            If linea0.ToLower.StartsWith("cerramiento") OrElse linea0.ToLower.StartsWith("puerta") Then
                linea = linea0
                ' A record continues until a line ending in ";". The body runs at least once, so
                ' the header line is always joined with at least one more line. A record left
                ' without a terminator makes ReadLine return Nothing at the end of the text, and
                ' Trim then throws.
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0
                Loop Until linea0.EndsWith(";")

                separador = linea.Split(",")
                If separador(2).Trim.ToLower <> "exterior" Then
                    Continue While
                End If
                If separador(5).Trim.ToLower.StartsWith("zona") OrElse separador(5).Trim.ToLower.StartsWith("'_zona") Then
                    techos.Add(separador(6).Trim) 'guardo en una lista los cerramientos orientados a zona de estudio, porque pueden ser caras interiores de algun forjado
                    nomtechos.Add("'_Zona" & separador(4).Trim)
                End If
            ElseIf linea0.ToLower.StartsWith("angulo") Then
                linea = linea0
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0
                Loop Until linea0.EndsWith(";")

                separador = linea.Split(",")
                ' Field 2 of the angulo record is the north angle. It is parsed with the invariant
                ' culture so that "." is always the decimal separator.
                norte = Double.Parse(separador(2).Trim, Globalization.CultureInfo.InvariantCulture)

            ElseIf linea0.ToLower.StartsWith("localizacion") Then
                linea = linea0
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0
                Loop Until linea0.EndsWith(";")

                ' Removes doubled quotes before splitting, so that quoted text cannot shift the
                ' comma positions of latitude (2), longitude (3) and altitude (5).
                linea = linea.Replace("''", "")

                separador = linea.Split(",")
                latitud = Double.Parse(separador(2).Trim, Globalization.CultureInfo.InvariantCulture)
                longitud = Double.Parse(separador(3).Trim, Globalization.CultureInfo.InvariantCulture)
                altitud = Double.Parse(separador(5).Trim, Globalization.CultureInfo.InvariantCulture)
            End If
        End While

        st.Close()
        ' Second pass over a fresh reader, since the first reader has reached the end of the text.
        st = New IO.StringReader(strfichero)
        While (st.Peek <> -1)
            linea0 = st.ReadLine.Trim
            If linea0.ToLower.StartsWith("cerramiento") OrElse linea0.ToLower.StartsWith("puerta") Then

                linea = linea0
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0

                Loop Until linea0.EndsWith(";")

                separador = linea.Split(",")

                elemento = New ThermalSurface
                elemento.Nombre = separador(1).Trim
                elemento.tipo = separador(2).Trim.ToLower
                ' Doors are dropped here, after the split, so they never reach Listaht.
                If elemento.tipo = "puerta" Then
                    Continue While
                End If
                ' The construction name keeps the DB form. Only "base_" is removed, "interior"
                ' becomes "int" and the regex segment is stripped. cerramientosacadena later swaps
                ' it for the CTE name.
                elemento.Construccion = r.Replace(separador(3).Trim.Replace("base_", "").Replace("interior", "int"), "")
                elemento.Zona = "'_Zona" & separador(4).Trim
                ' A surface facing a zone is either the first of a pair, or one whose partner
                ' registered it.
                If separador(5).Trim.ToLower.StartsWith("zona") OrElse separador(5).Trim.ToLower.StartsWith("'_zona") Then
                    ' First of a pair. Its partner's name is recorded with this zone, and this
                    ' surface is discarded. Only the partner, met later or already listed by the
                    ' first pass, is kept, and it reports this zone as its neighbour.
                    If Not techos.Contains(elemento.Nombre) AndAlso elemento.Nombre <> separador(6).Trim Then
                        techos.Add(separador(6).Trim) 'guardo en una lista los cerramientos orientados a zona de estudio, porque pueden ser caras interiores de algun forjado
                        nomtechos.Add(elemento.Zona)

                        elemento = Nothing
                        Continue While
                    Else
                        ' A surface listing itself as its own partner is adjacent to its own zone.
                        If elemento.Nombre = separador(6).Trim Then
                            elemento.Adyacente = elemento.Zona
                        Else
                            ' IndexOf returns the first registration, so if a name was registered
                            ' twice the earlier zone wins.
                            elemento.Adyacente = nomtechos(techos.IndexOf(elemento.Nombre))
                        End If
                    End If
                Else
                    ' Any other adjacency is lowercased, which is what the Select Case in
                    ' Renombrar compares against.
                    elemento.Adyacente = separador(5).Trim.ToLower
                End If

                ' Field 10 is the vertex count. Coordinates follow from field 11 in x, y, z
                ' triplets.
                ancho = separador(10)
                listavertices = New List(Of Vertex3D)
                Dim n As Integer
                ' Reads all vertices but the last. After the loop n equals ancho - 1, so n1 points
                ' at the last triplet. For ancho = 4 the loop reads fields 11-19 and the last
                ' vertex comes from 20-22.
                For n = 0 To ancho - 2
                    Dim i As Integer = 11 + n * 3
                    vert = New Vertex3D
                    vert.Xstr = separador(i)
                    vert.Ystr = separador(i + 1)
                    vert.Zstr = separador(i + 2)
                    ' DefaultOffset is only raised here, never lowered. It ends up as the highest
                    ' floor vertex Z seen so far, and GenerarZonas uses it as the top of the
                    ' highest storey.
                    If elemento.tipo = "suelo" Then
                        If vert.Z > GlobalValues.DefaultValues.DefaultOffset Then
                            GlobalValues.DefaultValues.DefaultOffset = vert.Z
                        End If
                    End If
                    listavertices.Add(vert)
                Next
                Dim n1 As Integer = 11 + n * 3
                vert = New Vertex3D
                vert.Xstr = separador(n1)
                vert.Ystr = separador(n1 + 1)
                ' The last z value carries the record's closing ")", which is removed before it is
                ' converted.
                vert.Zstr = separador(n1 + 2).Replace(")", "")
                If elemento.tipo = "suelo" Then
                    If vert.Z > GlobalValues.DefaultValues.DefaultOffset Then
                        GlobalValues.DefaultValues.DefaultOffset = vert.Z
                    End If
                End If
                listavertices.Add(vert)
                elemento.Vertices = listavertices
                vert = Nothing
                listavertices = Nothing
                separador = Nothing
                elemento.calcular()
                ' Surfaces that fail chequeanodos are not stored. A second stored surface with the
                ' same name makes Dictionary.Add throw.
                If elemento.chequeanodos Then
                    Listaht.Add(elemento.Nombre, elemento)
                End If
                elemento = Nothing
            End If

        End While
        st.Close()
    End Sub

    ''' <summary>
    ''' Windows and skylights are parsed with the same vertex layout as surfaces. Field 3 is the
    ''' glazing DB name and field 4 the name of the base surface.
    ''' </summary>
    Public Sub generarVentanas(ByVal strfichero As String)

        Dim st As IO.TextReader = New IO.StringReader(strfichero)
        Dim separador() As String
        Dim ancho As Integer

        Dim vert As Vertex3D

        Dim linea As String = ""
        Dim linea0 As String
        While (st.Peek <> -1)
            linea0 = st.ReadLine.Trim
            If linea0.ToLower.StartsWith("hueco") OrElse linea0.ToLower.StartsWith("lucernario") Then
                linea = linea0
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0
                Loop Until linea0.EndsWith(";")
                separador = linea.Split(",")
                ' Records whose field 2 is "tubo" are skipped before any object is built.
                If separador(2).Trim.ToLower = "tubo" Then
                    Continue While
                End If
                Dim elemento As New ventana
                elemento.Nombre = separador(1).Trim
                elemento.Base = separador(4).Trim
                elemento.material = separador(3).Trim

                ' The last vertex comes from n1 after the loop, as in generarCerramientos. Here no
                ' floor-height tracking is done.
                ancho = separador(10)
                Dim listavertices As New List(Of Vertex3D)
                Dim n As Integer
                For n = 0 To ancho - 2
                    Dim i As Integer = 11 + n * 3
                    vert = New Vertex3D
                    vert.Xstr = separador(i)
                    vert.Ystr = separador(i + 1)
                    vert.Zstr = separador(i + 2)
                    listavertices.Add(vert)
                Next
                Dim n1 As Integer = 11 + n * 3
                vert = New Vertex3D
                vert.Xstr = separador(n1)
                vert.Ystr = separador(n1 + 1)
                vert.Zstr = separador(n1 + 2).Replace(")", "")
                listavertices.Add(vert)
                elemento.Vertices = listavertices
                vert = Nothing
                listavertices = Nothing
                separador = Nothing
                ' A window is kept only if its base surface is in Listaht, so generarCerramientos
                ' must have run first. The window is placed relative to that surface's origin.
                If Listaht.ContainsKey(elemento.Base) Then
                    elemento.calcular(Listaht(elemento.Base).origen3D)
                    Listavent.Add(elemento.Nombre, elemento)
                End If
                elemento = Nothing
            End If
        End While
        ventanasgeneradas = True

    End Sub

    ''' <summary>
    ''' Builds fresh zone and storey dictionaries from the floor surfaces and then replaces the old
    ''' ones, so zone data set earlier, such as volume or air changes, is lost.
    ''' </summary>
    Public Sub GenerarZonas()

        Dim newlistazonas As Dictionary(Of String, Zone) = New Dictionary(Of String, Zone)

        Dim newlistaplantas As Dictionary(Of Double, planta) = New Dictionary(Of Double, planta)

        Dim zonaguardo As Zone
        ' Heights of the floors that seeded a zone. Floors handled in the Else branch do not add
        ' heights, even when they become the zone's reference polygon.
        Dim listacotas As List(Of Double) = New List(Of Double)
        For Each HT As KeyValuePair(Of String, ThermalSurface) In Listaht
            ' Only "suelo" surfaces create or update zones. A zone without a floor never appears.
            If HT.Value.tipo = "suelo" Then
                If Not newlistazonas.ContainsKey(HT.Value.Zona) Then
                    ' The first floor met for a zone becomes its origin and seeds its polygon,
                    ' area and height.
                    HT.Value.esorigen = True
                    zonaguardo = New Zone(HT.Value.Zona, HT.Value.origen3D.Z, HT.Value.origen2d, HT.Value.Lista2D, HT.Value.Area(), HT.Value.origen3D)

                    newlistazonas.Add(HT.Value.Zona, zonaguardo)
                    If Not listacotas.Contains(HT.Value.origen3D.Z) Then
                        listacotas.Add(HT.Value.origen3D.Z)
                    End If
                Else

                    Dim a As Double = HT.Value.Area()
                    ' A larger later floor becomes the zone's reference polygon. Every later
                    ' floor's area is added through SumaArea either way.
                    If a > newlistazonas(HT.Value.Zona).areapoligono Then
                        newlistazonas(HT.Value.Zona).actualizazona(HT.Value.origen3D.Z, HT.Value.origen2d, HT.Value.Lista2D, a, HT.Value.origen3D)
                    End If
                    newlistazonas(HT.Value.Zona).SumaArea(a)
                End If
            End If
        Next

        ' After sorting, each storey's height is the gap to the next floor height. For heights 0,
        ' 3 and 6 with DefaultOffset 9, the storeys get 3, 3 and 3.
        listacotas.Sort()
        Dim i As Integer
        If listacotas.Count > 1 Then
            For i = 0 To listacotas.Count - 2
                Dim nuevaplanta As planta = New planta(listacotas(i), i, listacotas(i + 1) - listacotas(i))

                newlistaplantas.Add(listacotas(i), nuevaplanta)
            Next

            'ultima planta
            Dim nuevaplanta0 As planta = New planta(listacotas(listacotas.Count - 1), listacotas.Count - 1, GlobalValues.DefaultValues.DefaultOffset - listacotas(i))

            ' Top storey. After the For loop i equals Count - 1, so its height is DefaultOffset
            ' minus the highest floor height.
            newlistaplantas.Add(listacotas(listacotas.Count - 1), nuevaplanta0)
        ElseIf listacotas.Count = 1 Then
            'ultima planta
            Dim nuevaplanta0 As planta = New planta(listacotas(listacotas.Count - 1), listacotas.Count - 1, GlobalValues.DefaultValues.DefaultOffset)

            ' A single floor height gets DefaultOffset itself as its height.
            newlistaplantas.Add(listacotas(listacotas.Count - 1), nuevaplanta0)
        Else
            ' With no floors a message box is shown, and both dictionaries still end up empty.
            MsgBox("no hay suelos")
        End If

        listaZonas = newlistazonas
        listaplantas = newlistaplantas

    End Sub

    ''' <summary>
    ''' Parses "obstaculo" and "sombra" records once and caches their text. Later calls return the
    ''' cached string without reading strfichero.
    ''' </summary>
    Public Function GenerarSombras(ByVal strfichero As String) As String

        If Me.listasombrasgen = "" Then

            Dim separador() As String
            Dim ancho As Integer
            Dim vert As Vertex3D
            Dim contsombra As Integer
            Dim listavertices As List(Of Vertex3D)
            Dim lecturadevertices As sombra
            Dim st As IO.TextReader = New IO.StringReader(strfichero)
            Dim linea As String = ""
            Dim linea0 As String
            Dim cadgen As String
            contsombra = 0

            While (st.Peek <> -1)
                linea0 = st.ReadLine.Trim
                If linea0.ToLower.StartsWith("obstaculo") OrElse linea0.ToLower.StartsWith("sombra") Then
                    linea = linea0
                    Do
                        linea0 = st.ReadLine.Trim
                        linea = linea & linea0

                    Loop Until linea0.EndsWith(";")
                    linea = linea.Replace("''", "") 'dentro de la linea pueden aparecer los delimitadores '';  que sino pasaria al if 2 lineas mas arriba
                    separador = linea.Split(",")

                    lecturadevertices = New sombra()
                    contsombra = contsombra + 1
                    ' Names run sombra01, sombra02 and so on. From 100 on the "00" format simply
                    ' prints all digits.
                    lecturadevertices.Nombre = "sombra" + contsombra.ToString("00")
                    ' Field 3 is the vertex count. Unlike surfaces, every triplet is read inside
                    ' the loop from field 4 on, and no ")" is removed.
                    ancho = separador(3).Trim
                    listavertices = New List(Of Vertex3D)
                    Dim n As Integer

                    For n = 0 To ancho - 1
                        Dim i As Integer = 4 + n * 3
                        vert = New Vertex3D
                        vert.Xstr = separador(i)
                        vert.Ystr = separador(i + 1)
                        vert.Zstr = separador(i + 2)
                        listavertices.Add(vert)
                    Next
                    lecturadevertices.lista = listavertices
                    vert = Nothing
                    listavertices = Nothing
                    separador = Nothing
                    listasombras.Add(lecturadevertices)
                    lecturadevertices = Nothing

                End If
            End While
            st.Close()
            cadgen = ""
            For Each somb In listasombras
                cadgen = cadgen & somb.ToString
            Next
            ' If no shadow was found, the cache stays empty and the next call parses again.
            ' listasombras is not cleared between calls.
            Me.listasombrasgen = cadgen

            Return cadgen
        Else
            Return Me.listasombrasgen
        End If

    End Function

    ''' <summary>
    ''' Writes the envelope in groups: each storey, then its zones, then each zone's surfaces, then
    ''' those surfaces' windows. A zone whose origin height matches no storey key is left out,
    ''' together with its surfaces and windows.
    ''' </summary>
    Public Function CTEenvolvente(ByVal cerramientos_estandar As Boolean) As String

        Dim cad As String
        cad = ""

        For Each p In listaplantas  'por cada planta
            cad = cad & p.Value.ToString

            For Each Z In listaZonas 'sigo con las zonas en las que esta la planta

                ' Zones are tied to a storey by exact equality of heights, the same test Renombrar
                ' and alturayvolumen use.
                If Z.Value.Origen.Z = p.Value.Z Then
                    cad = cad & Z.Value.ToString
                    For Each CE In Listaht 'y con los cerramientos de esas zonas
                        If CE.Value.Zona = Z.Key Then
                            cad = cad & CE.Value.ToString(cerramientos_estandar, p.Value.Z)
                            For Each VE In Listavent 'y con los huecos de esos cerramientos
                                If VE.Value.Base = CE.Key Then 'CE es la clave en el conjunto de htss, que empieza por el nombre
                                    ' Windows are written only for surfaces whose adjacency is
                                    ' "exterior" or "interior". Windows on zone-facing surfaces
                                    ' are skipped.
                                    If CE.Value.Adyacente = "exterior" OrElse CE.Value.Adyacente = "interior" Then
                                        cad = cad + VE.Value.ToStringret(Z.Value.retranqueo, cerramientos_estandar)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Next

        Return cad
    End Function
    ''' <summary>
    ''' Renames zones, surfaces and windows storey by storey. Storeys are counted in the order
    ''' listaplantas is enumerated, and zones are counted within each storey. With renombrarzonas,
    ''' the second zone of the first storey becomes "Planta01Zona02". Otherwise the zone's bloque is
    ''' joined to "Zona" and its ZoneName.
    ''' </summary>
    Public Sub Renombrar(ByVal renombrarzonas As Boolean)
        'contar componentes
        Dim contplanta As Integer
        Dim contzona As Integer
        Dim contctesubsuelo As Integer 'suelo
        Dim contctetechocub As Integer 'cubierta
        Dim contctetecho As Integer 'forjado
        Dim contctefach As Integer 'muro
        Dim contcteventana As Integer 'hueco
        Dim contctemedianero As Integer 'cerramiento adyacente a zonas contiguas
        Dim contcteerror As Integer
        Dim contctemuro As Integer
        Dim ncerr As Integer
        For Each P In listaplantas
            contzona = 0
            contplanta = contplanta + 1
            For Each Z In listaZonas
                ' All suffix counters restart at 1 for each zone, so suffix numbers are unique
                ' only within a zone.
                If Z.Value.Origen.Z = P.Value.Z Then
                    contzona = contzona + 1
                    contctesubsuelo = 1
                    contctetechocub = 1
                    contctetecho = 1
                    contctefach = 1
                    contcteventana = 1
                    contctemedianero = 1
                    contcteerror = 1
                    contctemuro = 1
                    'nombre de zona
                    Dim nombrezonaguardo As String
                    If renombrarzonas Then
                        nombrezonaguardo = "Planta" + contplanta.ToString("00") + "Zona" + contzona.ToString("00")
                    Else
                        nombrezonaguardo = Z.Value.bloque + "Zona" + Z.Value.ZoneName
                    End If

                    ' Before the zone is renamed, every surface anywhere whose adjacency holds the
                    ' zone's current Nombre is pointed at the new name, so neighbour references
                    ' keep matching.
                    For Each ce1 In Listaht
                        If ce1.Value.Adyacente = Z.Value.Nombre Then
                            ce1.Value.Adyacente = nombrezonaguardo
                        End If
                    Next
                    Z.Value.Nombre = nombrezonaguardo
                    For Each ce In Listaht 'sigo con los cerramientos de esas zonas (de eso depende lo que actualizo)

                        If ce.Value.Zona = Z.Key Then
                            ' The surface name starts as the zone name, and the Select Case below
                            ' appends a type tag and counter, for example "Planta01Zona02suelo1".
                            ce.Value.Nombre = Z.Value.Nombre
                            ' Counts the windows on this surface, so the first window gets "vent",
                            ' the second "vent01" and the third "vent02".
                            ncerr = 0
                            'novedad CTE  13/5/12 Identificacion de componentes
                            ' Select Case on strings is case sensitive. tipo and the adjacency
                            ' were lowercased when read, so the lowercase labels match.
                            Select Case ce.Value.Adyacente
                                Case "exterior", "sue"
                                    If ce.Value.tipo = "suelo" Then
                                        'buscar si es subsuelo o suelo
                                        ce.Value.Nombre = ce.Value.Nombre & "suelo" & contctesubsuelo.ToString("0") 'intento de abreviar
                                        contctesubsuelo = contctesubsuelo + 1
                                    ElseIf ce.Value.tipo = "muro" Then
                                        ce.Value.Nombre = ce.Value.Nombre & "muro" & contctemuro.ToString("0")
                                        contctemuro = contctemuro + 1
                                    Else
                                        ce.Value.Nombre = ce.Value.Nombre & "cub" & contctetechocub.ToString("0")
                                        contctetechocub = contctetechocub + 1
                                    End If
                                Case "interior"
                                    If ce.Value.tipo = "techo" Or ce.Value.tipo = "cubierta" Then
                                        ce.Value.Nombre = ce.Value.Nombre & "for" & contctetecho.ToString("0")
                                        contctetecho = contctetecho + 1
                                    Else
                                        ce.Value.Nombre = ce.Value.Nombre & "fach" & contctefach.ToString("0")
                                        contctefach = contctefach + 1
                                    End If
                                ' Matches a surface whose adjacency was just set to this same
                                ' zone's new name, which includes self-adjacent surfaces.
                                Case nombrezonaguardo
                                    ce.Value.Nombre = ce.Value.Nombre & "med" & contctemedianero.ToString("0")
                                    contctemedianero = contctemedianero + 1
                                ' Any adjacency not covered above, including names of other zones,
                                ' gets the "err" tag.
                                Case Else
                                    ce.Value.Nombre = ce.Value.Nombre & "err" & contcteerror.ToString("0")
                                    contcteerror = contcteerror + 1
                            End Select
                            'se guarda el nombre de bloque para el str
                            ce.Value.ZonaCTE = nombrezonaguardo

                            ' Windows are found through the dictionary key, which is the surface's
                            ' name as read, not the Nombre just rebuilt.
                            For Each VE In Listavent '3er nivel
                                If VE.Value.Base = ce.Key Then 'CE es la clave en el conjunto de htss, que empieza por el nombre
                                    If ce.Value.Adyacente = "exterior" OrElse ce.Value.Adyacente = "interior" Then
                                        Dim cadlet As String
                                        If ncerr = 0 Then
                                            cadlet = ""
                                        Else
                                            cadlet = ncerr.ToString("00")
                                        End If
                                        VE.Value.Nombre = ce.Value.Nombre & "vent" & cadlet
                                        ncerr = ncerr + 1
                                    End If
                                End If
                            Next

                        End If
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Writes all zone polygons first, then all surface polygons, with no grouping by storey.
    ''' </summary>
    Public Function CTEpoligonos() As String
        Dim cad As String
        cad = ""

        For Each Z In listaZonas  'por cada zona
            cad = cad & Z.Value.poligonoszona()
        Next

        For Each HT In Listaht 'y con los cerramientos de esa planta
            cad = cad & HT.Value.poligonos()

        Next

        Return cad
    End Function

    ''' <summary>
    ''' Reads each zone's multiplier, volume, block and name from control records, derives the zone
    ''' height, and then sets each storey's height to the tallest zone on it.
    ''' </summary>
    Public Sub alturayvolumen(ByVal strfichero As String)

        Dim st As IO.TextReader = New IO.StringReader(strfichero)
        Dim linea As String = ""
        Dim linea0 As String
        Dim nombre, nomzona As String
        Dim separador() As String
        Dim i As Integer
        Dim zon As KeyValuePair(Of String, Zone)
        Dim plante As KeyValuePair(Of Double, planta)
        Dim zonaexistente As KeyValuePair(Of String, Zone)
        While (st.Peek <> -1)

            linea0 = st.ReadLine.Trim
            ' Header of a zone control record. The match is on the lowercased line, but the
            ' Replace calls below are case-sensitive.
            If linea0.ToLower.StartsWith("control zona high:") Then
                ' The block and zone names come from linea, which at this point still holds the
                ' line read before the header, because the loop's last statement copies each line
                ' into it.
                linea = linea.Replace("control zona high:", "").Trim
                separador = linea.Split("-")
                nombre = separador(0).Trim
                nomzona = separador(1).Trim
                ' Splits the name text on "-". The first piece is the block. The rest is joined
                ' back with "-", so "B1-Zona-A" gives block "B1" and zone name "Zona-A".
                For i = 2 To separador.Length - 1
                    nomzona = nomzona & "-" & separador(i)
                Next

                ' This record ends on a line ending in " );", with the space included, unlike the
                ' ";" rule used by the other parsers.
                linea = linea0
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0

                Loop Until linea0.EndsWith(" );")

                linea = linea.Replace("control zona high:", "")
                separador = linea.Split(",")
                ' Field 1 is the zone id and must already be a key as "'_Zona" plus that id, as
                ' created by GenerarZonas, or the indexer throws KeyNotFoundException. Field 7 is
                ' parsed as a Double and rounded by CInt, which rounds halves to even.
                listaZonas("'_Zona" & separador(1).Trim).multiplicador = CInt(Double.Parse(separador(7).Trim, Globalization.CultureInfo.InvariantCulture))
                listaZonas("'_Zona" & separador(1).Trim).volumen = Double.Parse(separador(9).Trim, Globalization.CultureInfo.InvariantCulture)
                ' Height is volume over floor area, rounded to 2 decimals. For example, 300 m3
                ' over 100 m2 gives 3.00.
                listaZonas("'_Zona" & separador(1).Trim).altura = Math.Round(listaZonas("'_Zona" & separador(1).Trim).volumen / listaZonas("'_Zona" & separador(1).Trim).Area, 2)
                listaZonas("'_Zona" & separador(1).Trim).bloque = nombre
                ' Each zone whose current ZoneName contains nomzona as a substring adds one more
                ' "k%" prefix, so two such zones give "k%k%" plus the name.
                For Each zonaexistente In listaZonas
                    If zonaexistente.Value.ZoneName.Contains(nomzona) Then
                        nomzona = "k%" + nomzona
                    End If
                Next
                listaZonas("'_Zona" & separador(1).Trim).ZoneName = nomzona
            ElseIf linea0.ToLower.StartsWith("zona control") Then
                linea = linea0
                Do
                    linea0 = st.ReadLine.Trim
                    linea = linea & linea0
                Loop Until linea0.EndsWith("Sensor Input Schedule;")
                separador = linea.Split(",")

            End If
            linea = linea0
        End While
        st.Close()
        ' Each storey's height is reset and then raised to the tallest zone whose origin height
        ' equals the storey key. A storey with no matching zone stays at 0.
        For Each plante In listaplantas
            plante.Value.Altura = 0.0
            For Each zon In listaZonas
                If zon.Value.Origen.Z = plante.Value.Z Then
                    If zon.Value.altura > plante.Value.Altura Then
                        plante.Value.Altura = zon.Value.altura
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds ListaMateriales from "material" and "aircavity" records. The readable name for each
    ''' record is taken from the line just before its header, which linea0 holds.
    ''' </summary>
    Private Sub GenerarMateriales(ByVal strfichero As String)
        Dim newmat As material
        Dim anyadido As Boolean
        Dim separador() As String
        Dim ancho As Integer
        Dim resultado As String
        ' CTE names already added. It is seeded with "nombre", so a material whose CTE name is
        ' "nombre" is never added.
        Dim listanombres As New List(Of String)
        listanombres.Add("nombre")

        anyadido = False

        ' \a matches the bell character U+0007, so this regex only removes such characters from
        ' the name.
        Dim delm As String = "(\a*)"

        'contador para los nombres repetidos
        Dim a1 As Integer = 2

        Dim r As New Text.RegularExpressions.Regex(delm)
        Dim st As IO.TextReader = New IO.StringReader(strfichero)
        Dim linea As String
        Dim linea0 As String

        Dim lineanom As String

        ' The first line is read before the loop and is never tested as a header. The loop stops
        ' when Peek reaches the end, so the last line is not tested either.
        linea0 = st.ReadLine.Trim
        Do While st.Peek <> -1
            linea = st.ReadLine.Trim

            If linea.ToLower.StartsWith("material") Then
                lineanom = linea
                Do
                    linea = st.ReadLine.Trim
                    lineanom = lineanom & linea

                Loop Until linea.EndsWith(";")

                ' The name runs from the third character of the previous line up to " (" or "(".
                ' If the line has no "(", ancho is -1 and Substring throws
                ' ArgumentOutOfRangeException.
                ancho = linea0.IndexOf(" (")
                If ancho = -1 Then
                    ancho = linea0.IndexOf("(")
                End If
                resultado = r.Replace(linea0.Substring(2, ancho - 2).Trim, "")
                separador = lineanom.Split(","c)

                newmat = New material
                newmat.grosor = Double.Parse(separador(3), Globalization.CultureInfo.InvariantCulture)
                newmat.conductividad = Double.Parse(separador(4), Globalization.CultureInfo.InvariantCulture)
                newmat.densidad = Double.Parse(separador(5), Globalization.CultureInfo.InvariantCulture)
                newmat.calorespec = Double.Parse(separador(6), Globalization.CultureInfo.InvariantCulture)
                newmat.nombreDB = separador(1).Trim
                ' Fields 3 to 6 are thickness, conductivity, density and specific heat.
                ' Double.Parse in the invariant culture accepts the leading blanks left by the
                ' split.
                newmat.nombreCTE = resultado.Replace(".", ",").Replace("''", "")

                newmat.tipomat = material.tipo.normal

                Dim n As Integer = 0
                ' A name clash with a different DB name appends the counter, and then the search
                ' stops, so the new name is not checked against the rest of the list. For example,
                ' a second "ladrillo" with another DB name becomes "ladrillo2".
                For n = 0 To ListaMateriales.Count - 1
                    If newmat.nombreCTE = ListaMateriales(n).nombreCTE Then
                        If newmat.nombreDB <> ListaMateriales(n).nombreDB Then
                            newmat.nombreCTE = newmat.nombreCTE & a1.ToString
                            a1 = a1 + 1
                            Exit For
                        End If
                    End If
                Next

                ' An exact repeat, with the same CTE and DB name, is not added again.
                If Not listanombres.Contains(newmat.nombreCTE) Then
                    ListaMateriales.Add(newmat)
                    listanombres.Add(newmat.nombreCTE)
                End If

            End If

            If linea.ToLower.StartsWith("aircavity") Then

                lineanom = linea
                Do
                    linea = st.ReadLine.Trim
                    lineanom = lineanom & linea

                Loop Until linea.EndsWith(";")

                ' The air cavity name is the whole previous line from its third character on.
                ' "airgap" becomes "camara", spaces become underscores, and Left cuts the result
                ' to 94 characters.
                resultado = r.Replace(linea0.Substring(2).Trim, "")
                separador = lineanom.Split(","c)

                newmat = New material
                newmat.tipomat = material.tipo.aire
                newmat.nombreDB = separador(1).Trim
                newmat.nombreCTE = Left(resultado.Replace("airgap", "camara").Replace(" ", "_"), 94)
                newmat.resistencia = Double.Parse(separador(3), Globalization.CultureInfo.InvariantCulture)

                Dim n As Integer = 0
                For n = 0 To ListaMateriales.Count - 1
                    If newmat.nombreCTE = ListaMateriales(n).nombreCTE Then
                        If newmat.nombreDB <> ListaMateriales(n).nombreDB Then
                            newmat.nombreCTE = newmat.nombreCTE & a1.ToString
                            a1 = a1 + 1
                            Exit For
                        End If
                    End If
                Next

                If Not listanombres.Contains(newmat.nombreCTE) Then
                    ListaMateriales.Add(newmat)
                    listanombres.Add(newmat.nombreCTE)
                End If

            End If
            linea0 = linea
        Loop

        st.Close()

    End Sub

    ''' <summary>
    ''' Builds ListaVidrios and ListaConstrucciones from "construir" records. The name comes from
    ''' the previous line, and the layers are resolved against ListaMateriales, so GenerarMateriales
    ''' must run first.
    ''' </summary>
    Private Sub GenerarConstrucciones(ByVal strfichero As String)

        Dim newconst As construccion
        Dim n As Integer
        Dim cadconst As String
        Dim a1 As Integer = 2
        Dim separador() As String
        Dim separadorintermedio As String

        ' Removes a quoted segment that starts with '_, greedily up to the last quote.
        Dim r As New System.Text.RegularExpressions.Regex("('_.*')")
        Dim st As IO.TextReader
        st = New IO.StringReader(strfichero)
        Dim auxs As String
        Dim linea As String = ""
        Dim linea0 As String

        ' linea0 always holds the line before the one being tested, as in GenerarMateriales.
        linea0 = st.ReadLine.Trim

        Do While st.Peek <> -1
            linea = st.ReadLine.Trim

            If linea.ToLower.StartsWith("construir") Then
                auxs = linea
                Do
                    linea = st.ReadLine.Trim
                    auxs = auxs & linea
                Loop Until linea.EndsWith(";")

                ' Drops the first three characters and the last one of the previous line. A line
                ' of 20 characters keeps characters 3 to 18. A line shorter than 4 characters
                ' makes Substring throw.
                cadconst = r.Replace(linea0.Substring(3, linea0.Length - 4).Trim, "")
                ' The closing "');" is removed before splitting. Field 1 is then the DB name and
                ' fields 2 onward are layer material DB names.
                separadorintermedio = auxs.Replace("');", "")
                separador = separadorintermedio.Split(",")

                ' The previous line's prefix, compared case-sensitively, decides between glazing
                ' and an opaque construction.
                If linea0.StartsWith("cons_empotrado") OrElse _
                linea0.StartsWith("Window_construct") Then
                    Dim newvent As vidrio
                    newvent = New vidrio()
                    newvent.nombreDB = separador(1).Trim
                    newvent.nombreCTE = Left(cadconst.Replace("()", "sx").Replace(")", "dx"), 94)
                    ' A known DB name skips the record through Continue Do. Each CTE clash with a
                    ' different entry appends the counter. There is no Exit For, so the changed
                    ' name is compared against the remaining entries too.
                    For n = 0 To ListaVidrios.Count - 1
                        If newvent.nombreDB = ListaVidrios(n).nombreDB Then
                            'ya existe, se pasa a la siguiente linea
                            Continue Do
                        ElseIf newvent.nombreCTE = ListaVidrios(n).nombreCTE Then
                            newvent.nombreCTE = newvent.nombreCTE & a1.ToString
                            a1 = a1 + 1
                        End If
                    Next
                    ListaVidrios.Add(newvent)

                Else
                    newconst = New construccion()
                    newconst.NombreDB = separador(1).Trim
                    ' "int_acum" borrows the last construction added, prefixed "int_". If no
                    ' construction exists yet, the index -1 throws.
                    If cadconst.ToLower = "int_acum" Then
                        cadconst = "int_" & ListaConstrucciones(ListaConstrucciones.Count - 1).NombreCTE
                    End If
                    ' "()" becomes "sx" and ")" becomes "dx", then the name is cut to 94
                    ' characters, as for glazing.
                    newconst.NombreCTE = Left(cadconst.Replace("()", "sx").Replace(")", "dx"), 94)

                    For n = 0 To ListaConstrucciones.Count - 1
                        If newconst.NombreDB = ListaConstrucciones(n).NombreDB Then
                            'ya existe, se pasa a la siguiente linea
                            Continue Do
                        ElseIf newconst.NombreCTE = ListaConstrucciones(n).NombreCTE Then
                            newconst.NombreCTE = newconst.NombreCTE & a1.ToString
                            a1 = a1 + 1
                        End If
                    Next
                    ' Each layer takes the thickness and CTE name of the first material with the
                    ' same DB name. A layer with no matching material is left out without notice.
                    For n = 2 To separador.Length - 1
                        Dim rm As material
                        For Each rm In ListaMateriales
                            If rm.nombreDB = separador(n).Trim Then
                                newconst.grosores.Add(rm.grosor)
                                newconst.listamat.Add(rm.nombreCTE)
                                Exit For
                            End If
                        Next
                    Next
                    ListaConstrucciones.Add(newconst)
                End If
            End If
            linea0 = linea
        Loop

    End Sub

    Public Function cerramientosacadena(ByVal strfichero As String) As String
        ' Returns the material, construction and glazing definitions that the model uses. Parsing
        ' runs only on the first call, because generados is then set.
        Dim cad As String

        'Generar lista de materiales

        If Not generados Then
            GenerarMateriales(strfichero)
            GenerarConstrucciones(strfichero)
            generados = True
        End If

        ' CTE material names that are never written out. The test is an exact, case-sensitive
        ' match on nombreCTE.
        Dim materialesCTEexcluidos() As String = {"aislante_empotrado",
"aislante",
"aislante_puerta",
"aislante_sintesis",
"aislante-puerta",
"aislante_p",
"3_phases_(PVC_windows)_2",
"spc_phases_(PVC_windows)_3",
"64_phases_(PVC_windows)_2",
"3_glass_low_e",
"4_glass_low_e",
"5_glass_low_e",
"6_glass_low_e",
"3_glass_uncoated_-_PVC",
"4_glass_uncoated_-_PVC",
"5_glass_uncoated_-_PVC",
"6_glass_uncoated_-_PVC",
"3_glass_uncoated_-_Al",
"4_glass_uncoated_-_Al",
"5_glass_",
"6_glass_",
"3_glass_uncoated_-_wood",
"4_glass_uncoated_-_wood",
"5_glass_uncoated_-_wood",
"6_glass_uncoated_-_wood",
"3-glass_-_low_e",
"4-glass_-_low_e",
"5-glass_-_low_e",
"6-glass_-_low_e",
"3-glass_-_PVC-wood",
"4-glass_-_PVC-wood",
"5-glass_-_PVC-wood",
"6-glass_-_PVC-wood",
"3-glass_-_Al",
"4-glass_-_Al",
"5-glass_-_Al",
"6-glass_-_Al_",
"3-glass_-_wood",
"4-glass_-_wood",
"5-glass_-_wood",
"6-glass_-_wood",
"6_glass_uncoated_-_Al",
"Hueco__60_x_60",
 "1.A.00_00.04.63.05"}

        Dim listaexcluidos As New List(Of String)
        Dim i As Integer
        For i = 0 To materialesCTEexcluidos.Length - 1
            listaexcluidos.Add(materialesCTEexcluidos(i))
        Next

        cad = ""
        Dim r As Boolean

        r = False 'Variable que contiene un flag para activar la construcción
        Dim m As material
        ' Every parsed material not on the excluded list is written, whether or not any
        ' construction uses it.
        For Each m In ListaMateriales
            If Not (listaexcluidos.Contains(m.nombreCTE)) Then
                cad = cad & m.acadena
            End If

        Next
        ' Fixed definitions that are always written, ahead of the parsed constructions.
        cad = cad & "Construction,int_00.00-HZ-50/30/20h/0.00,0.41,0.02,0,0.67;"
        cad = cad & "Construction,mtE_Cavidad_1.0cm,0.00,0.29,0,1;"
        cad = cad & "Construction,Cubierta_Plana_3.5_2.5_0.3,0.45,1.39,0,1;"

        Dim cof As construccion

        ' A construction is written only if at least one surface still holds its DB name. Those
        ' surfaces have their Construccion overwritten with the CTE name on the shared objects,
        ' and r is reset for the next construction.
        For Each cof In ListaConstrucciones

            For Each ht2 In Listaht.Values
                If ht2.Construccion = cof.NombreDB Then
                    ht2.Construccion = cof.NombreCTE
                    r = True
                End If
            Next

            If r Then
                cad = cad & cof.acadena
            End If
            r = False
        Next

        ' Fixed glazing and window definitions are always written before the parsed glazing.
        cad = cad + "WindowMaterial:SimpleGlazingSystem, mtE_5_Fixed, 3.00, 0.77, 0.81;"
        cad = cad + "WindowMaterial:Gas, mtE_5_Fixed Air Gap, Air, 5.00;"
        cad = cad + "WindowMaterial:SimpleGlazingSystem, mtE_5-alum_0.87, 5.90, 0.34, 0.40;"
        cad = cad + "WindowMaterial:SimpleGlazingSystem, mtE_5-alum_0.52, 3.72, 0.18, 0.18;"
        cad = cad + "WindowMaterial:SimpleGlazingSystem, mtE_6-alum_1.23, 7.57, 0.46, 0.40;"
        cad = cad + "WindowMaterial:SimpleGlazingSystem, mtE_6-Wood_2.2, 4.55, 0.43, 0.65;"
        cad = cad + "WindowMaterial:SimpleGlazingSystem, mtE_6-Wood_1.1, 3.22, 0.38, 0.65;"
        cad = cad + "Construction,Vidrio Simple,mtE_6-alum_1.23;"
        cad = cad + "Window,Hueco__60_x_60,mtE_6-alum_1.23,Hueco__60_x_60,,0.6,0.6,0;"

        Dim vid As vidrio

        ' The same rule as for constructions: windows whose material holds the glazing DB name are
        ' switched to its CTE name, and the glazing is written only if some window used it.
        For Each vid In ListaVidrios

            For Each ny In Listavent.Values
                If ny.material = vid.nombreDB Then
                    ny.material = vid.nombreCTE
                    r = True
                End If
            Next

            If r Then
                cad = cad & vid.acadena
            End If
            r = False
        Next

        Return cad

    End Function

    ''' <summary>
    ''' Picks the nearest province to the site by great-circle distance and sets localidad, zonaclim
    ''' and ispeninsular. latitud and longitud must already be set, for example from the
    ''' localizacion record.
    ''' </summary>
    Public Sub provincia()

        Dim dist As Double
        ' Parallel arrays: index h of latprov, longprov, alprov and zonaclimprov all belong to
        ' provincias(h).
        Dim latprov() As Double = {38.95, 38.37, 36.84, 40.66, 38.88, 41.3, 43.3, 42.36, 39.47, 36.5, 39.95, 35.89, 38.99, 37.84, 40.07, 41.9, 37.19, 40.63, 37.26, 42.08, 37.78, 43.37, 27.93, 42.59, 41.63, 42.45, 43.25, 40.41, 36.67, 35.28, 37.79, 42.33, 43.35, 42.01, 39.55, 42.76, 42.43, 40.95, 43.31, 28.46, 43.46, 40.95, 37.37, 41.77, 40.82, 40.34, 39.88, 39.48, 41.64, 42.85, 41.5, 41.66}
        Dim longprov() As Double = {-1.85, -0.5, -2.38, -4.7, -6.81, 2.07, -2.93, -3.62, -6.33, -6.26, -0.07, -5.29, -3.92, -4.85, -2.14, 2.77, -3.78, -3.16, -6.95, -0.33, -3.79, -8.42, -15.38, -5.65, 0.6, -2.33, -7.48, -3.68, -4.49, -2.95, -0.8, -7.86, -5.87, -4.54, 2.62, -1.64, -8.65, -5.5, -2.05, -16.25, -3.82, -4.13, -5.9, -2.48, 0.49, -1.1, -4.05, -0.47, -4.77, -2.64, -5.91, -1.02}
        Dim alprov() As Double = {704, 82, 21, 1130, 192, 6, 34, 881, 405, 4, 35, 200, 629, 92, 956, 129, 570, 685, 26, 542, 510, 67, 24, 913, 202, 352, 43, 667, 7, 55, 3, 150, 339, 750, 6, 461, 19, 790, 259, 36, 65, 1005, 31, 1080, 50, 916, 516, 11, 735, 521, 667, 240}
        Dim zonaclimprov() As String = {"adec", "adec", "adec", "cext", "adec", "cext", "cext", "cext", "cext", "cext", "adec", "cext", "adec", "adec", "cores", "cext", "adec", "cext", "adec", "cext", "adec", "cext", "adec", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "cext", "adec", "cext", "cext", "cext", "cext", "cext", "cext", "cext"}

        Dim provincias() As String = {"Albacete", "Alicante", "Almeria", "Avila", "Badajoz", "Barcelona", "Vizcaya", "Burgos", "Caceres", "Cadiz", "Castellón", "Ceuta", "CiudadReal", "Cordoba", "Cuenca", "Girona", "Granada", "Guadalajara", "Huelva", "Huesca", "Jaen", "LaCoruna", "LasPalmas", "Leon", "Lerida", "LaRioja", "Lugo", "Madrid", "Malaga", "Melilla", "Murcia", "Ourense", "Asturias", "Palencia", "Baleares", "Navarra", "Pontevedra", "Salamanca", "Guipuzcoa", "StaCruzTenerife", "Cantabria", "Segovia", "Sevilla", "Soria", "Tarragona", "Teruel", "Toledo", "Valencia", "Valladolid", "PaisVasco", "Zamora", "Zaragoza"}
        Dim h As Integer
        ' The starting distance in km is far larger than any distance on Earth, so the first
        ' province always replaces it.
        Dim distprov As Double = 1000000
        Dim pr As Integer = 0
        For h = 0 To provincias.Length - 1

            dist = Calculardistanciaorig(latitud, latprov(h), longitud, longprov(h))

            If dist < distprov Then
                distprov = dist
                pr = h
            End If
        Next

        ' A site 200 m or more above the province altitude, or more than 50 km away, gets a
        ' computed locality and keeps its own altitude. Only a height above the province counts
        ' here, not one below it.
        If altitud - alprov(pr) >= 200 OrElse distprov > 50 Then
            localidad = "Calculado" + buscalocalidad(pr, zonaclimprov(pr))
            zonaclim = zonaclimprov(pr)
        Else
            ' Otherwise the site is taken to be the province itself, and its altitude is replaced
            ' by the province value.
            altitud = alprov(pr)
            zonaclim = zonaclimprov(pr)
            localidad = provincias(pr)
        End If

        ' Indexes 22, 34 and 39 are LasPalmas, Baleares and StaCruzTenerife in provincias.
        Select Case pr
            Case 22, 34, 39
                ispeninsular = "extrapeninsulares"
            Case Else
                ispeninsular = "peninsulares"
        End Select

    End Sub

    ''' <summary>
    ''' Chooses a locality name from the site's height above the province reference in altprov. If
    ''' the height is below 200, zonabase is returned unchanged.
    ''' </summary>
    Private Function buscalocalidad(ByVal indprov As Integer, ByVal zonabase As String) As String

        Dim alt As Double
        Dim altprov() As Double = {677, 7, 0, 1054, 168, 1, 214, 861, 385, 0, 18, 0, 630, 113, 975, 143, 754, 708, 50, 432, 436, 0, 114, 346, 131, 379, 412, 589, 0, 130, 25, 327, 214, 722, 1, 456, 77, 770, 5, 0, 1, 1013, 9, 984, 1, 995, 445, 8, 704, 512, 617, 207}
        Dim retrieve As String = zonabase

        ' Height difference in metres. It can be negative, and then no band below applies.
        alt = altitud - altprov(indprov)

        Dim zona200() As String = {"Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria",
            "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria",
            "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria",
            "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria", "Almeria"}
        Dim zona400() As String = {"Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia",
            "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia",
            "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia",
            "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia", "Murcia"}
        Dim zona600() As String = {"Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba",
            "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba",
            "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba",
            "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba", "Cordoba"}
        Dim zona800() As String = {"Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara",
            "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara",
            "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara",
            "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara", "Guadalajara"}
        Dim zona1000() As String = {"Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos",
            "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos",
            "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos",
            "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos", "Burgos"}

        ' The Select Case blocks run in rising order and each one overwrites retrieve, so the
        ' highest band reached wins. A difference of 650 m goes through the 200 and 400 bands and
        ' ends with zona600(indprov).
        Select Case alt
            Case Is >= 200
                retrieve = zona200(indprov)
        End Select
        Select Case alt
            Case Is >= 400
                retrieve = zona400(indprov)
        End Select
        Select Case alt
            Case Is >= 600
                retrieve = zona600(indprov)
        End Select
        Select Case alt
            Case Is >= 800
                retrieve = zona800(indprov)
        End Select

        Select Case alt
            Case Is >= 1000
                retrieve = zona1000(indprov)
        End Select
        Return retrieve

    End Function

    ''' <summary>
    ''' Haversine distance in km between two latitude/longitude pairs given in degrees. Note that
    ''' the parameters are ordered as both latitudes, then both longitudes.
    ''' </summary>
    Private Function Calculardistanciaorig(ByVal la1 As Double, ByVal la2 As Double, ByVal long1 As Double, ByVal long2 As Double) As Double

        Dim a, dlon, dlat, c As Double

        Dim R As Double
        ' Mean Earth radius in km, so the result is in km, matching the 50 km test in provincia.
        R = 6371
        dlat = (la2 - la1) * Math.PI / 180
        dlon = (long2 - long1) * Math.PI / 180

        ' a is the squared half-chord between the points. Atan2 turns it into the central angle,
        ' which stays stable for both very near and antipodal points.
        a = Math.Sin(dlat / 2) * Math.Sin(dlat / 2) + Math.Cos(la1 * Math.PI / 180) * Math.Cos(la2 * Math.PI / 180) * Math.Sin(dlon / 2) * Math.Sin(dlon / 2)
        c = 2 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1 - a))
        Return R * c

    End Function

End Class
End Namespace
