Namespace My.Resources

    ''' <summary>
    ''' The project's art, read from Resources.resx (one entry a property).
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Webcam_step_motor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property led_green_black() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_green_black"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property led_red_black() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("led_red_black"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Webcam_background() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Webcam_background"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
