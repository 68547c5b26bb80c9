''' <summary>
''' A DevExpress text editor that carries two flags, IsNumber and IsNull, starting false and true;
''' edit-value changes go to the base handler.
''' </summary>
Public Class TextEditNumber
    Inherits DevExpress.XtraEditors.TextEdit
    Public Sub New()
        MyBase.New()
        IsNumber = False
        IsNull = True
    End Sub

    Public Property IsNumber As Boolean

    Public Property IsNull As Boolean

    Protected Overrides Sub OnEditValueChanging(e As DevExpress.XtraEditors.Controls.ChangingEventArgs)
        MyBase.OnEditValueChanging(e)
    End Sub

End Class
