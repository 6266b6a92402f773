Option Strict On
Option Explicit On

Namespace My.Resources

    ' The program's own resources (Resources.resx): the pictures on the main window's buttons.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PM1000.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Osci() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Osci"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Sphere() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Sphere"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
