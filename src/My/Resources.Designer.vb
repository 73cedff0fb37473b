Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  The project's strongly typed resources, read from My\Resources.resx.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DP_HwMig.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _1296804240_label_blue_buy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1296804240_label_blue_buy"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _1361800705_Help() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_1361800705_Help"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MySqlLib3() As Byte()
            Get
                Return CType(ResourceManager.GetObject("MySqlLib3"), Byte())
            End Get
        End Property
    End Module
End Namespace
