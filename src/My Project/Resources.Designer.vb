Namespace My.Resources

    'Strongly typed access to the images in Resources.resx.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("XLSX2DXF.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property autocad() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("autocad"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property filesaveas32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("filesaveas32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property get_info() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("get_info"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property x_office_spreadsheet32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("x_office_spreadsheet32"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
