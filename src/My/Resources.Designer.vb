Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The resources of My/Resources.resx: the padlock shown in licensed mode and the output
    ''' template that salidacorrecta fills.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("ConversorEP_CTE1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property candado() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("candado"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property plantilla() As String
            Get
                Return ResourceManager.GetString("plantilla")
            End Get
        End Property
    End Module

End Namespace
