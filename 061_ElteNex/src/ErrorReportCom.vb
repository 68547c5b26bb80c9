' Defines a Revit external command that points the shared module state at the active application
' and document, runs a start-up check, and then shows the ErrorReport dialog. The file also holds
' plain data classes for floor settings, quantity items, layer geometry and count records, plus
' DataClass, a keyed store of value lists. The command itself reads none of these data classes.
' Their public Collection fields get a fresh empty Collection in each new instance, so instances
' never share lists.
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit.CommInit
''' <summary>
''' Manual transaction mode means Revit opens no transaction around Execute, so any model change
''' made from the dialog must start its own transaction.
''' </summary>
<Transaction(TransactionMode.Manual), Regeneration(RegenerationOption.Manual), Journaling(JournalingMode.NoCommandData)>
Public Class ErrorReportCom
    Implements IExternalCommand
    Public Function Execute(commandData As ExternalCommandData, ByRef message As String, elements As ElementSet) As Result Implements IExternalCommand.Execute
        m_app = commandData.Application.Application
        m_doc = commandData.Application.ActiveUIDocument.Document
        ' When the check returns False, the command ends as Cancelled and the dialog is never
        ' created.
        If Not InitIncludeFuncAndProperty(commandData, "", m_SysPath, g_db) Then
            Return Result.Cancelled
        End If
        Dim ErrorReportFrm As ErrorReport = New ErrorReport
        ' ShowDialog blocks until the form closes. Its result is ignored, so the command reports
        ' Succeeded however the form was closed.
        ErrorReportFrm.ShowDialog()
        Return Result.Succeeded
    End Function
End Class

''' <summary>
''' Groups one floor's numeric settings with several independent Collection lists. ElmentCol has no
''' initializer and stays Nothing until something assigns it.
''' </summary>
Public Class FloorParamClass
    Public floorHeight As Integer   '层高
    Public swsjdpHeight As Double   '散水设计地皮高
    Public zjdpHeight As Double    '自然地坪高
    Public xs As Double             ' 系数
    Public pj As Double             '平均
    Public hntqd As Integer
    Public paperName As New Collection   '图纸名称
    Public layerData As New Collection   '图层信息
    Public ProperData As New Collection    '设置属性信息
    Public LayProData As New Collection   '获取特性信息
    Public CptCalCount As New Collection  '计算式名称
    Public CptCalRule As New Collection   '计算规则 
    Public CptCalCondition As New Collection '计算条件
    Public CptKJCondition As New Collection '扣减条件
    Public CptCountProper As New Collection  '工程量特性
    Public item As New Collection
    Public swlItem As New Collection '导出买数量对应的项目
    Public repeatPoint As New Collection
    Public ElmentCol As FilteredElementCollector
End Class

''' <summary>
''' Holds one quantity item: its category, its calculation formula and condition, and the
''' bill-of-quantities number, name, unit and type.
''' </summary>
Public Class FloorCountItemClass
    Public id As Integer '工程量项目id
    Public typeName As String '所属分类名称
    Public cptName As String '工程名称
    Public countItemid As Integer '计算式名称
    Public countItemname As String
    Public qd_no As String '   清单编号
    Public qd_name As String '   清单名称
    Public qd_dw As String '   单位
    Public qd_property As String '清单类型
    Public calItemId As Integer '计算式Id
    Public calJss As String '计算式
    Public calcondition As String '计算条件
    Public calIsSelect As Boolean '计算条件
    Public param As New Microsoft.VisualBasic.Collection
    Public MatrixingCondition As String '扣减条件
End Class
''' <summary>
''' Each instance gets three separate DataClass stores, so values set in one never appear in
''' another.
''' </summary>
Public Class ProperDataClass
    Public InsPro As New DataClass '添加特性信息
    Public PubPro As New DataClass
    Public Graphy As New DataClass
    Public GraphyID As Integer
End Class

