Namespace My.Resources

    ''' <summary>
    ''' The project's own resources: the images embedded beside this file.
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' The animation shown while an import stage runs (a blank placeholder image).
        ''' </summary>
        Friend ReadOnly Property cargando_loading_028() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("cargando_loading_028.png"))
            End Get
        End Property

    End Module

End Namespace
