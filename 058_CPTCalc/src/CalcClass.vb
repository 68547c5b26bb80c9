' Loads the quantity-calculation parameters for a floor from the database into the floorParam
' collections before any calculation runs. Three entry routines run nearly the same chain of
' loaders; they differ only in the single-calculation flag, in whether GetPubItem or GetLayerData
' is used, and in a trailing extra loader. GetCalcCount and GetCalcCountQD show the pattern the
' chain relies on: query through the shared g_db, then group each row by its class name into
' nested Collections. The loaders share floorParam, Countcol and g_db, so the flag has to be set
' before the chain runs.
Imports System.Data.SqlClient

Imports ElevationLib.MemoryProperDataClass
Imports ElevationLib.PubDataClass
Imports SqlDbOperating.SqlPublicModule
Imports SqlDbOperating.SqlComm
Imports Func
Imports CptLib

Imports GeoCrd3d = Func.Math_class.Crd3d
Imports GeoCrd2d = Func.Math_class.Crd

Imports Str = Func.Func_str
Imports F_Math_class = Func.Math_class
Imports CPTCalc.ExtractHelper
Imports CPTCalc.LoggerService
Imports CPTCalc.LoggerHelper

Partial Public Class CalcClass
    Public Const COMPONENT_TYPE As String = "构件类型"
    Public Shared s_colMfno As Collection
    Public ObjAxis As AxisClass
    ''' <summary>
    ''' Each loader adds to this one instance and nothing here clears it, so running a chain twice
    ''' on the same CalcClass adds to the data already loaded.
    ''' </summary>
    Private floorParam As New FloorParamClass
    Public calcResult As New Collection
    Public calcZDYResult As New Collection
    Public calcZDYQDResult As New Collection
    Public calcEnterpriseResult As New Collection
    Public curFloorNum As Integer
    Private strfloors As String = ""
    Private err As New Collection
    Private studParam As Collection
    ''' <summary>
    ''' Created once per instance and passed to GetPub_cpt_count at the start of every chain, so all
    ''' three routines share the same collection.
    ''' </summary>
    Private Countcol As New Collection
    Public Val As Double = 0 ''面积量
    Public ZVal As Double = 0 ''体积量
    Public ClassType As String = "" ''构件类型
    Public listBox As List(Of Intersect.CustomBox)

    Public IsCaptionCalc As Boolean = False '是否边框计算
    Public IsIndividualCalc As Boolean = False '是否单个计算

