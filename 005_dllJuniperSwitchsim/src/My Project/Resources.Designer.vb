Namespace My.Resources

    'Strongly typed access to the resources of the project (My.Resources).
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("dllJuniperSwitchsim.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        'The hand cursor (.cur file bytes) shown over the devices of the network diagram.
        Friend ReadOnly Property Hand() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Hand"), Byte())
            End Get
        End Property

    End Module

End Namespace
