Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   Strongly typed access to My Project/Resources.resx (blank placeholder images).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SyraLia.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property favicon32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("favicon32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NavBar() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NavBar", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
