Imports System.IO
Imports ConversorEP_CTE1.HeatTransfer

''' <summary>
''' Each test opens its own Form1 through Abrir inside Using, and any dialog that a click raises is
''' answered by a Respuesta living around that click. DefaultScale and DefaultOffset are shared
''' fields, so the assembly attribute in Ayuda runs these tests one at a time.
''' </summary>
Public Class Form1Tests

    <Fact>
    Public Sub FreeModeReadsTheModelButListsNoZone()
        Using form As Form1 = Abrir(False)
            ' Read after the load, because procesar1 sets DefaultScale; in free mode it is a
            ' random value from 1.5 to 2.5, so the area check below has to follow it.
            Dim escala As Double = GlobalValues.DefaultValues.DefaultScale

            Assert.Equal(2, form._listing.listaZonas.Count)
            ' Both zones are read into the listing even without the licence; only the list box is
            ' left empty.
            Assert.Empty(form.lstzonas.Items)
            Assert.InRange(escala, 1.5, 2.5)
            ' Area is a product of two scaled coordinates, so the scale enters squared: at scale 2
            ' the 30 m² zone reads as 120. The comparison is to six decimal places.
            Assert.Equal(30 * escala * escala, form._listing.listaZonas("'_Zona1").Area, 6)
        End Using
    End Sub

    <Fact>
    Public Sub LicensedLoadListsZonesLocalityAndBuildingType()
        Using form As Form1 = Abrir(True)
            ' With the licence the scale is exactly 1, so the values below are those written in
            ' the model.
            Assert.Equal(1.0, GlobalValues.DefaultValues.DefaultScale)
            Assert.Equal({"B1 Salon", "B1 Estudio"}, form.lstzonas.Items.Cast(Of String))
            Assert.Equal({"Albacete", "Residencial"}, {form.tssclima.Text, form.tsstipo.Text})
            ' Built with ToString so the comparison holds whatever decimal separator the current
            ' culture uses.
            Assert.Equal((1.5).ToString(), form.txtRetranqueo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FieldsShowTheSelectedZoneAndWriteToEverySelectedZone()
        Using form As Form1 = Abrir(True)
            Dim salon As Zone = form._listing.listaZonas("'_Zona1")
            Dim estudio As Zone = form._listing.listaZonas("'_Zona2")
            estudio.pilares = 4
            estudio.higro = 5
            ' Index 1 is selected before index 0 is cleared, which leaves Estudio as the only
            ' selected zone, so the fields must show the values set on it just above.
            form.lstzonas.SetSelected(1, True)
            form.lstzonas.SetSelected(0, False)
            Assert.Equal("4", form.txtPilares.Text)
            Assert.True(form.rdHigro5.Checked)

            ' From here both zones are selected, and each value entered below is expected to reach
            ' both of them.
            form.lstzonas.SetSelected(0, True)
            form.txtRenh.Text = "0.8"
            ' txtRenh, txtRetranqueo and txtPilares are validated as on leaving the field; the
            ' fields after them are only assigned, and the asserts still expect their values on
            ' both zones.
            Validar(form.txtRenh)
            ' A comma as decimal separator is expected to read as 2.5.
            form.txtRetranqueo.Text = "2,5"
            Validar(form.txtRetranqueo)
            form.txtPilares.Text = "6"
            Validar(form.txtPilares)
            form.txtPotIlum.Text = (12.5).ToString()
            form.txtVEEIobj.Text = (2.2).ToString()
            form.txtVEEIref.Text = (3.5).ToString()
            form.rdHigro4.Checked = True
            ' Row 5 of the intensity list; the assert reads it back as intensidad 5 on each zone.
            form.lstoperacional.SelectedIndex = 5

            For Each zona As Zone In {salon, estudio}
                Assert.Equal({0.8, 2.5, 12.5, 2.2, 3.5}, {zona.renh, zona.retranqueo, zona.Power, zona.VeeiObj, zona.VeeiRef})
                Assert.Equal({6, 4, 5}, {zona.pilares, zona.higro, CInt(zona.intensidad)})
            Next
            ' A radio button change is expected to reach both selected zones as well.
            form.rdHigro3.Checked = True
            Assert.Equal({3, 3}, {salon.higro, estudio.higro})

            ' With every zone deselected the fields keep what they show.
            form.lstzonas.ClearSelected()
            Assert.Equal("6", form.txtPilares.Text)
        End Using
    End Sub

    <Fact>
    Public Sub HeaderRowsOfTheIntensityListAreRefused()
        Using form As Form1 = Abrir(True)
            ' Row 5 is chosen first so that a refused header row has a value to fall back to; rows
            ' 0, 14 and 28 must leave both the list and the zone at 5.
            form.lstoperacional.SelectedIndex = 5
            For Each cabecera As Integer In {0, 14, 28}
                form.lstoperacional.SelectedIndex = cabecera
                Assert.Equal(5, form.lstoperacional.SelectedIndex)
                Assert.Equal(5, CInt(form._listing.listaZonas("'_Zona1").intensidad))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub NonNumberIsRefusedWithItsMessageAndTheZoneKeepsItsValue()
        Using form As Form1 = Abrir(True)
            ' Respuesta closes the message box raised by the bad input and keeps its caption for
            ' the assert.
            Using respuesta As New Respuesta()
                form.txtRetranqueo.Text = "abc"
                Validar(form.txtRetranqueo)
                Assert.Equal({"Datos erroneos"}, respuesta.Titulos)
            End Using
            ' 1.5 is the value loaded for Salon, the same one txtRetranqueo shows after a licensed
            ' load.
            Assert.Equal(1.5, form._listing.listaZonas("'_Zona1").retranqueo)
        End Using
    End Sub

    <Fact>
    Public Sub BuildingTypeAndLightingFollowTheRows()
        Using form As Form1 = Abrir(True)
            Assert.False(form.grpIluminacion.Enabled)
            ' Row 16 is expected to count as Terciario and to enable the lighting group; row 1
            ' turns both back.
            form.lstoperacional.SelectedIndex = 16
            Assert.Equal("Terciario", form.tsstipo.Text)
            Assert.True(form.grpIluminacion.Enabled)

            form.lstoperacional.SelectedIndex = 1
            Assert.Equal("Residencial", form.tsstipo.Text)
            Assert.False(form.grpIluminacion.Enabled)

            ' With no zone on a Terciario row, more than two storeys make the building Terciario.
            form._listing.listaplantas.Add(6, New planta(6, 2, 3))
            form.lstoperacional.SelectedIndex = 30
            Assert.Equal("Terciario", form.tsstipo.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Clicks Button2 with a Respuesta that types a new temporary path into the save dialog. It
    ''' then returns the written text and deletes the file, so each test sees only its own output.
    ''' </summary>
    Private Shared Function Crear(form As Form1) As String
        Dim ruta As String = RutaNueva(".txt")
        Using New Respuesta(ruta)
            Pulsar(form.Button2)
        End Using
        Dim texto As String = File.ReadAllText(ruta)
        File.Delete(ruta)
        Return texto
    End Function

    <Fact>
    Public Sub CrearFromTheDatabaseWithWindowsAndNewNames()
        Using form As Form1 = Abrir(True)
            ' The expected "Residencial0.8" equals the mean of these values weighted by volume,
            ' (90×1 + 60×0.5)/150, and also by area, (30×1 + 20×0.5)/50; both zones are 3 m high,
            ' so the two coincide.
            form._listing.listaZonas("'_Zona1").renh = 1
            form._listing.listaZonas("'_Zona2").renh = 0.5
            Dim texto As String = Crear(form)

            Assert.Contains("C.1.1 D.L. CENS        en Albacete", texto)
            Assert.Contains("<material id=""Ladrillo perforado"">", texto)
            Assert.Contains("<construccion id=""Muro exterior"">", texto)
            ' Without chkNombres, surfaces are expected to get names from storey and zone order,
            ' such as Planta01Zona01.
            Assert.Contains("Planta01Zona01muro1", texto)
            Assert.Contains("FENESTRATIONSURFACE:DETAILED,Planta01Zona01muro1vent,", texto)
            Assert.Contains("dow_construct_doble,,,,,", texto)
            ' The other Crear test expects this same floor as B1ZonaEstudiosuelo1.
            Assert.Contains("BASESURFACEPOLYGON,Planta02Zona01suelo1,", texto)
            Assert.Contains("!-sombra01", texto)
            Assert.Contains("Residencial0.8", texto)
        End Using
    End Sub

    <Fact>
    Public Sub CrearStandardWithoutWindowsKeepingNames()
        Using form As Form1 = Abrir(True)
            ' Three options differ from the defaults: standard materials, CheckBox1 cleared and
            ' chkNombres set. The asserts then expect no material elements, Vidrio on the window,
            ' names from block and zone, and no sombra01.
            form.rdMatEst.Checked = True
            form.CheckBox1.Checked = False
            form.chkNombres.Checked = True
            Dim texto As String = Crear(form)

            Assert.Contains("C.1.1 D.L. CENS        en Albacete", texto)
            Assert.Contains("Listado-General", texto)
            Assert.DoesNotContain("<material", texto)
            Assert.Contains("FENESTRATIONSURFACE:DETAILED,B1ZonaSalonmuro1vent,", texto)
            Assert.Contains("Vidrio,,,,,", texto)
            Assert.Contains("BASESURFACEPOLYGON,B1ZonaEstudiosuelo1,", texto)
            Assert.DoesNotContain("sombra01", texto)
        End Using
    End Sub

    <Fact>
    Public Sub CharacterisationsAreSavedAndLoadedBack()
        ' The same .cons file is saved by one form and loaded by a second.
        Dim ruta As String = RutaNueva(".cons")
        Using form As Form1 = Abrir(True)
            Dim salon As Zone = form._listing.listaZonas("'_Zona1")
            salon.intensidad = 16
            salon.higro = 4
            salon.renh = 0.6
            salon.retranqueo = 2.5
            salon.VeeiObj = 2.2
            salon.VeeiRef = 3.5
            salon.Power = 10
            salon.pilares = 4
            Using New Respuesta(ruta)
                Pulsar(form.Button4)
            End Using
        End Using
        ' One line for each of the two listed zones.
        Assert.Equal(2, File.ReadAllLines(ruta).Length)

        Using form As Form1 = Abrir(True)
            Using New Respuesta(ruta)
                Pulsar(form.Button5)
            End Using
            Dim salon As Zone = form._listing.listaZonas("'_Zona1")
            Assert.Equal({16, 4, 4}, {CInt(salon.intensidad), salon.higro, salon.pilares})
            Assert.Equal({0.6, 2.5, 2.2, 3.5, 10.0}, {salon.renh, salon.retranqueo, salon.VeeiObj, salon.VeeiRef, salon.Power})
            ' Zona2 was not changed before saving, so it keeps higro 3.
            Assert.Equal(3, form._listing.listaZonas("'_Zona2").higro)
            ' Intensity 16 is a Terciario row, as in BuildingTypeAndLightingFollowTheRows.
            Assert.Equal("Terciario", form.tsstipo.Text)
        End Using

        File.Delete(ruta)

        ' In free mode no zone is listed, and the saved file holds no line.
        Using form As Form1 = Abrir(False)
            Using New Respuesta(ruta)
                Pulsar(form.Button4)
            End Using
        End Using
        Assert.Empty(File.ReadAllLines(ruta))
        File.Delete(ruta)
    End Sub

    <Fact>
    Public Sub MalformedLineStopsTheReadingAndKeepsTheLinesBefore()
        Dim ruta As String = RutaNueva(".cons")
        ' The second line holds a non-number and too few fields. Reading stops there, so the third
        ' line, which would give Zona2 higro 5, is never applied and Zona2 keeps 3, while Zona1
        ' takes 4 from the first line.
        File.WriteAllLines(ruta, {"'_Zona1;1;4;0.6;2.5;2.2;3.5;10;4", "'_Zona2;1;x", "'_Zona2;1;5;0.6;2.5;2.2;3.5;10;4"})
        Using form As Form1 = Abrir(True)
            Using New Respuesta(ruta)
                Pulsar(form.Button5)
            End Using
            Assert.Equal({4, 3}, {form._listing.listaZonas("'_Zona1").higro, form._listing.listaZonas("'_Zona2").higro})
        End Using
        File.Delete(ruta)
    End Sub

    <Fact>
    Public Sub SalirClosesTheForm()
        ' Not in Using: clicking Salir is expected to dispose the form itself.
        Dim form As Form1 = Abrir(True)
        Pulsar(form.btnSalir)
        Assert.True(form.IsDisposed)
    End Sub
End Class
