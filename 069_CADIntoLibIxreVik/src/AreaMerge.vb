' Merges Revit filled regions that share a type name into new regions, from a Windows form.
' ChangeModel has the user pick elements, keeps only FilledRegion instances, groups them by type
' name and calls AreaMerging once per group, with a marquee progress indicator open throughout.
' AreaMerging turns the boundary of each region's largest planar face into CadLib graphics blocks
' and keeps each region's largest loop. It passes those loops to LaneChange.CreatArea with the
' group's type, then deletes the original regions in one transaction. Button1 routes ChangeModel
' through the external event handler, while BtnDrawParking opens a confirmation form listing the
' filled-region type names in the active view.
Imports System.Windows.Forms
Imports BaseControlLib
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Runtime.InteropServices
Imports FuncIxreVik
Imports GraphicsMathLib

Public Class AreaMerge
    Implements BaseFormInterFace, IModelChangeUpdata

    ''' <summary>
    ''' ChangeModel reads this for the pick, so it must be assigned before the external event calls
    ''' ChangeModel.
    ''' </summary>
    Public uidoc As UIDocument = Nothing
    ''' <summary>
    ''' Win32 call that synthesizes a key event. A dwFlags of 0 presses the key and 2 releases it.
    ''' </summary>
    Public Declare Sub keybd_event Lib "user32.dll" (ByVal bVk As System.Windows.Forms.Keys, ByVal bScan As Byte, ByVal dwFlags As UInt32, ByVal dwExtraInfo As UInt32)

    Public ReadOnly Property ClassName As String  Implements BaseFormInterFace.ClassName

        Get
            Return "区域"
        End Get
    End Property

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Public Sub ChangeModel(obj As Object) Implements IModelChangeUpdata.ChangeModel

        '手动框选
        Dim pickList As New List(Of Reference)
        ' PickObjects throws when the user cancels. The empty catch leaves pickList empty, so the
        ' check below exits quietly.
        Try
            pickList = uidoc.Selection.PickObjects(Autodesk.Revit.UI.Selection.ObjectType.Element, "请选择需要合并的填充区域")
        Catch ex As Exception

        End Try

        If pickList.Count = 0 Then
            Exit Sub
        End If

        Dim tempList As New List(Of Element)
        For Each item As Reference In pickList
            Dim regionElement = PubModule.m_doc.GetElement(item.ElementId)
            ' Picked elements that are not filled regions are skipped without notice.
            If TypeOf regionElement Is FilledRegion = False Then
                Continue For
            End If
            tempList.Add(regionElement)
        Next

        If tempList.Count = 0 Then
            Exit Sub
        End If

        ' The indicator starts before the Try so that the Finally can close it even when merging
        ' throws.
        Progress.MarqueeProgress.Start()
        Try
        Progress.MarqueeProgress.SetTipInfo("正在合并区域")

        ' Keyed by type name, so three regions of type A and one of type B give two AreaMerging
        ' calls, with 3 and 1 elements.
        Dim mydictionary As New Dictionary(Of String, List(Of Element))

        For Each item As Element In tempList
            Dim strName As String = PubModule.m_doc.GetElement(item.GetTypeId()).Name
            If mydictionary.ContainsKey(strName) Then
                mydictionary(strName).Add(item)
            Else
                mydictionary.Add(strName, {item}.ToList)
            End If
        Next

        For Each item As KeyValuePair(Of String, List(Of Element)) In mydictionary
            AreaMerging(item.Value)
        Next

        Finally
        Progress.MarqueeProgress.close()
        End Try


    End Sub

    Public Sub AreaMerging(filledlist As List(Of Element))
        Dim gc_layer1 As New Collection
        Dim regionList As New List(Of CadLib.GraphicsBlock)

        For Each filledElement As Element In filledlist
            Dim loopsList As New List(Of CurveLoop)
            ' A region with no faces adds no boundary, but it stays in filledlist and is still
            ' deleted at the end.
            Dim mFaceList As List(Of PlanarFace) = PublicMethod.GetAllFaceList(PubModule.m_doc, filledElement)
            If mFaceList.Count = 0 Then
                Continue For
            End If
            ' Only the largest face by area is used. Its edge loops can include the outer boundary
            ' and any holes.
            Dim limity As PlanarFace = mFaceList.OrderByDescending(Function(x) x.Area).FirstOrDefault()
            loopsList.AddRange(limity.GetEdgesAsCurveLoops())

            Dim gc_layer As New List(Of CadLib.GraphicsBlock)
            For Each loops As CurveLoop In loopsList
                Dim backArray As CadLib.GraphicsBlock() = Nothing
                ' The array grows by one slot per curve: ReDim (0) gives length 1, and each
                ' Preserve raises length n to n+1, so the last slot takes the new curve.
                For Each lpartscurve As Curve In loops
                    Dim currentcurve As CadLib.GraphicsBlock = RevitTransCadGraphy.GetLineOrArc_Curev(lpartscurve)
                    If backArray Is Nothing Then
                        ReDim backArray(0)
                    Else
                        ReDim Preserve backArray(backArray.Length)
                    End If
                    backArray(backArray.Length - 1) = currentcurve
                Next
                '这一句是将曲线构造成一个面
                Dim area_layerObj As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(backArray)
                gc_layer.Add(area_layerObj)
            Next

            '从这些面中，找到最大的，用最大的，剩下的倒走
            Dim lindex = -1
            ' Starting at Double.MinValue lets the first loop always win. For areas 50, 200 and
            ' 10, lindex ends at 1.
            Dim templength As Double = Double.MinValue
            For index = 0 To gc_layer.Count - 1
                If gc_layer(index).CalcArea() > templength Then
                    lindex = index
                    templength = gc_layer(index).CalcArea()
                End If
            Next

            Dim bestObj As CadLib.GraphicsBlock = gc_layer(lindex)
            ' Only the largest loop of each region goes into the new area. The other loops are
            ' moved to regionList.
            gc_layer1.Add(bestObj)
            gc_layer.RemoveAt(lindex)
            regionList.AddRange(gc_layer)

        Next

        '这儿是新增面域，也就是增加revit Region
        Call LaneChange.CreatArea(gc_layer1, filledlist.First.GetTypeId, False)
        ' Deletion runs after creation in its own transaction. The inner catch lets one failed
        ' delete leave the others in place, and the outer catch rolls everything back.
        Dim beginTrans As New Transaction(PubModule.m_doc, "删除原有区域")
        Try
            beginTrans.Start()
            For Each exitElementId In filledlist.Select(Function(x) x.Id).ToList()
                Try
                    PubModule.m_doc.Delete(exitElementId)
                Catch ex As Exception

                End Try
            Next
            beginTrans.Commit()
        Catch ex As Exception
            beginTrans.RollBack()
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' These interface members do nothing in this form.
    ''' </summary>
    Public Sub FormReLoad() Implements BaseFormInterFace.FormReLoad

    End Sub


    Public Sub PickPointChange(pickPoint As XYZ) Implements BaseFormInterFace.PickPointChange

    End Sub

    Public Sub PickBoxChange(pickBox As Autodesk.Revit.UI.Selection.PickedBox) Implements BaseFormInterFace.PickBoxChange

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Registers this form as the handler target before raising event 1, so ChangeModel runs
        ' where the Revit API may be called.
        FuncIxreVik.PubModule.m_RevitHandler.mIObj = Me
        FuncIxreVik.PubModule.m_RevitHandler.EventRaise(1)
    End Sub

    Private Sub BtnDrawParking_Click(sender As Object, e As EventArgs) Handles BtnDrawParking.Click
        Dim confirmForm As New LaneCutConfirmation
        Dim filterjj = New Autodesk.Revit.DB.FilteredElementCollector(PubModule.m_doc, PubModule.m_doc.ActiveView.Id)
        ' The inverted type filter keeps instances only, all from the active view.
        filterjj.WherePasses(New Autodesk.Revit.DB.ElementIsElementTypeFilter(True))

        Dim eleList As IList(Of Element) = filterjj.ToElements()
        Dim filerRegionList As New List(Of FilledRegion)
        For Each item As Element In eleList
            If TypeOf item Is FilledRegion = False Then
                Continue For
            End If
            Dim regionItem As FilledRegion = item
            Dim strName As String = PubModule.m_doc.GetElement(regionItem.GetTypeId()).Name
            ' The list is deduplicated, so each type name appears once in the grid.
            If confirmForm.NameList.Contains(strName) = False Then
                confirmForm.NameList.Add(strName)
            End If
        Next

        For Each item As String In confirmForm.NameList
            confirmForm.DataList.Add(New LaneCut.ParkingArea(item, False))

        Next

        confirmForm.GridControl1.DataSource = confirmForm.DataList

        ' Selecting all rows and then unselecting each one leaves the grid with no row selected.
        confirmForm.GridView1.SelectAll()


        For index As Integer = 0 To confirmForm.DataList.Count - 1
            confirmForm.GridView1.UnselectRow(index)
        Next

        confirmForm.form1 = Me
        confirmForm.Text = "区域合并"
        ' This form hides while the confirmation form is open. form1 gives that form a way back to
        ' it.
        Me.Visible = False
        confirmForm.Button2.Text = "区域合并"

        confirmForm.Show(System.Windows.Forms.Control.FromHandle(Me.Handle))
        ' Brings the Revit window forward and sends two Escape press-and-release pairs to it.
        AnalogButton.AnalogButton.SetForegroundWindow(Autodesk.Windows.ComponentManager.ApplicationWindow)
        keybd_event(System.Windows.Forms.Keys.Escape, 0, 0, 0)
        keybd_event(System.Windows.Forms.Keys.Escape, 0, 2, 0)

        keybd_event(System.Windows.Forms.Keys.Escape, 0, 0, 0)
        keybd_event(System.Windows.Forms.Keys.Escape, 0, 2, 0)
    End Sub

    Private Sub AreaMerge_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Tells the shared handler that the area-merge form has closed.
        FuncIxreVik.PubModule.m_Handler.EventRaise(EnumButtonType.AreaMerge)
    End Sub

    Private Sub AreaMerge_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Records this form as the handler's current form when it loads.
        FuncIxreVik.PubModule.m_Handler.m_FormType = FormType.AreaMerge
        FuncIxreVik.PubModule.m_Handler.m_Form = Me
    End Sub

    ''' <summary>
    ''' No body, so it returns False.
    ''' </summary>
    Public Function ChangZD() As Boolean Implements BaseFormInterFace.ChangZD

    End Function
End Class
