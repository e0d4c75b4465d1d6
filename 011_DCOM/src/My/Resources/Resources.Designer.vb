Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The strongly typed resources of the program: the check and cross images of the status icons.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DCOM.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property psd_check_and_cross_icons_copy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("psd_check_and_cross_icons_copy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property psd_check_and_cross_icons_copy1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("psd_check_and_cross_icons_copy1"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
