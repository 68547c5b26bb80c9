' Registers default bounding parameters for a wall instance and for several board and raft symbol
' kinds, and for walls adds one property row per opening found in the wall's solid.
' CInstanceWallTQ.GetPropertyItemDataArray finds the row whose caption contains "开洞编辑" and passes
' its index to SetWallHoleEditedRow. That method converts the Revit solid to a CxSolid and reads
' the hole loops of the first face that has any. It then matches each opening against rows of a
' hole configuration table by wall width and opening size, and inserts a row for it carrying a
' '*'-joined tag. Each symbol class exposes AddBoundingsParams so another class can add the same
' defaults, and the two haunched classes store a written value only if it equals the item's
' default or passes VerifyValue.
Imports Autodesk.Revit.DB
Imports RevitGeometryLib
Imports DataStructureLib

Namespace DB
Public Class CInstanceWallTQ
    Inherits CInstanceWall
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Base defaults come first, then the wall ones, then the symbol's; the CType cast requires
    ''' CSymble to be a CSymbleWallTQ, otherwise it throws InvalidCastException.
    ''' </summary>
    Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
        MyBase.InitBoundingsParams(bouds)
        bouds.Add("TK", "0", EPropertyParamType.AllProperty)
        ' One default value is registered for both keys HBCTX and HBCTY.
        bouds.Add({"HBCTX", "HBCTY"}, "4500", EPropertyParamType.AllProperty)

        CType(CSymble, CSymbleWallTQ).AddBoundingsParams(bouds)

    End Sub

    ''' <summary>
    ''' The base array is returned unchanged when the element is not a Wall; otherwise only the
    ''' first row whose caption contains "开洞编辑" triggers insertion, and the loop exits after it.
    ''' </summary>
    Protected Overrides Function GetPropertyItemDataArray(eleProertySet As RebarEngine.PropertySetClass, dbProArrMgr As DbPropertyArray) As PropertyItemDataArray
        Dim proIDArr As PropertyItemDataArray = MyBase.GetPropertyItemDataArray(eleProertySet, dbProArrMgr)
        If Elem Is Nothing OrElse Not TypeOf Elem Is Wall Then Return proIDArr

        For index = 0 To proIDArr.Count - 1
            Dim proID As PropertyItemData = proIDArr.Item(index)
            If proID.GetCaption().Contains("开洞编辑") = False Then Continue For
            ' Opening rows are inserted starting at this index, which pushes the edit row itself
            ' down below them.
            SetWallHoleEditedRow(index, proIDArr)
            Exit For
        Next
        Return proIDArr
    End Function
    ''' <summary>
    ''' Changes and returns the same array it was given; it returns it untouched when there is no
    ''' solid or no hole loops.
    ''' </summary>
    Private Function SetWallHoleEditedRow(ByVal rowIndex As Integer, proMgr As DataStructureLib.PropertyItemDataArray) As DataStructureLib.PropertyItemDataArray
        Dim c1 As Solid = RevitGeometryLib.GeometryGraphy.GetSolid(Me.Elem)
        If c1 Is Nothing Then Return proMgr
        Dim CxSolid As CXSolidClass.CxSolid = RevitTranCxSolid.TransformCxAndRvt.RvtSolidToCxSolidNoCheck(c1)
        ' The rounded wall width is compared against the "窗口尺寸" range of each configuration row.
        Dim dblW As Integer = CInt(Math.Round(Me.GetWidth()))
        Dim ds As DataSet = RebarEngine.SqlRebarData.Load_tbl_ShaearWall_Hole_Configuration()
        Dim listCxCurve As New List(Of List(Of CXSolidClass.CxCurve))
        ' Only the holes of the first face that has any are collected; holes on later faces are
        ' ignored.
        For Each cxFace In CxSolid.Faces
            If cxFace.HoleList.Count > 0 Then
                Call listCxCurve.AddRange(cxFace.HoleList)
                Exit For
            End If
        Next


        Dim List1 As New List(Of RebarEngine.WallOpeningClass.NewCurveLoop)
        If listCxCurve.Count = 0 Then Return proMgr
        For j = 0 To listCxCurve.Count - 1 Step 1
            Dim NewIcurveLoop As New RebarEngine.WallOpeningClass.NewCurveLoop(listCxCurve(j))
            List1.Add(NewIcurveLoop)
        Next

        For j = 0 To List1.Count - 1 Step 1
            Dim bdInfo As RebarEngine.WallOpeningClass.NewCurveLoop = List1(j)

            ' DKKD feeds the width range checks below and DKGD the height check.
            Dim newWidth As Integer = bdInfo.DKKD
            Dim newHight As Integer = bdInfo.DKGD
            Dim JLBYSD As String = ""
            Dim FWTBYSD As String = ""
            Dim FWTBWZC As String = ""
            Dim FWTBWZG As String = ""
            Dim SXGZJGF As String = ""
            Dim SXGZJGH As String = ""
            Dim SXGZJGBZ As String = ""

            ' With no table or no rows, all seven fields stay empty, so a square opening of width
            ' 600 gets the tag "600*******".
            If Not ds Is Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count <> 0 Then
                For Each row1 As DataRow In ds.Tables(0).Rows
                    Dim shapeName = CStr(row1("Shape"))
                    ' Square openings match "方形" rows and 圆null openings match "圆形" rows; every
                    ' other shape type matches "异形" rows.
                    If (bdInfo.shapeType = RebarEngine.WallOpeningClass.ShapeType.方形 AndAlso shapeName = "方形") _
                        OrElse (bdInfo.shapeType = RebarEngine.WallOpeningClass.ShapeType.圆null AndAlso shapeName = "圆形") _
                        OrElse (bdInfo.shapeType <> RebarEngine.WallOpeningClass.ShapeType.方形 AndAlso bdInfo.shapeType <> RebarEngine.WallOpeningClass.ShapeType.圆null AndAlso shapeName = "异形") Then

                        Dim CHICUN As String = CStr(row1("窗口尺寸"))
                        ' Each range column must hold two integers joined by '~', and both bounds
                        ' are inclusive: "200~300" accepts 200, 250 and 300 but rejects 301.
                        Dim CHICUNArr = CHICUN.Split(CChar("~"))
                        If CInt(CHICUNArr(0)) > dblW OrElse CInt(CHICUNArr(1)) < dblW Then
                            Continue For
                        End If
                        ' Square openings check only their width, against "窗口尺寸H"; other shapes
                        ' check width against "窗口尺寸H1" and height against "窗口尺寸H2".
                        If bdInfo.shapeType = RebarEngine.WallOpeningClass.ShapeType.方形 Then
                            Dim CHICUN2 As String = CStr(row1("窗口尺寸H"))
                            Dim CHICUNArr2 = CHICUN2.Split(CChar("~"))
                            If CInt(CHICUNArr2(0)) > newWidth OrElse CInt(CHICUNArr2(1)) < newWidth Then
                                Continue For
                            End If
                        Else
                            Dim CHICUN3 As String = CStr(row1("窗口尺寸H1"))
                            Dim CHICUNArr3 = CHICUN3.Split(CChar("~"))
                            If CInt(CHICUNArr3(0)) > newWidth OrElse CInt(CHICUNArr3(1)) < newWidth Then
                                Continue For
                            End If

                            Dim CHICUN4 As String = CStr(row1("窗口尺寸H2"))
                            Dim CHICUNArr4 = CHICUN4.Split(CChar("~"))
                            If CInt(CHICUNArr4(0)) > newHight OrElse CInt(CHICUNArr4(1)) < newHight Then
                                Continue For
                            End If
                        End If
                        ' The first row that passes every check supplies the fields, and Exit For
                        ' keeps later rows from overriding them.
                        JLBYSD = CStr(row1("距离板顶所段"))
                        FWTBYSD = CStr(row1("防蚊套筒所段"))
                        FWTBWZC = CStr(row1("防蚊套筒尺寸"))
                        FWTBWZG = CStr(row1("防蚊套筒尺寸2"))

                        SXGZJGF = CStr(row1("上下过梁加固"))
                        SXGZJGH = CStr(row1("上下过梁"))
                        SXGZJGBZ = CStr(row1("上下过梁备注"))
                        Exit For
                    End If
                Next
            End If
            ' Captions are numbered from 1 in the order the loops were found.
            Dim Caption As String = "开洞" & CStr(j + 1)
            '保存到备注上面
            Dim dfValue = ""
            Dim tagBH = ""

            If bdInfo.shapeType = RebarEngine.WallOpeningClass.ShapeType.方形 Then
                dfValue = "方形"
                ' Both tag layouts have eight '*'-separated parts, but the square one omits the
                ' height and includes FWTBWZC, while the other two include the height and omit
                ' FWTBWZC, so field positions differ by shape.
                tagBH = CStr(newWidth) + "*" + JLBYSD + "*" + FWTBYSD + "*" + FWTBWZC + "*" + FWTBWZG + "*" + SXGZJGF + "*" + SXGZJGH + "*" + SXGZJGBZ
            ElseIf bdInfo.shapeType = RebarEngine.WallOpeningClass.ShapeType.圆null Then
                dfValue = "圆形"
                tagBH = CStr(newWidth) + "*" + CStr(newHight) + "*" + JLBYSD + "*" + FWTBYSD + "*" + FWTBWZG + "*" + SXGZJGF + "*" + SXGZJGH + "*" + SXGZJGBZ
            Else
                dfValue = "异形"
                tagBH = CStr(newWidth) + "*" + CStr(newHight) + "*" + JLBYSD + "*" + FWTBYSD + "*" + FWTBWZG + "*" + SXGZJGF + "*" + SXGZJGH + "*" + SXGZJGBZ
            End If


            Dim xpi As New PropertyNodeInfo
            xpi.Caption = Caption
            xpi.DefualtValue = dfValue
            xpi.Describe = "双击修改开洞相关属性"
            xpi.Type = "String"
            xpi.IsUpdate = False
            Dim DataType = ""
            If dfValue = "方形" Then
                DataType = "CustomStrings(方形;圆形;异形)"
            Else
                DataType = "DefaultString"
            End If
            xpi.DescribeData = DescribeData.Create(xpi.Describe, "String", True, "", "", "")

            ' The tag carries the encoded opening data; inserting at rowIndex + j keeps the
            ' openings in loop order starting at the edit row's old position.
            Dim propertyItemData = New PropertyItemData(Caption, xpi, 2)
            propertyItemData.Tag = tagBH
            proMgr.Insert(rowIndex + j, propertyItemData)
        Next
        Return proMgr
    End Function
