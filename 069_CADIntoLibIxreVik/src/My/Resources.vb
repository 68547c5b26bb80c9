' My.Resources of 069 CADIntoLibIxreVik, as the foundation table window (DLJCTableChangeFrm) reads it
' (My.Resources.Resources.基础注释, the picture of the footing labels beside its grid): the project's resource file is
' absent from the first commit, so the picture is absent art, a blank placeholder image (32 x 32: chosen here).
Namespace My.Resources
    Friend Module Resources
        Friend ReadOnly Property 基础注释 As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(32, 32)
            End Get
        End Property
    End Module
End Namespace