#Region "获取楼层工程量"

    ''获取工程量构件参数
    Private Sub GetfloorParam(ByVal floornum As Integer)
        '设置单个计算标识
        IsSingleCalc = False

        ' The whole floor chain runs with IsSingleCalc False; GetCharacteristic at the end runs
        ' only in this routine, not in the partial-floor or single-floor chains.
        Call GetPub_cpt_count(Countcol)

        Call GetItem(floornum)
        ' The full and partial-floor chains call GetPubItem here, while the single-floor chain
        ' calls GetLayerData in the same position.
        Call GetPubItem(floornum)
        Call GetCptCountRuleVariable()
        Call GetQDDEItem()
        Call GetCalcRuleItem()
        Call GetUserDefineCalcRuleItem()
        Call GetUserDefineCalcRuleItemQD()
        Call GetCalcMethod()
        Call GetCalcMethodQD()

        Call GetCalcCondition()
        Call GetCalcConditionQD()

        ' Both the calculation-sheet rows and the bill (QD) rows are loaded before
        ' GetEnterpriseCalcCount, so later steps can read either grouping.
        Call GetCalcCount()
        Call GetCalcCountQD()
        Call GetEnterpriseCalcCount()

        Call GetAddStr()
        Call GetCountItemByClassname()
        Call GetTQDMSXType()
        Call GetCheckFace()
        Call GetCharacteristic()

    End Sub

    ''获取工程量构件参数--(部分层)
    Private Sub GetSomefloorParam(ByVal floornum As Integer)


        ' If a loader throws, the loaders after it are skipped and the exception reaches the caller.
        ' The collections keep whatever was loaded up to that point.
        Try
            '设置单个计算标识
            IsSingleCalc = False

            ' Same sequence as the full-floor chain except that GetCharacteristic is not called.
            Call GetPub_cpt_count(Countcol)

            Call GetItem(floornum)
            Call GetPubItem(floornum)
            Call GetCptCountRuleVariable()
            Call GetQDDEItem()
            Call GetCalcRuleItem()
            Call GetUserDefineCalcRuleItem()
            Call GetUserDefineCalcRuleItemQD()
            Call GetCalcMethod()
            Call GetCalcMethodQD()
            Call GetCalcCondition()
            Call GetCalcConditionQD()

            Call GetCalcCount()
            Call GetCalcCountQD()
            Call GetEnterpriseCalcCount()
            Call GetAddStr()
            Call GetCountItemByClassname()
            Call GetTQDMSXType()
            Call GetCheckFace()
        Catch ex As Exception
            Throw
        End Try


    End Sub

    ''获取工程量构件参数--(单独层)
    Private Sub GetSinglefloorParam(ByVal floornum As Integer, ByVal type As Integer)
        '设置单个计算标识
        IsSingleCalc = True

        ' IsSingleCalc is True only in this chain, and it is set before the first loader runs.
        Call GetPub_cpt_count(Countcol)

        Call GetItem(floornum)
        ' Replaces GetPubItem from the other chains.
        Call GetLayerData(floornum)
        Call GetCptCountRuleVariable()
        Call GetQDDEItem()
        Call GetCalcRuleItem()
        Call GetUserDefineCalcRuleItem()
        Call GetUserDefineCalcRuleItemQD()
        Call GetCalcMethod()
        Call GetCalcMethodQD()
        Call GetCalcCondition()
        Call GetCalcConditionQD()

        Call GetCalcCount()
        Call GetCalcCountQD()
        Call GetEnterpriseCalcCount()

        Call GetAddStr()
        Call GetCountItemByClassname()

        Call GetTQDMSXType()
        Call GetCheckFace()
        ' Runs only in the single-floor chain, as its last step.
        Call GetDedectionsContent()

    End Sub
#End Region

#Region "获取算量单条件表构件信息"
    ''' <summary>
    ''' 获取算量单条件表构件信息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetCalcCount()
        ' Groups calculation-sheet rows by class name into floorParam.calcCount, where each key
        ' maps to a Collection of CalcCount objects kept in query row order.
        Dim ds As DataSet = Nothing
        Dim sql As String = ""

        sql = SqlTxt.CalcCount
        ' g_db is shared by every loader, so any parameters left from an earlier query are cleared
        ' before this one runs.
        g_db.SqlParameters.Clear()
        ' If the query returns False, nothing is loaded and ds is not touched. On success the
        ' first table is read, so the result needs at least one table.
        If g_db.QueryInterfacePara(sql, ds, "@datasetname=Element") Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Exit Sub
            Else
                For Each row As DataRow In ds.Tables(0).Rows
                    Dim col As Collection
                    ' A row with a null classname could not be used as a group key, so it is
                    ' skipped entirely.
                    If IsDBNull(row("classname")) Then Continue For
                    ' The first row for a class creates its group and later rows append to it. For
                    ' example, rows Beam, Beam, Slab give two keys, and Beam holds two entries.
                    ' Collection keys compare without regard to case, so Beam and BEAM share a
                    ' group.
                    If floorParam.calcCount.Contains(CStr(row("classname"))) Then
                        col = CType(floorParam.calcCount.Item(CStr(row("classname"))), Collection)
                    Else
                        col = New Collection()
                        floorParam.calcCount.Add(col, CStr(row("classname")))
                    End If

                    Dim cur As New CalcCount
                    ' id and pid are converted without a null check, so a DBNull in either column
                    ' makes CInt throw and stops the load partway through.
                    cur.id = CInt(row("id"))
                    cur.pid = CInt(row("pid"))
                    If Not row("classname") Is Nothing AndAlso Not IsDBNull(row("classname")) Then
                        cur.className = CStr(row("classname"))
                    End If
                    If Not row("qd_no") Is Nothing AndAlso Not IsDBNull(row("qd_no")) Then
                        cur.qdNo = CStr(row("qd_no"))
                    End If
                    If Not row("qd_name") Is Nothing AndAlso Not IsDBNull(row("qd_name")) Then
                        cur.qdName = CStr(row("qd_name"))
                    End If
                    If Not row("unit") Is Nothing AndAlso Not IsDBNull(row("unit")) Then
                        cur.unit = CStr(row("unit"))
                    End If
                    If Not row("count_item") Is Nothing AndAlso Not IsDBNull(row("count_item")) Then
                        cur.countItem = CStr(row("count_item"))
                    End If
                    If Not row("prop") Is Nothing AndAlso Not IsDBNull(row("prop")) Then
                        cur.prop = CStr(row("prop"))
                    End If
                    If Not row("ini_str") Is Nothing AndAlso Not IsDBNull(row("ini_str")) Then
                        ' The ini_str column is stored in addStr; the column and the field have
                        ' different names.
                        cur.addStr = CStr(row("ini_str"))
                    End If
                    ' Each optional column left null keeps the default value of the CalcCount
                    ' field.
                    If Not row("calcModel") Is Nothing AndAlso Not IsDBNull(row("calcModel")) Then
                        cur.calcModel = CStr(row("calcModel"))
                    End If
                    col.Add(cur)
                Next
            End If

            ' By this point every value has been copied into CalcCount fields, so the DataSet can
            ' be disposed without affecting the loaded data.
            ds.Dispose()
            ds = Nothing
        End If
    End Sub
