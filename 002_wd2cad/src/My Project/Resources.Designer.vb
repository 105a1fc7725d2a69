Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("wd2cad.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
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

        Friend ReadOnly Property CAD_DK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CAD_DK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property COPY_DK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("COPY_DK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EXCEL_DK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EXCEL_DK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PRINT_DK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PRINT_DK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SAVE_DK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SAVE_DK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WORD_DK() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WORD_DK", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
