Namespace My.Resources

    ''' <summary>
    ''' The project's pictures, embedded from the Resources folder.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property fetch() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("InstagramReader.fetch.png"))
            End Get
        End Property

    End Module

End Namespace