End Class

''' <summary>
''' Board symbol that adds two defaults on top of the base CSymble ones.
''' </summary>
Public Class CSymbleBoard
    Inherits CSymble
    Public Sub New()


    End Sub

    Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
        MyBase.InitBoundingsParams(bouds)
        AddBoundingsParams(bouds)
    End Sub
    ''' <summary>
    ''' Public so that another class can add the same defaults to its own BoundingsParams.
    ''' </summary>
    Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
        bouds.Add("ZGBTK", "2300", EPropertyParamType.AllProperty)
        bouds.Add("MBHZG", "100", EPropertyParamType.AllProperty)

    End Sub
End Class
Public Class CSymbleRaftBoard
    Inherits CSymble
    Public Sub New()

    End Sub
    Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
        MyBase.InitBoundingsParams(bouds)
        AddBoundingsParams(bouds)
    End Sub
    Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
        ' One default, 2300, is registered for all three keys.
        bouds.Add({"TKX", "TKY", "TK"}, "2300", EPropertyParamType.AllProperty)
        bouds.Add("DJMBH", "100", EPropertyParamType.AllProperty)
    End Sub
End Class
Public Class CSymbleBoardHaunched
    Inherits CSymble
    Public Sub New()

    End Sub
    Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
        MyBase.InitBoundingsParams(bouds)
        AddBoundingsParams(bouds)
    End Sub
    Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
        ' The default here is a range string rather than a single number.
        bouds.Add({"BSTPC", "BSTHC"}, "100~300", EPropertyParamType.AllProperty)
        bouds.Add("ZGBTK", "2300", EPropertyParamType.AllProperty)
        bouds.Add({"DJMBHS", "DJMBHQ"}, "100", EPropertyParamType.AllProperty)
    End Sub

    ''' <summary>
    ''' Default indexed property keyed by a PropertyItemData; reading returns Parameter directly,
    ''' while writing is gated.
    ''' </summary>
    Default Public Property BoardGjValue(ByVal pPro As PropertyItemData) As String
        Get
            Return Parameter(pPro)
        End Get
        Set(ByVal value As String)
            Dim nodeCaption As String = pPro.GetCaption()
            Dim propertyIndexName As String = pPro.IndexName
            ' The value is formatted before the check; a formatted value equal to the item's
            ' default is stored without VerifyValue, and one that fails verification is dropped
            ' silently, leaving the earlier value.
            value = FormatString(value, nodeCaption)
            If pPro.DefaultValue = value OrElse VerifyValue(value, pPro.GetHintValue(), pPro.BoolAllowEmpty(), pPro.BoolNewVerify()) Then
                Parameter(pPro) = value
            End If
        End Set
    End Property
