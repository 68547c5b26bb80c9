' Loads a girder's rebar data into a banded WPF grid and sends edits to Revit through an external
' event. It also adapts the panel for stair girders, assigns one shared structural material to
' queued elements, and writes crossing-element data back into a girder's row model. init or
' LoadStairGirder fills the shared dialog, reObj and RfeleIdList, then raises the event. Materials
' are set in two steps: UpdateGirderMaterial opens the transaction, and SetListEleMaterial
' consumes and then resets MaterialGirderList.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Events
Imports System.Collections
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports ElevationLib.MemoryProperDataClass
Imports System.Windows.Shapes
Imports System.Math
Imports DataStructureLib
Imports System.Windows
Imports CadLib
Imports System.Windows.Media
Imports System.Text.RegularExpressions
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Windows.Controls
Imports ProjectXmlAndImge.XmlExpress
Imports DevExpress.Utils.Svg
Imports Autodesk.Revit.DB.Analysis
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Interop
Imports System.Runtime.Remoting.Contexts
Imports System.Drawing.Imaging
Imports System.Drawing
Imports DevExpress.XtraBars.Ribbon
Imports RebarEngine.CustomRebarClass
Imports DevExpress.Data.Filtering.Helpers
Imports RegexLib.RegexClass
Imports ProjectXmlAndImge
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports UserControlProject
Imports System.Data.SqlClient
Imports Func
Imports DevExpress.Xpf.Core.WindowsUI
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf
Imports DevExpress.Xpf.Grid.Native
Imports RevitLib.RevitDBOClass
Imports RebarFunc
Imports RebarFunc.RebarGeometry
Imports Graphics2DLib
Imports RevitGeometryLib

