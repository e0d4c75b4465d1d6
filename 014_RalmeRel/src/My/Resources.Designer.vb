Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's resources (My/Resources.resx): the SQL scripts that the fixes and
    ''' frmMaintDelETLogRecords run through sqlcmd, and the help text.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("RalmeRel.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Data_Deletion() As String
            Get
                Return ResourceManager.GetString("Data_Deletion")
            End Get
        End Property

        Friend ReadOnly Property Delete_duplicate_AlarmsEvents() As String
            Get
                Return ResourceManager.GetString("Delete_duplicate_AlarmsEvents")
            End Get
        End Property

        Friend ReadOnly Property Reset_Fix_Script() As String
            Get
                Return ResourceManager.GetString("Reset_Fix_Script")
            End Get
        End Property

        Friend ReadOnly Property Help() As String
            Get
                Return ResourceManager.GetString("Help")
            End Get
        End Property
    End Module
End Namespace
