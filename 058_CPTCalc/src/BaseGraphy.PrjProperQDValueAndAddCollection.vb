' Resolves four text attributes of a Revit element (TQD, LX, MSX and KSDJ) and provides helpers
' that merge collections and compute a girder's average board thickness. GetPrjProperQDValue reads
' the element's own parameters first. It then fills gaps from the parameters of the floor level
' that GetElemFloorLevel finds or, for types without a level mapping, from comma-separated entries
' in floorParam.colTQDMSXType. GetElemFloorLevel relies on the shared PubModule.listProjectLevel
' list to turn an element's level or elevation into a project floor level. The Add and Copy
' helpers only append, so a caller that wants a fresh result must pass Nothing or an empty
' collection.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports BaseControlLib
Imports CadLib.CADCommFunc
Imports CadLib.CADOperatingClass
Imports CptLib
Imports DevExpress.XtraEditors
Imports ElevationLib
Imports Func
Imports Func.CommonClass
Imports GraphicsMathLib
Imports LockClass
Imports NPOI.SS.UserModel
Imports ProjectXmlAndImge
Imports RevitGeometryLib
Imports RevitLib
Imports RevitLib.RevitDBOClass
Imports RevitLib.RevitFloorClass
Imports SqlDbOperating
Imports SqlDbOperating.WallSqlDBOperator
Imports System.Collections.ObjectModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Reflection.Emit
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar

