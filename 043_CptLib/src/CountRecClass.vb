''' <summary>
''' Record describing one counted component, with floor range, names, formula text, numeric result
''' and 3D check collections. SetValue fills this record field by field from another instance.
''' </summary>
Public Class CountRecClass
    Public Sub SetValue(ByVal srcObj As CountRecClass)
        pid = srcObj.pid
        floorfrom = srcObj.floorfrom
        floorto = srcObj.floorto
        ' vbNullString is Nothing, and VB string equality treats Nothing and "" alike, so this
        ' writes "" back into the source record itself, and both records then hold "".
        If srcObj.paperName = vbNullString Then srcObj.paperName = ""
        paperName = srcObj.paperName ' 如果图纸名称为空的话导致构件汇总表无法查询 并且对于选择集中只有元素的识别时 选不中
        cptClass = srcObj.cptClass
        Caption = srcObj.Caption
        fno = srcObj.fno
        fid = srcObj.fid
        guid = srcObj.guid
        If srcObj.name = vbNullString Then srcObj.name = ""
        name = srcObj.name
        If srcObj.position = vbNullString Then srcObj.position = ""
        position = srcObj.position
        If srcObj.formula = vbNullString Then srcObj.formula = ""
        formula = srcObj.formula
        result = srcObj.result
        pfid = srcObj.pfid
        OrderId = srcObj.OrderId
        remark = srcObj.remark
        TQD = srcObj.TQD
        prop = srcObj.prop
        characteristic = srcObj.characteristic
        checkHost = srcObj.checkHost
        ' Collections are assigned by reference, so both records share the same objects and
        ' changes through one appear in the other.
        col3DCheckDedContent = srcObj.col3DCheckDedContent
        col3DCheckAddContent = srcObj.col3DCheckAddContent
        individualName = srcObj.individualName
        projectName = srcObj.projectName
        CalcCount = srcObj.CalcCount
    End Sub
    Public pid As Integer
    Public floorfrom As Integer
    Public floorto As Integer
    Public paperName As String
    Public cptClass As String
    Public Caption As String
    Public fno As Integer
    Public fid As Integer
    Public guid As String
    Public name As String
    Public position As String
    Public formula As String
    Public result As Double
    Public pfid As Integer
    Public OrderId As Integer
    ''' <summary>
    ''' SetValue does not copy AddStr or typeid, so a record filled that way keeps its own values
    ''' for them.
    ''' </summary>
    Public AddStr As String = ""
    Public remark As String = ""
    Public TQD As String = ""
    Public typeid As Integer
    Public prop As String = ""
    Public characteristic As String
    ''' <summary>
    ''' With no type given this is an Object field that can hold any value.
    ''' </summary>
    Public checkHost
    Public col3DCheckDedContent As Microsoft.VisualBasic.Collection
    Public col3DCheckAddContent As Microsoft.VisualBasic.Collection

    Public individualName As String
    Public projectName As String
    Public CalcCount As CalcCount
End Class
