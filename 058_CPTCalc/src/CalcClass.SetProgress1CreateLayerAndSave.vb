' Supports a calculation run by doing several jobs. It adds a weighted amount per component kind
' to a running total and advances the progress bar. It looks up schema Guids and finds Revit
' groups on a level. It builds CAD layer files in the folder of the database file, loads a
' parameter-name map from t_ParamList, and writes calculated records to T_Count_RecordList.
' SetProgress1 reads the shared fields Val and strfloors and updates ZVal, ClassType and the
' progress object Pro. Save expects calcResult to be filled already, and both database methods use
' the shared connection object g_db.
Imports System.Collections.ObjectModel
Imports System.Data.SqlClient
Imports Autodesk.Revit.UI
Imports BaseControlLib.PublicClass
Imports System.Windows.Xps
Imports BaseControlLib
Imports DevExpress.Office.History
Imports Func
Imports Func.CountRecClass
Imports Autodesk.Revit.DB.ExtensibleStorage
Partial Public Class CalcClass
    ''' <summary>
    ''' Compares fno with each class's MFno. The matching case adds Val times a fixed weight (2, 3
    ''' or 4) to ZVal, stores "计算" + strfloors + a kind suffix in ClassType, and moves the progress
    ''' bar forward by tempVal. For example, with Val = 5 a wall adds 20 and a beam adds 15. An fno
    ''' that matches no case changes nothing. Only the DecorateClass case sets IsZS to True; every
    ''' other case leaves the caller's value as it was.
    ''' </summary>
    Private Sub SetProgress1(fno As Integer, tempVal As Double, ByRef IsZS As Boolean)
        Select Case fno
            Case PoleClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "柱"
                Pro.SetProgress("计算" & strfloors & "柱", Pro.GetCurProgress + tempVal)
            Case WallClass.MFno
                ZVal += Val * 4
                ClassType = "计算" & strfloors & "墙"
                Pro.SetProgress("计算" & strfloors & "墙", Pro.GetCurProgress + tempVal)
            Case GriderClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "梁"
                Pro.SetProgress("计算" & strfloors & "梁", Pro.GetCurProgress + tempVal)
            Case QFGGirderClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "圈过梁"
                Pro.SetProgress("计算" & strfloors & "圈过梁", Pro.GetCurProgress + tempVal)
            Case BoardClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "板"
                Pro.SetProgress("计算" & strfloors & "板", Pro.GetCurProgress + tempVal)
            Case StairClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "楼梯"
                Pro.SetProgress("计算" & strfloors & "楼梯", Pro.GetCurProgress + tempVal)
            Case DoorWindowClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "门窗"
                Pro.SetProgress("计算" & strfloors & "门窗", Pro.GetCurProgress + tempVal)

            Case DecorateClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "装饰面"
                Pro.SetProgress("计算" & strfloors & "装饰面", Pro.GetCurProgress + tempVal)
                IsZS = True
            Case WQJSJClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "外墙节省价"
                Pro.SetProgress("计算" & strfloors & "外墙节省价", Pro.GetCurProgress + tempVal)
            Case JZMJClass.MFno
                ZVal += Val * 4
                ClassType = "计算" & strfloors & "建筑面积"
                Pro.SetProgress("计算" & strfloors & "建筑面积", Pro.GetCurProgress + tempVal)
            Case TTJClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "土体积"
                Pro.SetProgress("计算" & strfloors & "土体积", Pro.GetCurProgress + tempVal)
            Case MTJClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "模体积"
                Pro.SetProgress("计算" & strfloors & "模体积", Pro.GetCurProgress + tempVal)
            Case DLCTClass.MFno
                ZVal += Val * 2
                ClassType = "计算" & strfloors & "钢筋差体"
                Pro.SetProgress("计算" & strfloors & "钢筋差体", Pro.GetCurProgress + tempVal)
            Case JCLClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "基础梁"
                Pro.SetProgress("计算" & strfloors & "基础梁", Pro.GetCurProgress + tempVal)
            Case LBQHJDClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "留边切混结点"
                Pro.SetProgress("计算" & strfloors & "留边切混结点", Pro.GetCurProgress + tempVal)
            Case BaoWenClass.MFno
                ZVal += Val * 3
                ClassType = "计算" & strfloors & "饱温构件"
                Pro.SetProgress("计算" & strfloors & "饱温构件", Pro.GetCurProgress + tempVal)
        End Select

    End Sub
    ''' <summary>
    ''' Looks the class name up in the shared m_GJGuidColl collection and parses the stored value's
    ''' text into a Guid, so text that is not a valid Guid makes the constructor throw. On a miss it
    ''' returns Nothing, which for the Guid structure means its default value, not a null reference.
    ''' </summary>
    Public Shared Function GetGUIDByClassname(classname As String) As Guid
        If RevitLib.RevitDBOClass.m_GJGuidColl.Contains(classname) Then
            Return New Guid(RevitLib.RevitDBOClass.m_GJGuidColl(classname).ToString())
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Finds the first floor plan view whose generating level has levelID. It collects the groups
    ''' in that view that carry extensible storage data of the given schema and keeps those whose
    ''' type id equals familyID. The result is an empty list when no group matches, and Nothing only
    ''' when no floor view belongs to the level.
    ''' </summary>
    Public Shared Function GetGroupByGuid(doc As Autodesk.Revit.DB.Document, levelID As Autodesk.Revit.DB.ElementId, ExtensibleStorageID As Guid, familyID As Autodesk.Revit.DB.ElementId) As List(Of Autodesk.Revit.DB.Element)

        Dim viewColl As List(Of Autodesk.Revit.DB.ViewPlan) = CPTCalc.Viewer.GetFloorViews(doc)
        Dim curviewplan As Autodesk.Revit.DB.ViewPlan = Nothing
        For Each viewplan As Autodesk.Revit.DB.ViewPlan In viewColl
            If viewplan.GenLevel.Id = levelID Then
                curviewplan = viewplan
                Dim CptGuid As New ExtensibleStorageFilter(ExtensibleStorageID)
                ' The collector is scoped to the view, so only groups in that plan are considered,
                ' and the storage filter drops groups without an entity of the schema.
                Dim groupIDcollector As IList(Of Autodesk.Revit.DB.Element) = (New Autodesk.Revit.DB.FilteredElementCollector(doc, curviewplan.Id)).OfClass(GetType(Autodesk.Revit.DB.Group)).WherePasses(CptGuid).ToElements()
                Dim groupList = New List(Of Autodesk.Revit.DB.Element)
                If groupIDcollector IsNot Nothing Then
                    For Each group As Autodesk.Revit.DB.Element In groupIDcollector
                        If group.GetTypeId = familyID Then
                            groupList.Add(group)
                        End If

                    Next

                End If
                ' Returning inside the loop means later views on the same level are never
                ' searched.
                Return groupList

            End If
        Next
        Return Nothing

    End Function

    ''' <summary>
    ''' Creates one layer file and registers one layer for each number in fnos, all under a path
    ''' derived from the database connection string. A Nothing array does nothing.
    ''' </summary>
    Public Sub CreateLayer(fnos As Integer())
        If fnos Is Nothing Then
            Exit Sub
        End If

        ' The connection string is read here only to find the folder that holds the database file.
        Dim CADPath As String = SqlDbOperating.SqlPublicModule.g_db.m_cn.ConnectionString

        ' This keeps the text after the first "=" up to and including the last "\". For
        ' example, "Data Source=D:\Data\cpt.mdf" gives "D:\Data\", and the standard file name is
        ' appended directly to that. Substring throws if no "\" follows the "=".
        CADPath = CADPath.Substring(CADPath.IndexOf("="c) + 1, CADPath.LastIndexOf("\"c) - CADPath.IndexOf("="c)) & "cpt图层标准.shp"
        Dim gLayer As New CADLib.GLayer

        For Each e As Integer In fnos

            Call GraphicsMathLib.PubModule.CadObj.CreateLayerFile(CADPath, e)

            ' For fno 5 and the base path D:\Data\cpt图层标准.shp, the file passed is
            ' D:\Data\cpt图层标准.shp5.lyv, and the number is also passed twice after the path.
            If Not GraphicsMathLib.PubModule.CadObj.AddLayer(CADPath & e & ".lyv", e, e, -1) Then
                ' On the first failure the user is told and the loop stops, while layers already
                ' added for earlier numbers stay in place.
                MsgBox("创建要素层错误", MsgBoxStyle.Information)
                Exit Sub
            End If

        Next


    End Sub

    ''' <summary>
    ''' Rebuilds Paramcol as a map from each BasicParam name in t_ParamList to a value. Outside the
    ''' student edition every name gets -1. In the student edition, rows whose cutshapetype is 面, 圈梁
    ''' or T梁 get -1 and all others get Count. A repeated name keeps the value from its first row.
    ''' When the query yields no DataSet, the caller's collection is left untouched.
    ''' </summary>
    Private Sub LoadStudeEidtionparam(Count As Integer, isstudeedition As Boolean, ByRef Paramcol As Collection)
        Dim ds As DataSet = Nothing
        Dim strSQL As String = "select cutshapetype,cutshapecode,BasicParam from t_ParamList"

        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSQL, ds, "")

        If ds IsNot Nothing Then
            ' A new collection replaces whatever the caller passed in, so its earlier entries are
            ' discarded.
            Paramcol = New Collection
            If isstudeedition Then
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    Dim Type As String = CStr(ds.Tables(0).Rows(i).Item("cutshapetype"))
                    If Type = "面" Or Type = "圈梁" Or Type = "T梁" Then
                        Dim name As String = CStr(ds.Tables(0).Rows(i).Item("BasicParam"))
                        ' Collection keys compare without regard to case, so names that differ
                        ' only in case count as duplicates.
                        If Not Paramcol.Contains(name) Then
                            Paramcol.Add(-1, name)
                        End If
                    Else
                        Dim name As String = CStr(ds.Tables(0).Rows(i).Item("BasicParam"))
                        If Not Paramcol.Contains(name) Then
                            Paramcol.Add(Count, name)
                        End If

                    End If
                Next
            Else
                For i = 0 To ds.Tables(0).Rows.Count - 1
                    Dim name As String = CStr(ds.Tables(0).Rows(i).Item("BasicParam"))
                    If Not Paramcol.Contains(name) Then
                        Paramcol.Add(-1, name)
                    End If
                Next

            End If


        End If

    End Sub

    ''' <summary>
    ''' Writes every record in calcResult to T_Count_RecordList with the given floor range,
    ''' numbering from one past the largest existing planid. If the max query fails, nothing is
    ''' written.
    ''' </summary>
    Public Sub Save(floorfrom As Integer, floorto As Integer)
        Dim ds As DataSet = Nothing
        Dim strSQL As String = ""
        strSQL = "select max(planid) from T_Count_RecordList"
        ' The shared parameter list is emptied so the max query starts with no values.
        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Clear()
        If SqlDbOperating.SqlPublicModule.g_db.QueryInterfacePara(strSQL, ds, "") Then


            Dim planid As Integer = 0
            ' An empty table makes MAX return NULL, so numbering starts at 1. Otherwise it
            ' continues after the current maximum, so a maximum of 7 gives 8.
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then
                ds.Dispose()
                ds = Nothing
                planid = 1
            Else
                planid = CInt(ds.Tables(0).Rows(0).Item(0)) + 1
                ds.Dispose()
                ds = Nothing
            End If
            ' calcResult is walked three levels deep, as collections of collections whose items
            ' are CountRecClass records.
            For Each tempcol As Collection In calcResult
                Dim temp As CountRecClass
                For Each tempcol1 As Collection In tempcol
                    For Each temp In tempcol1
                        strSQL = "insert into T_Count_RecordList (planid,pid,floorfrom,floorto,papername,class," &
                                "fno,fid,name,position,formula,result,parentfid,orderid) Values(@planid,@pid,@floorfrom,@floorto,@papername,@class," &
                                "@fno,@fid,@name,@position,@formula,@result,@parentfid,@orderid)"
                        ' Values are added in the same order as the fourteen placeholders in the
                        ' statement above, so adding, removing or reordering one must be matched
                        ' in both places.
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(planid)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.pid)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(floorto)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.papername)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.cptclass)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.fno)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.fid)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.name)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.position)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.formula)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.result)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.pfid)
                        SqlDbOperating.SqlPublicModule.g_db.SqlParameters.Add(temp.orderid)
                        If Not SqlDbOperating.SqlPublicModule.g_db.ExecSQLPara(strSQL, True, "Insert into T_Count_RecordList1", CommandType.Text) Then

                            ' Exit For leaves only the innermost loop: the rest of that inner
                            ' collection is skipped, but later collections are still inserted.
                            Exit For
                        End If

                        ' planid grows by one for each inserted row, so with a start of 8 the
                        ' first three records get 8, 9 and 10.
                        planid += 1
                    Next
                Next
            Next
        End If
    End Sub
End Class
