''' <summary>
''' Holds one layer's settings as public fields with defaults: its number and name, its visibility,
''' selection, editing, line-capture and data-refresh flags, a scale range, and the default graphic
''' and label styles.
''' </summary>
Public Class GLayer
    Public G3E_FNO As Integer                  '圖層號
    Public Name As String                           '圖層名稱

    Public Visiable As Boolean = True                            '是否顯示
    Public Selected As Boolean = True                            '是否選取
    Public Writeable As Boolean = True                           '是否可修
    Public Captured As Boolean = True           '是否可拉線
    ''' <summary>
    ''' MaxScale and MinScale default to Integer.MaxValue and Integer.MinValue, the widest range an
    ''' Integer can hold.
    ''' </summary>
    Public MaxScale As Integer = 2147483647      '最大比例
    Public MinScale As Integer = -2147483648     '最小比例
    Public DataNeeded As Boolean = True         '自動更新資料


    Public UseLayerStyle As Boolean = True
#Region "預設樣式"
    'G3E_GRAPHIC
    Public GraphyPenWidth As Integer = 1            '線寬
    ''' <summary>
    ''' The three bytes of &amp;H808080 are equal, so this grey reads the same in RGB or BGR byte
    ''' order.
    ''' </summary>
    Public GraphyPenColor As Integer = &H808080         '線色
    Public BrushPattern As Integer = 0              '填滿樣式
    ''' <summary>
    ''' This field and BrushBackColor have no initializer, so they start at 0.
    ''' </summary>
    Public BrushForeColor As Integer                '填滿前景
    Public BrushBackColor As Integer                '填滿背景
    Public GraphyFont As String = "@Arial Unicode MS"                 '符號字型
    Public GraphySize As Integer = 12                '符號大小
    Public GraphySymbol As Integer = 74              '符號代號
    Public GraphyFontColor As Integer = &H808080            '符號顏色
    'G3E_LABEL
    Public NeedLabel As Boolean = False            '是否顯示註記
    Public LabelOverlap As Boolean = False         '是否壓蓋
    Public LabelColor As Integer = &HFF0000          '註記顏色
    Public LabelField As Integer = 0          '註記欄位
    Public LabelFont As String = ""     '註記字型
    Public LabelSize As Integer = 9                '註記大小
    ''' <summary>
    ''' This field and LabelTrans have no initializer, so they also default to 0.
    ''' </summary>
    Public LabelPos As Integer              '註記位置
    Public LabelTrans As Integer            '註記透明度
    Public LabelMinView As Integer = 1000        '註記顯示最大比例
#End Region

End Class
