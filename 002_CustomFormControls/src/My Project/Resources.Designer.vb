Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Typed access to the icons in My Project/Resources.resx (the file-type icons of the file lists).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CustomFormControls.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Combine() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Combine", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property complex() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("complex", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _Interface() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Interface", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Interface_Uncal() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Interface_Uncal", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property InterfaceArchive() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("InterfaceArchive", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Model() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Model", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ModelArchive() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ModelArchive", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Measurement() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Measurement", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property MeasurementArchive() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("MeasurementArchive", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Mechanism() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Mechanism", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PostCal() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("PostCal", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PostProcessor() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("PostProcessor", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property wave() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("wave", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property MonteCarlo() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("MonteCarlo", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SnP() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("SnP", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property WnP() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("WnP", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PVI() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("PVI", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Question() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Question", resourceCulture), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
