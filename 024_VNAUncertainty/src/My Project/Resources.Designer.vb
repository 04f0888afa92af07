Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Typed access to the icons in My Project/Resources.resx (the tab icons).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("VNAUncertainty.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MonteCarlo() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("MonteCarlo"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _Interface() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Interface"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Measurement() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Measurement"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PostProcessor() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("PostProcessor"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
