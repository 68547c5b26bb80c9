' Displays calculation formula rows for one Revit element in two grids, a Qd grid and a De grid.
' When built with a UIControlledApplication, the form listens to Revit's Idling event, and each
' tick reads the current selection. If the first selected element has changed and the dockable
' pane is shown, LoadData runs a ComputingComponent calculation and passes the resulting rules to
' an Init overload, which binds both grids. An empty selection or a hidden pane clears the grids
' once. The Init overloads can also be called directly with rules that are already computed.
Imports Autodesk.Revit.DB
Imports RaldaZa.Az3D.Base
Imports RaldaZa.Az3D.Base.Model
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Events
Imports RaldaZa.NetExtension.Interface
Imports System.Runtime.InteropServices
Imports PeltaTia
Imports RevitLib

Public Class AZSingleElemCalcFrm

#Region "方法"
    ''' <summary>
    ''' Builds one row per formula, copying the element's id, name, speciality and type into every
    ''' row. The Qd and De grids get separate lists, except when the model is Nothing: then both
    ''' grids share one empty list.
    ''' </summary>
    Public Sub Init(ByVal tempNewModel As NewRealityCalculateModel)
        Dim datasource As New List(Of SingleCalculateVModel)

        If tempNewModel Is Nothing = False Then
            lbElemName.Text = tempNewModel.CptCalcSingle.CptName
            For Each item In tempNewModel.CptCalcSingle.QdRulesFormulaList
                Dim tempModel As New SingleCalculateVModel
                tempModel.CalculateResult = item.FormulaValue
                tempModel.ElemId = tempNewModel.CptCalcSingle.Id
                tempModel.ElemName = tempNewModel.CptCalcSingle.CptName
                tempModel.SpecialityName = tempNewModel.CptCalcSingle.Speciality
                tempModel.Formula = item.FormulaString
                tempModel.TypeName = tempNewModel.CptCalcSingle.TypeName
                tempModel.CalcuItemName = item.ItemName
                datasource.Add(tempModel)
            Next
            SingleCalculateGridControl_Qd.DataSource = datasource
            datasource = New List(Of SingleCalculateVModel)
            For Each item In tempNewModel.CptCalcSingle.DeRulesFormulaList
                Dim tempModel As New SingleCalculateVModel
                tempModel.CalculateResult = item.FormulaValue
                tempModel.ElemId = tempNewModel.CptCalcSingle.Id
                tempModel.ElemName = tempNewModel.CptCalcSingle.CptName
                tempModel.SpecialityName = tempNewModel.CptCalcSingle.Speciality
                tempModel.Formula = item.FormulaString
                tempModel.TypeName = tempNewModel.CptCalcSingle.TypeName
                tempModel.CalcuItemName = item.ItemName
                datasource.Add(tempModel)
            Next
            SingleCalculateGridControl_De.DataSource = datasource
        Else
            SingleCalculateGridControl_Qd.DataSource = datasource
            SingleCalculateGridControl_De.DataSource = datasource
        End If
    End Sub
    ''' <summary>
    ''' Binds the rules' formula lists straight to the grids without copying them. When the rules
    ''' are Nothing, both grids get the same empty list.
    ''' </summary>
    Public Sub Init(ByVal elem As Element, ByVal tempNewModel As BillQuotaRules)
        lbElemName.Text = elem.Name
        If tempNewModel Is Nothing = False Then
            Debug.Write(elem.Name)
            SingleCalculateGridControl_Qd.DataSource = tempNewModel.QdRulesFormulaList
            SingleCalculateGridControl_De.DataSource = tempNewModel.DeRulesFormulaList
        Else
            Dim tempDatas As New List(Of SingleRealityModel)
            SingleCalculateGridControl_Qd.DataSource = tempDatas
            SingleCalculateGridControl_De.DataSource = tempDatas
        End If
    End Sub
    ''' <summary>
    ''' Flattens every rules object into one Qd list and one De list, keeping their order. For
    ''' example, two rules objects with 2 and 3 Qd formulas give 5 Qd rows.
    ''' </summary>
    Public Sub Init(ByVal elem As Element, ByVal list As List(Of BillQuotaRules))
        lbElemName.Text = elem.Name
        If Not list Is Nothing AndAlso list.Count > 0 Then
            Dim tempQd As New List(Of SingleCalculateVModel)
            Dim tempDe As New List(Of SingleCalculateVModel)
            For Each item In list
                For Each tempQdItem In item.QdRulesFormulaList
                    tempQd.Add(New SingleCalculateVModel(tempQdItem))
                Next
                For Each tempDeItem In item.DeRulesFormulaList
                    tempDe.Add(New SingleCalculateVModel(tempDeItem))
                Next
            Next
            SingleCalculateGridControl_Qd.DataSource = tempQd
            SingleCalculateGridControl_De.DataSource = tempDe
        Else
            Dim tempDatas As New List(Of SingleCalculateVModel)
            SingleCalculateGridControl_Qd.DataSource = tempDatas
            SingleCalculateGridControl_De.DataSource = tempDatas
        End If
    End Sub
#End Region
#Region "常量"
    ''' <summary>
    ''' Holds the selection that was last loaded; only its first id is compared, so recalculation is
    ''' skipped while it stays selected.
    ''' </summary>
    Private mElemIdList As New List(Of ElementId) '记录选中的列表
    Private PropertyModel As AZPropertyOperation.BaseProperty
    ''' <summary>
    ''' True after an element was loaded, so the next empty tick clears the grids exactly once and
    ''' then sets it to False.
    ''' </summary>
    Private IsNull As Boolean = True '是否为空值

    ''' <summary>
    ''' Must be set before LoadData, because the ComputingComponent is built with this document.
    ''' </summary>
    Private m_Doc As Document
