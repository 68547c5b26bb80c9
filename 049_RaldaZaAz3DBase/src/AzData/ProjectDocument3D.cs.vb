' Holds a container of clear-height setting collections and, in the report region, turns the
' enterprise reporting table into a flat list of ExcelOuptElteNexResultModel_GALROLIN rows for the
' Excel report. GetExcelOuptElteNexResultModelList3 reads rows through _projecOperation, fills one
' model per row from its non-null columns, and looks the model up among the calculation results to
' copy IsHandAdd. It then drops rows whose duplicate key was already seen and gives each kept row
' an order label. The FillRowData overloads copy a model's properties into a DataRow through a
' property-name-to-column map. Proj_AllCalc_ResultComparer orders calculation results field by
' field.
Imports System.Reflection
Imports System.Data.OleDb
Imports RaldaZa.NetExtension
Imports System.Data.SqlServerCe
Imports System.data.SqlServerCe.EngineManager
Imports System.Data.Common

Imports System.Data.SQLite

Imports RaldaZa.Az3D.Base.AzData

Imports RaldaZa.Az3D.Base.Cpt
Imports RaldaZa.Az3D.Base.Model
Imports Newtonsoft.Json
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace AzData
Partial Public Class ProjectDocument3D
    Inherits RaldaZa.AzCommon3D.AzData.ProjectDocument


    ''' <summary>
    ''' Plain settings holder: every property wraps a backing field that starts as an empty
    ''' collection, so a fresh instance never returns Nothing until a setter replaces the
    ''' collection.
    ''' </summary>
    Public Class ClearHightSetting
 
        Private _clearHightTypeSetting As New HashSet(Of String)
        ''' <summary>
        ''' 构件类型，净高设置，用于加载初始化净高数据
        ''' </summary>
        ''' <returns></returns>
        Public Property ClearHightTypeSetting As HashSet(Of String)
            Get
                Return _clearHightTypeSetting
            End Get
            Set(value As HashSet(Of String))
                ' The setter swaps in the caller's collection as given, with no null check and no
                ' merge into the old contents.
                _clearHightTypeSetting = value
            End Set
        End Property

        Private _clearHightRoomSetting As New Dictionary(Of String, Double)
        ''' <summary>
        ''' 用户在清单中通过设置房间名称来设置净高，用于清单中设置的净高大于默认设置情况下，优先使用清单中的设置
        ''' </summary>
        ''' <returns></returns>
        Public Property ClearHightRoomSetting As Dictionary(Of String, Double)
            Get
                Return _clearHightRoomSetting
            End Get
            Set(value As Dictionary(Of String, Double))
                _clearHightRoomSetting = value
            End Set
        End Property

        Private _clearHightRegionSetting As New Dictionary(Of String, Double)
        ''' <summary>
        ''' 用户在清单中通过设置区域名称来设置净高，用于清单中设置的净高大于默认设置情况下，优先使用清单中的设置
        ''' </summary>
        ''' <returns></returns>
        Public Property ClearHeightRegionSetting As Dictionary(Of String, Double)
            Get
                Return _clearHightRegionSetting
            End Get
            Set(value As Dictionary(Of String, Double))
                _clearHightRegionSetting = value
            End Set
        End Property

        Private _ignoreClearHightName As New HashSet(Of String)
        ''' <summary>
        ''' 忽略净高名称列表
        ''' </summary>
        ''' <returns></returns>
        Public Property IgnoreClearHightName As HashSet(Of String)
            Get
                Return _ignoreClearHightName
            End Get
            Set(value As HashSet(Of String))
                _ignoreClearHightName = value
            End Set
        End Property

        ''' <summary>
        ''' Keys and values are both Double; the code here gives no further meaning to either.
        ''' </summary>
        Private _userHightColor As New Dictionary(Of Double, Double)
        ''' <summary>
        ''' 用户净高颜色
        ''' </summary>
        ''' <returns></returns>
        Public Property UserHightColor As Dictionary(Of Double, Double)
            Get
                Return _userHightColor
            End Get
            Set(value As Dictionary(Of Double, Double))
                _userHightColor = value
            End Set
        End Property

        ''' <summary>
        ''' Each rule is a key/value string pair; duplicates are allowed because this is a List, not
        ''' a dictionary.
        ''' </summary>
        Private _lisRoomKeyWordRule As New List(Of KeyValuePair(Of String, String))
        ''' <summary>
        ''' 用户通过房间编号或者房间名称的关键字批量设置净高的规则
        ''' </summary>
        ''' <returns></returns>
        Public Property lisRoomKeyWordRule As List(Of KeyValuePair(Of String, String))
            Get
                Return _lisRoomKeyWordRule
            End Get
            Set(value As List(Of KeyValuePair(Of String, String)))
                _lisRoomKeyWordRule = value
            End Set
        End Property

        Private _lisRegionKeyWordRule As New List(Of KeyValuePair(Of String, String))
        ''' <summary>
        ''' 用户通过区域名称的关键字批量设置净高的规则
        ''' </summary>
        ''' <returns></returns>
        Public Property lisRegionKeyWordRule As List(Of KeyValuePair(Of String, String))
            Get
                Return _lisRegionKeyWordRule
            End Get
            Set(value As List(Of KeyValuePair(Of String, String)))
                _lisRegionKeyWordRule = value
            End Set
        End Property

    End Class
