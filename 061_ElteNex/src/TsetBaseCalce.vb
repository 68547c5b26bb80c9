' Revit external command that checks the line-length calculation on exactly one selected element.
' It first stores the command context and the shared document, then runs the common
' initialisation. It then wraps the element in an FGLineFamily and shows the returned formula and
' computed length in a message box.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLib

<Autodesk.Revit.Attributes.Transaction(TransactionMode.Manual)>
<Regeneration(RegenerationOption.Manual)>
<Journaling(JournalingMode.NoCommandData)>
Public Class TsetBaseCalce
    Implements IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    Public Function Execute(ByVal commandData As ExternalCommandData,
                ByRef message As String,
                ByVal elements As ElementSet) As Result _
                Implements IExternalCommand.Execute
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        ' The shared PubModule.m_doc is set here because other calculation code may read the
        ' active document from it.
        PubModule.m_doc = commandData.Application.ActiveUIDocument.Document

        '获取选择集
        Dim elems As List(Of Element) = RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)

        ' Any selection count other than one shows a notice and still returns Succeeded.
        If elems.Count <> 1 Then
            MsgBox("只能选一个元素进行测试,返回。", MsgBoxStyle.OkOnly, "提示")
            Return Result.Succeeded
        End If

        '初始化，一定要有，不然不能准确计算 
        Dim strError As String = ""
        ' Initialisation must run before the family object is built; if it fails, the command
        ' returns Succeeded without any message.
        Dim res As Boolean = AZCommInit.CommInit.InitIncludeFuncAndProperty(commandData, strError, m_SysPath, g_db, g_SysDb)
        If (res = False) Then
            Return (Result.Succeeded)
        End If


        Dim baseType As BasicsFamily = New FGLineFamily(elems(0), AZCommInit.CommInit.BaseProperty)
        Dim lbsfamily As LineBaseFamily = TryCast(baseType, LineBaseFamily)


        ' The arguments are LineLength(True, True); the message pairs the result with
        ' JSReturnsFormula.
        Dim str = lbsfamily.LineLength(True, True).ToString

        MsgBox("计算公式：" & lbsfamily.JSReturnsFormula & vbNewLine & "计算结果:" & str, MsgBoxStyle.OkOnly, "提示")


        Return Result.Succeeded

    End Function


End Class
