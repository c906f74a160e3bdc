Namespace My.Resources

    ''' <summary>
    ''' The module's images, embedded from Resources\*.png. The art is missing, so each file is a
    ''' blank placeholder.
    ''' </summary>
    Friend Module Resources

        Private Function Load(name As String) As Bitmap
            Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream(name & ".png"))
        End Function

        Friend ReadOnly Property Vendor As Bitmap
            Get
                Return Load("Vendor")
            End Get
        End Property

        Friend ReadOnly Property Create As Bitmap
            Get
                Return Load("Create")
            End Get
        End Property

        Friend ReadOnly Property Search As Bitmap
            Get
                Return Load("Search")
            End Get
        End Property

        Friend ReadOnly Property SwitchIcon As Bitmap
            Get
                Return Load("SwitchIcon")
            End Get
        End Property

    End Module

End Namespace
