Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of My Project/Resources.resx, read back as the form's designer asks for them.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("lorlaLio.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MSACCESS_0() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MSACCESS_0"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property msoev_0() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("msoev_0"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
