Namespace My.Resources

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MassiveUnzip.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>Label of the unpack button while no run goes on.</summary>
        Friend ReadOnly Property UnzipButton1_1() As String
            Get
                Return ResourceManager.GetString("UnzipButton1_1")
            End Get
        End Property

        ''' <summary>Label of the unpack button while a run goes on, when it cancels the run.</summary>
        Friend ReadOnly Property UnzipButton1_2() As String
            Get
                Return ResourceManager.GetString("UnzipButton1_2")
            End Get
        End Property
    End Module

End Namespace
