Namespace My.Resources

    ' My.Resources: the project's images, read from My/Resources.resx (embedded as
    ' CommonLibVB.Resources.resources). The art there is blank placeholders.
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private _resource_manager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resource_manager Is Nothing Then
                    _resource_manager = New Global.System.Resources.ResourceManager("CommonLibVB.Resources", GetType(Resources).Assembly)
                End If
                Return _resource_manager
            End Get
        End Property

        ''' <summary>
        ''' The help icon of CheckBoxPlus.
        ''' </summary>
        Friend ReadOnly Property help() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("help"), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property meme_cool() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("meme_cool"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property meme_flipping() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("meme_flipping"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property meme_ok() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("meme_ok"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
