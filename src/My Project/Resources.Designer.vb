Namespace My.Resources
    ''' <summary>The My.Resources module for Resources.resx.</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("InternetArchiveDownloader.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property folder01_011() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder01_011"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ico07_005() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ico07_005"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property dialog01_005() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("dialog01_005"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow24_001() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow24_001"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sozai_cman_jp_20170210163241() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sozai_cman_jp_20170210163241"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sozai_cman_jp_20170210163401() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sozai_cman_jp_20170210163401"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sozai_cman_jp_20170210163347() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sozai_cman_jp_20170210163347"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property qmark01_013() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("qmark01_013"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property s32_floppy() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("s32_floppy"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
