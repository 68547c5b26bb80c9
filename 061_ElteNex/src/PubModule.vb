' Shared state read and written across the command, the initializer and the forms. Execute and
' ExeInit fill the database handles, the document and the application before other code uses them.
Imports RaldaZa.Az3D.Base
Imports RaldaZa.NetExtension.Interface
Module PubModule
    Public m_SysPath As String = ""
    Public g_db As SdfDB = Nothing
    Public g_SysDb As SdfDB = Nothing
    Public m_doc As Autodesk.Revit.DB.Document = Nothing
    Public m_commandData As Autodesk.Revit.UI.ExternalCommandData = Nothing
    Public m_app As Autodesk.Revit.ApplicationServices.Application = Nothing
    Public Val As Double = 0
    Public ZVal As Double = 0
    Public ClassType As String = ""
    Public insCpt As String = ""
    Public times As String = ""
    Public CcomputeZdyResultColl As New Collection '住宅
    '计算文本保留小数点的位数
    Public mToFixed As Integer = 3
    Public errInfoLog As String = ""
    Public errCount As Integer = 0
    Public sucCount As Integer = 0
    ''' <summary>
    ''' Collects elements that the error log and counters refer to; it starts empty for the session.
    ''' </summary>
    Public errElemList As New List(Of Autodesk.Revit.DB.Element)
    '属性增加系统、回路，所以从构件属性表中，如不存在“系统”,“回路”,则自动添加
    Public SystemLoopPropertyDic As Dictionary(Of String, String)
End Module
