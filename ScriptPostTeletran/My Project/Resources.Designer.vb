Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the images of My Project\Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ScriptPostTeletran.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property arrow_down() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_down"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_up() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_up"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete_20() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete_20"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ic_delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ic_delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
