' The project's own resources (Resources.resx) are not in the tree: the menu icons that the code reads are blank
' 16x16 placeholder images, made once on first use.
Namespace My.Resources
    Friend Module Resources
        Private ReadOnly images As New Dictionary(Of String, System.Drawing.Bitmap)

        Private Function Placeholder(name As String) As System.Drawing.Bitmap
            Dim image As System.Drawing.Bitmap = Nothing
            If Not images.TryGetValue(name, image) Then
                image = New System.Drawing.Bitmap(16, 16)
                images.Add(name, image)
            End If
            Return image
        End Function

        Friend ReadOnly Property _01_Copy() As System.Drawing.Bitmap
            Get
                Return Placeholder("_01_Copy")
            End Get
        End Property

        Friend ReadOnly Property _02_Clip() As System.Drawing.Bitmap
            Get
                Return Placeholder("_02_Clip")
            End Get
        End Property

        Friend ReadOnly Property _03_Paste() As System.Drawing.Bitmap
            Get
                Return Placeholder("_03_Paste")
            End Get
        End Property

        Friend ReadOnly Property _04_Delete() As System.Drawing.Bitmap
            Get
                Return Placeholder("_04_Delete")
            End Get
        End Property

        Friend ReadOnly Property _05_MoveDown() As System.Drawing.Bitmap
            Get
                Return Placeholder("_05_MoveDown")
            End Get
        End Property

        Friend ReadOnly Property _06_MoveUp() As System.Drawing.Bitmap
            Get
                Return Placeholder("_06_MoveUp")
            End Get
        End Property

        Friend ReadOnly Property _07_NewAfter() As System.Drawing.Bitmap
            Get
                Return Placeholder("_07_NewAfter")
            End Get
        End Property

        Friend ReadOnly Property _08_NewBefore() As System.Drawing.Bitmap
            Get
                Return Placeholder("_08_NewBefore")
            End Get
        End Property

        Friend ReadOnly Property _09_NewChild() As System.Drawing.Bitmap
            Get
                Return Placeholder("_09_NewChild")
            End Get
        End Property

        Friend ReadOnly Property _10_NewParent() As System.Drawing.Bitmap
            Get
                Return Placeholder("_10_NewParent")
            End Get
        End Property

        Friend ReadOnly Property _11_Rename() As System.Drawing.Bitmap
            Get
                Return Placeholder("_11_Rename")
            End Get
        End Property

        Friend ReadOnly Property _12_NewSystem() As System.Drawing.Bitmap
            Get
                Return Placeholder("_12_NewSystem")
            End Get
        End Property

    End Module
End Namespace
