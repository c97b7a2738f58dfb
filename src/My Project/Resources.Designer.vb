Namespace My.Resources

    ' The direction item's two icons. Their art is missing, so both are blank placeholder images.
    Friend Module Resources

        Friend ReadOnly Property comy() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property comw() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property
    End Module
End Namespace
