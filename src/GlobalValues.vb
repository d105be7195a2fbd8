Namespace Global.GlobalValues

    ''' <summary>
    ''' Values shared by every part of one load. procesar1 sets DefaultScale (1 with the licence, a
    ''' random 1.5 to 2.5 without) and Vertex3D multiplies each coordinate read as text by it.
    ''' DefaultOffset is the highest Z of any floor vertex read by generarCerramientos, which only
    ''' ever raises it; GenerarZonas takes the top storey's height from it.
    ''' </summary>
    Public Class DefaultValues
        Public Shared DefaultScale As Double = 1
        Public Shared DefaultOffset As Double = 0
    End Class

End Namespace
