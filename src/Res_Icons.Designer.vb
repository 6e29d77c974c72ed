' Stark typisierter Zugriff auf Res_Icons.resx

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Res_Icons

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("syrora.BIMeasy.Wizard.Res_Icons", GetType(Res_Icons).Assembly)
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

        Friend ReadOnly Property HG() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HG", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dir1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dir1", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property akt_on() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("akt_on", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property akt_of() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("akt_of", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property adm_of() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("adm_of", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pas_of() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pas_of", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PWDview() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PWDview", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
