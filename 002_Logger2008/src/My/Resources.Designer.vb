Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Logger2008.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property BasketCyan() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BasketCyan", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CountryCodes() As String
            Get
                Return ResourceManager.GetString("CountryCodes", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Logger() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Logger", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Printer() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Printer", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Reset() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("Reset", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VLogo2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("VLogo2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
