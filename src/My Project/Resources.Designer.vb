' My Project/Resources.Designer.vb
' Strongly typed access to My Project/Resources.resx (embedded as SOLVONEX.Resources.resources):
' the two banner pictures of the main window and the splash screen.

Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SOLVONEX.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property DCS33_Banner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DCS33_Banner"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DCS33_SplashBanner() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DCS33_SplashBanner"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
