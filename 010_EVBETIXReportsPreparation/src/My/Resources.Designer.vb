Namespace My.Resources

    ''' <summary>
    ''' The program's embedded resources (My\Resources.resx).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("EVBETIX_Reports_Preparation.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The SetACL program that classFunc.AccessLevel writes to the Windows folder.
        ''' </summary>
        Friend ReadOnly Property SetACL() As Byte()
            Get
                Return CType(ResourceManager.GetObject("SetACL"), Byte())
            End Get
        End Property
    End Module
End Namespace
