Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As New Global.System.Resources.ResourceManager("extEDI.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property Caisse_Rech_32() As System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("Caisse_Rech_32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property update_32() As System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("update_32"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
