' Converts wall-attached components (the structural columns, ring beams, inverted beams, lintels
' and window sills named by the class strings in AddData) into 3D building elements. Each element
' is passed to Cad3D.AddBuildingElement as one semicolon-separated key=value string. CPTView is
' the entry point: it loads the drawing object into mobj/mrec, fills the shared
' upHeight/downHeight fields through GetQFGUDHeight, then calls AddData. AddData routes by class
' name either to a beam builder or, for columns, through WZ3D to a builder chosen by shape. The
' beam builders rely on those fields and on mobj being set first, while the column builders
' compute their own heights in locals. Plan coordinates and sizes are divided by div before they
' are written.
Imports Func

Public Class QFGGirderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Drawing object for the component being viewed, set by CPTView. The beam builders take their
    ''' axis line or arc from it, so they must run after CPTView has assigned it.
    ''' </summary>
    Dim mobj As CadLib.GraphicsBlock
    ''' <summary>
    ''' Record filled together with mobj; its type field is what AddData and WZ3D branch on.
    ''' </summary>
    Dim mrec As New CadLib.GraphyRec
    ''' <summary>
    ''' Shared number for this component kind, of the same form as WallClass.MFno and
    ''' DoorWindowClass.MFno, which this class passes to LayerObjectClass.Swalefno to find a related
    ''' layer.
    ''' </summary>
    Public Shared MFno As Integer = 308
    ''' <summary>
    ''' Top height of the current component, relative to the floor. It is written ByRef by
    ''' GetQFGUDHeight in CPTView and read by the beam builders; the column builders declare locals
    ''' of the same name instead.
    ''' </summary>
    Dim upHeight As Integer = 0
    Dim downHeight As Integer = 0
    ''' <summary>
    ''' Entry point for building one component: fno/fid identify the object. Nothing is added when
    ''' SetCptColor returns True or when the object cannot be loaded.
    ''' </summary>
    Public Overrides Sub CPTView(ByVal fno As Integer, ByVal fid As Integer)
        MyBase.CPTView(fno, fid)
        If SetCptColor(fno, fid) = True Then Exit Sub
        mobj = CadObj.GetObjValue(fno, fid, mrec)
        If mobj Is Nothing Then Exit Sub
        '根据楼面坐标，获取构件上下高
        GetQFGUDHeight(fno, fid, curfloorHeight, upHeight, downHeight)
        '添加
        AddData(fno, fid)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Dispatches on the class name of mrec.type; a class name matching none of the five strings
    ''' adds nothing.
    ''' </summary>
    Private Sub AddData(ByVal fno As Integer, ByVal fid As Integer)
        Dim className As String = GetClassName(mrec.type)
        Select Case className
            Case "墙构造柱"
                WZ3D(fno, fid)
            Case "圈梁"
                QL3D(fno, fid)
            Case "反梁"
                FL3D(fno, fid)
            Case "过梁"
                GL3D(fno, fid)
            Case "窗台"
                CT3D(fno, fid)
        End Select
    End Sub
    ''' <summary>
    ''' 获取构件上下高
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <param name="floorheight"></param>
    ''' <param name="upHeight"></param>
    ''' <param name="dowHeight"></param>
    ''' <remarks></remarks>
    Private Sub GetQFGUDHeight(fno As Integer, fid As Integer, ByVal floorheight As Integer, ByRef upHeight As Integer, ByRef dowHeight As Integer)
        ' The search box comes from the bounding rectangle of the object with the same fid on
        ' layer fno + 1, not from the component on fno itself.
        Dim ModelLower As CadLib.GraphicsBlock = CadObj.GetObjValue(fno + 1, fid)
        Dim Lowrec As New CadLib.MBRVar
        LayerObjectClass.GetMbrValue(ModelLower, Lowrec)

        Dim rec As New CadLib.GraphyRec
        Dim CadObjmf As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, rec)
        ' The class name here comes from GetClassNamebyType, whereas AddData uses GetClassName;
        ' both are compared against the same strings.
        Dim mtypeClassName As String = GetClassNamebyType(rec.type)

        If mtypeClassName = "圈梁" Or mtypeClassName = "反梁" Then
            Dim BST_fno As Integer = 0
            Dim BST_fid As Integer = 0
            Dim array_BST() As Integer = Nothing
            ' Finds the wall layer linked to this layer, then collects wall ids whose objects fall
            ' in the bounding box (the last argument True is passed through to GetLayerObj).
            Dim WallfiledBST_fno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)
            CadObj.GetLayerObj(WallfiledBST_fno, Lowrec.XMin, Lowrec.YMin, Lowrec.XMax, Lowrec.YMax, array_BST, True)
            If array_BST Is Nothing = False Then
                Dim obj As CadLib.GraphicsBlock
                Dim wObj As CadLib.GraphicsBlock
                ' Takes the first wall whose cross part with the component is non-Nothing. Later
                ' candidates are ignored, and if none crosses, BST_fno/BST_fid stay 0 when passed
                ' to GetQFUDHeight.
                For Each wfid As Integer In array_BST
                    wObj = CadObj.GetObjValue(WallfiledBST_fno, wfid)
                    obj = LayerObjectClass.GetCrossPartObj(wObj, CadObjmf)
                    If obj Is Nothing Then
                        Continue For
                    End If
                    BST_fno = WallfiledBST_fno
                    BST_fid = wfid
                    Exit For
                Next
            End If

            GetQFUDHeight(CadObj, fno, fid, floorheight, BST_fno, BST_fid, upHeight, dowHeight)
        ElseIf mtypeClassName = "窗台" Or mtypeClassName = "过梁" Then
            Dim BSC_fno As Integer = 0
            Dim BSC_fid As Integer = 0
            Dim array_BSC() As Integer = Nothing
            ' Same first-crossing search as the wall branch, but over the door/window layer; the
            ' first matching opening becomes the host for GetGCUDHeight.
            Dim CRfiledBSC_fno As Integer = LayerObjectClass.Swalefno(fno, DoorWindowClass.MFno)
            CadObj.GetLayerObj(CRfiledBSC_fno, Lowrec.XMin, Lowrec.YMin, Lowrec.XMax, Lowrec.YMax, array_BSC, True)
            If array_BSC Is Nothing = False Then
                Dim obj As CadLib.GraphicsBlock
                Dim rObj As CadLib.GraphicsBlock
                For Each rfid As Integer In array_BSC
                    rObj = CadObj.GetObjValue(CRfiledBSC_fno, rfid)
                    obj = LayerObjectClass.GetCrossPartObj(rObj, CadObjmf)
                    If obj Is Nothing Then
                        Continue For
                    End If
                    BSC_fno = CRfiledBSC_fno
                    BSC_fid = rfid
                    Exit For
                Next
            End If
            GetGCUDHeight(CadObj, fno, fid, floorheight, BSC_fno, BSC_fid, upHeight, dowHeight)
        ElseIf mtypeClassName = "墙构造柱" Then
            ' Columns need no host search; this branch passes curfloorHeight instead of the
            ' floorheight parameter (CPTView passes curfloorHeight for both).
            GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, dowHeight)
        End If

        Exit Sub
    End Sub
    ''' <summary>
    ''' Picks the column builder from the graphic type code. Every code other than 92 to 96 goes to
    ''' Other, which only handles union blocks.
    ''' </summary>
    Private Sub WZ3D(fno As Integer, fid As Integer)
        Select Case GetGraphyType(mrec.type)
            Case 92 '方形
                JXpole(fno, fid)
            Case 93 '圆形
                EillPole(fno, fid)
            Case 94 'T形
                Tpole(fno, fid)
            Case 95 '十字形
                ShiPole(fno, fid)
            Case 96 'L形
                LPole(fno, fid)
            Case Else '异形
                Other(fno, fid)
        End Select
    End Sub
    ''' <summary>
    ''' 获取墙构件宽度
    ''' </summary>
    ''' <param name="fno"></param>
    ''' <param name="fid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetQFGLWidth(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim Lrec As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, Lrec)
        Dim pGraphyType As Integer = GetGraphyType(Lrec.type)
        If pGraphyType = 53 Then
            Dim mapsize() As Integer = Nothing
            Dim i As Integer = 0
            GetMapInfoSize(GetPubId(Lrec.type), mapsize)
            ' Guard so an empty or missing size table yields width 0, which the beam builders then
            ' skip because of their < 0.01 check.
            If mapsize Is Nothing OrElse mapsize.Length = 0 Then Return 0
            Return mapsize(0)
        End If
        Dim wfno As Integer = LayerObjectClass.Swalefno(fno, WallClass.MFno)
        Dim wall_fno As Integer
        ' GetWallfid writes the found wall's id into wall_fno, which is then passed as the wall
        ' fid to GetWwidth.
        GetWallfid(CadObj, fno, fid, wfno, wall_fno)
        Dim wwidth As Integer
        ' GetWwidth's Boolean result is ignored; if it returns False, wwidth keeps its default of
        ' 0.
        GetWwidth(fno, fid, wfno, wall_fno, wwidth, True)
        Return wwidth
    End Function

    ''' <summary>
    ''' Resolves a width into wwidth and reports whether one was found. The component's own map size
    ''' wins when it has exactly two entries; otherwise the host wall's record decides. Returns
    ''' False, leaving wwidth untouched, when the component has no size table at all.
    ''' </summary>
    Private Function GetWwidth(fno As Integer, fid As Integer, wfno As Integer, wfid As Integer, ByRef wwidth As Integer, Optional ByVal IsZH As Boolean = True) As Boolean
        Dim cName As String
        Dim mapsize() As Integer = Nothing
        Dim LRec As New CadLib.GraphyRec
        Dim LRec_Wall As New CadLib.GraphyRec
        CadObj.GetRecByfid(fno, fid, LRec)
        GetMapInfoSize(GetPubId(LRec.type), mapsize)
        If mapsize Is Nothing OrElse mapsize.Length = 0 Then
            Return False
        Else
            ' A two-entry size table is treated as the component's own section, and the first
            ' entry is taken as the width. For example, {240, 300} gives a width of 240.
            If mapsize.Length = 2 Then
                wwidth = mapsize(0)
                Return True
            End If
        End If
        CadObj.GetRecByfid(wfno, wfid, LRec_Wall)
        cName = GetClassName(LRec_Wall.type)
        ' For the three masonry wall classes the width is the "砖厚" parameter of the wall's type;
        ' every other wall class uses GetWallPlyByType.
        If cName = "砌体外墙" Or cName = "砌体内墙" Or cName = "间壁墙" Then
            wwidth = GetPubProperParam(GetPubId(LRec_Wall.type), "砖厚")
            Return True
        Else
            wwidth = GetWallPlyByType(LRec_Wall.type)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Emits a ring beam as an IfcBeam. The section is the width from GetQFGLWidth by the height
    ''' upHeight − downHeight, placed along the axis line or arc of mobj. GL3D and FL3D build the
    ''' same string.
    ''' </summary>
    Private Sub QL3D(fno As Integer, fid As Integer)
        Dim frec As New CadLib.GraphyRec
        Dim objfiled As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, frec)
        Dim qlwidth As Double = GetQFGLWidth(fno, fid)
        ' Uses the class fields set in CPTView, so this method is only valid after GetQFGUDHeight
        ' has run for the same fno/fid.
        Dim qlhigh As Integer = upHeight - downHeight
        ' Skips components with no usable width, including the 0 returned when no size or wall
        ' width was found.
        If qlwidth < 0.01 Then Exit Sub
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & objfiled.PenCode & ";"
        Dim strXDim As String = "XDim=" & (qlwidth / div) & ";"
        Dim strYDim As String = "YDim=" & (qlhigh / div) & ";"
        ' Z1 and Z2 both give the vertical centre of the section: floor height plus bottom height
        ' plus half the section height. For example, floorHeight 3000, downHeight 2700 and
        ' upHeight 3000 give a height of 300 and a centre of 3000 + 2700 + 150 = 5850, then
        ' divided by div.
        Dim strZ1 As String = "Z1=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        Dim strZ2 As String = "Z2=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        If TypeOf mobj Is CadLib.PolyLineBlock Then
            Dim Block As CadLib.PolyLineBlock = mobj
            ' Only the first two vertices are written, as the beam's start and end points; any
            ' further polyline vertices are not used.
            Dim strOutline As String = "PTS_L=" & (Block.ps(0).X) / div & "," & (Block.ps(0).Y) / div & "," & (Block.ps(1).X) / div & "," & (Block.ps(1).Y) / div & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strOutline & strXDim & strYDim & strZ1 & strZ2)
        Else
            ' Any object that is not a polyline is treated as an arc; its centre and radius are
            ' derived from its bounding rectangle.
            Dim arcBlock As CadLib.ArcBlock = mobj
            Dim pt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(arcBlock.DblMbr)
            Dim radius = ComponentMath.GetRadiusByMbr(arcBlock.DblMbr)

            ' Each angle becomes 360 − angle and the two are swapped, which keeps the angular
            ' span. For example, StartAng 30 and EndAng 120 are written as 240, 330.
            Dim strArc = "ARC_L=" & (pt.X) / div & "," & (pt.Y) / div & "," & radius / div & "," & (360.0 - arcBlock.EndAng) & "," & (360.0 - arcBlock.StartAng) & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strArc & strXDim & strYDim & strZ1 & strZ2)
        End If
    End Sub
    ''' <summary>
    ''' Lintel builder; produces the same IfcBeam string as QL3D from the same width, height fields
    ''' and mobj geometry.
    ''' </summary>
    Private Sub GL3D(fno As Integer, fid As Integer)
        Dim frec As New CadLib.GraphyRec
        Dim objfiled As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, frec)
        Dim qlwidth As Double = GetQFGLWidth(fno, fid)
        Dim qlhigh As Integer = upHeight - downHeight
        If qlwidth < 0.01 Then Exit Sub

        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & objfiled.PenCode & ";"
        Dim strXDim As String = "XDim=" & (qlwidth / div) & ";"
        Dim strYDim As String = "YDim=" & (qlhigh / div) & ";"
        Dim strZ1 As String = "Z1=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        Dim strZ2 As String = "Z2=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        If TypeOf mobj Is CadLib.PolyLineBlock Then
            Dim Block As CadLib.PolyLineBlock = mobj
            Dim strOutline As String = "PTS_L=" & (Block.ps(0).X) / div & "," & (Block.ps(0).Y) / div & "," & (Block.ps(1).X) / div & "," & (Block.ps(1).Y) / div & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strOutline & strXDim & strYDim & strZ1 & strZ2)
        Else
            Dim arcBlock As CadLib.ArcBlock = mobj
            Dim pt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(arcBlock.DblMbr)
            Dim radius = ComponentMath.GetRadiusByMbr(arcBlock.DblMbr)

            Dim strArc = "ARC_L=" & (pt.X) / div & "," & (pt.Y) / div & "," & radius / div & "," & (360.0 - arcBlock.EndAng) & "," & (360.0 - arcBlock.StartAng) & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strArc & strXDim & strYDim & strZ1 & strZ2)
        End If
    End Sub
    ''' <summary>
    ''' Inverted beam builder; produces the same IfcBeam string as QL3D, with the same width check
    ''' and centred Z1/Z2.
    ''' </summary>
    Private Sub FL3D(fno As Integer, fid As Integer)
        Dim frec As New CadLib.GraphyRec
        Dim objfiled As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, frec)
        Dim qlwidth As Double = GetQFGLWidth(fno, fid)
        Dim qlhigh As Integer = upHeight - downHeight
        If qlwidth < 0.01 Then Exit Sub

        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & objfiled.PenCode & ";"
        Dim strXDim As String = "XDim=" & (qlwidth / div) & ";"
        Dim strYDim As String = "YDim=" & (qlhigh / div) & ";"
        Dim strZ1 As String = "Z1=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        Dim strZ2 As String = "Z2=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        If TypeOf mobj Is CadLib.PolyLineBlock Then
            Dim Block As CadLib.PolyLineBlock = mobj
            Dim strOutline As String = "PTS_L=" & (Block.ps(0).X) / div & "," & (Block.ps(0).Y) / div & "," & (Block.ps(1).X) / div & "," & (Block.ps(1).Y) / div & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strOutline & strXDim & strYDim & strZ1 & strZ2)
        Else
            Dim arcBlock As CadLib.ArcBlock = mobj
            Dim pt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(arcBlock.DblMbr)
            Dim radius = ComponentMath.GetRadiusByMbr(arcBlock.DblMbr)

            Dim strArc = "ARC_L=" & (pt.X) / div & "," & (pt.Y) / div & "," & radius / div & "," & (360.0 - arcBlock.EndAng) & "," & (360.0 - arcBlock.StartAng) & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strArc & strXDim & strYDim & strZ1 & strZ2)
        End If
    End Sub
    ''' <summary>
    ''' Window sill builder; also written as an IfcBeam with centred Z1/Z2. Unlike the other three
    ''' beam builders it has no minimum-width check, so a width of 0 is still emitted.
    ''' </summary>
    Private Sub CT3D(fno As Integer, fid As Integer)
        Dim frec As New CadLib.GraphyRec
        Dim objfiled As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, frec)
        Dim qlwidth As Double = GetQFGLWidth(fno, fid)
        Dim qlhigh As Integer = upHeight - downHeight
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & objfiled.PenCode & ";"
        Dim strXDim As String = "XDim=" & (qlwidth / div) & ";"
        Dim strYDim As String = "YDim=" & (qlhigh / div) & ";"
        Dim strZ1 As String = "Z1=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        Dim strZ2 As String = "Z2=" & (((floorHeight + downHeight) + (qlhigh / 2)) / div) & ";"
        If TypeOf mobj Is CadLib.PolyLineBlock Then
            Dim Block As CadLib.PolyLineBlock = mobj
            Dim strOutline As String = "PTS_L=" & (Block.ps(0).X) / div & "," & (Block.ps(0).Y) / div & "," & (Block.ps(1).X) / div & "," & (Block.ps(1).Y) / div & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strOutline & strXDim & strYDim & strZ1 & strZ2)
        Else
            Dim arcBlock As CadLib.ArcBlock = mobj
            Dim pt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(arcBlock.DblMbr)
            Dim radius = ComponentMath.GetRadiusByMbr(arcBlock.DblMbr)

            Dim strArc = "ARC_L=" & (pt.X) / div & "," & (pt.Y) / div & "," & radius / div & "," & (360.0 - arcBlock.EndAng) & "," & (360.0 - arcBlock.StartAng) & ";"
            Cad3D.AddBuildingElement(strLocal & "T=IfcBeam;" & strArc & strXDim & strYDim & strZ1 & strZ2)
        End If
    End Sub

    ''' <summary>
    ''' Square column: emits an IfcColumn of type SundryEx extruded from the polyline outline. It
    ''' computes its own heights into locals that hide the class fields of the same name.
    ''' </summary>
    Private Sub JXpole(ByVal fno As Integer, ByVal fid As Integer)
        '获取
        Dim polerec As New CadLib.GraphyRec
        Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, polerec)
        If Lobj Is Nothing Then Exit Sub
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0

        Dim mapsize() As Integer = Nothing
        '根据柱构件上下高
        GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, downHeight)
        GetMapInfoSize(GetPubId(polerec.type), mapsize)
        ' Only whether a size table exists is checked; its values are not used to build the
        ' output.
        If mapsize Is Nothing Then
            Exit Sub
        End If
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & Lobj.PenCode & ";"
        Dim strH As String = "H=" & (upHeight - downHeight) / div & ";"
        ' Unlike the beams, Z is the column's base (floor height plus bottom height), with H as
        ' its full height upHeight − downHeight.
        Dim strZ As String = "Z=" & (floorHeight + downHeight) / div & ";"
        Dim strPTS As String
        ' Nothing is emitted when the square column is not stored as a polyline.
        If TypeOf Lobj Is CadLib.PolyLineBlock Then
            Dim plineobj As CadLib.PolyLineBlock = Lobj
            strPTS = "PTS="
            ' Writes every vertex as x,y, with commas between all numbers and a trailing
            ' semicolon. For example, (0,0),(400,0) with div 1 gives "PTS=0,0,400,0;".
            For i As Integer = 0 To plineobj.ps.Length - 1
                strPTS = strPTS & (plineobj.ps(i).X) / div & "," & (plineobj.ps(i).Y) / div
                If i = plineobj.ps.Length - 1 Then
                    strPTS = strPTS & ";"
                Else
                    strPTS = strPTS & ","
                End If
            Next
            Cad3D.AddBuildingElement(strLocal & "T=IfcColumn;CT=SundryEx;" & strH & strZ & strPTS)
        End If
    End Sub

    ''' <summary>
    ''' Round column: the centre and radius come from the bounding rectangle of an ellipse block,
    ''' and it is written as an ARC outline with fixed angles 0 and 350.
    ''' </summary>
    Private Sub EillPole(ByVal fno As Integer, ByVal fid As Integer)
        Dim polerec As New CadLib.GraphyRec
        Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, polerec)
        If Lobj Is Nothing Then Exit Sub
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        Dim mapsize() As Integer = Nothing
        GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, downHeight)
        GetMapInfoSize(GetPubId(polerec.type), mapsize)
        If mapsize Is Nothing Then Exit Sub
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & Lobj.PenCode & ";"
        Dim strH As String = "H=" & (upHeight - downHeight) / div & ";"
        Dim strZ As String = "Z=" & (floorHeight + downHeight) / div & ";"
        ' Assumes the object is an EllipseBlock; there is no type check here, unlike JXpole's
        ' polyline test.
        Dim eillarc As CadLib.EllipseBlock = Lobj
        Dim pt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(eillarc.DblMbr)
        Dim radius = ComponentMath.GetRadiusByMbr(eillarc.DblMbr)
        Dim stararc As String = "ARC=" & (pt.X) / div & "," & (pt.Y) / div & "," & radius / div & ", 0" & ", 350" & ";"
        Cad3D.AddBuildingElement(strLocal & "T=IfcColumn;CT=SundryEx;" & strH & strZ & stararc)
    End Sub
    ''' <summary>
    ''' T-shaped column: same outline and height output as JXpole, but it casts to a polyline
    ''' without checking the type first.
    ''' </summary>
    Private Sub Tpole(ByVal fno As Integer, ByVal fid As Integer)
        Dim polerec As New CadLib.GraphyRec
        Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, polerec)
        If Lobj Is Nothing Then Exit Sub
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        Dim mapsize() As Integer = Nothing
        '根据柱构件上下高
        GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, downHeight)
        GetMapInfoSize(GetPubId(polerec.type), mapsize)
        If mapsize Is Nothing Then
            Exit Sub
        End If
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & Lobj.PenCode & ";"
        Dim strH As String = "H=" & (upHeight - downHeight) / div & ";"
        Dim strZ As String = "Z=" & (floorHeight + downHeight) / div & ";"
        Dim plineobj As CadLib.PolyLineBlock = Lobj
        Dim strPTS As String = "PTS="
        For i As Integer = 0 To plineobj.ps.Length - 1
            strPTS = strPTS & (plineobj.ps(i).X) / div & "," & (plineobj.ps(i).Y) / div
            If i = plineobj.ps.Length - 1 Then
                strPTS = strPTS & ";"
            Else
                strPTS = strPTS & ","
            End If
        Next
        Cad3D.AddBuildingElement(strLocal & "T=IfcColumn;CT=SundryEx;" & strH & strZ & strPTS)
    End Sub

    ''' <summary>
    ''' Cross-shaped column: same vertex-list output as Tpole, from the polyline's points in stored
    ''' order.
    ''' </summary>
    Private Sub ShiPole(ByVal fno As Integer, ByVal fid As Integer)
        Dim polerec As New CadLib.GraphyRec
        Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, polerec)
        If Lobj Is Nothing Then Exit Sub
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        Dim mapsize() As Integer = Nothing
        '根据柱构件上下高
        GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, downHeight)
        GetMapInfoSize(GetPubId(polerec.type), mapsize)
        If mapsize Is Nothing Then
            Exit Sub
        End If
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & Lobj.PenCode & ";"
        Dim strH As String = "H=" & (upHeight - downHeight) / div & ";"
        Dim strZ As String = "Z=" & (floorHeight + downHeight) / div & ";"
        Dim plineobj As CadLib.PolyLineBlock = Lobj
        Dim strPTS As String = "PTS="
        For i As Integer = 0 To plineobj.ps.Length - 1
            strPTS = strPTS & (plineobj.ps(i).X) / div & "," & (plineobj.ps(i).Y) / div
            If i = plineobj.ps.Length - 1 Then
                strPTS = strPTS & ";"
            Else
                strPTS = strPTS & ","
            End If
        Next
        Cad3D.AddBuildingElement(strLocal & "T=IfcColumn;CT=SundryEx;" & strH & strZ & strPTS)
    End Sub
    ''' <summary>
    ''' L-shaped column: same vertex-list output as Tpole and ShiPole.
    ''' </summary>
    Private Sub LPole(ByVal fno As Integer, ByVal fid As Integer)
        Dim polerec As New CadLib.GraphyRec
        Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, polerec)
        If Lobj Is Nothing Then Exit Sub
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        Dim mapsize() As Integer = Nothing
        '根据柱构件上下高
        GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, downHeight)
        GetMapInfoSize(GetPubId(polerec.type), mapsize)
        If mapsize Is Nothing Then
            Exit Sub
        End If
        Dim strLocal As String = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & Lobj.PenCode & ";"
        Dim strH As String = "H=" & (upHeight - downHeight) / div & ";"
        Dim strZ As String = "Z=" & (floorHeight + downHeight) / div & ";"
        Dim plineobj As CadLib.PolyLineBlock = Lobj
        Dim strPTS As String = "PTS="
        For i As Integer = 0 To plineobj.ps.Length - 1
            strPTS = strPTS & (plineobj.ps(i).X) / div & "," & (plineobj.ps(i).Y) / div
            If i = plineobj.ps.Length - 1 Then
                strPTS = strPTS & ";"
            Else
                strPTS = strPTS & ","
            End If
        Next
        Cad3D.AddBuildingElement(strLocal & "T=IfcColumn;CT=SundryEx;" & strH & strZ & strPTS)
    End Sub
    ''' <summary>
    ''' Fallback for any other column shape. Only union blocks with at least one entry in data are
    ''' emitted, with their outline text produced by GetunionData; everything else adds nothing.
    ''' </summary>
    Private Sub Other(ByVal fno As Integer, ByVal fid As Integer)
        Dim polerec As New CadLib.GraphyRec
        Dim Lobj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid, polerec)
        If Lobj Is Nothing Then Exit Sub
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        Dim strLocal As String
        Dim strH As String
        Dim strZ As String
        Dim strPTS As String
        Dim union As CadLib.UnionBlock
        '根据柱构件上下高
        GetPoleUDHeight(CadObj, fno, fid, curfloorHeight, upHeight, downHeight)
        If TypeOf Lobj Is CadLib.UnionBlock Then
            strLocal = "FNO=" & fno & ";" & "ID=" & fid & ";" & "PenCode=" & Lobj.PenCode & ";"
            strH = "H=" & (upHeight - downHeight) / div & ";"
            strZ = "Z=" & (floorHeight + downHeight) / div & ";"
            union = Lobj
            If union IsNot Nothing Then
                ' An empty union has no outline to extrude, so the method exits without adding an
                ' element.
                If union.data.Count = 0 Then Exit Sub
                strPTS = GetunionData(union)
                Cad3D.AddBuildingElement(strLocal & "T=IfcColumn;CT=SundryEx;" & strH & strZ & strPTS)
            End If
        End If
        Exit Sub
    End Sub
End Class
