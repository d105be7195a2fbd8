Imports ConversorEP_CTE1.Geometria
Imports System.IO
Imports System.Xml.Linq
Imports ConversorEP_CTE1.HeatTransfer

''' <summary>
''' Reads the example model without a form, through Cargar or its steps called by hand, and checks
''' zones, storeys, site, surface orientation and the material text built from it.
''' </summary>
Public Class ModeloTests

    <Fact>
    Public Sub LoadGivesZonesStoreysAndSite()
        Dim listado As Listado = Cargar()
        Dim salon As Zone = listado.listaZonas("'_Zona1")
        Dim estudio As Zone = listado.listaZonas("'_Zona2")

        Assert.Equal({"'_Zona1", "'_Zona2"}, listado.listaZonas.Keys)
        Assert.Equal({"B1", "Salon", "B1", "Estudio"}, {salon.bloque, salon.ZoneName, estudio.bloque, estudio.ZoneName})
        ' Volume is area times height: 30 × 3 = 90 and 20 × 3 = 60.
        Assert.Equal({30.0, 90.0, 3.0, 20.0, 60.0, 3.0}, {salon.Area, salon.volumen, salon.altura, estudio.Area, estudio.volumen, estudio.altura})
        Assert.Equal({0.0, 1.5}, listado.listaplantas.Keys)
        Assert.Equal({3.0, 3.0}, listado.listaplantas.Values.Select(Function(p) p.Altura))
        Assert.Equal({"Albacete", "adec", "peninsulares"}, {listado.localidad, listado.zonaclim, listado.ispeninsular})

        ' The nearest reference point names the site; the islands are extrapeninsular.
        listado.latitud = 28.46
        listado.longitud = -16.25
        listado.altitud = 36
        listado.provincia()
        Assert.Equal({"StaCruzTenerife", "extrapeninsulares"}, {listado.localidad, listado.ispeninsular})
        listado.latitud = 36.84
        listado.longitud = -2.46
        listado.altitud = 21
        listado.provincia()
        Assert.Equal({"Almeria", "peninsulares"}, {listado.localidad, listado.ispeninsular})

        ' The zone's outline is its own list, shifted by the floor's origin.
        Assert.Equal(4, listado.Listaht("Z2_Suelo").Lista2D.Count)
        ' Point 0 at (6, 0) and point 2 at (10, 5) span a 4 by 5 outline, which matches Estudio's
        ' 20 m².
        Assert.Equal({6.0, 0.0, 10.0, 5.0}, {estudio.Lista2D(0).X, estudio.Lista2D(0).Y, estudio.Lista2D(2).X, estudio.Lista2D(2).Y})
    End Sub

    <Fact>
    Public Sub SharedWallIsKeptOnceFacingTheZoneThatNamedItFirst()
        Dim listado As Listado = Cargar()

        ' Zona1's east wall is absent; the shared wall survives only as Z2_Muro_O, with Zona1 as
        ' its neighbour.
        Assert.False(listado.Listaht.ContainsKey("Z1_Muro_E"))
        Assert.Equal("'_Zona1", listado.Listaht("Z2_Muro_O").Adyacente)
        Assert.Equal("'_Zona2", listado.Listaht("Z2_Muro_O").Zona)

        ' A boundary field after a space reads as the same boundary.
        Dim ruta As String = Variante("Z1_Muro_S," & vbLf & "muro," & vbLf & "base_Muro_ext," & vbLf & "1," & vbLf, "Z1_Muro_S, muro, base_Muro_ext, 1, ")
        Assert.Equal("exterior", Cargar(ruta).Listaht("Z1_Muro_S").Adyacente)
        File.Delete(ruta)
    End Sub

    <Fact>
    Public Sub SurfacesFaceAlongTheirNormal()
        Dim listado As Listado = Cargar()

        ' South is 180, west 270 and north 0, so azimuth runs clockwise from north seen from
        ' above; a vertical wall has tilt 90.
        Assert.Equal({90.0, 180.0}, {listado.Listaht("Z1_Muro_S").tilt, listado.Listaht("Z1_Muro_S").azimuth})
        Assert.Equal(270.0, listado.Listaht("Z1_Muro_O").azimuth)
        Assert.Equal(0.0, listado.Listaht("Z1_Muro_N").azimuth)
        Assert.Equal(0.0, listado.Listaht("Z1_Cubierta").tilt)

        ' Its first three vertices lie on one line: the normal comes from the whole polygon.
        Dim muro As New List(Of Vertex3D) From {New Vertex3D(0, 0, 0), New Vertex3D(3, 0, 0), New Vertex3D(6, 0, 0), New Vertex3D(6, 0, 3), New Vertex3D(0, 0, 3)}
        Dim conv As New Convertir(muro)
        ' Rounded to six places so floating error in the angles does not fail the comparison.
        Assert.Equal({90.0, 180.0}, {Math.Round(conv.tiltangle, 6), Math.Round(conv.azimuthangle, 6)})
    End Sub

    <Fact>
    Public Sub TopStoreyHeightComesFromTheHighestFloorEverRead()
        Dim limpio As String = Limpiar.comentarios(Modelo)
        GlobalValues.DefaultValues.DefaultScale = 1
        ' Both shared values are reset, since DefaultOffset is only raised and an earlier test may
        ' have left it higher.
        GlobalValues.DefaultValues.DefaultOffset = 0
        Dim listado As New Listado
        listado.generarCerramientos(limpio)
        listado.GenerarZonas()
        Assert.Equal(1.5, GlobalValues.DefaultValues.DefaultOffset)
        ' Before alturayvolumen, the storey at 0 gets 1.5, the gap up to the next floor, and the
        ' top one gets DefaultOffset less its own floor: 1.5 − 1.5 = 0.
        Assert.Equal({1.5, 0.0}, listado.listaplantas.Values.Select(Function(p) p.Altura))

        ' DefaultOffset is only raised, never lowered.
        GlobalValues.DefaultValues.DefaultOffset = 4
        listado = New Listado
        listado.generarCerramientos(limpio)
        listado.GenerarZonas()
        Assert.Equal(4.0, GlobalValues.DefaultValues.DefaultOffset)
        ' The top storey's height becomes 4 − 1.5 = 2.5.
        Assert.Equal(2.5, listado.listaplantas(1.5).Altura)
    End Sub

    <Fact>
    Public Sub MaterialsAirCavityAndConstructionsAreNamedFromTheLineBefore()
        Dim listado As Listado = Cargar()
        ' Windows are read separately, because Cargar does not call generarVentanas and V1 is
        ' needed below.
        listado.generarVentanas(Limpiar.comentarios(Modelo))
        Dim texto As String = listado.cerramientosacadena(Limpiar.dejarmateriales(Modelo))

        Assert.Contains("<material id=""Ladrillo perforado"">", texto)
        Assert.Contains("<material id=""camara_5cm"">", texto)
        ' No text marked with "!-" is left in the output.
        Assert.DoesNotContain("!-", texto)
        Assert.Contains("<construccion id=""Muro exterior"">", texto)
        Assert.Contains("<material id=""camara_5cm""/>", texto)
        Assert.Equal("Muro exterior", listado.Listaht("Z1_Muro_S").Construccion)
        Assert.Contains("<vidrio id=""dow_construct_doble"">", texto)
        Assert.Equal("dow_construct_doble", listado.Listavent("V1").material)
        ' The air material is a whole element, with no property tags left open.
        Assert.Equal("0.18", Elemento(texto, "<material id=""camara_5cm"">", "</material>").Descendants("resistencia").Single().Attribute("valor").Value)

        ' A name with an ampersand is escaped wherever it is written.
        Dim ruta As String = Variante("!- Ladrillo perforado", "!- Ladrillo & mortero")
        listado = Cargar(ruta)
        texto = listado.cerramientosacadena(Limpiar.dejarmateriales(ruta))
        File.Delete(ruta)
        Assert.Equal("Ladrillo & mortero", Elemento(texto, "<material id=""Ladrillo &amp; mortero"">", "</material>").Attribute("id").Value)
        Assert.Equal("Ladrillo & mortero", Elemento(texto, "<construccion id=""Muro exterior"">", "</construccion>").Descendants("material").First().Attribute("id").Value)
    End Sub

    ''' <summary>
    ''' The XML element that starts at inicio and ends at the first fin after it.
    ''' </summary>
    Private Shared Function Elemento(texto As String, inicio As String, fin As String) As XElement
        Dim desde As Integer = texto.IndexOf(inicio)
        ' The length runs from desde to the end of the first fin found at or after desde.
        Return XElement.Parse(texto.Substring(desde, texto.IndexOf(fin, desde) + fin.Length - desde))
    End Function
End Class
