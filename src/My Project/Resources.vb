Namespace My.Resources

    ''' <summary>The project's resources.</summary>
    Friend Module Resources

        ''' <summary>The graphic sent to the signature pad; SignatureImage.bmp is a blank placeholder for the missing art.</summary>
        Friend ReadOnly Property SignatureImage() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("SignatureImage.bmp"))
            End Get
        End Property

    End Module

End Namespace