#End Region

#Region "获取清单单条件表构件信息"
    ''' <summary>
    ''' Mirrors GetCalcCount for the bill (QD) sheet: it uses SqlTxt.CalcCountQD and fills
    ''' floorParam.calcCountQD with the same CalcCount grouping, rules and null handling.
    ''' </summary>
    Private Sub GetCalcCountQD()
        Dim ds As DataSet = Nothing
        Dim sql As String = ""

        sql = SqlTxt.CalcCountQD
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(sql, ds, "@datasetname=Element") Then
            If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = Nothing
                Exit Sub
            Else
                For Each row As DataRow In ds.Tables(0).Rows
                    Dim col As Collection
                    ' Rows without a class name are skipped here too, so the two groupings use the
                    ' same key rules.
                    If IsDBNull(row("classname")) Then Continue For
                    If floorParam.calcCountQD.Contains(CStr(row("classname"))) Then
                        col = CType(floorParam.calcCountQD.Item(CStr(row("classname"))), Collection)
                    Else
                        col = New Collection()
                        floorParam.calcCountQD.Add(col, CStr(row("classname")))
                    End If

                    Dim cur As New CalcCount
                    cur.id = CInt(row("id"))
                    cur.pid = CInt(row("pid"))
                    If Not row("classname") Is Nothing AndAlso Not IsDBNull(row("classname")) Then
                        cur.className = CStr(row("classname"))
                    End If
                    If Not row("qd_no") Is Nothing AndAlso Not IsDBNull(row("qd_no")) Then
                        cur.qdNo = CStr(row("qd_no"))
                    End If
                    If Not row("qd_name") Is Nothing AndAlso Not IsDBNull(row("qd_name")) Then
                        cur.qdName = CStr(row("qd_name"))
                    End If
                    If Not row("unit") Is Nothing AndAlso Not IsDBNull(row("unit")) Then
                        cur.unit = CStr(row("unit"))
                    End If
                    If Not row("count_item") Is Nothing AndAlso Not IsDBNull(row("count_item")) Then
                        cur.countItem = CStr(row("count_item"))
                    End If
                    If Not row("prop") Is Nothing AndAlso Not IsDBNull(row("prop")) Then
                        cur.prop = CStr(row("prop"))
                    End If
                    If Not row("ini_str") Is Nothing AndAlso Not IsDBNull(row("ini_str")) Then
                        cur.addStr = CStr(row("ini_str"))
                    End If
                    If Not row("calcModel") Is Nothing AndAlso Not IsDBNull(row("calcModel")) Then
                        cur.calcModel = CStr(row("calcModel"))
                    End If
                    ' Entries append to the existing group, so running this again on the same
                    ' instance adds a second copy of each row.
                    col.Add(cur)
                Next
            End If

            ds.Dispose()
            ds = Nothing
        End If
    End Sub
#End Region

End Class