#Region "excel 报表 "
    ''' <summary>
    ''' 获取计算结果数据
    ''' </summary>
    ''' <returns></returns>
    Private Function GetExcelOuptElteNexResultModelList3() As List(Of ExcelOuptElteNexResultModel_GALROLIN)
        ' An empty list, not Nothing, is returned when there is no reporting table, so callers can
        ' iterate the result directly.
        Dim listRet As New List(Of ExcelOuptElteNexResultModel_GALROLIN)
        Dim qd_dt As DataTable = _projecOperation.GetEnterpriseReporting()  ''获取企业上报清单信息
        If qd_dt Is Nothing Then
            Return listRet
        End If

        ' Maps a QdCode to its characteristic text; a code missing from this map leaves
        ' CharacteristicContent unset.
        Dim dicQdHchar As Dictionary(Of String, String) = _projecOperation.GetAllsys_qd_xmtz2_AzDictionary()

        ' Microsoft.VisualBasic.Collection keys are compared without regard to case, so two
        ' duplicate keys that differ only in letter case count as the same row.
        Dim colqd_property As New Microsoft.VisualBasic.Collection '采用集合 已实现项目重复的过滤
        Dim qd_no As String = String.Empty
        Dim optString As String
        ' Groups order entries by pid for top-level rows and by parent_id for sub-item rows; each
        ' group's last entry drives the next label.
        Dim dicHands As New Dictionary(Of Integer, List(Of QDDEOrdeInfo))

        ' Declared outside the loop, so a row whose pid or parent_id is DBNull keeps the value
        ' from the previous row, and the first rows fall back to -1.
        Dim qd_pid As Integer = -1
        Dim qd_parentId As Integer = -1
        Dim deindexkey As String = String.Empty

        ' True and False load the two kinds of calculation result once, before the loop, so each
        ' row only searches memory.
        Dim qdLcs = _projecOperation.GetProj_AllCalc_ResultList(True)
        Dim deLcs = _projecOperation.GetProj_AllCalc_ResultList(False)

        For Each row In qd_dt.Rows

            Dim excelmodel As New ExcelOuptElteNexResultModel_GALROLIN
            ' Each column is copied only when it is not DBNull, so absent values keep the model's
            ' defaults.
            If DBNull.Value IsNot row("floorfrom") Then
                excelmodel.FloorFrom = CInt(row("floorfrom"))
            End If
            If DBNull.Value IsNot row("floorto") Then
                excelmodel.FloorTo = CInt(row("floorto"))
            End If
            If DBNull.Value IsNot row("cptclass") Then
                Dim cpt_class As String = CStr(row("cptclass"))
                ' Splitting happens only when "|" appears after the first character. For example,
                ' "Pipe|Valve" gives SpecialtyName "Pipe" and CptClass "Valve", while "|Valve" is
                ' kept whole as CptClass.
                If cpt_class.IndexOf("|") > 0 Then
                    Dim classInfos As String() = cpt_class.Split("|"c)
                    excelmodel.SpecialtyName = classInfos(0)
                    excelmodel.CptClass = classInfos(1)
                Else
                    excelmodel.CptClass = cpt_class
                End If
            End If
            If DBNull.Value IsNot row("UniqueId") Then
                excelmodel.UniqueId = CStr(row("UniqueId"))
            End If
            If DBNull.Value IsNot row("RevitDocName") Then
                excelmodel.RevitDocName = CStr(row("RevitDocName"))
            End If
            If DBNull.Value IsNot row("IndividualName") Then
                excelmodel.IndividualName = CStr(row("IndividualName"))
            End If


            If DBNull.Value IsNot row("qd_no") Then
                excelmodel.QdCode = CStr(row("qd_no"))
            End If
            If DBNull.Value IsNot row("fid") Then
                excelmodel.Fid = CInt(row("fid"))
            End If
            If DBNull.Value IsNot row("name") Then
                excelmodel.CptName = CStr(row("name"))
            End If
            If DBNull.Value IsNot row("position") Then
                excelmodel.Position = CStr(row("position")) '计算项目
            End If
            If DBNull.Value IsNot row("formula") Then
                excelmodel.Formula = CStr(row("formula"))
            End If
            If DBNull.Value IsNot row("result") Then
                excelmodel.Result = CStr(row("result"))
            Else
                ' A missing result is stored as the string "0" rather than left empty.
                excelmodel.Result = CStr(0)
            End If
            ' QdCode is read again here so that the characteristic lookup runs with the code just
            ' set.
            If DBNull.Value IsNot row("qd_no") Then '特征值
                excelmodel.QdCode = CStr(row("qd_no"))
                If dicQdHchar.ContainsKey(excelmodel.QdCode) Then
                    excelmodel.CharacteristicContent = dicQdHchar(excelmodel.QdCode)
                End If
            End If
            If DBNull.Value IsNot row("qd_name") Then
                excelmodel.QdDeName = CStr(row("qd_name")) '清单名称
            End If

            If DBNull.Value IsNot row("qd_dw") Then
                excelmodel.Dw = CStr(row("qd_dw"))
            End If

            If DBNull.Value IsNot row("property") Then
                excelmodel.QdType = CStr(row("property"))
            End If
            If DBNull.Value IsNot row("pid") Then
                qd_pid = CInt(row("pid"))
            End If
            ' An empty parent_id string is treated like DBNull and also keeps the previous value.
            If DBNull.Value IsNot row("parent_id") AndAlso Not String.IsNullOrEmpty(CStr(row("parent_id"))) Then
                qd_parentId = CInt(row("parent_id"))
            End If

            Dim singelresult As Proj_AllCalc_Result = Nothing
            If excelmodel.IsQd Then
                ' A result matches only on the same kind (IsQd), UniqueId, RevitDocName and Fid;
                ' when nothing matches, IsHandAdd keeps the model's default.
                singelresult = qdLcs.FirstOrDefault(Function(p) p IsNot Nothing AndAlso p.IsQd AndAlso p.UniqueId = excelmodel.UniqueId AndAlso p.RevitDocName = excelmodel.RevitDocName AndAlso p.Fid = excelmodel.Fid)
                If singelresult IsNot Nothing Then
                    excelmodel.IsHandAdd = singelresult.IsHandAdd
                End If
            Else
                singelresult = deLcs.FirstOrDefault(Function(p) p IsNot Nothing AndAlso Not p.IsQd AndAlso p.UniqueId = excelmodel.UniqueId AndAlso p.RevitDocName = excelmodel.RevitDocName AndAlso p.Fid = excelmodel.Fid)
                If singelresult IsNot Nothing Then
                    excelmodel.IsHandAdd = singelresult.IsHandAdd
                End If
            End If

            ' Duplicate key: QdCode, a space, then FloorFrom, Fid, PropertyHashId and CalcuItem
            ' separated by "|". For example, QdCode "030801001", FloorFrom 2, Fid 15
            ' gives "030801001 2|15|" followed by the hash, "|" and item. Only the first row with a given
            ' key is kept.
            optString = $"{excelmodel.QdCode} {excelmodel.FloorFrom}|{excelmodel.Fid}|{excelmodel.PropertyHashId}|{excelmodel.CalcuItem}"


            ' The key check runs after the result lookup but before numbering, so a skipped
            ' duplicate consumes no order number.
            If colqd_property.Contains(optString) = False Then
                colqd_property.Add(optString, optString)
            Else
                Continue For
            End If

            ' Rows whose QdType is "清单" get whole-number labels; every other row is numbered as a
            ' sub-item under its parent.
            If (excelmodel.QdType = "清单") Then
                If (dicHands.ContainsKey(qd_pid)) Then
                    Dim lst = dicHands(qd_pid)
                    ' The next label is the largest QdOrder in the pid group plus one. Two earlier
                    ' top-level rows under pid 5 give 1 and 2, so the third gets "3".
                    Dim qd_order As Integer = lst.Max(Function(x) x.QdOrder) + 1
                    lst.Add(New QDDEOrdeInfo(qd_order, 0, CStr(excelmodel.Fid)))
                    deindexkey = CStr(qd_order)
                Else  '直接新增序号
                    Dim lst = New List(Of QDDEOrdeInfo)
                    dicHands.Add(qd_pid, lst)
                    ' The first top-level row of a new pid group is labelled "1", with DeOrder 0
                    ' so its first sub-item becomes "1.1".
                    lst.Add(New QDDEOrdeInfo(1, 0, CStr(excelmodel.Fid)))
                    deindexkey = CStr(1)
                End If
            Else
                ' A sub-item reads the last entry recorded under its parent_id and uses that
                ' entry's QdOrder with DeOrder + 1. A last entry of (1, 0) gives "1.1". A
                ' parent_id with no entry yet starts a new group at "1.1".
                If (dicHands.ContainsKey(qd_parentId)) Then
                    Dim lst = dicHands(qd_parentId)
                    Dim index = lst.LastOrDefault()
                    lst.Add(New QDDEOrdeInfo(index.QdOrder, index.DeOrder + 1, CStr(excelmodel.Fid)))
                    deindexkey = $"{index.QdOrder}.{index.DeOrder + 1}"
                Else
                    Dim lst = New List(Of QDDEOrdeInfo)
                    dicHands.Add(qd_parentId, lst)
                    Dim index = lst.FirstOrDefault()
                    lst.Add(New QDDEOrdeInfo(1, 1, CStr(excelmodel.Fid)))
                    deindexkey = "1.1"
                End If
            End If
            ' OrderId is the label computed above: "n" for a top-level row, "n.m" for a sub-item.
            excelmodel.OrderId = deindexkey
            listRet.Add(excelmodel)
        Next
        ' Both lookups are local to this call and are emptied once the list is built.
        colqd_property.Clear()
        dicHands.Clear()
        Return listRet
    End Function

    ''' <summary>
    ''' Writes each model property whose name is a key in dic into the DataRow column named by that
    ''' key's value; properties not in dic are ignored. DataRow.Item throws when the named column
    ''' does not exist in the row's table.
    ''' </summary>
    Private Function FillRowData(dic As Dictionary(Of String, String), dr As DataRow, m As ExcelOuptElteNexResultModel) As Object

        ' Properties come from the declared model type through reflection, so a new property is
        ' exported once its name is added to dic.
        Dim types() As PropertyInfo = GetType(ExcelOuptElteNexResultModel).GetProperties()

        For Each p As PropertyInfo In types

            If dic.ContainsKey(p.Name) Then
                dr.Item(dic(p.Name)) = p.GetValue(m, Nothing)
            End If
        Next

        ' The same DataRow passed in is returned, typed as Object.
        Return dr
    End Function

    ''' <summary>
    ''' Same mapping as the overload above, applied to the properties of
    ''' ExcelOuptElteNexResultModel_GALROLIN.
    ''' </summary>
    Private Function FillRowData(dic As Dictionary(Of String, String), dr As DataRow, m As ExcelOuptElteNexResultModel_GALROLIN) As Object

        ' Only the model type differs from the overload above, so both must be edited together
        ' when the mapping rule changes.
        Dim types() As PropertyInfo = GetType(ExcelOuptElteNexResultModel_GALROLIN).GetProperties()

        For Each p As PropertyInfo In types

            If dic.ContainsKey(p.Name) Then
                dr.Item(dic(p.Name)) = p.GetValue(m, Nothing)
            End If
        Next

        Return dr
    End Function


    ''' <summary>
    ''' Sorts by Fid first; each later field is compared only when all earlier ones are equal. For
    ''' example, Fid 3 against Fid 7 is negative whatever the other fields hold.
    ''' </summary>
    Private Class Proj_AllCalc_ResultComparer
        Implements IComparer(Of Proj_AllCalc_Result)

        Public Function Compare(x As Proj_AllCalc_Result, y As Proj_AllCalc_Result) As Integer _
            Implements IComparer(Of Proj_AllCalc_Result).Compare

            Dim result As Integer = x.Fid.CompareTo(y.Fid)

            If result = 0 Then
                result = x.Fid.CompareTo(y.Fid)
            End If
            ' After Fid the ties are broken in order by PropertyHashId, UniqueId, RevitDocName,
            ' IndividualName, IsRevitLineDoc and IsHandAdd.
            If result = 0 Then
                result = x.PropertyHashId.CompareTo(y.PropertyHashId)
            End If
            If result = 0 Then
                result = x.UniqueId.CompareTo(y.UniqueId)
            End If
            If result = 0 Then
                result = x.RevitDocName.CompareTo(y.RevitDocName)
            End If
            If result = 0 Then
                result = x.IndividualName.CompareTo(y.IndividualName)
            End If
            If result = 0 Then
                result = x.IsRevitLineDoc.CompareTo(y.IsRevitLineDoc)
            End If
            If result = 0 Then
                result = x.IsHandAdd.CompareTo(y.IsHandAdd)
            End If

            ' Zero means every compared field is equal, and a sort may then place the two items in
            ' either order.
            Return result
        End Function
    End Class
#End Region


#Region "导出去"
#End Region
End Class
End Namespace
