''' <summary>The ribbon's button images, from Resources.resx.</summary>
Namespace My.Resources
    Friend Module Resources
        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("ExcelTemplate1.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property image98() As System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("image98"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image1() As System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("image1"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
