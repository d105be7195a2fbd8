Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the example model, a load in procesar1's order, a form behind the licence
''' check, the events that a person raises on a control, and the answer to a dialog.
''' </summary>
Friend Module Ayuda
    Friend ReadOnly Modelo As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "modelo.txt")

    ''' <summary>
    ''' A model (the example by default) read through Listado as procesar1 reads it, at scale 1.
    ''' </summary>
    Friend Function Cargar(Optional fichero As String = Nothing) As HeatTransfer.Listado
        GlobalValues.DefaultValues.DefaultScale = 1
        Dim listado As New HeatTransfer.Listado
        Dim limpio As String = Limpiar.comentarios(If(fichero, Modelo))
        listado.generarCerramientos(limpio)
        listado.GenerarZonas()
        listado.alturayvolumen(limpio)
        listado.provincia()
        Return listado
    End Function

    ''' <summary>
    ''' Form1 with the example model loaded by procesar1. The test sets Conop itself: the tests
    ''' begin behind the launcher's token check.
    ''' </summary>
    Friend Function Abrir(conLicencia As Boolean) As Form1
        Dim form As New Form1
        GetType(Form1).GetField("Conop", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, conLicencia)
        form.file = Modelo
        form.procesar1()
        Return form
    End Function

    Friend Function RutaNueva(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & extension)
    End Function

    ''' <summary>
    ''' A new file holding the example model with one piece of text replaced.
    ''' </summary>
    Friend Function Variante(texto As String, por As String) As String
        Dim ruta As String = RutaNueva(".txt")
        File.WriteAllText(ruta, File.ReadAllText(Modelo).Replace(texto, por))
        Return ruta
    End Function

    Friend Sub Pulsar(boton As Control)
        Lanzar(boton, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Validating, then Validated unless it was cancelled, as leaving the field does.
    ''' </summary>
    Friend Sub Validar(caja As Control)
        Dim e As New ComponentModel.CancelEventArgs
        Lanzar(caja, "OnValidating", e)
        If Not e.Cancel Then Lanzar(caja, "OnValidated", EventArgs.Empty)
    End Sub

    Private Sub Lanzar(control As Control, metodo As String, e As EventArgs)
        GetType(Control).GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {e})
    End Sub
End Module

''' <summary>
''' Answers, from a WinForms timer, each dialog that opens while it lives: a file dialog gets the
''' path in its file-name box and a click on Save or Open; a message box is closed and its caption
''' kept in Titulos.
''' </summary>
Friend Class Respuesta
    Implements IDisposable

    Private ReadOnly reloj As New Timer With {.Interval = 50}
    Private ReadOnly ruta As String
    Friend ReadOnly Titulos As New List(Of String)

    Friend Sub New(Optional ruta As String = Nothing)
        Me.ruta = ruta
        AddHandler reloj.Tick, AddressOf Responder
        reloj.Start()
    End Sub

    Private Sub Responder(sender As Object, e As EventArgs)
        For Each dialogo As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim nombre = dialogo.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
            If nombre Is Nothing Then
                Titulos.Add(dialogo.Text)
                dialogo.Close()
            Else
                nombre.Text = ruta
                dialogo.Controls.OfType(Of Button).First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
    End Sub
End Class
