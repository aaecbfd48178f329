Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The pictures and the icon of Resources.resx. The art is missing: each file under
    ''' src/Resources is a blank placeholder of one flat colour.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Overspeed.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MainUI() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MainUI", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PowerUp() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PowerUp", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SpeedUp() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SpeedUp", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Ready() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ready", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UI() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UI", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Descrip() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Descrip", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Char() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Char", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property betatest() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("betatest", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Instructions() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Instructions", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mlgcredits() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mlgcredits", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property test1() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("test1", resourceCulture), Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