Partial Public Class GirderBandedGridViewWpf
    Inherits System.Windows.Controls.UserControl
    Implements IDockablePaneProvider

    Public Shared Sub init(app As UIApplication,
                     doc As Document,
                     eleid As ElementId, m_PMethodForm1 As GirderBandedGridViewWpf)
        ' Clears stored memory properties before the selected element is loaded, so data from an
        ' earlier selection does not mix into reObj.
        Call RebarDbClass.ClearMemoryProper(doc)
        dialog = m_PMethodForm1
        dialog.m_doc = doc
        dialog.m_app = app.Application
        dialog.app = app
        ' Load1 fills reObj and RfeleIdList. If reObj stays empty, nothing is shown and no event
        ' is raised.
        dialog.Load1(doc, eleid)
        If dialog.reObj.Count = 0 Then
            Return
        End If

        Dim girder As Element = doc.GetElement(eleid)


        Dim reinforType = GetPropertyValue(girder, "110", doc) ''钢筋信息注释类型
        ' reObj is a VB Collection, so index 1 is its first item.
        dialog.labSelName.Content = "选构件:" + CType(dialog.reObj(1), NewGriderInfo).Obj.element.Name
        ' The "110" property value picks one of two header layouts. Both layouts use the same
        ' three bands and three columns, with their header texts swapped around.
        If reinforType = "G11" Then
            dialog.gridBand2.Header = "上部"
            dialog.gridBand3.Header = "跨中"
            dialog.gridBand4.Header = "脚筋"
            dialog.BandedGridColumn4.Header = "架立筋"
            dialog.BandedGridColumn5.Header = "脚筋"
            dialog.BandedGridColumn23.Header = "上部"
        Else
            dialog.gridBand2.Header = "架立筋"
            dialog.gridBand3.Header = "脚筋"
            dialog.gridBand4.Header = "跨中"
            dialog.BandedGridColumn4.Header = "上部"
            dialog.BandedGridColumn5.Header = "跨中"
            dialog.BandedGridColumn23.Header = "架立筋"
        End If
        ' Addzz is the default event. Addlkcz is used only while BeamEditedCheck is ticked.
        Dim e As EnumGirderEvent = EnumGirderEvent.Addzz
        If dialog.BeamEditedCheck.IsChecked = True Then
            e = EnumGirderEvent.Addlkcz
        End If

        dialog.ExecuteExternalEvent(RfeleIdList, dialog.reObj, e, New List(Of Element), New List(Of Element))

    End Sub
    ''' <summary>
    ''' Copies every argument onto the shared handler before Raise. The handler runs later, when
    ''' Revit next grants API access, so it reads these fields at that time. Changing them before
    ''' then changes what it processes.
    ''' </summary>
    Public Sub ExecuteExternalEvent(eleIdList As List(Of ElementId), reObj As Collection, eunm As EnumGirderEvent, UpdataPFSRList As List(Of Element), HoopEleList As List(Of Element))
        m_Handler.eleIdList = eleIdList
        m_Handler.IsShow = CheckEdit1.IsChecked
        m_Handler.col = reObj
        m_Handler.m_Event = eunm
        m_Handler.UpdataPFSRList = UpdataPFSRList
        m_ExEvent.Raise()
    End Sub
    Public Sub Load1(doc As Document, eleId As ElementId)


        ' Later shared code reaches this instance through dialog, so it is set before anything
        ' else.
        dialog = Me
        IsUpdateYWBZ = True
        Dim ele As Element = doc.GetElement(eleId)
        Me.ele = ele
        ' GetGriderKsCol fills reObj for the element. An empty result stops loading and leaves the
        ' grid and element lists untouched.
        Call RebarFunc.RebarGriderClass.GetGriderKsCol(doc, m_app, ele, reObj)
        If reObj.Count = 0 Then
            Return
        End If
        ' The id list is rebuilt from scratch on each load, so ids from the previous selection
        ' never carry over.
        RfeleIdList = New List(Of ElementId)
        RebarFunc.RebarGriderClass.GetObjEleList(reObj, RfeleIdList)

        Dim gridSource = GetGridDataSource(doc, reObj)
        Me.grid.ItemsSource = gridSource

        dialog.eleIdList = RfeleIdList
        ' curEle holds the elements for RfeleIdList in the same order, so each index matches
        ' between the two lists.
        Dim eleList As New List(Of Element)
        For Each elid As ElementId In RfeleIdList
            eleList.Add(doc.GetElement(elid))
        Next
        Me.ele = ele
        dialog.curEle = eleList

    End Sub

    '用于构件设置材质

    ''设置构件材质与结构柱和结构梁一致
    Public Shared Sub SetListEleMaterial(doc As Document)
        ' Picks the material named "11結構柱和結構梁" if it exists. Otherwise it uses the last Material
        ' seen before the loop ends and duplicates it under that name. This duplicate and the
        ' parameter writes below change the document, so the caller must already have a
        ' transaction open, as UpdateGirderMaterial does.
        Dim listMaterial = New FilteredElementCollector(doc).OfClass(GetType(Material)).ToList
        Dim materialObj As Material = Nothing
        Dim defaultMaterialObj As Material = Nothing


        For Each m As Element In listMaterial
            If m.Name = "11结构柱和结构梁" AndAlso TypeOf (m) Is Material Then
                materialObj = m
                Exit For
            End If

            ' Each Material that is not the named one replaces the fallback, so the fallback ends
            ' as the last one visited.
            If TypeOf (m) Is Material Then
                defaultMaterialObj = m
                Continue For
            End If
        Next
        Dim eleMaterial As New Transaction(doc, "材质名称修改")
        If materialObj Is Nothing AndAlso defaultMaterialObj Is Nothing Then
            Return
        End If



        If materialObj Is Nothing AndAlso defaultMaterialObj IsNot Nothing Then
            materialObj = defaultMaterialObj.Duplicate("11结构柱和结构梁")
        End If

        If materialObj Is Nothing Then Return
        ' The colour is reset every time, including on a material that already exists.
        materialObj.Color = New Autodesk.Revit.DB.Color(65, 121, 190)

        For Each xNr As ElementId In MaterialGirderList
            Dim ele As Element = doc.GetElement(xNr)

            ' Ids whose elements no longer exist in the document are skipped.
            If ele Is Nothing Then
                Continue For
            End If
            Dim eleStructuralMaterialParam As Parameter = ele.Parameter(BuiltInParameter.STRUCTURAL_MATERIAL_PARAM)

            ' Elements without a structural material parameter are left unchanged.
            If eleStructuralMaterialParam IsNot Nothing Then
                eleStructuralMaterialParam.Set(materialObj.Id)
            End If
        Next


        '材质初始化
        MaterialGirderList = New List(Of ElementId)

    End Sub

    Public Shared Sub UpdateGirderMaterial(doc As Document)
        ' Runs only when elements are queued. Any exception rolls back the whole material change
        ' and is shown to the user.
        If MaterialGirderList IsNot Nothing AndAlso MaterialGirderList.Count > 0 Then
            Dim eleMaterial As New Transaction(doc, "修改柱梁材质")
            Try
                eleMaterial.Start()
                SetListEleMaterial(doc)
                eleMaterial.Commit()
            Catch ex As Exception
                eleMaterial.RollBack()
                MsgBox(ex.Message, vbOKOnly, "错误")
            End Try

        End If

    End Sub


    Public Sub LoadStairGirder(doc As Document, mHandler As NewConvertEventHandler, mEvent As ExternalEvent)
        IsUpdateYWBZ = True
        dialog = Me
        m_Handler = mHandler
        m_ExEvent = mEvent

        ' Needs curEle to hold at least one element. Unlike init, the "110" property is read from
        ' the element's type, not from the instance.
        Dim girder As Element = doc.GetElement(curEle(0).GetTypeId())
        Dim reinforType As String = GetPropertyValue(girder, "110", doc)
        Call RebarFunc.RebarGriderClass.GetGriderKsCol(doc, m_app, curEle(0), reObj)
        If reObj.Count = 0 Then
            Return
        End If
        RfeleIdList = New List(Of ElementId)
        RebarFunc.RebarGriderClass.GetObjEleList(reObj, RfeleIdList)
        Me.labSelName.Content = "选构件:" + CType(reObj(1), NewGriderInfo).Obj.element.Name
        ' The stair girder's own id is added after the collected ids, so the handler receives it
        ' last.
        RfeleIdList.Add(curEle(0).Id)
        If reinforType = "G11" Then
            Me.gridBand2.Header = "上部"
            Me.gridBand3.Header = "跨中"
            Me.gridBand4.Header = "脚筋"
            Me.BandedGridColumn4.Header = "架立筋"
            Me.BandedGridColumn5.Header = "脚筋"
            Me.BandedGridColumn23.Header = "上部"
        Else
            Me.gridBand2.Header = "架立筋"
            Me.gridBand3.Header = "脚筋"
            Me.gridBand4.Header = "跨中"
            Me.BandedGridColumn4.Header = "上部"
            Me.BandedGridColumn5.Header = "跨中"
            Me.BandedGridColumn23.Header = "架立筋"
        End If
        Dim gridSource = GetGridDataSource(doc, reObj)
        Me.grid.ItemsSource = gridSource
        Me.ele = curEle(0)
        ' Always raises Addzz, whatever the state of BeamEditedCheck.
        Me.ExecuteExternalEvent(RfeleIdList, reObj, EnumGirderEvent.Addzz,
            New List(Of Element), New List(Of Element))
    End Sub

    ''' <summary>
    ''' Marks the panel as a stair girder panel. It hides the bands, columns and menu items that do
    ''' not apply and keeps row deletion and floor copying. The menu is narrowed to 550.
    ''' </summary>
    Public Sub SetStairGirderFormStyle()
        Me.DockPanelLabel.Background = Me.menu1.Background
        Me.isStairGirder = True
        Me.gridBand7.Visible = False
        Me.BandedGridColumn11.Visible = False
        Me.BandedGridColumn12.Visible = False
        Me.BandedGridColumn13.Visible = False
        Me.BandedGridColumn14.Visible = False
        Me.BandedGridColumn7.Visible = False
        Me.BandedGridColumn5.Visible = False
        Me.BandedGridColumn2.Visible = False
        Me.LeftLimbnum.Visible = False
        Me.RightLimbnum.Visible = False
        Me.MenWrite.Visibility = Visibility.Collapsed
        Me.MenCopy.Visibility = Visibility.Collapsed
        Me.MenPaste.Visibility = Visibility.Collapsed
        Me.MenDel.Visibility = Visibility.Collapsed
        Me.MenYYName.Visibility = Visibility.Collapsed
        Me.MenCopyFloor.Visibility = Visibility.Collapsed
        Me.MenRebar.Visibility = Visibility.Collapsed
        Me.MenDelRow.Visibility = Visibility.Visible
        Me.MenCopyThisFloor1.Visibility = Visibility.Visible
        Me.MenCopyQtFloor1.Visibility = Visibility.Visible
        Me.labSelName.Visibility = Visibility.Collapsed
        Me.menu1.Width = 550
        Me.CheckEdit1.Visibility = Visibility.Hidden
    End Sub
    ''' <summary>
    ''' Each djxx entry has the form "elementId*groupId". For each crossing element whose extended
    ''' line meets the girder, the label text and height are collected into FKDatacol(j - 1).
    ''' </summary>
    Public Shared Sub AddDJdata(ngi As NewGriderInfo, reObj As Collection, ByRef FKDatacol As ArrayList,
                                      doc As Document,
                                      djxx As List(Of String), j As Integer)
        Dim ggX As Element = ngi.Obj.element
        If djxx Is Nothing Then
            Exit Sub
        End If

        Dim PYheight As Double = 0
        Dim GriderDistance As Double  '梁间距计算
        Dim GriderSH As Double = 0
        ' GriderDistance from this call is used below as the length by which both curves are
        ' extended before intersecting.
        GetGriderHeight(doc, ggX, PYheight, GriderDistance, Nothing)

        Dim reinfortype As String = GetPropertyValue(ggX, "110", doc)
        Dim DJhj As String = ""
        Dim DJzjj As String = ""
        Dim DJGD As String = ""

        Dim Griderline As GraphicsBlock = ngi.Obj.lineObj
        ' If the drawn line's length differs from ObjLength, the line is rebuilt so that its
        ' length equals ObjLength.
        If Griderline.CalcLen <> ngi.ObjLength Then
            If TypeOf Griderline Is PolyLineBlock Then
                Dim sP = New PointDouble
                Dim eP = New PointDouble
                Griderline.GetBegEndPoint(sP, eP)
                Dim bpt = New PointDouble
                Dim ept = New PointDouble
                GetLocationLeftAndRight(sP, eP, bpt, ept)
                ' A polyline becomes a straight line between its ordered end points. The end point
                ' is moved along the line by the length difference, which may be negative.
                ept = GetExtendPt(bpt, ept, ngi.ObjLength - Griderline.CalcLen)
                Griderline = LayerObjectClass.ConstructGraphy(bpt, ept)
            ElseIf TypeOf Griderline Is ArcBlock Then
                Dim OrigPt = GetOriginPtByMbr(CType(Griderline, ArcBlock).DblMbr)
                Dim radius As Double = GetRadiusByMbr(CType(Griderline, ArcBlock).DblMbr)
                ' Angles are mirrored as 360 minus the angle. If the end ends up larger than the
                ' start, 360 is added to the start so the start stays the larger angle.
                Dim endAng As Double = 360 - CType(Griderline, ArcBlock).EndAng
                Dim stAng As Double = 360 - CType(Griderline, ArcBlock).StartAng
                ' The length difference is turned into degrees of arc. For example, radius 5000
                ' and a difference of 100 give 100 / (2π·5000) · 360 ≈ 1.146°.
                Dim Exangle As Double = (ngi.ObjLength - Griderline.CalcLen) / (2 * PI * radius) * 360   '(新ngi.ObjLength-原ele.ObjLength)/(2*PI*ObjR)*360
                If endAng > stAng Then
                    '判读开始角度
                    stAng = stAng + 360
                End If
                endAng = endAng - Exangle
                Griderline = LayerObjectClass.ConstructGraphy(OrigPt, radius, endAng, stAng)
            End If
        End If

        Dim CGCurve As Autodesk.Revit.DB.Curve = NewCustomRebarClass.GetCurveLineOrArc_Obj(Griderline, 0)
        For i As Integer = 0 To djxx.Count - 1 Step 1

            Dim DJdata() As String = Split(djxx(i), "*")
            ' Entries with an empty first field are skipped.
            If DJdata(0) = "" Then
                Continue For
            End If
            Dim eleDJ As Element = doc.GetElement(New ElementId(CInt(DJdata(0))))  '东劲编号
            ' Fills GriderSH with the crossing element's height. This value is written into
            ' Secondwidth below.
            GetGriderHeight(doc, eleDJ, PYheight, GriderSH, Nothing)
            Dim dg As GraphicsBlock = Graphics2D.GetLocationGraphy(doc, doc.Application, eleDJ)

            Dim StPt = New PointDouble
            Dim EdPt = New PointDouble
            dg.GetBegEndPoint(StPt, EdPt)
            ' Converts millimetres to Revit's internal feet. For example, 3048 mm becomes 10 ft.
            ' The Z value is set to 0, so the intersection is found in plan.
            Dim stpx As New Autodesk.Revit.DB.XYZ(StPt.X / 304.8, StPt.Y / 304.8, 0)
            Dim edpx As New Autodesk.Revit.DB.XYZ(EdPt.X / 304.8, EdPt.Y / 304.8, 0)
            Dim djline As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(stpx, edpx)

            '梁线变截面处理

            Dim CGExtCurve As Autodesk.Revit.DB.Curve = GeometryOperation.ExtendCurve(CGCurve, GriderDistance / 304.8, 2, -9999)
            djline = GeometryOperation.ExtendCurve(djline, GriderDistance / 304.8, 2, -9999)
            Dim DJResult As IntersectionResultArray = Nothing
            CGExtCurve.Intersect(djline, DJResult)
            If DJResult Is Nothing Then
                Continue For
            End If
            ' The second field must be the id of a group. Any other element skips the entry.
            Dim hud As Autodesk.Revit.DB.Element = doc.GetElement(New ElementId(CInt(DJdata(1))))
            If TryCast(hud, Autodesk.Revit.DB.Group) Is Nothing Then
                Continue For
            End If
            Dim Djgroup As Autodesk.Revit.DB.Group = CType(hud, Autodesk.Revit.DB.Group)

            If Djgroup Is Nothing Then
                Continue For
            Else
                Dim groupelst As List(Of ElementId) = Djgroup.GetMemberIds.ToList
                Dim DJhjStr As String = ""
                For Each x In groupelst
                    Dim pdx = doc.GetElement(x)
                    ' If the group holds more than one text note, the last one read wins.
                    If pdx.GetType.ToString.Contains("TextNote") Then

                        Dim txtd1 As TextNote = doc.GetElement(x)
                        DJhjStr = CType(txtd1, TextElement).Text
                    End If
                Next
                ' The text must have at least two parts split by ";". The first part goes to DJhj,
                ' and the trimmed second part goes to DJzjj.
                Dim DJhjParts() As String = Split(DJhjStr, ";")
                If DJhjParts.Length < 2 Then
                    Continue For
                End If
                DJhj = DJhj & DJhjParts(0) & ";"
                DJzjj = DJzjj & DJhjParts(1).Trim & ";"
                ' Each value ends with ";". For two matches with labels "A;B" and "C;D", DJhj
                ' becomes "A;C;" and is trimmed to "A;C" below.
                DJGD = DJGD & Math.Round(GriderSH, 2) & ";"
            End If
        Next

        ' j is a 1-based row number. The row model is overwritten even if no entry matched, so old
        ' values are cleared to empty strings.
        Dim fkm As GirderFKModel = FKDatacol(j - 1)
        fkm.Additionhoop = DJzjj.TrimEnd(";")
        fkm.Hangsteel = DJhj.TrimEnd(";")
        fkm.Secondwidth = DJGD.TrimEnd(";")
        Call RebarFunc.GirderFKModelClass.UpdateFkData(fkm)
    End Sub


End Class
