Namespace My.Resources

    ''' <summary>
    ''' The program's own resources (My Project\Resources.resx).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("InstallServices.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' The help button's image (a blank placeholder).
        ''' </summary>
        Friend ReadOnly Property Help_16_256() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Help_16_256"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
