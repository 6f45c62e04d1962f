'------------------------------------------------------------------------------
' The strongly typed access to My Project/Resources.resx, as Visual Studio writes it.
'------------------------------------------------------------------------------

Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("FenmeLin.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Background() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Background", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_X_OVER() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_X_OVER", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_X_ON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_X_ON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_X_OFF() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_X_OFF", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_INTERR_ON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_INTERR_ON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_INTERR_OVER() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_INTERR_OVER", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_INTERR_OFF() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_INTERR_OFF", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_ON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_ON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_OVER() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_OVER", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_OFF() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_OFF", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_COMUN_OFF() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_COMUN_OFF", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Boton_COMUN_ON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Boton_COMUN_ON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property step_off() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("step_off", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property step_on() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("step_on", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BandON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BandON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AttON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AttON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AntON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AntON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AmplON() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AmplON", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MapaMundi() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MapaMundi", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RENREVEL_PRESEL_2020_legend() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RENREVEL_PRESEL_2020_legend", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RENREVEL_CAT_front_GUI_b() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RENREVEL_CAT_front_GUI_b", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
