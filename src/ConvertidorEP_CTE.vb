''' <summary>
''' Serializes three kinds of building-catalogue records (materials, glazing and layered
''' constructions) into hand-built XML text. Each class is a plain holder of public fields that the
''' caller fills first. Its acadena then reads those fields and concatenates indented lines into one
''' element. Names pass through SecurityElement.Escape so characters such as &amp; or &lt; become
''' entities inside attribute values. Numbers use the invariant culture. A construction refers to
''' materials only by the id strings in its list.
''' </summary>
Public Class material
    Public nombreDB As String
    Public nombreCTE As String
    Public grosor As Double
    Public conductividad As Double
    Public densidad As Double
    Public calorespec As Double
    ''' <summary>
    ''' Selects the branch acadena writes: aire emits only a thermal resistance, while normal emits
    ''' thickness plus conductivity, density and specific heat.
    ''' </summary>
    Enum tipo
        normal
        aire
    End Enum
    Public tipomat As material.tipo
    ''' <summary>
    ''' Thermal resistance in m2*K/W, written only when tipomat is aire; in that case the
    ''' solid-material fields are not written.
    ''' </summary>
    Public resistencia As Double
    Public Function acadena() As String
        Dim tcad As String = ""
        tcad = "      " + "<material " + "id=" + Chr(34) + System.Security.SecurityElement.Escape(nombreCTE) & Chr(34) + ">" + vbCrLf
        If Me.tipomat = tipo.aire Then
            tcad += "            " + "<tipo>" + vbCrLf
            tcad += "                  " + "<material_aire>" + vbCrLf
            ' InvariantCulture keeps the decimal point whatever the user's locale, so 0.18 is
            ' written as "0.18" and never as "0,18".
            tcad += "                        <resistencia unidades=" + Chr(34) + "m2*K/W" + Chr(34) + " valor=" + Chr(34) + resistencia.ToString(System.Globalization.CultureInfo.InvariantCulture) + Chr(34) + "/>" + vbCrLf
            tcad += "                  " + "</material_aire>" + vbCrLf
            tcad += "            " + "</tipo>" + vbCrLf
        Else
            tcad += "            " + "<tipo>" + vbCrLf
            tcad += "                  " + "<material_solido>" + vbCrLf
            tcad += "                        <grosor unidades=" + Chr(34) + "m" + Chr(34) + " valor=" + Chr(34) + grosor.ToString(System.Globalization.CultureInfo.InvariantCulture) + Chr(34) + "/>" + vbCrLf
            tcad += "                  " + "</material_solido>" + vbCrLf
            tcad += "            " + "</tipo>" + vbCrLf
            tcad += "            " + "<propiedades>" + vbCrLf
            tcad += "                  " + "<simples>" + vbCrLf
            tcad += "                        <conductividad unidades=" + Chr(34) + "W/mK" + Chr(34) + " valor=" + Chr(34) + conductividad.ToString(System.Globalization.CultureInfo.InvariantCulture) + Chr(34) + "/>" + vbCrLf
            tcad += "                        <densidad unidades=" + Chr(34) + "kg/m3" + Chr(34) + " valor=" + Chr(34) + densidad.ToString(System.Globalization.CultureInfo.InvariantCulture) + Chr(34) + "/>" + vbCrLf
            tcad += "                        <calorespec unidades=" + Chr(34) + "J/kgK" + Chr(34) + " valor=" + Chr(34) + calorespec.ToString(System.Globalization.CultureInfo.InvariantCulture) + Chr(34) + "/>" + vbCrLf
            tcad += "                  " + "</simples>" + vbCrLf
            tcad += "            " + "</propiedades>" + vbCrLf
        End If
        tcad += "            " + "<descripcion>" + vbCrLf
        ' nombreCTE serves as both the element id and the catalogue id, so the two always match.
        tcad += "                  " + "<catalogo " + "id=" + Chr(34) + System.Security.SecurityElement.Escape(nombreCTE) + Chr(34) + "/>" + vbCrLf
        ' The manufacturer id is the last 30 characters of the name. For a 45-character name,
        ' Math.Max gives start 15 and Math.Min gives length 30. For a 12-character name, start is
        ' 0 and length is 12, so the whole name is kept.
        tcad += "                  " + "<fabricante id=" + Chr(34) + System.Security.SecurityElement.Escape(nombreCTE.Substring(Math.Max(0, nombreCTE.Length - 30), Math.Min(30, nombreCTE.Length))) + Chr(34) + "/>" + vbCrLf
        tcad += "                  <pais id=" + Chr(34) + "s/i" + Chr(34) + "/>" + vbCrLf
        tcad += "            <foto_ruta/>" + vbCrLf
        tcad += "            " + "</descripcion>" + vbCrLf
        tcad += "      " + "</material>" + vbCrLf

        Return tcad

    End Function

End Class
Public Class vidrio
    Public nombreDB As String
    Public nombreCTE As String
    Public Function acadena() As String


        Dim tcad As String = ""
        ' Only the name varies in this element; the composition list, the cover value of 0 and the
        ' country are fixed text.
        tcad = "      <vidrio id=" + Chr(34) + System.Security.SecurityElement.Escape(nombreCTE) + Chr(34) + ">" + vbCrLf
        tcad += "            <tipo>" + vbCrLf
        tcad += "                  <composicion>" + vbCrLf
        tcad += "                        <lista mat1=" + Chr(34) + "1" + Chr(34) + " />" + vbCrLf
        tcad += "                        <cubierta_vidrio unidades=" + Chr(34) + "m2K/W" + Chr(34) + " valor=" + Chr(34) + "0" + Chr(34) + "/>" + vbCrLf
        tcad += "                  </composicion>" + vbCrLf
        tcad += "            </tipo>" + vbCrLf
        tcad += "            <descripcion>" + vbCrLf
        ' Uses the same last-30-characters rule as material.acadena.
        tcad += "                  <fabricante " + "id=" + Chr(34) + System.Security.SecurityElement.Escape(nombreCTE.Substring(Math.Max(0, nombreCTE.Length - 30), Math.Min(30, nombreCTE.Length))) + Chr(34) + "/>" + vbCrLf
        tcad += "                  <pais id=" + Chr(34) + "s/i" + Chr(34) + "/>" + vbCrLf
        tcad += "                  <foto_ruta />" + vbCrLf
        tcad += "            </descripcion>" + vbCrLf
        tcad += "      </vidrio>" + vbCrLf

        Return tcad

    End Function
End Class
Public Class construccion
    Public NombreDB As String
    Public NombreCTE As String
    ''' <summary>
    ''' Material ids in layer order, written as given, so they link to material elements only by
    ''' matching text.
    ''' </summary>
    Public listamat As New List(Of String)
    ''' <summary>
    ''' Layer thicknesses, one per line in the grosores block; nothing checks that the count matches
    ''' listamat.
    ''' </summary>
    Public grosores As New List(Of Double)


    ''' <summary>
    ''' Both lists need at least one entry, because the last item is written outside each loop. On
    ''' an empty list, Count - 1 is -1 and the indexer throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function acadena() As String
        Dim i As Integer
        Dim cmat As String = ""
        Dim cgros As String = ""

        ' The loop stops one short of the end and the next line writes the final item. With three
        ' materials, indices 0 and 1 come from the loop and index 2 from that line.
        For i = 0 To listamat.Count - 2
            cmat += "<material id=" + Chr(34) + System.Security.SecurityElement.Escape(listamat(i)) + Chr(34) + "/>" + vbCr + vbLf
        Next
        cmat += "<material id=" + Chr(34) + System.Security.SecurityElement.Escape(listamat(listamat.Count - 1)) + Chr(34) + "/>" + vbCr + vbLf

        For i = 0 To grosores.Count - 2
            cgros += grosores(i).ToString(System.Globalization.CultureInfo.InvariantCulture) + vbCr + vbLf
        Next
        cgros += grosores(grosores.Count - 1).ToString(System.Globalization.CultureInfo.InvariantCulture) + vbCr + vbLf

        Return "<construccion " + "id=" + Chr(34) + System.Security.SecurityElement.Escape(NombreCTE) + Chr(34) + ">" + vbCr + vbLf + _
           "     <elemento>" + vbCr + vbLf + _
           "          <materiales>" + vbCr + vbLf + _
           cmat + _
           "          </materiales>" + vbCr + vbLf + _
           "          <grosores>" + vbCr + vbLf + _
           cgros + _
           "         </grosores>" + vbCr + vbLf + _
           "     </elemento>" + vbCr + vbLf + _
           "</construccion>" + vbCr + vbLf

    End Function
End Class
