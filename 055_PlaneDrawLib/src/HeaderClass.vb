' Describes one table column by its header key, displayed title, actual width, width ratio and
' position in column order. The constructor fills every field at once, and each property reads and
' writes the matching public field.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid


Public Class HeaderClass
    Public _cataHeader As String '列头
    Public _titleMessage As String '列标题
    ''' <summary>
    ''' Widths are kept as text, so any arithmetic on them needs a numeric conversion first.
    ''' </summary>
    Public _columnWidth As String '列实际宽度
    Public _widthScale As String  '列宽比例
    Public _orderId As Integer   '顺序位置

    ''' <summary>
    ''' Each property wraps a public field, so a write through either one is seen by the other.
    ''' </summary>
    Public Property CataHeader() As String
        Get
            Return _cataHeader
        End Get
        Set(ByVal value As String)
            _cataHeader = value
        End Set
    End Property
    Public Property TitleMessage() As String
        Get
            Return _titleMessage
        End Get
        Set(ByVal value As String)
            _titleMessage = value
        End Set
    End Property

    Public Property ColumnWidth() As String
        Get
            Return _columnWidth
        End Get
        Set(ByVal value As String)
            _columnWidth = value
        End Set
    End Property

    Public Property WidthScale() As String
        Get
            Return _widthScale
        End Get
        Set(ByVal value As String)
            _widthScale = value
        End Set
    End Property
    Public Property OrderId() As Integer
        Get
            Return _orderId
        End Get
        Set(ByVal value As Integer)
            _orderId = value
        End Set
    End Property
    ''' <summary>
    ''' The order number comes first here, ahead of the header, title, width and ratio, which
    ''' differs from the field order.
    ''' </summary>
    Public Sub New(orderId As Integer, cataHeader As String, titleMessage As String, columnWidth As String, widthScale As String)
        _orderId = orderId
        _cataHeader = cataHeader
        _titleMessage = titleMessage
        _columnWidth = columnWidth
        _widthScale = widthScale
    End Sub
End Class