End Class
Public Class CSymbleRaftBoardHaunched
    Inherits CSymble
    Public Sub New()

    End Sub
    Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
        MyBase.InitBoundingsParams(bouds)
        AddBoundingsParams(bouds)
    End Sub
    Public Sub AddBoundingsParams(ByRef bouds As BoundingsParams)
        ' Unlike CSymbleBoardHaunched, DJMBHS and DJMBHQ get the range default here, and two other
        ' keys take the single value 100.
        bouds.Add({"DJMBHS", "DJMBHQ"}, "100~300", EPropertyParamType.AllProperty)
        bouds.Add("ZGBTK", "2300", EPropertyParamType.AllProperty)
        bouds.Add({"DJMBHCD", "DJMBHCK"}, "100", EPropertyParamType.AllProperty)
    End Sub

    Default Public Property BoardGjValue(ByVal pPro As PropertyItemData) As String
        Get
            Return Parameter(pPro)
        End Get
        Set(ByVal value As String)
            Dim nodeCaption As String = pPro.GetCaption()
            Dim propertyIndexName As String = pPro.IndexName
            value = FormatString(value, nodeCaption)
            ' Same gate as the other haunched symbol: the value is stored when it equals the
            ' default or when VerifyValue accepts it, and is otherwise discarded.
            If pPro.DefaultValue = value OrElse VerifyValue(value, pPro.GetHintValue(), pPro.BoolAllowEmpty(), pPro.BoolNewVerify()) Then
                Parameter(pPro) = value
            End If
        End Set
    End Property

End Class

End Namespace