''' <summary>
''' 基础 部分类
''' </summary>
Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取楼板信息 找到楼层标高
    ''' </summary>
    ''' <param name="doc">文档</param>
    ''' <param name="elem">实体</param>
    Public Sub GetPrjProperQDValue(doc As Document, elem As Element, ByRef TQDValue As String, ByRef LXValue As String, ByRef MSXValue As String, ByRef KSDJValue As String)
        ' Any exception ends the method with no error reported, leaving each output with whatever
        ' it held at that moment, so callers can receive partially filled results.
        Try

            ' Type elements carry no instance data, and returning here leaves all four outputs
            ' exactly as the caller passed them, not reset to m_NoGet.
            If TypeOf elem Is ElementType Then Exit Sub

            ' From here on m_NoGet marks a value still to be found, and later steps only overwrite
            ' outputs that still hold it or are empty.
            TQDValue = CommonStrDef.m_NoGet
            LXValue = CommonStrDef.m_NoGet
            MSXValue = CommonStrDef.m_NoGet
            KSDJValue = CommonStrDef.m_NoGet

            '判断项目类型
            Dim prjType = RevitLib.RevitDBOClass.GetPropertyValue(elem, CommonParamDef.m_Type, doc)
            '判断工程模式
            Dim prjModel = RevitLib.RevitDBOClass.GetPropertyValue(elem, CommonParamDef.m_modelConfig, doc)
            ' In this mode TQD comes from the element itself, while LX, MSX and KSDJ come from the
            ' type's table entry. For example, an entry "a,b,c,d" gives LX b, MSX c and KSDJ d,
            ' and field 0 is skipped because TQD was already read.
            If prjModel = CommonStrDef.m_BPK Then
                TQDValue = RevitDBOClass.GetPropertyValue(elem, CommonParamDef.m_TQDConfig, doc)
                Dim tempPrjType As String = ""
                ' Stair, platform and puchan types are stored in the table under board keys, so
                ' they are renamed before the lookup, and any other type is looked up by its own
                ' name.
                Select Case prjType
                    Case CommonParamDef.m_Stair : tempPrjType = CommonStrDef.m_ltBoard
                    Case CommonParamDef.m_platform : tempPrjType = CommonStrDef.m_ptBoard
                    Case CommonParamDef.m_Puchan : tempPrjType = CommonStrDef.m_PuBoard
                    Case Else : tempPrjType = prjType
                End Select

                Dim colValue As String = ""
                If floorParam.colTQDMSXType.Contains(tempPrjType) Then colValue = floorParam.colTQDMSXType(tempPrjType)
                If colValue <> "" Then
                    Dim tempArray = colValue.Split(","c)
                    ' The entry needs at least three comma-separated fields, because a shorter one
                    ' makes ElementAt throw and the outer Catch then ends the method.
                    LXValue = tempArray.ElementAt(1)
                    MSXValue = tempArray.ElementAt(2)
                    If tempArray.Length = 4 Then
                        KSDJValue = tempArray.ElementAt(3)
                    End If
                End If

                If TQDValue = "" Then TQDValue = CommonStrDef.m_NoGet
                If LXValue = "" Then LXValue = CommonStrDef.m_NoGet
                If MSXValue = "" Then MSXValue = CommonStrDef.m_NoGet

                ' The method ends when both LX and MSX are found, and only then is the table's
                ' KSDJ kept, because the next step overwrites KSDJ.
                If LXValue <> CommonStrDef.m_NoGet AndAlso MSXValue <> CommonStrDef.m_NoGet Then
                    Exit Sub
                End If
            End If

            ' The element's own KSDJ parameter replaces any value found so far, and empty becomes
            ' m_NoGet so that the level step below may fill it.
            KSDJValue = RevitLib.RevitDBOClass.GetPropertyValue(elem, CommonParamDef.m_YBKSDJ, doc)
            If KSDJValue = "" Then KSDJValue = CommonStrDef.m_NoGet

            Dim bExitLevel As Boolean = False
            Dim TQDCol As String = ""
            Dim LXCol As String = ""
            Dim MSXCol As String = ""
            Dim KSDJCol As String = ""

            ' Picks the level parameter names for each element category, where dc, sgthl/sgbx and
            ' xxz leave some names empty. Types not listed skip the level step and use the table
            ' fallback instead.
            Select Case prjType
                Case CommonParamDef.m_StructColumn, CommonParamDef.m_ArchColumn, CommonStrDef.m_kz, CommonStrDef.m_gzz, CommonParamDef.m_Column
                    TQDCol = CommonParamDef.m_columnTQD
                    LXCol = CommonParamDef.m_columnLXD
                    MSXCol = CommonParamDef.m_columnMSX
                    KSDJCol = CommonParamDef.m_columnKSDJ

                Case CommonParamDef.m_Beam, CommonStrDef.m_kzl, CommonParamDef.m_Girder
                    TQDCol = CommonParamDef.m_beamTQD
                    LXCol = CommonParamDef.m_beamLXD
                    MSXCol = CommonParamDef.m_beamMSX
                    KSDJCol = CommonParamDef.m_beamKSDJ

                Case CommonParamDef.m_Floor
                    TQDCol = CommonParamDef.m_floorTQD
                    LXCol = CommonParamDef.m_floorLXD
                    MSXCol = CommonParamDef.m_floorMSX
                    KSDJCol = CommonParamDef.m_floorKSDJ

                Case CommonParamDef.m_Wall, CommonStrDef.m_jlq, CommonStrDef.m_dtq, CommonParamDef.m_BasicWall, CommonParamDef.m_StackedWall
                    TQDCol = CommonParamDef.m_wallTQD
                    LXCol = CommonParamDef.m_wallLXD
                    MSXCol = CommonParamDef.m_wallMSX
                    KSDJCol = CommonParamDef.m_wallKSDJ

                Case CommonStrDef.m_dc
                    TQDCol = CommonParamDef.m_dcTQD
                    LXCol = CommonParamDef.m_dcLXD
                    KSDJCol = CommonParamDef.m_dcKSDJ

                Case CommonStrDef.m_sgthl, CommonStrDef.m_sgbx
                    TQDCol = CommonParamDef.m_sgthlTQD
                    LXCol = CommonParamDef.m_sgthlLXD

                Case CommonStrDef.m_xxz
                    TQDCol = CommonParamDef.m_xxTQD
                    LXCol = CommonParamDef.m_xxLXD

                Case CommonStrDef.m_fb
                    TQDCol = CommonParamDef.m_fbTQD
                    LXCol = CommonParamDef.m_fbLXD
                    MSXCol = CommonParamDef.m_fbMSX
                    KSDJCol = CommonParamDef.m_fbKSDJ

                Case CommonStrDef.m_jc
                    TQDCol = CommonParamDef.m_jcTQD
                    LXCol = CommonParamDef.m_jcLXD
                    MSXCol = CommonParamDef.m_jcMSX
                    KSDJCol = CommonParamDef.m_jcKSDJ

                Case Else
                    bExitLevel = True
            End Select

            If bExitLevel = False Then
                Dim level = GetElemFloorLevel(doc, elem)
                ' Without a resolvable floor level the method returns with the values gathered so
                ' far.
                If level Is Nothing Then Exit Sub
                ' Level values only fill gaps, so anything already read from the element or the
                ' table takes precedence.
                If TQDValue = "" OrElse TQDValue = CommonStrDef.m_NoGet Then
                    TQDValue = RevitDBOClass.GetPropertyValue(level, TQDCol, doc)
                End If
                If LXValue = "" OrElse LXValue = CommonStrDef.m_NoGet Then
                    LXValue = RevitDBOClass.GetPropertyValue(level, LXCol, doc)
                End If
                If MSXValue = "" OrElse MSXValue = CommonStrDef.m_NoGet Then
                    MSXValue = RevitDBOClass.GetPropertyValue(level, MSXCol, doc)
                End If
                If KSDJValue = "" OrElse KSDJValue = CommonStrDef.m_NoGet Then
                    KSDJValue = RevitDBOClass.GetPropertyValue(level, KSDJCol, doc)
                End If

                ' Missing TQD and KSDJ end as m_NoGet, while missing LX and MSX end as an empty
                ' string, so callers must test each output against its own marker.
                If TQDValue = "" Then TQDValue = CommonStrDef.m_NoGet
                If KSDJValue = "" Then KSDJValue = CommonStrDef.m_NoGet
                If LXValue = CommonStrDef.m_NoGet Then LXValue = ""
                If MSXValue = CommonStrDef.m_NoGet Then MSXValue = ""

            Else
                ' Only stair, platform and puchan get renamed keys here, and other types are
                ' looked up under their own name.
                Dim comType = ""
                Select Case prjType
                    Case CommonParamDef.m_Stair : comType = CommonStrDef.m_ltBoard
                    Case CommonParamDef.m_platform : comType = CommonStrDef.m_ptBoard
                    Case CommonParamDef.m_Puchan : comType = CommonStrDef.m_PuBoard
                    Case Else
                        comType = prjType
                        bExitLevel = True
                End Select

                Dim colValue As String = ""
                If floorParam.colTQDMSXType.Contains(comType) Then colValue = floorParam.colTQDMSXType(comType)
                If colValue <> "" Then
                    Dim tempArray = colValue.Split(","c)
                    ' Only fields still at m_NoGet are filled, with field 0 used for TQD. With an
                    ' entry "a,b,c", KSDJ stays m_NoGet because four fields are required.
                    If TQDValue = CommonStrDef.m_NoGet Then TQDValue = tempArray.First().ToString()
                    If LXValue = CommonStrDef.m_NoGet Then LXValue = tempArray.ElementAt(1)
                    If MSXValue = CommonStrDef.m_NoGet Then MSXValue = tempArray.ElementAt(2)
                    If KSDJValue = CommonStrDef.m_NoGet AndAlso tempArray.Length = 4 Then KSDJValue = tempArray.ElementAt(3)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 获取楼板等对象的标高
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Private Function GetElemFloorLevel(doc As Document, elem As Element) As Level
        ' Doors and windows take the level of their host element instead of their own, which
        ' requires the element to be a FamilyInstance for the cast.
        Dim level = ComponentLib.RevitElemParamClass.GetElemLevel(doc, elem)
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_Doors OrElse
                elem.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
            Dim hoseElem = DirectCast(elem, FamilyInstance).Host
            level = ComponentLib.RevitElemParamClass.GetElemLevel(doc, hoseElem)
        End If

        If Not level Is Nothing Then
            ' Maps the raw level to a floor level from PubModule.listProjectLevel, and no match
            ' returns Nothing.
            Dim ff = GetFloorLevel(doc, level, PubModule.listProjectLevel)
            If ff Is Nothing Then Return Nothing
            Dim elemType = RevitLib.RevitDBOClass.GetPropertyValue(elem, CommonParamDef.m_Type, doc)
            ' Beam types move to the level that GetLastFloorLevel returns for the matched floor,
            ' and they keep the matched floor when that call gives Nothing.
            If RevitDBOClass.m_BeamClassNames.Contains(elemType) OrElse elemType = CommonParamDef.m_Beam Then
                Dim lastLevel = GetLastFloorLevel(doc, ff, PubModule.listProjectLevel)
                If Not lastLevel Is Nothing Then ff = lastLevel
            End If
            If ff Is Nothing Then
                Return Nothing
            Else
                Return ff
            End If
        Else
            '是自定义构件
            Dim lFaces = ComponentLib.GeometryClass.GetDFaceFromInstance(doc, doc.Application, elem)
            ' An element without a level is located by geometry. The first face is evaluated at
            ' parameter (0.5, 0.5), and that point's Z elevation is matched against the project
            ' levels, while an element with no faces gets no level.
            If lFaces.Count = 0 Then
                Return Nothing
            Else
                Dim plt = lFaces(0).Evaluate(New UV(0.5, 0.5))
                Dim ff = GetFloorLevel(doc, plt.Z, PubModule.listProjectLevel)
                If Not ff Is Nothing Then
                    Return ff
                Else
                    Return Nothing
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' 将楼板的数据追加到被合并的楼板上
    ''' </summary>
    ''' <param name="col1"></param>
    ''' <param name="col2"></param>
    Public Sub AddTwoCollection(col1 As Collection, col2 As Collection, ByRef sortCol As Collection)
        ' Appends col1 and then col2 to sortCol without clearing it, so existing items stay first.
        ' Items are added without keys, and Nothing or empty inputs are skipped.
        If sortCol Is Nothing Then sortCol = New Collection
        If Not col1 Is Nothing AndAlso col1.Count > 0 Then
            For Each obj In col1
                sortCol.Add(obj)
            Next
        End If
        If Not col2 Is Nothing AndAlso col2.Count > 0 Then
            For Each obj In col2
                sortCol.Add(obj)
            Next
        End If
    End Sub

    ''' <summary>
    ''' 将楼板的数据追加到被合并的楼板上
    ''' </summary>
    ''' <param name="col1"></param>
    ''' <param name="col2"></param>
    Public Sub AddTwoCollection1(Of T)(col1 As List(Of T), col2 As List(Of T), ByRef sortCol As List(Of T))
        ' The generic-list merge keeps the order of sortCol's existing items, then col1, then
        ' col2, and the source lists are only read.
        If sortCol Is Nothing Then sortCol = New List(Of T)
        If Not col1 Is Nothing AndAlso col1.Count > 0 Then
            sortCol.AddRange(col1)
        End If
        If Not col2 Is Nothing AndAlso col2.Count > 0 Then
            sortCol.AddRange(col2)
        End If
    End Sub

    ''' <summary>
    ''' 将参数追加到被合并的楼板上
    ''' </summary>
    ''' <param name="objParam1"></param>
    ''' <param name="objParam2"></param>
    Public Sub AddParam(ByRef objParam1 As Collection, objParam2 As Collection)
        ' Each item of objParam2 is cast to OverObjClass during the loop. An item of another type
        ' throws InvalidCastException after the earlier items have already been appended.
        If objParam1 Is Nothing Then objParam1 = New Collection
        If Not objParam2 Is Nothing Then
            For Each obj As OverObjClass In objParam2
                objParam1.Add(obj)
            Next
        End If
    End Sub

    Public Sub AddParam(Of T)(ByRef objParam1 As List(Of T), objParam2 As List(Of T))
        ' Appends every item of objParam2 to objParam1 in order, creating objParam1 when it is
        ' Nothing.
        If objParam1 Is Nothing Then objParam1 = New List(Of T)
        If Not objParam2 Is Nothing Then
            objParam1.AddRange(objParam2)
        End If
    End Sub

    Public Sub CopyCollection(col1 As Collection, ByRef sortCol As Collection)
        ' Appends rather than replaces, so items already in sortCol remain ahead of those from
        ' col1.
        If sortCol Is Nothing Then sortCol = New Collection
        If Not col1 Is Nothing AndAlso col1.Count > 0 Then
            For Each obj In col1
                sortCol.Add(obj)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the quantity from GetBoardTJByLineObjs divided by GraphyObj.CalcArea. For example,
    ''' 12 over an area of 40 gives 0.3.
    ''' </summary>
    Public Function GetGirderAverBoardPly(GraphyObj As CadLib.GraphicsBlock, elem As Element, IsDeco As Boolean,
              colCrossFloor As Collection, ByRef col3DCheckId As Collection) As Double

        '计算主梁平均板厚
        If col3DCheckId Is Nothing Then col3DCheckId = New Collection
        ' A zero area returns 0 without calling GetBoardTJByLineObjs, so col3DCheckId is then left
        ' as it was passed in or as newly created.
        Dim nMY As Double = 0
        '板厚=板数量/面积
        If GraphyObj.CalcArea = 0 Then
            nMY = 0
        Else
            nMY = GetBoardTJByLineObjs(GraphyObj, elem, IsDeco, colCrossFloor, col3DCheckId) / GraphyObj.CalcArea
        End If

        GetGirderAverBoardPly = nMY
    End Function



End Class
