' My.Resources of JuniperSwitchSimGUI: the hand cursor (Hand) shown over a device in the network diagram.
Namespace My.Resources
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("JuniperSwitchSimGUI.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Hand() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Hand"), Byte())
            End Get
        End Property
    End Module
End Namespace
