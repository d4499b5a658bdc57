Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MercuryAPITest.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property RG900() As Byte()
            Get
                Return CType(ResourceManager.GetObject("RG900", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property SB07() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SB07", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property SB07M() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SB07M", resourceCulture), Byte())
            End Get
        End Property

        Friend ReadOnly Property no_button_pressed() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("no_button_pressed", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
