''' <summary>
''' A dialog that lists arbitrary objects in a DevExpress grid and lets the user pick one. On load,
''' any column whose property is null or empty on the first object is hidden. An empty list fails at
''' the first-element lookup. OK stores the focused row in FocusRowObj and sets DialogResult, so
''' callers read FocusRowObj after the dialog returns OK.
''' </summary>
Public Class SupportSizeSettingForm
    Public FocusRowObj
    Private _listData As List(Of Object)

    Public Sub New(ByVal list As List(Of Object))
        InitializeComponent()
        _listData = list
    End Sub

    Private Sub SupportSizeSettingForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        gdcSize.DataSource = _listData
        ' 获取第一个元素
        Dim firstElement = _listData(0)
        ' 处理第一个元素的属性
        Dim elementType As Type = firstElement.GetType()
        Dim properties As Reflection.PropertyInfo() = elementType.GetProperties()

        For Each prop As Reflection.PropertyInfo In properties
            ' 获取属性值
            Dim propertyValue As Object = prop.GetValue(firstElement)
            ' 判断值是否为null或空字符串，如果是，则执行相应操作
            If String.IsNullOrEmpty(propertyValue) Then
                ' Columns are matched by property name. Only the first object decides visibility,
                ' so a column left empty in the first row stays hidden even if later rows have
                ' values.
                Dim grdColumn As DevExpress.XtraGrid.Columns.GridColumn = gvSize.Columns.ColumnByFieldName(prop.Name)
                grdColumn.Visible = False
            End If
        Next
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        FocusRowObj = gvSize.GetFocusedRow
        ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