#End Region
    ''' <summary>
    ''' Does not subscribe to Idling, so this form changes only through direct Init calls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' The handler runs on every Revit idle tick for as long as the subscription lasts.
    ''' </summary>
    Public Sub New(ByVal uiApp As UIControlledApplication)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler uiApp.Idling, AddressOf IdlingYun
    End Sub

    Private Sub IdlingYun(sender As Object, e As IdlingEventArgs)

        Dim uiapp As UIApplication = CType(sender, UIApplication)
        If uiapp.ActiveUIDocument Is Nothing Then Return
        Dim uidoc As Document = uiapp.ActiveUIDocument.Document

        ' The pane id comes from the 单构件查量 enum member. A pane that is not shown is handled like
        ' an empty selection.
        Dim _mdgId As New DockablePaneId(PeltaTia.RevitDockablePaneId.GetRevitDockablePaneId(RevitDockablePaneEnum.单构件查量))
        Dim _pane As DockablePane = uiapp.GetDockablePane(_mdgId)

        Dim _SelElemIdList As New List(Of ElementId)

        ' If reading the selection throws, the list stays empty and the clearing branch runs.
        Try
            _SelElemIdList = uiapp.ActiveUIDocument.Selection.GetElementIds().ToList
        Catch ex As Exception

        End Try

        If _SelElemIdList.Count > 0 AndAlso _pane.IsShown = True Then
            ' Matching only the first id means a change in the other selected elements does not
            ' trigger a reload.
            If (mElemIdList.Count > 0 AndAlso _SelElemIdList(0).IntegerValue = mElemIdList(0).IntegerValue) Then
                Return
            Else
                '需要检测功能是否正常加载
                If (AZCommInit.CommInit.InitIncludeFuncAndProperty(uiapp, "", "", Nothing, Nothing) = False) Then
                    Return
                End If
                PropertyModel = AZCommInit.CommInit.BaseProperty
                mElemIdList = _SelElemIdList
                RevitVersionClass.SetSelectElemId(uiapp.ActiveUIDocument, _SelElemIdList(0))
                ' Stored before LoadData, which reads m_Doc when it builds the calculator.
                m_Doc = uidoc
                LoadData(uidoc.GetElement(_SelElemIdList(0)))
                IsNull = True
            End If
        Else
            ' Without this flag, every idle tick with nothing selected would rebind empty lists.
            If IsNull Then
                mElemIdList.Clear()

                LoadData(Nothing)
                IsNull = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Errors are swallowed, and the grids are then cleared.
    ''' </summary>
    Private Sub LoadData(ByVal elem As Element)
        Try
            If elem Is Nothing Then '为空
                'Element隐藏后Name报错
                lbElemName.Text = ""
                Dim mEmptyData As New List(Of SingleCalculateVModel)

                SingleCalculateGridControl_Qd.DataSource = mEmptyData
                SingleCalculateGridControl_De.DataSource = mEmptyData
            Else
                '暂时不能同步创建计算稿
                Dim _ComputingComponent As New ComputingComponent(AZCommInit.CommInit.BaseProperty, AZCommInit.CommInit.ProjectDocment3DManager, m_Doc)
                Dim result As List(Of BillQuotaRules) = _
                    _ComputingComponent.CalcElem4_6(elem, Nothing, True)
                Call Init(elem, result)
            End If


        Catch ex As Exception
            Dim mEmptyData As New List(Of SingleCalculateVModel)
            SingleCalculateGridControl_Qd.DataSource = mEmptyData
            SingleCalculateGridControl_De.DataSource = mEmptyData
        End Try
    End Sub
End Class
