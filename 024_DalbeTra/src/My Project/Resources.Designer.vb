Namespace My.Resources

    ' The images of My Project/Resources.resx (files in Resources/), as the designers name them.
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DalbeTra.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function GetBitmap(name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property Add() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Add")
            End Get
        End Property

        Friend ReadOnly Property Clear() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Clear")
            End Get
        End Property

        Friend ReadOnly Property Color() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Color")
            End Get
        End Property

        Friend ReadOnly Property Color_balance() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Color_balance")
            End Get
        End Property

        Friend ReadOnly Property Delete() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Delete")
            End Get
        End Property

        Friend ReadOnly Property Edit() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Edit")
            End Get
        End Property

        Friend ReadOnly Property Eye() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Eye")
            End Get
        End Property

        Friend ReadOnly Property Folder_Small() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Folder_Small")
            End Get
        End Property

        Friend ReadOnly Property License() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("License")
            End Get
        End Property

        Friend ReadOnly Property Open_file() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Open_file")
            End Get
        End Property

        Friend ReadOnly Property Palette() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Palette")
            End Get
        End Property

        Friend ReadOnly Property Pause_32x32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Pause_32x32")
            End Get
        End Property

        Friend ReadOnly Property Play_32x32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Play_32x32")
            End Get
        End Property

        Friend ReadOnly Property Redo_v2() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Redo_v2")
            End Get
        End Property

        Friend ReadOnly Property RestoreImage() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("RestoreImage")
            End Get
        End Property

        Friend ReadOnly Property Save_as() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Save_as")
            End Get
        End Property

        Friend ReadOnly Property Save_file() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Save_file")
            End Get
        End Property

        Friend ReadOnly Property Setup() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Setup")
            End Get
        End Property

        Friend ReadOnly Property Stop_32x32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Stop_32x32")
            End Get
        End Property

        Friend ReadOnly Property Web_camera_v2() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Web_camera_v2")
            End Get
        End Property

        Friend ReadOnly Property ZoomSelection() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("ZoomSelection")
            End Get
        End Property

        Friend ReadOnly Property Zoom_in() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Zoom_in")
            End Get
        End Property

        Friend ReadOnly Property Zoom_out() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Zoom_out")
            End Get
        End Property

        Friend ReadOnly Property alpr_start() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("alpr_start")
            End Get
        End Property

        Friend ReadOnly Property alpr_stop() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("alpr_stop")
            End Get
        End Property

        Friend ReadOnly Property app_banner() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("app_banner")
            End Get
        End Property

        Friend ReadOnly Property no32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("no32")
            End Get
        End Property

        Friend ReadOnly Property no_signal() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("no_signal")
            End Get
        End Property

        Friend ReadOnly Property publish_results() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("publish_results")
            End Get
        End Property

        Friend ReadOnly Property quit() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("quit")
            End Get
        End Property

        Friend ReadOnly Property yes32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("yes32")
            End Get
        End Property
    End Module

End Namespace
