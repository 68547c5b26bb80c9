' Loads calculation lookup data from the database into the shared floorParam object and into
' count-rule collections. Most loaders clear g_db.SqlParameters, run a PubQuery statement through
' g_db.QueryInterfacePara and copy rows into VB Collection objects keyed by string ids.
' Collection.Add raises an error on a repeated key, so each loader either checks Contains first or
' needs unique keys. GetItem finds each item's calculation id through GetCountIdByGraphyIdName in
' Me.Countcol, which expects the two-level layout that GetPub_cpt_count builds. GetItem and
' GetPubItem both fill floorParam.item, and GetPubItem adds a group only when its key is not
' already there.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CommonLib.Shape
Imports CadLib.CadGraphy
Imports ComponentLib
Imports System.Runtime.InteropServices
Imports GraphicsAuxLib
Imports CCSGraphic
Imports BaseControlLib.BaseFunc
Imports CommonLib.ArithLib
Imports ComponentProper
Imports LockClass
Imports CPTCalc.WordClass
Imports SqlDbOperating
Imports CptLib

Partial Public Class CalcClass

#Region "图元、分类、族、文字等参数"

    ''' <summary>
    ''' 获取人工挖孔桩和梁墩的截桩和凿桩长度
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetGirderTJ()
        ' Only the first row of the cBTJ result is read: one integer (hntqd) and two doubles (xs,
        ' pj). When the query fails or returns no rows, these floorParam values keep whatever they
        ' held before.
        Dim ds As DataSet = Nothing
        Dim strSql As String = Nothing
        strSql = PubQuery.cBTJ
        ' The statement takes no parameters, so clearing stops values left over from an earlier
        ' query from being bound to it.
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, cBTJ_String) Then
            If ds.Tables(0).Rows.Count = 0 Then
                Return
            Else
                floorParam.hntqd = CInt(ds.Tables(0).Rows(0)(cBTJ_String7))
                floorParam.xs = CDbl(ds.Tables(0).Rows(0)(cBTJ_String8))
                floorParam.pj = CDbl(ds.Tables(0).Rows(0)(cBTJ_String9))
                ds.Dispose()
                ds = Nothing
            End If
        End If


    End Sub

    ''' <summary>
    ''' 获取地墩柱类型
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetTQDMSXType()
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = PubQuery.cTQDMSXType
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, cCountItem_String) Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            Else
                Dim key As String = String.Empty
                Dim value As String = String.Empty
                ' Builds colTQDMSXType with column 0 as the key and column 1 as the item. For
                ' example, rows (A, x) then (A, y) store only x under A, because the Contains
                ' check skips the later duplicate that Add would reject.
                For Each row As DataRow In ds.Tables(0).Rows
                    key = row(0)
                    If key Is Nothing Then
                        Continue For
                    End If
                    If key.Length = 0 Then
                        Continue For
                    End If
                    If floorParam.colTQDMSXType.Contains(key) Then
                        Continue For
                    End If
                    value = row(1)
                    ' A null description is stored as an empty string, so every key that is kept
                    ' still gets a string item.
                    If value Is Nothing Then
                        value = ""
                    End If
                    floorParam.colTQDMSXType.Add(value, key)
                Next
                ds.Dispose()
                ds = Nothing
            End If
        End If
    End Sub


    ''' <summary>
    ''' 获取算量项目统计规则表【cpt_count】
    ''' </summary>
    ''' <param name="countcol"></param>
    ''' <remarks></remarks>
    Private Sub GetPub_cpt_count(ByRef countCol As Collection)
        ' Because the parameter is ByRef, the caller's variable is replaced by a new Collection on
        ' each call, and anything it held before is dropped.
        countCol = New Collection
        Dim dt As DataSet = Nothing
        Dim strSql As String = cCPT_COUNT
        g_db.SqlParameters.Clear()
        ' The query's success flag is ignored, and only a non-null DataSet decides whether rows
        ' are read.
        g_db.QueryInterfacePara(strSql, dt, "")
        If dt IsNot Nothing Then
            Dim idcalitem As Integer
            Dim idgraphy As Integer
            Dim ConfigLevel As String
            For i As Integer = 0 To dt.Tables(0).Rows.Count - 1
                idcalitem = dt.Tables(0).Rows(i)(cCPT_COUNT_int4)
                idgraphy = dt.Tables(0).Rows(i)(cCOMP_GRAPHY_int0)
                ConfigLevel = dt.Tables(0).Rows(i)(cCPT_COUNT_String5)

                ' The layout is outer key = calculation item id as a string, inner key =
                ' ConfigLevel, item = graphy id. For example, rows (5, A, 101), (5, A, 102) and
                ' (5, B, 103) leave countCol("5") holding A→101 and B→103, because the first row
                ' for each level wins.
                Dim subcol As Collection = Nothing
                If countCol.Contains(CStr(idcalitem)) Then
                    subcol = countCol(CStr(idcalitem))
                Else
                    subcol = New Collection
                    countCol.Add(subcol, CStr(idcalitem))
                End If
                If subcol.Contains(ConfigLevel) = False Then
                    subcol.Add(idgraphy, ConfigLevel)
                End If
            Next
        End If
    End Sub

    '首先根据计算规则id和配置级别得到构件ID
    '然后根据构件ID从构件图元中得到构件的名称
    Private Function GetCountIdByGraphyIdName(ByVal CountCol As Collection, ByVal pid As Integer, ByVal name As String) As Integer
        ' Returns 0 when either the rule id or the level name is absent. With the example table
        ' above, (5, "B") gives 103 and (5, "C") gives 0.
        If CountCol.Contains(CStr(pid)) Then
            Dim col As Collection = CountCol(CStr(pid))
            If col.Contains(name) Then
                Return col(name)
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' 获取楼层对应的楼层高度
    ''' </summary>
    ''' <param name="floornum"></param>
    ''' <remarks></remarks>
    Private Sub GetFloorHeight(ByVal floornum As Integer)
        ' The height comes entirely from PaperClass and overwrites the previous floor's value.
        floorParam.floorHeight = PaperClass.GetFloorHeight(floornum)

    End Sub

    Private Sub Getdpheight()
    End Sub

    Private Sub GetPaperName(ByVal floornum As Integer)
        ' The result always starts as a fresh empty Collection, whether or not the old one held
        ' items.
        If floorParam.paperName IsNot Nothing Then
            If floorParam.paperName.Count > 0 Then
                floorParam.paperName = Nothing
            End If
        End If
        floorParam.paperName = New Collection
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = PubQuery.cPaperNameByZjzId_floornum
        g_db.SqlParameters.Clear()
        ' floornum is added twice because the statement binds it in two places, and parameters are
        ' matched in the order they are added.
        g_db.SqlParameters.Add(floornum)
        g_db.SqlParameters.Add(floornum)
        If g_db.QueryInterfacePara(strSql, ds, PubQuery.cPaperNameByZjzId_floornum_string) Then
            For Each rows As DataRow In ds.Tables(0).Rows
                ' Column 1 is stored under column 0 as a string key, so column 0 must be unique
                ' within one floor's result.
                floorParam.paperName.Add(rows(1), CStr(rows(0)))
            Next
            ds.Dispose()
            ds = Nothing
        End If
    End Sub

    Private Sub GetItem(ByVal floornum As Integer)
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = PubQuery.cCountItem
        g_db.SqlParameters.Clear()
        Dim col As Collection
        If g_db.QueryInterfacePara(strSql, ds, cCountItem_String) Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            Else
                For Each rows As DataRow In ds.Tables(0).Rows

                    ' A row is kept when its type column equals cCountItem_String3, or when its
                    ' component id is not 0. A row with a different type and id 0 is skipped.
                    If Not (rows(cCountItem_String2) <> cCountItem_String3 AndAlso rows(cCountItem_int2) = 0) Then
                        ' Rows are grouped by count item id, and a group is created the first time
                        ' its id appears.
                        If floorParam.item.Contains(CStr(rows(cCountItem_int0))) Then
                            col = floorParam.item(CStr(rows(cCountItem_int0)))
                        Else
                            col = New Collection
                            floorParam.item.Add(col, CStr(rows(cCountItem_int0)))
                        End If

                        Dim FloorCountItem As New FloorCountItemClass
                        FloorCountItem.id = rows(cCountItem_int0)
                        FloorCountItem.typeName = rows(cCountItem_String2)
                        Dim cptname As String = ""

                        Dim comid As Integer = 0
                        '构件ID CPTNAME
                        If IsNumeric(rows(cCountItem_int2)) Then
                            comid = rows(cCountItem_int2)
                            If comid > 0 Then
                                Dim elmid As New ElementId(comid)
                                If m_doc.GetElement(elmid) IsNot Nothing Then
                                    cptname = m_doc.GetElement(elmid).Name
                                Else
                                    cptname = rows(cCountItem_String4)
                                End If
                            Else
                                cptname = rows(cCountItem_String4)
                            End If
                        Else
                            cptname = rows(cCountItem_String4)
                        End If
                        ' Any "NaN" text inside the name becomes "0", so a value such as "LNaN" is
                        ' stored as "L0".
                        cptname = cptname.Replace("NaN", "0")
                        FloorCountItem.cptName = cptname
                        FloorCountItem.countItemid = rows(cCountItem_int5)
                        FloorCountItem.countItemname = rows(cCOMP_GRAPHY_String0)

                        ' Looks up Countcol by the row's cFILE_UP_int0 rule id and the count item
                        ' name. If the table has no match, calItemId is 0.
                        FloorCountItem.calItemId = Me.GetCountIdByGraphyIdName(Me.Countcol, rows(cFILE_UP_int0), FloorCountItem.countItemname)
                        FloorCountItem.qdOrDe = rows(cQDDEItem_String3)

                        ' Items are added without a key, so several rows sharing an id are all
                        ' kept, in query order.
                        col.Add(FloorCountItem)
                    End If
                Next
                ds.Dispose()
                ds = Nothing
            End If
        End If

    End Sub

    Private Sub GetQDDEItem()
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = PubQuery.cQDDEItem
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, cCountItem_String) Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Return
            Else
                For Each rows As DataRow In ds.Tables(0).Rows
                    ' Only the first row for each item id is stored, and later rows with the same
                    ' id are ignored.
                    If floorParam.qddeItem.Contains(CStr(rows(cQDDEItem_int0))) = False Then
                        Dim qddeItem As New QDDEItemDetail
                        qddeItem.id = rows(cQDDEItem_int0)
                        qddeItem.pid = rows(cQDDEItem_int1)
                        ' A missing or empty parent column becomes "", so parentID is never left
                        ' unset.
                        If rows(cQDDEItem_String6) IsNot Nothing AndAlso CStr(rows(cQDDEItem_String6)).Length > 0 Then
                            qddeItem.parentID = rows(cQDDEItem_String6)
                        Else
                            qddeItem.parentID = ""
                        End If

                        qddeItem.qdNO = rows(cQDDEItem_String2)
                        qddeItem.countItem = rows(cQDDEItem_String0)
                        qddeItem.proper = rows(cQDDEItem_String3)
                        floorParam.qddeItem.Add(qddeItem, CStr(rows(cQDDEItem_int0)))
                    End If
                Next
                ds.Dispose()
                ds = Nothing
            End If
        End If

    End Sub


    '********************************安装项目统计原则***************************************
    ''' <summary>
    ''' 获取每层算量项目有哪些公共项目
    ''' </summary>
    ''' <param name="floornum"></param>
    ''' <remarks></remarks>
    Private Sub GetPubItem(ByVal floornum As Integer)
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = PubQuery.cCalculationRuleById
        g_db.SqlParameters.Clear()
        ' If the rule query fails, floorParam.item is left unchanged.
        If g_db.QueryInterfacePara(strSql, ds, "") = False Then Return
        Dim pubItem As String = ""
        If ds.Tables(0).Rows.Count <> 0 Then
            pubItem = ""
            Dim SubDic As New Collection
            Dim SubDic1 As New Collection
            Dim strs() As String
            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                ' Each rule row holds a comma-separated list of ids, and each entry is handled on
                ' its own.
                strs = CStr(ds.Tables(0).Rows(i)(cCalculationRuleById_String2)).Split(",")
                If strs IsNot Nothing Then
                    For j As Integer = 0 To strs.Length - 1
                        ' Non-numeric entries and entries equal to cNumberZero are skipped, so
                        ' stray spaces or blanks in the list add nothing.
                        If IsNumeric(strs(j)) AndAlso strs(j) <> cNumberZero Then
                            pubItem = strs(j)
                            pubItem = cPubItemPre & pubItem
                            ' A key that is already present is not queried again, so an id that
                            ' appears in several rules is loaded once.
                            If floorParam.item.Contains(pubItem) Then
                            Else
                                Dim ds1 As DataSet = Nothing
                                strSql = PubQuery.cGraphyTypeById
                                g_db.SqlParameters.Clear()
                                ' The prefixed key must still convert with CInt, and the graphy
                                ' query is given its absolute value.
                                g_db.SqlParameters.Add(Math.Abs(CInt(pubItem)))
                                If g_db.QueryInterfacePara(strSql, ds1, "") AndAlso ds1.Tables(0).Rows.Count <> 0 Then
                                    Dim col As New Collection
                                    For k As Integer = 0 To ds1.Tables(0).Rows.Count - 1
                                        Dim FloorCountItem As New CptLib.FloorCountItemClass
                                        ' The item id is the negated prefixed value, so these
                                        ' public items carry the opposite sign from the prefixed
                                        ' key.
                                        FloorCountItem.id = CInt(pubItem) * (-1)
                                        FloorCountItem.typeName = ds1.Tables(0).Rows(k)(cCOMP_GRAPHY_String2)
                                        FloorCountItem.cptName = ds1.Tables(0).Rows(k)(cCountItem_String4)
                                        FloorCountItem.countItemid = ds1.Tables(0).Rows(k)(cCountItem_int5)
                                        FloorCountItem.countItemname = ds1.Tables(0).Rows(k)(cCOMP_GRAPHY_String0)
                                        FloorCountItem.calItemId = ds1.Tables(0).Rows(k)(cCOMP_GRAPHY_int3)

                                        ' An empty cCountItem_String5 means the item has no layer
                                        ' parameters, so it is stored without running the
                                        ' parameter query.
                                        If CStr(ds1.Tables(0).Rows(k)(cCountItem_String5)) = "" Then
                                            col.Add(FloorCountItem, CStr(FloorCountItem.countItemid))
                                        Else
                                            Dim ds2 As DataSet = Nothing
                                            strSql = cLayerMeasurementItemParameter_New
                                            g_db.SqlParameters.Clear()
                                            g_db.SqlParameters.Add(FloorCountItem.countItemid)
                                            ' A failed parameter query leaves the whole method at
                                            ' once. The group being built, and every later entry,
                                            ' are then not added.
                                            If g_db.QueryInterfacePara(strSql, ds2, cLayerMeasurementItemParameter_String) = False Then Return
                                            If ds2.Tables(0).Rows.Count > 0 Then
                                                FloorCountItem.param = New Collection
                                                For Each rows1 As DataRow In ds2.Tables(0).Rows
                                                    ' Parameter values are keyed by parameter name, and
                                                    ' the first value for each name wins.
                                                    If FloorCountItem.param.Contains(CStr(rows1(cYieldParameterSetting_String1))) = False Then
                                                        FloorCountItem.param.Add(rows1(cYieldParameterSetting_String2), CStr(rows1(cYieldParameterSetting_String1)))
                                                    End If
                                                Next
                                            End If
                                            ds2.Dispose()
                                            ds2 = Nothing
                                            ' Items are keyed by countItemid, so each graphy row
                                            ' for one public item must have a distinct
                                            ' countItemid.
                                            col.Add(FloorCountItem, CStr(FloorCountItem.countItemid))
                                        End If
                                    Next

                                    ' The group is stored under the prefixed key, which is what
                                    ' the Contains check above looks for on later entries.
                                    floorParam.item.Add(col, pubItem)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取每层图元有哪些构件类型
    ''' </summary>
    ''' <param name="FloorNum"></param>
    ''' <remarks></remarks>
    Private Sub GetLayerData(ByVal FloorNum As Integer)
    End Sub

    ''' <summary>
    ''' 获取算量项目参数值
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetCptCountRuleVariable()
        Dim ds As DataSet = Nothing
        Dim strSql As String = ""
        strSql = PubQuery.cCptCountRuleVariable
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") = False Then Return
        ' An empty first result also returns before the adjustable variables are loaded, so
        ' CptCalcAdjustableVar stays untouched.
        If ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        For Each rows As DataRow In ds.Tables(0).Rows
            Dim inputId As Integer = rows(cCptCountRuleAdjustableVariable_int3)
            Dim key As String = rows(cCptCountRuleAdjustableVariable_String0)
            ' Each variable name is stored under its input id as a string. There is no Contains
            ' check, so the ids must be unique and must not already be present from an earlier
            ' call.
            floorParam.CptCalcDefaultVar.Add(key, CStr(inputId))
        Next
        ds = Nothing
        strSql = PubQuery.cCptCountRuleAdjustableVariable
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(strSql, ds, "") = False Then Return
        If ds.Tables(0).Rows.Count = 0 Then
            Return
        End If
        For Each rows As DataRow In ds.Tables(0).Rows

            Dim id As Integer = rows(cCptCountRuleAdjustableVariable_int3)
            Dim key As String = rows(cCptCountRuleAdjustableVariable_String3)
            ' The adjustable variable name is stored under its id as a string. As with the
            ' defaults, a repeated id would make Add raise an error.
            floorParam.CptCalcAdjustableVar.Add(key, CStr(id))
        Next
        ds.Dispose()
        ds = Nothing
    End Sub

#End Region

End Class
