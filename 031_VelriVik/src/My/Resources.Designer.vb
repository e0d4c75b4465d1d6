Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The program's resources (My/Resources.resx).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("VelriVik.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Offline_activation_flow() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Offline_activation_flow"), Byte())
            End Get
        End Property

        Friend ReadOnly Property serveractutil() As Byte()
            Get
                Return CType(ResourceManager.GetObject("serveractutil"), Byte())
            End Get
        End Property

        Friend ReadOnly Property serveractutil_libFNP() As Byte()
            Get
                Return CType(ResourceManager.GetObject("serveractutil_libFNP"), Byte())
            End Get
        End Property
    End Module
End Namespace
