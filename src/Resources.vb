Namespace My.Resources
    ''' <summary>The project's resources; the logo is a blank placeholder.</summary>
    Friend Module Resources
        Friend ReadOnly Property Get_Weight_J2_OPOS As Bitmap
            Get
                Return New Bitmap(GetType(Resources).Assembly.GetManifestResourceStream("Get_Weight_J2_OPOS.png"))
            End Get
        End Property
    End Module
End Namespace
