Namespace My.Resources

    ' The images and the sound of My Project/Resources.resx (files in Resources/), as the forms name them.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("PrivaTor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Add() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AutoGroup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AutoGroup"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Go_back() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Go_back"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Go_forward() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Go_forward"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Settings_32x32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings_32x32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Setup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Setup"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property alpr_start() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("alpr_start"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property alpr_stop() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("alpr_stop"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property banner_dark() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("banner_dark"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property banner_light() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("banner_light"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property env_camera() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("env_camera"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property maximize_view() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("maximize_view"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property minimize_view() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("minimize_view"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property moon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("moon"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property next_group() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("next_group"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property no32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("no32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property no_signal() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("no_signal"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property not_working() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("not_working"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ocr_camera() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ocr_camera"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sun() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sun"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property yes32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("yes32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property plate_scanned_bell() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("plate_scanned_bell")
            End Get
        End Property
    End Module

End Namespace
