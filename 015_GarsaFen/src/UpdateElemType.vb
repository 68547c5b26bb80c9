' Drives a type-replacement workflow. The user settles on one element whose category id is in
' ints, and NameOrTypeFrm decides the scope. On OK, every element of that type in the active view
' is selected and passed to SelectChangedFrm. On Yes, the user picks elements of the same
' category, which OST_SelectFilter admits through the shared intOST field. SelectChangedFrm's
' result picks the success or no-change message, and any other result ends the command quietly as
' Succeeded.
Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports System.Windows.Forms
Imports System.Windows
Imports System.Data
Imports System.Data.SqlClient

<TransactionAttribute(TransactionMode.Manual)>
<RegenerationAttribute(RegenerationOption.Manual)>
<JournalingAttribute(JournalingMode.UsingCommandData)>
Public Class UpdateElemType
    Implements Autodesk.Revit.UI.IExternalCommand

    Private m_revit As ExternalCommandData = Nothing
    Private m_app As Autodesk.Revit.ApplicationServices.Application
    Private m_activeDoc As Document

    ''' <summary>
    ''' The eleven accepted category ids. The message text that lists the supported categories is
    ''' written separately and is not derived from this array.
    ''' </summary>
    Private ints As Integer() = New Integer() {-2000011, -2000151, -2000100, -2000126, -2000032, -2000120, -2000014, -2001300, -2001330, -2001320, -2000023}

    Public Function Execute(ByVal commandData As ExternalCommandData, ByRef message As String, ByVal elements As Autodesk.Revit.DB.ElementSet) As Result Implements IExternalCommand.Execute
        If Not CType(LockClass.WELSAVIOLockClass.IsCheckMajor(LockClass.SpecialtyProductEnum.Family), Tuple(Of Boolean, String)).Item1 Then
            TaskDialog.Show("提示", "没有检测到加密狗")
            Return -1
        End If
        m_revit = commandData
        m_app = commandData.Application.Application
        m_activeDoc = commandData.Application.ActiveUIDocument.Document
        Dim rf As Reference = Nothing
        Dim slectElem As Element
        Dim selectEs As List(Of Element)
        selectEs = RevitLibIxreVik.RevitVersionClass.GetSelectElems(commandData.Application.ActiveUIDocument)
        Dim newLst As List(Of ElementId) = New List(Of ElementId)
        Dim continueSelect As Boolean = True
        '若已选择的构件只有一个，则直接提示。否则清空已选，重新选择
        If Not selectEs Is Nothing AndAlso selectEs.Count = 1 Then
            slectElem = selectEs(0)
            If Not ints.Contains(slectElem.Category.Id.IntegerValue) Then
                MsgBox("当前族类别：" & slectElem.Category.Name & ",不支持构件更换，请重新选择" & vbCr & "支持以下族类别添加修改后缀名：墙、常规模型、幕墙系统、柱、栏杆扶手、楼板、楼梯、窗、结构基础、结构柱、结构框架和门，请重新选择。", , "提示")
            Else
                newLst.Add(slectElem.Id)
                continueSelect = False
            End If
        ElseIf selectEs.Count > 1 Then
            MsgBox("仅支持选择一个构件确定要选择构件的类型，请重新选择一个构件。", , "提示")
        End If
        ' The loop repeats until an accepted element is picked. Esc makes PickObject throw, and
        ' the command then ends as Succeeded.
        Do While continueSelect
            Try
                rf = m_revit.Application.ActiveUIDocument.Selection.PickObject(ObjectType.Element, New TJSelectFilter, "选择构件")
            Catch ex As Exception
                Return Autodesk.Revit.UI.Result.Succeeded
            End Try
            If rf Is Nothing Then
                Return Autodesk.Revit.UI.Result.Succeeded
            End If

            slectElem = m_activeDoc.GetElement(rf.ElementId)
            If Not ints.Contains(slectElem.Category.Id.IntegerValue) Then
                MsgBox("当前族类别：" & slectElem.Category.Name & ",不支持构件更换，请重新选择" & vbCr & "支持以下族类别添加修改后缀名：墙、常规模型、幕墙系统、柱、栏杆扶手、楼板、楼梯、窗、结构基础、结构柱、结构框架和门，请重新选择。", , "提示")
            Else
                continueSelect = False
            End If
        Loop

        Dim trin As New Transaction(m_activeDoc, "selected")
        trin.Start()
        m_revit.Application.ActiveUIDocument.Selection.SetElementIds(newLst)
        trin.Commit()
        ' The type comes from the chosen element's GetTypeId, and NameOrTypeFrm shows its name and
        ' family name.
        Dim type = CType(m_activeDoc.GetElement(slectElem.GetTypeId()), ElementType)
        Dim frm As New NameOrTypeFrm
        frm.init(type.Name, type.FamilyName)
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then '按类型更换
            ' The ids of all elements of this type in the active view become the selection, and
            ' the same list goes to SelectChangedFrm. For example, 7 matches produce the message
            ' 7个构件更换成功 when it returns OK.
            Dim elemSet As IList(Of Element) = GetElementByType(m_activeDoc, type)
            Dim newLst1 As List(Of ElementId) = New List(Of ElementId)
            For Each el As Element In elemSet
                newLst1.Add(el.Id)
            Next
            trin.Start()
            m_revit.Application.ActiveUIDocument.Selection.SetElementIds(newLst1)
            trin.Commit()
            Dim frm1 As New SelectChangedFrm
            frm1.init(type, m_activeDoc, elemSet)
            frm1.ShowDialog()
            If frm1.DialogResult = DialogResult.OK Then
                MsgBox(elemSet.Count.ToString & "个构件更换成功", , "提示")
            ElseIf frm1.DialogResult = DialogResult.No Then
                MsgBox(elemSet.Count.ToString & "个构件未更换", , "提示")

            End If
        ElseIf frm.DialogResult = DialogResult.Yes Then '按族类型更换，默认为同一族下
            ' intOST must be set before PickObjects because OST_SelectFilter holds no reference to
            ' this instance and reads the Shared field. If the chosen element's category id is c,
            ' only elements of category c can be picked.
            intOST = type.Category.Id.IntegerValue
            Dim lst_e As New List(Of Element)
            Try
                ' A cancelled multi-pick throws and is swallowed here, leaving lst_e empty, which
                ' ends the command below.
                Dim pickobjects1 As IList(Of Reference) = m_revit.Application.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New OST_SelectFilter, "选择类型构件")
                For Each r In pickobjects1
                    Dim elem1 = m_activeDoc.GetElement(r.ElementId)
                    lst_e.Add(elem1)
                Next
            Catch ex As Exception
            End Try
            If lst_e Is Nothing OrElse lst_e.Count = 0 Then
                Return Autodesk.Revit.UI.Result.Succeeded

            End If
            Dim frm1 As New SelectChangedFrm
            frm1.init(type, m_activeDoc, lst_e)
            frm1.ShowDialog()
            If frm1.DialogResult = DialogResult.OK Then
                MsgBox(lst_e.Count.ToString & "个构件更换成功", , "提示")
            ElseIf frm1.DialogResult = DialogResult.No Then
                MsgBox(lst_e.Count.ToString & "个构件未更换", , "提示")

            End If
        End If

        Return Autodesk.Revit.UI.Result.Succeeded


    End Function


    ''' <summary>
    ''' Builds a filter on SYMBOL_ID_PARAM equal to type.Id, so an element passes only when its type
    ''' id is exactly this type. The collector is scoped to the active view, so elements outside
    ''' that view are never returned.
    ''' </summary>
    Private Function GetElementByType(ByVal doc As Document, ByVal type As ElementType) As IList(Of Element)
        Dim paramValueProvider As New ParameterValueProvider(New ElementId(Autodesk.Revit.DB.BuiltInParameter.SYMBOL_ID_PARAM))
        Dim numericEquals As New FilterNumericEquals
        Dim rule As New FilterElementIdRule(paramValueProvider, numericEquals, type.Id)
        Dim parameterFilter As New ElementParameterFilter(rule)
        Dim elemSet As IList(Of Element) = New FilteredElementCollector(doc, doc.ActiveView.Id).WherePasses(parameterFilter).ToElements()
        Return elemSet
    End Function
    ''' <summary>
    ''' This field is Shared so that OST_SelectFilter, which is created with no arguments, can read
    ''' the category chosen in Execute. It keeps the last value set by any run.
    ''' </summary>
    Private Shared intOST As Integer = 0
    Public Class OST_SelectFilter
        Implements ISelectionFilter

        ''' <summary>
        ''' Accepts an element only when its category id equals the value intOST holds at the moment
        ''' of the pick.
        ''' </summary>
        Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
            If elem.Category.Id.IntegerValue = intOST Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' References are never narrowed, so all filtering happens in AllowElement.
        ''' </summary>
        Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
            Return True
        End Function
    End Class
    ''' <summary>
    ''' Has the same shape as ChangeElemsName.TypeAndElems: one ElementType and a list of element
    ''' ids that starts empty.
    ''' </summary>
    Public Class TypeAndElems
        Public TypeName As ElementType
        Public Elems As List(Of ElementId) = New List(Of ElementId)
    End Class
End Class
