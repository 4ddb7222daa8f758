Namespace My.Resources

    ''' <summary>
    ''' The program's images: help.png is the help icon of the import screen's Pic1-Pic4, a blank
    ''' placeholder.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property help() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("SelviNo.help.png"))
            End Get
        End Property
    End Module
End Namespace
