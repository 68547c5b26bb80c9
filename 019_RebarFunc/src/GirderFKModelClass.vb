' Keeps the per-span girder records in the girder table in step with the spans of a girder in the
' Revit model, and resolves anchorage-length text for rebar details. GetGriderKsAdd loads the
' stored records for the girder's elements, either from the shared GirderProperCol cache or from
' the database, via GetALLGirderFKData. It then matches them to the spans by position, updates the
' matched records, inserts new ones and flags the surplus ones. Each database write goes through
' AddGirderFK or UpdateFkData and is followed by UpdateGirderProperCol, so the cache reflects the
' same change. Only records left with A1 = 0 are handed back to the caller.
Imports System.Data
Imports DataStructureLib
Imports SqlDB
Imports RebarEngine
Imports Func
Imports Autodesk.Revit.DB
Imports System.Collections.Generic
Imports SqlDbOperating
Imports System.Math
Imports RebarFunc.DB
Imports SqlDic

''' <summary>
''' Every member is Shared, so GirderProperCol and the database connection g_db are shared state
''' across all callers.
''' </summary>
Public Class GirderFKModelClass
    ''' <summary>
    ''' Cache of girder records keyed by the objebt string (the host element id as text).
    ''' GetALLGirderFKData reads it only while CalDoc.IsPro is set, and UpdateGirderProperCol never
    ''' creates a key, so only keys filled elsewhere are ever used.
    ''' </summary>
    Public Shared GirderProperCol As New Dictionary(Of String, List(Of GirderFKModel))
    ''' <summary>
    ''' reObj is a 1-based Collection of NewGriderInfo, one per span, and it must hold at least one
    ''' item because Item(1) is read unconditionally. Returns the records that stay active after
    ''' syncing.
    ''' </summary>
    Public Shared Function GetGriderKsAdd(ByVal reObj As Collection) As ArrayList
        Dim girderIdList As New List(Of ElementId)
        ' The first span's element becomes the host whose id is written into objebt on every
        ' record.
        Dim hosgirderopj As Element = CType(reObj.Item(1), NewGriderInfo).Obj.element
        RebarGriderClass.GetObjEleList(reObj, girderIdList)
        ' The stored records come back sorted and ordered, so position i-1 is treated as the
        ' record for span i.
        Dim ksAdd As ArrayList = GetALLGirderFKData(reObj, CType(reObj.Item(1), NewGriderInfo).Obj.element.Id, girderIdList)
        ' Numbers the new spans in the insert branch; it advances on every pass, so it always
        ' equals i there.
        Dim ksAdd1 As Integer = 1
        Dim i As Integer
        For i = 1 To reObj.Count
            Dim gdrInfo As NewGriderInfo = reObj.Item(i)
            ' A record already exists for this span position, so it is reused and updated instead
            ' of inserted.
            If i - 1 < ksAdd.Count And i >= 1 Then
                Dim gfk As GirderFKModel = ksAdd.Item(i - 1)
                ' The objebt before reassignment is kept because the cache entry has to be found
                ' under its old key.
                Dim oldId = gfk.objebt
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.A1 = gdrInfo.leftObj.lineObj.CalcLen
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.A2 = gdrInfo.rightObj.lineObj.CalcLen
                End If
                gfk.PID = gdrInfo.Obj.element.Id.IntegerValue
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.LeftEleId = gdrInfo.leftObj.element.Id.IntegerValue
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.RightEleId = gdrInfo.rightObj.element.Id.IntegerValue
                End If
                ' A1 is set to 0 after the left length is written, so every kept record leaves
                ' with A1 = 0, the value the closing filter keeps.
                gfk.A1 = 0
                gfk.Girdernum = i
                gfk.objebt = hosgirderopj.Id.IntegerValue.ToString
                UpdateFkData(gfk)
                ' Mode 0 replaces the cached entry with the same Id under the old key; if objebt
                ' changed, the entry stays under that old key.
                UpdateGirderProperCol(0, gfk, oldId)
            Else
                Dim gfk As New GirderFKModel
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.A1 = gdrInfo.leftObj.lineObj.CalcLen
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.A2 = gdrInfo.rightObj.lineObj.CalcLen
                End If
                gfk.PID = gdrInfo.Obj.element.Id.IntegerValue
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.LeftEleId = gdrInfo.leftObj.element.Id.IntegerValue
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.RightEleId = gdrInfo.rightObj.element.Id.IntegerValue
                End If
                gfk.Girdernum = ksAdd1
                gfk.A1 = 0
                gfk.objebt = hosgirderopj.Id.IntegerValue.ToString
                ' The Id is taken from the table's next id before the insert, because later
                ' updates and cache lookups match on Id.
                gfk.Id = DBOperationClass.GetTableNextID(GirderFKModel.BuildingsName)
                AddGirderFK(gfk)
                ' Mode 1 appends only when the host key is already cached, so a host that was
                ' never cached stays uncached.
                UpdateGirderProperCol(1, gfk, gfk.objebt)
                ksAdd.Add(gfk)
            End If
            ksAdd1 += 1
        Next
        ' After the For loop, i is reObj.Count + 1, so this walks the stored records beyond the
        ' span count. For example, with 3 spans and 5 stored records, items 3 and 4 get A1 = 1,
        ' are written back and are dropped from the cache.
        For i1 As Integer = i - 1 To ksAdd.Count - 1
            Dim gfk As GirderFKModel = ksAdd.Item(i1)
            gfk.A1 = 1
            UpdateFkData(gfk)
            UpdateGirderProperCol(2, gfk, gfk.objebt)
        Next
        ' Only records with A1 = 0 are returned. This leaves out the surplus rows flagged just
        ' above.
        Dim reksAdd As New ArrayList
        For i2 As Integer = 0 To ksAdd.Count - 1
            Dim gfk As GirderFKModel = ksAdd.Item(i2)
            If gfk.A1 = 0 Then
                reksAdd.Add(gfk)
            End If
        Next
        Return reksAdd
    End Function
    ''' <summary>
    ''' Builds the list of girder records for the given element ids. Cached records win over a
    ''' database query, and the result is sorted by FKCompareDe and then passed through
    ''' RebarGriderClass.OrderKDData.
    ''' </summary>
    Private Shared Function GetALLGirderFKData(ByVal reObj As Collection, ByVal eleid As ElementId, ByVal girderIdList As List(Of ElementId)) As ArrayList
        Dim pCGirderInst As List(Of GirderFKModel) = New List(Of GirderFKModel)
        Dim ksAdd As New ArrayList
        Dim sqlTexts As String = ""
        Dim eleids As String = ""
        For i As Integer = 0 To girderIdList.Count - 1
            ' Cache hits are collected only in IsPro mode; the id list for the SQL is still built
            ' for every element.
            If GirderProperCol.ContainsKey(girderIdList(i).ToString) AndAlso CalDoc.IsPro Then
                pCGirderInst.AddRange(GirderProperCol(girderIdList(i).ToString))
            End If
            ' Builds a quoted IN list, for example ids 101 and 205 give '101','205' after the
            ' trailing comma is trimmed.
            eleids += "'" & girderIdList(i).ToString & "',"
        Next
        If eleids IsNot Nothing AndAlso eleids <> "" Then
            eleids = eleids.TrimEnd(","c)
        End If
        ' With no element ids, the host id is used unquoted as the only value in the IN list.
        If eleids Is Nothing OrElse eleids = "" Then
            eleids = eleid.ToString
        End If
        If pCGirderInst.Count > 0 Then
            For i As Integer = 0 To pCGirderInst.Count - 1
                Dim girderfkinfo = pCGirderInst(i)
                ' Cached objects are the same instances held in GirderProperCol, so renumbering
                ' Girdernum here also changes the cache.
                girderfkinfo.Girdernum = i + 1
                ksAdd.Add(girderfkinfo)
            Next
        Else
            ' Runs only when the cache gave nothing. Each row is mapped to a new model by
            ' RebarDbUtility.GetGFK, with Girdernum set beforehand to its row position.
            Dim dataset1 As DataSet = Nothing
            sqlTexts = $"select * from {GirderFKModel.BuildingsName} where objebt in ({eleids})"
            dataset1 = Nothing
            g_db.SqlParameters.Clear() '加这一行后可确保执行SQL前会清空历史参数
            g_db.QueryInterfacePara(sqlTexts, dataset1, "PK_Id")
            Dim rows As DataRow() = dataset1.Tables(0).Select()
            For i As Integer = 0 To rows.Count - 1
                Dim gfkdatarow As DataRow = rows(i)
                Dim pCGFKInst As New GirderFKModel
                pCGFKInst.Girdernum = i + 1
                Call RebarEngine.RebarDbUtility.GetGFK(gfkdatarow, pCGFKInst)
                ksAdd.Add(pCGFKInst)
            Next
        End If

        ksAdd.Sort(New FKCompareDe)
        Dim reksAdd As ArrayList = RebarGriderClass.OrderKDData(ksAdd)
        Return reksAdd
    End Function
    ''' <summary>
    ''' Same sync as the overload above, except that objebt comes from host instead of the first
    ''' span. It only sees and creates records whose isEdit equals IsEdit.
    ''' </summary>
    Public Shared Function GetGriderKsAdd(ByVal reObj As Collection, ByVal host As Element, ByVal IsEdit As Integer) As ArrayList
        Dim girderIdList As New List(Of ElementId)
        RebarGriderClass.GetObjEleList(reObj, girderIdList)
        Dim ksAdd As ArrayList = GetALLGirderFKData(reObj, CType(reObj.Item(1), NewGriderInfo).Obj.element.Id, girderIdList, IsEdit)
        Dim ksAdd1 As Integer = 1
        Dim i As Integer
        For i = 1 To reObj.Count
            Dim gdrInfo As NewGriderInfo = reObj.Item(i)
            If i - 1 < ksAdd.Count And i >= 1 Then
                Dim gfk As GirderFKModel = ksAdd.Item(i - 1)
                Dim oldId = gfk.objebt
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.A1 = gdrInfo.leftObj.lineObj.CalcLen
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.A2 = gdrInfo.rightObj.lineObj.CalcLen
                End If
                gfk.PID = gdrInfo.Obj.element.Id.IntegerValue
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.LeftEleId = gdrInfo.leftObj.element.Id.IntegerValue
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.RightEleId = gdrInfo.rightObj.element.Id.IntegerValue
                End If

                gfk.A1 = 0
                gfk.Girdernum = i
                gfk.objebt = host.Id.IntegerValue.ToString()
                UpdateFkData(gfk)
                UpdateGirderProperCol(0, gfk, oldId)
            Else
                Dim gfk As New GirderFKModel
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.A1 = gdrInfo.leftObj.lineObj.CalcLen
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.A2 = gdrInfo.rightObj.lineObj.CalcLen
                End If
                gfk.PID = gdrInfo.Obj.element.Id.IntegerValue
                If gdrInfo.leftObj IsNot Nothing Then
                    gfk.LeftEleId = gdrInfo.leftObj.element.Id.IntegerValue
                End If
                If gdrInfo.rightObj IsNot Nothing Then
                    gfk.RightEleId = gdrInfo.rightObj.element.Id.IntegerValue
                End If
                gfk.Girdernum = ksAdd1
                gfk.A1 = 0
                gfk.objebt = host.Id.IntegerValue.ToString()
                gfk.Id = DBOperationClass.GetTableNextID(GirderFKModel.BuildingsName)
                ' isEdit is set only on inserted records; UpdateFkData does not write isEdit, so
                ' reused records keep their stored value.
                gfk.isEdit = IsEdit
                AddGirderFK(gfk)
                UpdateGirderProperCol(1, gfk, gfk.objebt)
                ksAdd.Add(gfk)
            End If

            ksAdd1 += 1
        Next
        For i1 As Integer = i - 1 To ksAdd.Count - 1
            Dim gfk As GirderFKModel = ksAdd.Item(i1)
            gfk.A1 = 1
            UpdateFkData(gfk)
            UpdateGirderProperCol(2, gfk, gfk.objebt)
        Next
        Dim reksAdd As New ArrayList
        For i2 As Integer = 0 To ksAdd.Count - 1
            Dim gfk As GirderFKModel = ksAdd.Item(i2)
            If gfk.A1 = 0 Then
                reksAdd.Add(gfk)
            End If
        Next
        Return reksAdd

    End Function

    ''' <summary>
    ''' Inserts one record with its values interpolated straight into the SQL text. The column list
    ''' has no Id or RightType, so those columns take whatever the table supplies.
    ''' </summary>
    Public Shared Sub AddGirderFK(gfk As GirderFKModel)
        Dim strSQL As String = $"insert into {GirderFKModel.BuildingsName} ( pid, Girdernum, a1 ,a2,a3,a4,Girderlenth ,leftsteel,centersteel,jlsteel,rightsteel,bottomsteel,sidesteel,isthrough,tiepiece,hooppj,limbnum,leftencryptlentgh,rightencryptlentgh,leftencryptpj,rightencryptpj,secondwidth ,secondnum ,additionhoop ,hangsteel ,ysteellen ,ysteelhight  ,addsteel  ,addhoop ,retainedlentgh,yasteel ,diansteel,jiaosteel,LeftEleId,RightEleId,objebt,Leftebt ,LeftType,isEdit)  " &
            $" Values   ( '{gfk.PID}',{gfk.Girdernum},{gfk.A1},{gfk.A2},{gfk.A3},{gfk.A4},{gfk.Girderlenth},'{gfk.Leftsteel}','{gfk.Centersteel}','{gfk.JLSteel}','{gfk.Rightsteel}','{gfk.Bottomsteel}','{gfk.Sidesteel}','{gfk.Isthrough}','{gfk.Tiepiece}','{gfk.Hooppj}','{gfk.LimbNum}','{gfk.Leftencryptlentgh}','{gfk.Rightencryptlentgh}','{gfk.Leftencryptpj}','{gfk.Rightencryptpj}','{gfk.Secondwidth}','{gfk.SecondNum}','{gfk.Additionhoop}','{gfk.Hangsteel}','{gfk.Ysteellen}','{gfk.Ysteelhight}','{gfk.Addsteel}','{gfk.Addhoop}','{gfk.Retainedlentgh}','{gfk.Yasteel}','{gfk.Diansteel}','{gfk.Jiaosteel}'," &
                   $"'{gfk.LeftEleId}','{gfk.RightEleId}','{gfk.objebt}','{gfk.Leftebt}','{gfk.LeftType}','{gfk.isEdit}')"
        g_db.ExecSQLPara(strSQL, True, "", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Rewrites a record matched by Id. A3, A4, Girderlenth, Retainedlentgh, Leftebt and isEdit are
    ''' not in the SET list and keep their stored values.
    ''' </summary>
    Public Shared Sub UpdateFkData(ByVal GFK As GirderFKModel)
        Dim strSQL As String = $"update {GirderFKModel.BuildingsName} set A1={GFK.A1},A2={GFK.A2},Leftsteel='{GFK.Leftsteel}'," &
                                $"Centersteel='{GFK.Centersteel}',JLSteel='{GFK.JLSteel}',Rightsteel='{GFK.Rightsteel}'," &
                                $"Bottomsteel='{GFK.Bottomsteel}',Sidesteel='{GFK.Sidesteel}',Isthrough='{GFK.Isthrough}'," &
                                $"Tiepiece='{GFK.Tiepiece}',Hooppj='{GFK.Hooppj}',LimbNum='{GFK.LimbNum}'," &
                                $"Leftencryptlentgh='{GFK.Leftencryptlentgh}',Rightencryptlentgh='{GFK.Rightencryptlentgh}'," &
                                $"Leftencryptpj='{GFK.Leftencryptpj}',Rightencryptpj='{GFK.Rightencryptpj}'," &
                                $"Secondwidth='{GFK.Secondwidth}',SecondNum='{GFK.SecondNum}'," &
                                $"Additionhoop='{GFK.Additionhoop}',Hangsteel='{GFK.Hangsteel}'," &
                                $"Ysteellen='{GFK.Ysteellen}',Ysteelhight='{GFK.Ysteelhight}',Addsteel='{GFK.Addsteel}'," &
                                $"Addhoop='{GFK.Addhoop}'," &
                                $"Yasteel='{GFK.Yasteel}',Diansteel='{GFK.Diansteel}',Jiaosteel='{GFK.Jiaosteel}'," &
                                $"LeftEleId={GFK.LeftEleId},RightEleId={GFK.RightEleId},objebt='{GFK.objebt}'," &
                                $"Girdernum={GFK.Girdernum},PID={GFK.PID},LeftType={GFK.LeftType},RightType={GFK.RightType}" &
                                $" where  Id='{GFK.Id}'"
        ' The statement has no parameters, so parameters left from an earlier call are cleared
        ' before it runs.
        g_db.SqlParameters.Clear()

        Call g_db.ExecSQLPara(strSQL, True, "", CommandType.Text)
    End Sub

    ''' <summary>
    ''' Mirrors a database change in GirderProperCol: mode 0 replaces by Id, mode 1 appends, and
    ''' mode 2 removes the first entry whose Id and PID both match. An unknown key or mode does
    ''' nothing.
    ''' </summary>
    Private Shared Sub UpdateGirderProperCol(index As Integer, gfkm As GirderFKModel, objebt As String)
        If index = 0 Then
            ' Only the first entry with a matching Id is replaced, and nothing happens when no
            ' entry matches.
            If GirderProperCol.ContainsKey(objebt) Then
                Dim pCGirderInst = GirderProperCol(objebt)
                For i As Integer = 0 To pCGirderInst.Count - 1
                    Dim girderfkinfo = pCGirderInst(i)
                    If girderfkinfo.Id = gfkm.Id Then
                        GirderProperCol(objebt)(i) = gfkm
                        Exit For
                    End If
                Next
            End If
        ElseIf index = 1 Then
            If GirderProperCol.ContainsKey(objebt) Then
                GirderProperCol(objebt).Add(gfkm)
            End If
        ElseIf index = 2 Then
            If GirderProperCol.ContainsKey(objebt) Then
                Dim pCGirderInst = GirderProperCol(objebt)
                For i As Integer = 0 To pCGirderInst.Count - 1
                    Dim girderfkinfo = pCGirderInst(i)
                    ' Exit For right after RemoveAt keeps the loop from reading past the shortened
                    ' list.
                    If girderfkinfo.Id = gfkm.Id AndAlso girderfkinfo.PID = gfkm.PID Then
                        GirderProperCol(objebt).RemoveAt(i)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Like the first loader, but limited to records whose isEdit matches, both for cache hits and
    ''' in the SQL filter.
    ''' </summary>
    Private Shared Function GetALLGirderFKData(ByVal reObj As Collection, ByVal eleid As ElementId, ByVal girderIdList As List(Of ElementId) _
                                               , ByVal isEidt As Integer) As ArrayList
        Try
            Dim pCGirderInst As List(Of GirderFKModel) = New List(Of GirderFKModel)
            Dim ksAdd As New ArrayList
            Dim sqlTexts As String = ""
            Dim pCGFKInst As GirderFKModel = Nothing
            Dim eleids As String = ""
            For i As Integer = 0 To girderIdList.Count - 1
                If GirderProperCol.ContainsKey(girderIdList(i).ToString) AndAlso CalDoc.IsPro Then
                    pCGirderInst.AddRange(GirderProperCol(girderIdList(i).ToString))
                End If
                eleids += "'" & girderIdList(i).ToString & "',"
            Next
            If eleids IsNot Nothing AndAlso eleids <> "" Then
                eleids = eleids.TrimEnd(","c)
            End If
            If eleids Is Nothing OrElse eleids = "" Then
                eleids = eleid.ToString
            End If
            ' Walks backwards so that RemoveAt does not shift entries that are still to be
            ' checked. Only this local list is filtered; the cache itself keeps the other isEdit
            ' values.
            For i As Integer = pCGirderInst.Count - 1 To 0 Step -1
                If pCGirderInst(i).isEdit <> isEidt Then
                    pCGirderInst.RemoveAt(i)
                End If
            Next
            ' If every cached hit had a different isEdit, the list is empty and the database is
            ' queried instead.
            If pCGirderInst.Count > 0 Then
                For i As Integer = 0 To pCGirderInst.Count - 1
                    Dim girderfkinfo = pCGirderInst(i)
                    girderfkinfo.Girdernum = i + 1
                    ksAdd.Add(girderfkinfo)
                Next
            Else
                Dim dataset1 As DataSet = Nothing
                sqlTexts = $"select * from {GirderFKModel.BuildingsName} where isEdit={isEidt} and objebt in ({eleids})"
                dataset1 = Nothing
                g_db.SqlParameters.Clear() '加这一行后可确保执行SQL前会清空历史参数
                g_db.QueryInterfacePara(sqlTexts, dataset1, "PK_Id")
                Dim rows As DataRow() = dataset1.Tables(0).Select()
                For i As Integer = 0 To rows.Count - 1
                    Dim gfkdatarow As DataRow = rows(i)
                    pCGFKInst = New GirderFKModel
                    pCGFKInst.Girdernum = i + 1
                    Call RebarEngine.RebarDbUtility.GetGFK(gfkdatarow, pCGFKInst)
                    ksAdd.Add(pCGFKInst)
                Next
            End If


            ksAdd.Sort(New FKCompareDe)
            Dim reksAdd As ArrayList = RebarGriderClass.OrderKDData(ksAdd)
            Return reksAdd
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 从钢筋明细数据中计算植筋锚固长度
    ''' </summary>
    Public Shared Function GetEncryptLentgh(pCElem As CInstance, ByVal inputValue As String) As String
        ' A non-blank user value always wins. Computed defaults are used only for an empty or
        ' whitespace input.
        If Not String.IsNullOrWhiteSpace(inputValue) Then
            Return inputValue
        Else
            ' For "竖筋" the lookup key depends on "锚固类型": "中间锚固" gives "梁高+10d", "顶端锚固" gives
            ' "Other", and any other value, including empty, gives "锚长+10d".
            If pCElem.ClassName = "竖筋" Then
                Dim zjtype = pCElem.GetProItemValueByName("锚固类型")
                If zjtype = "中间锚固" Then
                    Return GetCalcValue(pCElem, "梁高+10d")
                ElseIf zjtype = "顶端锚固" Then
                    Return GetCalcValue(pCElem, "Other")
                Else
                    Return GetCalcValue(pCElem, "锚长+10d")
                End If
            ElseIf pCElem.ClassName = "腰筋" OrElse pCElem.ClassName = "侧面抗扭筋" OrElse pCElem.ClassName = "侧面钢筋" _
                OrElse pCElem.ClassName = "抗扭筋" Then
                ' The four side or waist bar class names share the single key "锚固+10D".
                Return GetCalcValue(pCElem, "锚固+10D")
            Else
                ' Any other class gets a literal formula text instead of a table lookup: "1.2la"
                ' for "一级抗震" and "la" otherwise.
                If pCElem.Kzdj = "一级抗震" Then
                    Return "1.2la"
                Else
                    Return "la"
                End If
            End If

        End If
    End Function
    ''' <summary>
    ''' 获取锚固长度的值
    ''' </summary>
    Private Shared Function GetCalcValue(pCElem As CInstance, key As String) As String
        ' The column key follows Kzdj: "一级抗震" selects the "一级抗震" column and any other grade
        ' selects "laE".
        Dim mainKey As String = "一级抗震"
        If pCElem.Kzdj <> "一级抗震" Then
            mainKey = "laE"
        End If
        ' Reads entry 0 of the split setting value for the key and column. A missing value becomes
        ' an empty string, so callers always get a non-null string.
        Dim v As String = pCElem.GetCalcSetPro.GetSplitValue(key, mainKey, 0)
        If v Is Nothing Then
            Return ""
        Else
            Return v
        End If
    End Function
End Class
