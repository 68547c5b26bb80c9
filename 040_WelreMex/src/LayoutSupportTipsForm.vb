''' <summary>
''' Holds no state; the steps live only in its labels and picture.
''' </summary>
Public Class LayoutSupportTipsForm
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
End Class
