' My.Resources of 061 ElteNex: the project's resource file is absent from the first commit. What the files read:
'  - StCst1040, StCst13638, StCst13892, StCst13908, StCst8822: entries of the obfuscator's hidden string table,
'    read through its decoder member ol99ukmDA. Neither the table nor the decoder is in the tree; each gives back
'    no text of its own (an empty string). Nothing is decoded and no plain text stands in for an entry.
'  - Resources.logo组合圆1: the logo of the about box (HelpBox); the art is absent, so a blank placeholder image.
Namespace My.Resources

    Friend NotInheritable Class StCst1040
        Friend Shared ReadOnly Property ol99ukmDA As String = String.Empty
    End Class
    Friend NotInheritable Class StCst13638
        Friend Shared ReadOnly Property ol99ukmDA As String = String.Empty
    End Class
    Friend NotInheritable Class StCst13892
        Friend Shared ReadOnly Property ol99ukmDA As String = String.Empty
    End Class
    Friend NotInheritable Class StCst13908
        Friend Shared ReadOnly Property ol99ukmDA As String = String.Empty
    End Class
    Friend NotInheritable Class StCst8822
        Friend Shared ReadOnly Property ol99ukmDA As String = String.Empty
    End Class

    Friend Module Resources
        Friend ReadOnly Property logo组合圆1 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(64, 64)
            End Get
        End Property
    End Module
End Namespace