Public Class DataClass
    ''' <summary>
    ''' Outer collection keyed by string, where each entry is an inner Collection holding every
    ''' value added under that key in insertion order.
    ''' </summary>
    Private Insclo As New Collection
    ''' <summary>
    ''' Appends rather than replaces, so calling it twice with key "k" stores two values. VB
    ''' Collection keys compare case-insensitively, so "K" and "k" share one list.
    ''' </summary>
    Public Sub SetValue(value As Object, key As String)
        'key：图形ＩＤ
        If Insclo.Contains(key) Then
            Dim clo As Collection = Insclo.Item(key)
            clo.Add(value)
        Else
            Dim clo As New Collection
            Insclo.Add(clo, key)
            clo.Add(value)
        End If
    End Sub
    ''' <summary>
    ''' Index is 1-based, like VB Collection. Example: after adding "a" then "b" under "k",
    ''' GetValue("k", 2) returns "b", while GetValue("k", 3) or an unknown key returns "".
    ''' </summary>
    Public Function GetValue(key As String, Optional Index As Integer = 1) As Object
        If Insclo.Contains(key) Then
            Dim clo As Collection = Insclo.Item(key)
            If clo.Count >= Index Then
                Return clo.Item(Index)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function

End Class
''' <summary>
''' Bundles line, pole and area geometry for one layer item, each part created fresh per instance.
''' </summary>
Public Class LayerDataClass
    Public LayPro As New LayProClass
    Public PoleParam As New PoleParamClass
    Public AreaParam As New AreaParamClass

End Class
Public Class LayProClass
    Public pid As Integer
    Public pt1x As Single
    Public pt1y As Single
    Public upHeight1 As String
    Public pt2x As Single
    Public pt2y As Single
    Public upHeight2 As String
    Public downHeight As String
    Public isProper As Integer '0是普通类型，1是杆，2是区域，3是标高
End Class
Public Class PoleParamClass
    Public pid As Integer
    Public ptx As Single
    Public pty As Single
    Public rotate As Single

End Class
Public Class AreaParamClass
    Public pid As Integer
    Public x1 As Single
    Public y1 As Single
    Public x2 As Single
    Public y2 As Single
    Public ang As Single
    Public Height As Integer
End Class
''' <summary>
''' Holds one computed quantity row: its floor range, drawing, name, position, formula, numeric
''' result and bill details.
''' </summary>
Public Class CountRecClass
    Public pid As Integer
    Public floorfrom As Integer
    Public floorto As Integer
    Public paperName As String
    Public cptClass As String
    Public fno As Integer
    Public fid As Integer
    Public name As String
    Public position As String
    Public formula As String
    Public result As Double
    Public pfid As Integer
    Public OrderId As Integer
    Public AddStr As String = ""
    Public remark As String = ""
    Public TQD As String = ""
    Public ProfessionalTypes As String = ""
    Public SystemType As String = ""
    Public LoopNumber As String = ""
    Public PropertyValue As String = ""
    Public JssName As String = ""
    Public calIsSelect As Boolean
    Public did As Integer
    Public qd_no As String '   清单编号
    Public qd_property As String = "" '清单类型
    Public qd_name As String '   清单名称
    Public qd_dw As String '   单位

    ''' <summary>
    ''' Copies only the fields listed here. AddStr, ProfessionalTypes, SystemType, LoopNumber,
    ''' PropertyValue, JssName, calIsSelect, did and the qd_ fields keep this object's current
    ''' values.
    ''' </summary>
    Public Sub SetValue(srcObj As CountRecClass)
        pid = srcObj.pid
        floorfrom = srcObj.floorfrom
        floorto = srcObj.floorto
        ' For strings, = Nothing is true for both Nothing and "". The source's own field is
        ' replaced with "" in place, so the source object changes too.
        If srcObj.paperName = Nothing Then
            srcObj.paperName = ""
        End If
        paperName = srcObj.paperName
        cptClass = srcObj.cptClass
        fno = srcObj.fno
        fid = srcObj.fid
        If srcObj.name = Nothing Then
            srcObj.name = ""
        End If
        name = srcObj.name
        If srcObj.position = Nothing Then
            srcObj.position = ""
        End If
        position = srcObj.position
        If srcObj.formula = Nothing Then
            srcObj.formula = ""
        End If
        formula = srcObj.formula
        result = srcObj.result
        pfid = srcObj.pfid
        OrderId = srcObj.OrderId
        ' remark and TQD are copied as they stand, without the Nothing-to-"" step used above.
        remark = srcObj.remark
        TQD = srcObj.TQD
    End Sub

End Class
