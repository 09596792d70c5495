Namespace My.Resources

    ''' <summary>
    ''' The images of Resources.resx, read through its ResourceManager.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("MlsExport.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property acc_064() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("acc_064"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property csv_064() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("csv_064"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property xlsx_064() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("xlsx_064"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
