Namespace My.Resources

    ''' <summary>
    ''' The program's images, embedded as plain files and read from the assembly's manifest, which
    ''' needs no resource serializer and so loads the same under Mono.
    ''' </summary>
    Friend Module Resources

        ''' <summary>
        ''' The folder button's icon on frmAccessData: a blank 16 x 16 placeholder.
        ''' </summary>
        Friend ReadOnly Property openfolderHS() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("GuestbookConverter.openfolderHS.png"))
            End Get
        End Property

    End Module

End Namespace
