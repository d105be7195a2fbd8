' Drives a desktop window that loads a simulation input file, lets the user edit values for each
' zone, and writes a filled-in text report. On load, a check of the command-line arguments sets
' Conop, which gates the zone listing and the scale used in processing. procesar1 then cleans the
' input file, builds surfaces and zones in a HeatTransfer.Listado and fills the zone list. Edits
' flow from the lstzonas selection into the text boxes and back: Validating handlers normalize the
' text, and Validated and TextChanged handlers write the values to every selected zone, with
' actualizando_zonas muting write-back while the form refreshes its own controls. procesar2
' assembles the envelope texts and salidacorrecta merges them into a resource template and saves
' it; zone settings can also be saved to, and reloaded from, a semicolon-separated file.
Imports System.IO

Public Class Form1
    ''' <summary>
    ''' Rebuilt by each procesar1 call; every handler reads and writes zones through its keyed
    ''' listaZonas collection.
    ''' </summary>
    Public _listing As HeatTransfer.Listado
    ''' <summary>
    ''' file is the input path, set in Form1_Load or by Button1; filelimpio holds what
    ''' Limpiar.comentarios returns for it and is what the Listado builders receive.
    ''' </summary>
    Public filelimpio, file As String
    ''' <summary>
    ''' Zone keys in the same order as the lstzonas items, so list box index i maps to
    ''' lista_Zonas(i), which is the key into _listing.listaZonas.
    ''' </summary>
    Private lista_Zonas As New List(Of String)

    ''' <summary>
    ''' False while the form itself loads a zone's values into the controls, so the change handlers
    ''' do not write those values back into zones; True once user edits should be applied.
    ''' </summary>
    Dim actualizando_zonas As Boolean

    ''' <summary>
    ''' Last valid lstoperacional index, restored when a header row (0, 14 or 28) is picked.
    ''' </summary>
    Dim veelast As Integer

    ''' <summary>
    ''' Text each box held when its Validating handler began.
    ''' </summary>
    Dim last_valor_renh, last_valor_pilar, last_valor_multiplicador, last_valor_retranqueo As String
    Dim Last_VEEI_ref, Last_Potencia_ins, Last_VEEI_obj As String

    ''' <summary>
    ''' Shadow text from GenerarSombras, kept between procesar2 calls and reused while the Listado
    ''' reports windows as already generated.
    ''' </summary>
    Dim cerramientos_ventanas As String = ""

    ''' <summary>
    ''' Set by the argument check in Form1_Load; when False, iniciarzonas and refrescoIntensidad
    ''' exit at once and procesar1 uses a random scale.
    ''' </summary>
    Dim Conop As Boolean = False

    ''' <summary>
    ''' True means procesar2 must run Renombrar again and rebuild the polygon text; it is set on
    ''' construction and whenever chkNombres changes, and cleared after the rebuild.
    ''' </summary>
    Dim save As Boolean = True

    ''' <summary>
    ''' Text from cerramientosacadena, used in place of the header template when the database option
    ''' is chosen.
    ''' </summary>
    Dim cerramientos_generados As String

    Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        save = True

    End Sub

    ''' <summary>
    ''' Hides the optional controls, decides Conop from the arguments, sets the link and tooltips,
    ''' then runs procesar1; any error there shows a message and closes the form.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The multiplier box, its label and the file-picker button start hidden, so by default the
        ' input file comes only from the path set below.
        txtMultiplicador.Visible = False
        Button1.Visible = False
        Label4.Visible = False

        Dim args As String()
        args = Environment.GetCommandLineArgs()

        Dim min1 As Double
        Dim min2 As Double

        ' args(0) is the executable path, so Length > 2 means at least two user arguments; only
        ' args(2) is read.
        If args.Length > 2 Then
            'buscamos el candado

            file = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + "\dsdh.tmp"


            ' Parsed with the current culture; a non-numeric argument throws here, before the
            ' later Try block.
            min1 = Double.Parse(args(2), System.Globalization.CultureInfo.CurrentCulture.NumberFormat)
            ' Quadratic formula: min1 is the positive root m of 3m² + 7m + 86028121 = x, with x
            ' the parsed argument; when x is too small the square root is NaN and the comparison
            ' below is False.
            min1 = (-7 + Math.Sqrt(49 - 12 * (86028121.0 - min1))) / 6

            ' Minute count within the month: day 3 at 10:05 gives 3*1440 + 10*60 + 5 = 4925.
            min2 = (Now.Day * 24 * 60) + (Now.Hour * 60) + (Now.Minute)

            ' Conop is True only when both counts differ by at most 2; against 4925, a min1 of
            ' 4923.4 passes and 4922 fails.
            If Math.Abs(min2 - min1) <= 2 Then Conop = True Else Conop = False

        Else
            ' With fewer arguments the form is asked to close, and file stays unset.
            Me.Close()
        End If

        ' Conop decides the link text and target, and only with Conop is the picture box filled.
        If Conop Then
            LinkLabel1.Text = "Help Bulleted list (Word 2010) - 3"
            ' Only the last 20 characters of the label are clickable; LinkLabel1_LinkClicked opens
            ' Links(0).LinkData.
            LinkLabel1.LinkArea = New LinkArea(LinkLabel1.Text.Length - 20, 20)
            LinkLabel1.Links(0).LinkData = "http://docs.example/ayuda/listword3.html"
            PictureBox1.Image = My.Resources.candado
        Else
            LinkLabel1.Text = "AVISO, este es un programa de libre distribución para la Región Ejemplo"
            LinkLabel1.LinkArea = New LinkArea(LinkLabel1.Text.Length - 20, 20)
            LinkLabel1.Links(0).LinkData = "http://blog.example/2010/08/10/comentarios-sobre-la-nueva-version-0-9-2-1/"
        End If

        ' One balloon ToolTip instance serves every control; AutoPopDelay keeps each tip on screen
        ' for 6 seconds.
        Dim ToolTip1 As New ToolTip
        ToolTip1.AutoPopDelay = 6000
        ToolTip1.IsBalloon = True

        Dim texto As String

        texto = "Permite generar los datos ´por zona´ y no por plantas del archivo de salida EnergyPlus."
        texto &= ControlChars.NewLine

        texto &= "Sí se elige esta opción, el programa procesará internamente las plantas " & _
            "situadas en una misma orientación ´factorizando por el número de plantas´."

        ToolTip1.SetToolTip(CheckBox1, texto)


        texto = "Representa el valor del retranqueo [m] para cada zona, el valor por defecto es de 1,5[m]. El valor "
        texto &= ControlChars.NewLine
        texto &= "mostrado se refiere a la zona seleccionada en la lista de zonas. En caso de selección múltiple, "
        texto &= "se mostrará el valor de la última zona."
        texto &= ControlChars.NewLine & ControlChars.NewLine
        texto &= "El valor retranqueo especificado para una zona permite calcular la superficie en contacto con el terreno, "
        texto &= "en prinicipio, siguiendo la definición menos restrictiva (superficie apoyada en un plano inclinado a 45º "
        texto &= "una cota cota de profundidad equivalente al retranqueo)."

        ToolTip1.SetToolTip(Label1, texto)

        texto = "Permite especificar el número de renovaciones, se utilizará posteriormente para obtener la característica"
        texto &= ControlChars.NewLine & "higrométrica de las zonas y factor de demanda."

        ToolTip1.SetToolTip(Label2, texto)

        texto = "Valor numérico que representa el número de pilares que existen en una zona. Este dato permitirá corregir "
        texto &= "la cubicación de la zona para obtener el volumen neto."

        ToolTip1.SetToolTip(Label3, texto)

        texto = "Valor numérico opcional (por defecto multiplicador = 1), puede especificarse para incrementar el volumen "
        texto &= "de una zona en base a la multiplicación por este factor."

        ToolTip1.SetToolTip(Label4, texto)

        texto = "Clase higrométrica asignada a una zona, este parámetro es establecido en el programa en base a la intensidad "
        texto &= "de uso y el número de ´renovaciones año´ especificado."

        ToolTip1.SetToolTip(GroupBox1, texto)

        texto = "Selecciona los cerramientos para que el programa obtenga los parámetros:"
        texto &= ControlChars.NewLine
        texto &= "Conductividad térmica, área y coeficiente de transmitancia térmica a partir de la Base de datos "
        texto &= "del programa. Este dato es extraído en base a los objetos p_materials, p_glazing y p_gasses "
        texto &= "del archivo EnergyPlus. Seleccionando la opción 'por especificación', estos valores "
        texto &= "se toman directamente del archivo de EnegyPlus."

        ToolTip1.SetToolTip(GroupBox2, texto)

        texto = "Seleccionando la opción 'por especificación', el programa toma los parámetros del archivo de " & _
            "EnergyPlus para determinar las propiedades térmicas del cerramiento '(principalmente u y R)'."
        ToolTip1.SetToolTip(rdMatEst, texto)

        texto = "La opción 'base de datos', especifica que las propiedades térmicas: conductividad, viscosidad, etc., de los " & _
        "elementos que conformen el cerramiento se tomarán de la base de datos del programa."
        ToolTip1.SetToolTip(rdMatDB, texto)

        ' Empty text gives these buttons no tooltip.
        ToolTip1.SetToolTip(Button4, "")
        ToolTip1.SetToolTip(Button5, "")
        ToolTip1.SetToolTip(Button2, "")
        ToolTip1.SetToolTip(btnSalir, "")
        ToolTip1.SetToolTip(Button3, "")

        texto = "Mantiene los nombres originales de los cerramientos"
        ToolTip1.SetToolTip(chkNombres, texto)
        ' Any exception from the whole processing chain reaches the Catch, which reports it and
        ' closes the form rather than showing partial data.
        Try
            procesar1()
        Catch ex As Exception
            MsgBox("Se ha producido un error al procesar los datos de entrada." & vbNewLine &
            "Comprueba que el archivo cumple las especificaciones de EnergyPlus y que " &
            "contiene los datos de forma correcta." & vbNewLine &
            "Si no los contiene, completa los datos y vuelve a ejecutar el programa." & vbNewLine &
            " En caso de tener dudas, puedes consultar el apartado Ayuda > Datos EnergyPlus", vbCritical, "Error")
            Me.Close()
        End Try


    End Sub

    'realizo una búsqueda y selección de archivo
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Only a confirmed, non-empty .idf selection replaces file and reprocesses it from
        ' scratch.
        Dim openFileDialog1 As New OpenFileDialog

        openFileDialog1.Filter = ("Archivo EnergyPlus (*.idf)|*.idf")
        openFileDialog1.Title = ("Seleccione un archivo IDF")

        ' Show the Dialog.
        ' If the user clicked OK in the dialog
        ' and an .IDF file was selected, open it.
        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If openFileDialog1.FileName <> "" Then
                file = openFileDialog1.FileName
                procesar1()
            End If

        End If
    End Sub

    'genero las zonas
    Sub procesar1()

        ' Clears the displayed list and creates a fresh Listado, so earlier zone edits are
        ' discarded.
        lstzonas.Items.Clear()
        _listing = New HeatTransfer.Listado
        Dim semilla As New Random


        If Not Conop Then
            ' Without Conop the scale is random in [1.5, 2.5), rounded to three decimals:
            ' NextDouble 0.42376 gives 1.92376, stored as 1.924. With Conop it is exactly 1.
            GlobalValues.DefaultValues.DefaultScale = Math.Round(1.5 + semilla.NextDouble, 3)
        Else
            GlobalValues.DefaultValues.DefaultScale = 1
        End If

        ' Comments are stripped first; each builder below works on filelimpio, not the raw file.
        filelimpio = Limpiar.comentarios(file)

        ' The builders run in sequence on the same Listado: surfaces, then zones, then heights and
        ' volumes, then the climate province, before the zones are listed and the building type is
        ' worked out.
        Call _listing.generarCerramientos(filelimpio)
        Call _listing.GenerarZonas()
        Call _listing.alturayvolumen(filelimpio)

        'calculo la provincia climática
        _listing.provincia()

        ' iniciarzonas fills lstzonas and guesses the type from the floor count;
        ' refrescoIntensidad may then override that guess from the zone intensities.
        Call iniciarzonas()

        refrescoIntensidad()
    End Sub

    'genero los cerramientos
    Sub procesar2()

        ' Builds the report pieces and hands them to salidacorrecta. plantilla starts as a fixed
        ' header with the key words and column description, but is replaced by
        ' cerramientos_generados under the database option.
        Dim plantilla As String

        ' Nothing to report until procesar1 has created the Listado.
        If _listing Is Nothing Then Exit Sub

        Dim cerramientos_adyacentes As String = ""

        'cerramientos de interes
        Dim palabras_clave() As String = {"wall", "adiabatic", "ok", "rooftop", "slabgrade", "undergrounds", "underground", "buildingsurface", "skylights"}
        Dim i As Integer

        '*---------------------------------------

        plantilla = ""
        plantilla &= "Listado-General" & vbNewLine
        plantilla &= "EnergyPlus Weather File (EPW)" & vbNewLine

        plantilla &= "GENERACIÓN AUTOMÁTICA DE GEOMETRÍA " _
& "Y CARGAS TÉRMICAS A PARTIR DE EnergyPlus" & vbNewLine

        ' The key words are appended back to back, with no separator between them.
        For i = 0 To palabras_clave.Length - 1
            plantilla &= palabras_clave(i)
        Next

        '  objeto cerramiento
        plantilla &= "DESCRIPCIÓN DEL OBJETO<p>    ~~~	Object	Area [m2], Azimuth [grados], Tilt [grados], "
        plantilla &= "Mult., Cte1, Composición_hoja1, Cte2, A.Efic._Vn1, Composición_Cond_aire, "
        plantilla &= "Cte3, A.Efic._Vn3, Composición_hoja2, Cte4, A.Efic._Vn4, Composición_Cond_aire, "
        plantilla &= "Cte5, A.Efic._Vn5, Composición_hoja3, Cte6, A.Efic._Vn6, Cte7, A.Efic._Vn7, "
        plantilla &= "Decripción_A.Efic._Vn7, Cte8, A.Efic._Vn8, Descripción_A.Efic._Vn8, Cte9" & vbNewLine

        ' The average renewals are computed for the current type label, so the label set by
        ' iniciarzonas or refrescoIntensidad affects the result.
        Call _listing.renovacionmedia(tsstipo.Text)

        ' Window, surface-string and shadow generation run only while the Listado reports windows
        ' as not generated; other runs reuse the stored texts. cerramientosacadena reads
        ' Limpiar.dejarmateriales of the raw file, not filelimpio.
        If Not _listing.ventanasgeneradas Then
            _listing.generarVentanas(filelimpio)

            '*---------------------------------------
            'busco las zonas adyacentes para que no se muestre
            cerramientos_generados = _listing.cerramientosacadena(Limpiar.dejarmateriales(file))
            cerramientos_ventanas = _listing.GenerarSombras(filelimpio)
        End If

        ' Static locals keep their values across procesar2 calls, so the polygon text from the
        ' last rename survives until save turns True again.
        Static cerramientos_pol As String
        Static cerramientos_ok As String

        If save = True Then
            ' Renombrar gets the inverse of chkNombres: keeping the original names (checked)
            ' passes False.
            _listing.Renombrar(Not chkNombres.Checked)
            cerramientos_pol = _listing.CTEpoligonos
            save = False
        End If

        ' rdMatEst passes True to CTEenvolvente, meaning values by specification; otherwise it
        ' passes False and the generated surface text replaces the header template.
        If rdMatEst.Checked Then
            cerramientos_ok = _listing.CTEenvolvente(True)
        Else
            plantilla = cerramientos_generados
            cerramientos_ok = _listing.CTEenvolvente(False)
        End If

        ' Shadow text goes out only with CheckBox1 checked; otherwise an empty string is passed.
        If Me.CheckBox1.Checked Then cerramientos_adyacentes = cerramientos_ventanas Else cerramientos_adyacentes = ""

        ' Arguments map by position: the third, shadow text or empty, replaces the template's
        ' Almacen line, and the fourth, plantilla, replaces its Ventanas line.
        Call salidacorrecta(cerramientos_ok, cerramientos_pol, _
        cerramientos_adyacentes, plantilla)

    End Sub

    ''' <summary>
    ''' Lists each zone as "bloque ZoneName" and stores its key in lista_Zonas at the same index;
    ''' runs only with Conop and at least one zone.
    ''' </summary>
    Private Sub iniciarzonas()
        Dim zonasimu As HeatTransfer.Zone

        If Conop = False Then Exit Sub

        If Not _listing.listaZonas.Values.Count > 0 Then Exit Sub

        For Each zonasimu In _listing.listaZonas.Values
            lstzonas.Items.Add(zonasimu.bloque & " " & zonasimu.ZoneName)
            lista_Zonas.Add(zonasimu.Nombre)
        Next

        ' Selecting index 0 raises lstzonas_SelectedIndexChanged, which loads the first zone's
        ' values into the edit boxes.
        lstzonas.SelectedIndex = 0

        tssclima.Text = _listing.localidad


        ' More than two floors counts as Terciario: 3 floors gives Terciario and 2 gives
        ' Residencial.
        If _listing.listaplantas.Count > 2 Then
            tsstipo.Text = "Terciario"
        Else
            tsstipo.Text = "Residencial"
        End If
    End Sub


    ''' <summary>
    ''' Copies the embedded template line by line, replacing each marker line with generated text,
    ''' then offers to save the result; cancelling the dialog discards it.
    ''' </summary>
    Private Sub salidacorrecta(ByVal Envolvente As String, ByVal Poligonos As String, _
        ByVal Ventana As String, ByVal EnvolventeAdyacentes As String)

        '*---------------------------------------

        Dim linea As String

        Dim txtReader As New StringReader(My.Resources.plantilla)
        Dim sWriter As TextWriter = New StringWriter

        ' Peek returns -1 only at the end of the template text.
        Do While txtReader.Peek <> -1
            linea = txtReader.ReadLine()

            ' Lines are matched by their start and the first matching branch wins. Replacements
            ' use Write, not WriteLine, so each inserted text must carry its own line ends.
            If linea.StartsWith("C.1.1 D.L. CENS") Then
                sWriter.Write("C.1.1 D.L. CENS        en" + " " + _listing.localidad + vbTab + vbCrLf)

            ElseIf linea.StartsWith("Almacen") Then
                sWriter.Write(Ventana)

            ElseIf linea.StartsWith("Envolvente final") Then
                sWriter.Write(Envolvente)

            ElseIf linea.StartsWith("Cerramientos con ZON") Then
                sWriter.Write(Poligonos)

            ElseIf linea.StartsWith("Ventanas") Then
                sWriter.Write(EnvolventeAdyacentes)

            ElseIf linea.StartsWith("Salida de la caracterización") Then
                sWriter.Write(salidaCaracterizacion())

            Else
                ' Lines without a marker are copied unchanged, with a line end.
                sWriter.WriteLine(linea)
            End If
        Loop

        txtReader.Close()

        Dim SaveFileDialog1 As New SaveFileDialog

        SaveFileDialog1.Filter = "Archivos txt (*txt)|*txt"
        SaveFileDialog1.Title = "Save an Text File"
        SaveFileDialog1.FileName = "Salida_conversor.txt"

        If SaveFileDialog1.ShowDialog() = DialogResult.OK AndAlso SaveFileDialog1.FileName <> "" Then
            ' Written in the system default encoding; False overwrites any existing file of that
            ' name.
            Dim txtWriter As New StreamWriter(SaveFileDialog1.FileName, False, System.Text.Encoding.Default)
            txtWriter.Write(sWriter.ToString)
            txtWriter.Close()
        End If

        sWriter.Close()

    End Sub

    ''' <summary>
    ''' Returns False for empty text or for text IsNumeric rejects; the loop tests the whole text
    ''' each pass, so the result equals a single IsNumeric check.
    ''' </summary>
    Private Function Checker(ByVal micaja As TextBox) As Boolean
        Checker = True

        ' comprobamos que no es vacio
        If micaja.Text = "" Then
            Checker = False
            Exit Function
        End If

        ' comprobamos que es un valor numérico
        For i As Integer = 0 To micaja.Text.Length - 1
            If IsNumeric(micaja.Text) Then
            Else
                Checker = False
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' For any TextBox: shows its current text, then, if Checker rejects it, explains the expected
    ''' x,y format and cancels validation so focus stays in the box.
    ''' </summary>
    Private Sub comprobarcampoblock(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim micaja As TextBox

        micaja = CType(sender, TextBox)
        MsgBox(micaja.Text)

        If Checker(micaja) = False Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            e.Cancel = True
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        'cargo los  cerramientos

        Try
            ' Errors from procesar2 or from saving are reported but leave the form open, unlike
            ' errors at load.
            procesar2()
        Catch ex As Exception
            MsgBox("Se ha producido un error al procesar el archivo." & vbNewLine &
            "Comprueba que el archivo cumple las pecificaciones de EnergyPlus y que " &
            "contiene los datos de forma correcta." & vbNewLine &
            "Si no los contiene, completa los datos y vuelve a ejecutar el programa." & vbNewLine &
            " En caso de tener dudas, puedes consultar el apartado Ayuda > Datos EnergyPlus", vbCritical, "Error")
        End Try


    End Sub

    ''' <summary>
    ''' Decides the building type and whether the lighting group can be edited. Any zone whose
    ''' intensidad is not 1 and is below 29 (for example 5) makes the type Terciario and enables
    ''' lighting; otherwise lighting is disabled and the floor count decides, as in iniciarzonas.
    ''' </summary>
    Private Sub refrescoIntensidad()

        If Conop = False Then Exit Sub

        If Not lstzonas.Items.Count > 0 Then Exit Sub

        'definimos el tipo de arquitectura residencial

        For Each modelo As HeatTransfer.Zone In _listing.listaZonas.Values
            ' Values 2 to 28 pass this test; 29 and above fall in the gray group of
            ' lstoperacional.
            If modelo.intensidad <> 1 AndAlso _
                modelo.intensidad < 29 Then

                tsstipo.Text = "Terciario"
                grpIluminacion.Enabled = True
                Exit Sub
            End If
        Next

        grpIluminacion.Enabled = False

        If _listing.listaplantas.Count > 2 Then
            tsstipo.Text = "Terciario"
        Else
            tsstipo.Text = "Residencial"

        End If
    End Sub

    Private Sub lstzonas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstzonas.SelectedIndexChanged

        Dim attr As Integer = 3

        ' With every zone deselected there is no zone to show.
        If lstzonas.SelectedIndex = -1 Then Exit Sub
        ' Cleared first, so the assignments below, which raise TextChanged and
        ' SelectedIndexChanged on the edit controls, do not copy the shown zone's values onto the
        ' other selected zones.
        actualizando_zonas = False
        ' intensidad is used directly as the list index, so a stored intensity must be a valid row
        ' number of lstoperacional.
        lstoperacional.SelectedIndex = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).intensidad

        ' Doubles are shown in the current culture, the same culture the Validating and Validated
        ' handlers use to read them back.
        txtRenh.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).renh.ToString(System.Globalization.CultureInfo.CurrentCulture)
        txtPilares.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).pilares.ToString

        txtMultiplicador.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).multiplicador.ToString
        txtRetranqueo.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).retranqueo.ToString(System.Globalization.CultureInfo.CurrentCulture)

        txtPotIlum.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).Power.ToString(System.Globalization.CultureInfo.CurrentCulture)
        txtVEEIobj.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).VeeiObj.ToString(System.Globalization.CultureInfo.CurrentCulture)
        txtVEEIref.Text = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).VeeiRef.ToString(System.Globalization.CultureInfo.CurrentCulture)

        attr = _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndex)).higro
        ' higro 5 and 4 select their own buttons; any other value, 3 included, shows rdHigro3.
        Select Case attr
            Case 5
                rdHigro5.Checked = True
            Case 4
                rdHigro4.Checked = True
            Case Else '3
                rdHigro3.Checked = True
        End Select

        ' Remembered so that a later click on a header row can revert to this row.
        veelast = lstoperacional.SelectedIndex

        actualizando_zonas = True


    End Sub


    ''' <summary>
    ''' Paints lstoperacional in three colour groups. Rows 0, 14 and 28 are bold white headers on
    ''' dark olive, maroon and dim gray; rows 1–13 get olive text, rows 15–27 maroon, and later rows
    ''' gray.
    ''' </summary>
    Private Sub lstoperacional_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lstoperacional.DrawItem
        Dim fuente As System.Drawing.Font
        Dim colores As System.Drawing.Brush

        lstoperacional.DrawMode = DrawMode.OwnerDrawFixed
        e.DrawBackground()

        fuente = e.Font

        Select Case e.Index
            Case 0
                fuente = New Font(e.Font, FontStyle.Bold)
                colores = Brushes.White
                ' *--------------------------------------------
                e.Graphics.FillRectangle(Brushes.DarkOliveGreen, _
                New Rectangle(e.Bounds.X, e.Bounds.Y, _
                        e.Bounds.Width - 1, e.Bounds.Height - 1))

            Case 1 To 13
                colores = Brushes.DarkOliveGreen
                ' *--------------------------------------------
            Case 14
                fuente = New Font(e.Font, FontStyle.Bold)
                colores = Brushes.White
                ' *--------------------------------------------
                e.Graphics.FillRectangle(Brushes.Maroon, _
                New Rectangle(e.Bounds.X, e.Bounds.Y, _
                        e.Bounds.Width - 1, e.Bounds.Height - 1))

            Case 15 To 27

                colores = Brushes.Maroon
                ' *--------------------------------------------
            Case 28
                fuente = New Font(e.Font, FontStyle.Bold)
                colores = Brushes.White
                ' *--------------------------------------------
                e.Graphics.FillRectangle(Brushes.DimGray, _
                New Rectangle(e.Bounds.X, e.Bounds.Y, _
                        e.Bounds.Width - 1, e.Bounds.Height - 1))
            Case Else
                colores = Brushes.DimGray
        End Select

        ' Text is drawn over the background, and over the header fill where one was painted,
        ' inside the item bounds.
        e.Graphics.DrawString(lstoperacional.Items(e.Index), _
                                    fuente, _
                                    colores, _
                                    New RectangleF(e.Bounds.X, e.Bounds.Y, _
                                                    e.Bounds.Width, e.Bounds.Height))
        e.DrawFocusRectangle()
        ' Only the bold fonts created in this handler are disposed; e.Font belongs to the event.
        If fuente IsNot e.Font Then fuente.Dispose()
    End Sub

    Private Sub lstoperacional_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstoperacional.SelectedIndexChanged
        Dim i As Integer

        Dim check_attr As Boolean = False

        ' The flag is saved so it can be restored after the revert below, which re-enters this
        ' handler.
        check_attr = actualizando_zonas

        ' Header rows cannot be chosen: the selection goes back to veelast with write-back muted,
        ' so the re-entrant event stores nothing.
        If lstoperacional.SelectedIndex = 0 OrElse _
            lstoperacional.SelectedIndex = 14 OrElse _
            lstoperacional.SelectedIndex = 28 Then

            actualizando_zonas = False
            lstoperacional.SelectedIndex = veelast
            actualizando_zonas = check_attr
        Else

            ' Only user changes get here: the new row becomes the intensidad of every selected
            ' zone, the type and lighting are recomputed, and the row is kept as the fallback.
            If actualizando_zonas Then

                For i = 0 To lstzonas.SelectedIndices.Count - 1

                    _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).intensidad = lstoperacional.SelectedIndex


                Next

                refrescoIntensidad()
                veelast = lstoperacional.SelectedIndex

            End If
        End If

    End Sub

    ''' <summary>
    ''' Validated runs only after txtRenh_Validating accepted and normalized the text, so parsing in
    ''' the current culture matches that form; the value goes to every selected zone.
    ''' </summary>
    Private Sub txtRenh_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRenh.Validated

        Dim i As Integer

        If actualizando_zonas Then

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).renh = Double.Parse( _
                                    txtRenh.Text, Globalization.CultureInfo.CurrentCulture)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Enter is swallowed and focus moves to the next control in tab order, which triggers
    ''' Validating and Validated on this box just as Tab would.
    ''' </summary>
    Private Sub txtRetranqueo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRetranqueo.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If
    End Sub

    Private Sub txtRetranqueo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRetranqueo.Validated

        Dim i As Integer

        If actualizando_zonas Then

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).retranqueo = Double.Parse( _
                                    txtRetranqueo.Text, System.Globalization.CultureInfo.CurrentCulture)

            Next

        End If
    End Sub

    Private Sub txtPilares_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPilares.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Integer.Parse works here because txtPilares_Validating has already turned the text into a
    ''' whole number.
    ''' </summary>
    Private Sub txtPilares_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPilares.Validated
        Dim i As Integer

        If actualizando_zonas Then

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).pilares = Integer.Parse( _
                                    txtPilares.Text, Globalization.CultureInfo.CurrentCulture)

            Next

        End If
    End Sub

    Private Sub txtMultiplicador_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMultiplicador.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If
    End Sub

    Private Sub txtMultiplicador_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMultiplicador.Validated
        Dim i As Integer

        If actualizando_zonas Then

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).multiplicador = Integer.Parse( _
                                    txtMultiplicador.Text, Globalization.CultureInfo.CurrentCulture)

            Next

        End If
    End Sub

    ''' <summary>
    ''' Maps the checked radio button to 4 or 5, defaulting to 3, and stores that as higro of all
    ''' selected zones while user edits are active.
    ''' </summary>
    Private Sub setupHigro(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdHigro5.CheckedChanged, rdHigro5.CheckedChanged, rdHigro3.CheckedChanged
        Dim attr As Integer = 3
        Dim i As Integer

        If actualizando_zonas Then

            If rdHigro4.Checked Then : attr = 4
            ElseIf rdHigro5.Checked Then : attr = 5
            End If

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).higro = attr
            Next
        End If

    End Sub

    ''' <summary>
    ''' Concatenates the location and climate fields, the type label and the average renewals with
    ''' no separators. Numbers use the invariant culture, so decimals are written with '.' whatever
    ''' the user's culture.
    ''' </summary>
    Private Function salidaCaracterizacion() As String
        Dim salida As String

        salida = ""
        salida &= _listing.latitud.ToString(System.Globalization.CultureInfo.InvariantCulture)
        salida &= _listing.altitud.ToString(System.Globalization.CultureInfo.InvariantCulture)
        salida &= _listing.ispeninsular
        salida &= _listing.norte.ToString(System.Globalization.CultureInfo.InvariantCulture)
        salida &= _listing.localidad
        salida &= _listing.zonaclim
        salida &= _listing.norte.ToString(System.Globalization.CultureInfo.InvariantCulture)

        salida &= tsstipo.Text
        salida &= _listing.renmedia.ToString("", System.Globalization.CultureInfo.InvariantCulture)
        Return salida

    End Function


    ''' <summary>
    ''' Rejects non-numeric text with a message and e.Cancel, which keeps focus in the box. Accepted
    ''' text is normalized: '.' becomes ',', then ',' becomes the culture's decimal separator, and
    ''' CInt rounds the result. With ',' as the separator, "3.6" becomes "3,6" and then 4; CInt
    ''' rounds halves to even, so "2,5" gives 2.
    ''' </summary>
    Private Sub txtPilares_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPilares.Validating
        last_valor_pilar = txtPilares.Text

        If Not IsNumeric(txtPilares.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtPilares.Text = last_valor_pilar
            e.Cancel = True
        Else
            txtPilares.Text = CInt(txtPilares.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If

    End Sub

    Private Sub txtRenh_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRenh.Validating
        last_valor_renh = txtRenh.Text


        If Not IsNumeric(txtRenh.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtRenh.Text = last_valor_renh
            e.Cancel = True
        Else
            ' Same normalization, kept as a double: with ',' as the separator "0.5" becomes "0,5",
            ' and with '.' as the separator "0,5" becomes "0.5".
            txtRenh.Text = CDbl(txtRenh.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If
    End Sub

    Private Sub txtRenh_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtRenh.KeyPress

        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If
    End Sub

    Private Sub txtRetranqueo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtRetranqueo.Validating
        last_valor_retranqueo = txtRetranqueo.Text


        If Not IsNumeric(txtRetranqueo.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtRetranqueo.Text = last_valor_retranqueo
            e.Cancel = True
        Else
            txtRetranqueo.Text = CDbl(txtRetranqueo.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If

    End Sub

    Private Sub txtMultiplicador_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtMultiplicador.Validating
        last_valor_multiplicador = txtMultiplicador.Text


        If Not IsNumeric(txtMultiplicador.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtMultiplicador.Text = last_valor_multiplicador
            e.Cancel = True
        Else
            ' Whole numbers only, as for txtPilares; CInt rounds any fraction.
            txtMultiplicador.Text = CInt(txtMultiplicador.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If
    End Sub
    Private Sub txtPotIlum_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPotIlum.KeyPress

        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If

    End Sub

    Private Sub txtPotIlum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPotIlum.Validating
        Last_Potencia_ins = txtPotIlum.Text


        If Not IsNumeric(txtPotIlum.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtPotIlum.Text = Last_Potencia_ins
            e.Cancel = True
        Else
            txtPotIlum.Text = CDbl(txtPotIlum.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If


    End Sub

    Private Sub txtVEEIobj_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVEEIobj.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes on every keystroke whose text parses in the current culture; partial text that does
    ''' not parse, such as "-", is not stored. While a zone is being loaded actualizando_zonas is
    ''' False, so filling the box writes nothing.
    ''' </summary>
    Private Sub txtVEEIobj_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVEEIobj.TextChanged
        Dim valor As Double
        If actualizando_zonas AndAlso Double.TryParse(txtVEEIobj.Text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, _
                                                       System.Globalization.CultureInfo.CurrentCulture, valor) Then
            Dim i As Integer

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).VeeiObj = valor

            Next
        End If
    End Sub

    Private Sub txtVEEIobj_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVEEIobj.Validating
        Last_VEEI_obj = txtVEEIobj.Text


        If Not IsNumeric(txtVEEIobj.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtVEEIobj.Text = Last_VEEI_obj
            e.Cancel = True
        Else
            txtVEEIobj.Text = CDbl(txtVEEIobj.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If
    End Sub

    Private Sub txtVEEIref_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVEEIref.KeyPress
        If e.KeyChar = Convert.ToChar(Keys.Return) Then
            e.Handled = True
            Dim ctl As Control = Me.GetNextControl(CType(sender, Control), True)
            If Not (ctl Is Nothing) Then
                ctl.Focus()
            End If
        End If
    End Sub


    Private Sub txtVEEIref_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVEEIref.TextChanged
        Dim valor As Double
        If actualizando_zonas AndAlso Double.TryParse(txtVEEIref.Text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, _
                                                       Globalization.CultureInfo.CurrentCulture, valor) Then
            Dim i As Integer

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).VeeiRef = valor

            Next
        End If
    End Sub

    Private Sub txtVEEIref_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtVEEIref.Validating
        Last_VEEI_ref = txtVEEIref.Text


        If Not IsNumeric(txtVEEIref.Text) Then
            MsgBox("Valor no es posible, se esperaba un valor numérico en formato: x,y" & _
            ControlChars.NewLine & "donde (x) es un número entero y (y) puede ser fraccionario", MsgBoxStyle.OkOnly, "Datos erroneos")
            txtVEEIref.Text = Last_VEEI_ref
            e.Cancel = True
        Else
            txtVEEIref.Text = CDbl(txtVEEIref.Text.Replace(".", ",").Replace(",", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            e.Cancel = False
        End If
    End Sub

    Private Sub txtPotIlum_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPotIlum.TextChanged
        Dim i As Integer
        Dim valor As Double

        ' Same per-keystroke write as the VEEI boxes, storing the value as Power of each selected
        ' zone.
        If actualizando_zonas AndAlso Double.TryParse(txtPotIlum.Text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, _
                                                       System.Globalization.CultureInfo.CurrentCulture, valor) Then

            For i = 0 To lstzonas.SelectedIndices.Count - 1
                _listing.listaZonas(lista_Zonas(lstzonas.SelectedIndices(i))).Power = valor

            Next

        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' LinkData goes to the shell, so a web address opens in the default browser.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub

    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Enter

    End Sub

    Private Sub btnSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalir.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        System.Diagnostics.Process.Start("http://blog.example/empezar-a-utilizar/instalar-dbalider-0-5-1/primer-resultado/")

    End Sub

    '*---------------------------------------
    'genero archivo con las caracterizaciones
    Private Sub EscribirCaracterizacion()

        Dim SaveFileDialog1 As SaveFileDialog

        Dim txtWriter As TextWriter = New StringWriter

        ' Lines are built in memory first, and the file is written in one go only after the dialog
        ' is confirmed.
        Dim i As Integer

        'recorrer
        For i = 0 To lista_Zonas.Count - 1
            ' One line per listed zone:
            ' key;intensidad;higro;renh;retranqueo;VeeiObj;VeeiRef;Power;pilares, with '.' as the
            ' decimal mark. For example, "zonaA;5;3;0.5;1.5;2.2;3.5;10;4". LeerCaracterizacion
            ' reads the fields by these positions, so the order must stay the same in both.
            txtWriter.WriteLine(lista_Zonas(i) & ";" &
                                     CInt(_listing.listaZonas(lista_Zonas(i)).intensidad) & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).higro & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).renh.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat) & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).retranqueo.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat) & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).VeeiObj.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat) & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).VeeiRef.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat) & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).Power.ToString(System.Globalization.CultureInfo.InvariantCulture.NumberFormat) & ";" &
                                     _listing.listaZonas(lista_Zonas(i)).pilares)


        Next


        ' Salvamos
        SaveFileDialog1 = New SaveFileDialog
        SaveFileDialog1.Filter = "Archivos txt (*txt)|*txt"
        SaveFileDialog1.Title = "Guarda las caracterizaciones de las zonas"
        SaveFileDialog1.FileName = "caracterizaciones.cons"

        ' Cancelling discards the text; False overwrites any existing file of that name.
        If SaveFileDialog1.ShowDialog() = DialogResult.OK AndAlso SaveFileDialog1.FileName <> "" Then
            Dim txtStreamWriter As StreamWriter = New StreamWriter(SaveFileDialog1.FileName, False, System.Text.Encoding.Default)
            txtStreamWriter.Write(txtWriter.ToString)
            txtStreamWriter.Close()
        End If

        txtWriter.Close()

    End Sub

    ''' <summary>
    ''' Applies a file written by EscribirCaracterizacion: for each line whose first field is a
    ''' known zone key, fields 1 to 8 overwrite that zone's values; unknown keys are skipped.
    ''' </summary>
    Private Sub LeerCaracterizacion()

        Dim openFileDialog1 As New OpenFileDialog
        Dim archivo_cons As String

        openFileDialog1.Filter = ("Zona format (*.cons)|*.cons")
        openFileDialog1.Title = ("Seleccione un archivo con las caracterizaciones de las zonas")

        If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            If openFileDialog1.FileName <> "" Then
                archivo_cons = openFileDialog1.FileName

                'leemos el contenido
                Dim txtReader As TextReader = Nothing
                Dim sLine As String
                Dim DatosCaracterizacion() As String


                Try
                    txtReader = New StreamReader(archivo_cons, System.Text.Encoding.Default)

                    Do While txtReader.Peek <> -1

                        sLine = txtReader.ReadLine()

                        ' Fields are taken by position, matching the order EscribirCaracterizacion
                        ' writes.
                        DatosCaracterizacion = sLine.Split(";"c)

                        'buscamos la zona
                        If _listing.listaZonas.ContainsKey(DatosCaracterizacion(0)) Then
                            _listing.listaZonas(DatosCaracterizacion(0)).intensidad = CInt(DatosCaracterizacion(1))
                            _listing.listaZonas(DatosCaracterizacion(0)).higro = CInt(DatosCaracterizacion(2))
                            ' Decimals are parsed in the invariant culture, matching the '.' that
                            ' EscribirCaracterizacion writes.
                            _listing.listaZonas(DatosCaracterizacion(0)).renh = Double.Parse(DatosCaracterizacion(3), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                            _listing.listaZonas(DatosCaracterizacion(0)).retranqueo = Double.Parse(DatosCaracterizacion(4), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                            _listing.listaZonas(DatosCaracterizacion(0)).VeeiObj = Double.Parse(DatosCaracterizacion(5), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                            _listing.listaZonas(DatosCaracterizacion(0)).VeeiRef = Double.Parse(DatosCaracterizacion(6), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                            _listing.listaZonas(DatosCaracterizacion(0)).Power = Double.Parse(DatosCaracterizacion(7), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                            _listing.listaZonas(DatosCaracterizacion(0)).pilares = CInt(DatosCaracterizacion(8))
                        End If

                    Loop

                    ' Re-selects the first selected zone and recomputes the type. With no zone
                    ' selected, SelectedIndices(0) throws and the empty Catch swallows it, as it
                    ' does any parse error, leaving lines already applied in place.
                    lstzonas.SetSelected(lstzonas.SelectedIndices(0), True)
                    refrescoIntensidad()

                Catch ex As Exception

                Finally
                    ' The reader is closed whether reading finished or failed.
                    If txtReader IsNot Nothing Then txtReader.Close()
                End Try

            End If

        End If


    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        EscribirCaracterizacion()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        LeerCaracterizacion()
    End Sub

    Private Sub chkNombres_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNombres.CheckedChanged
        ' Forces procesar2 to rename and rebuild the polygon text on its next run.
        save = True
    End Sub
End Class
