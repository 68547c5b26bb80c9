' Loads the quantity rules, conditions, deduction conditions and property ids for each component
' class from the database into floorParam collections, and runs quantity calculation over Revit
' elements or selected CAD records. Every loader follows one path: clear the shared g_db parameter
' list, run a query, split each formula or condition into tokens with GetItemValues, then add the
' token collection to floorParam with the class number as a string key. Calc reuses one BaseGraphy
' object for each matching element, reports progress and calls its Calc. CalcSomeCPT sets up floor
' and axis data first, then filters records and copies the shared calcResult into the caller's
' Result.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.TreeListView
Imports DevExpress.XtraEditors
Imports AdWindows
Imports Autodesk.Revit.ApplicationServices
Imports Func
Imports Autodesk.Revit.DB
Imports System.Collections.Generic
Imports Autodesk.Revit.UI
Imports CadLib
Imports CPTCalc.BaseGraphy
Imports SqlDbOperating
Imports LockClass
Imports CommonLib

Partial Public Class CalcClass

    ''' <summary>
    ''' Runs CurObj over each valid element whose component class name equals classname. CurObj is
    ''' reused, so its curValue fields are overwritten for each element. An exception on one element
    ''' is logged and the loop moves on to the next.
    ''' </summary>
    Private Sub Calc(ByVal listElems As List(Of Element), ByVal CurObj As BaseGraphy, ByVal classname As String)

        ' Each element's share of 100 percent: 4 elements give 25 each. curStep only grows for
        ' elements that pass the class and LoadValue checks, so with 2 of 4 skipped the bar stops
        ' at 50. An empty list never enters the loop.
        Dim proStep As Double = 100 / listElems.Count
        Dim curStep As Double = 0
        For Each curEle As Element In listElems
            If curEle.IsValidObject Then
                ' Closing the progress form ends the whole run, not only the current element.
                If Pro.IsDisposed Then
                    Exit Sub
                End If

                '学习版时，各类构件条数均超过限量时，跳出计算
                If PubModule.IsStudyVersion AndAlso _
                      recordCount > StudyCount AndAlso _
                       recordZdyCount > StudyCount AndAlso _
                      recordZdyQDCount > StudyCount AndAlso _
                          recordNavisworkCount > StudyCount AndAlso _
                      PubModule.IsStudyVersion Then
                    ' Leaves only when all four counters are above StudyCount; while any one of
                    ' them is still under the limit, calculation goes on.
                    Exit Sub
                End If

                If Not IsNothing(curEle) Then
                    Try
                        ' The class name is read from the element's "CptClass" data. Elements of
                        ' other classes are skipped before they touch CurObj or advance the
                        ' progress bar.
                        Dim ComonentClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(CType(curEle, Element), m_Doc, "CptClass")
                        If ComonentClassName <> classname Then
                            Continue For
                        End If
                        CurObj.curValue.fid = curEle.Id.IntegerValue
                        CurObj.curValue.guid = curEle.UniqueId
                        CurObj.curValue.individualName = m_IndividualName
                        ' Strips ".rvt" from the document title, so "Tower.rvt" becomes "Tower";
                        ' Replace removes every occurrence, not only a trailing one.
                        CurObj.curValue.projectName = m_Doc.Title.Replace(".rvt", "")
                        CurObj.curEle = curEle
                        ' When LoadValue fails, the element is neither calculated nor counted, and
                        ' progress does not advance.
                        If Not CurObj.LoadValue Then
                            Continue For
                        End If

                        curStep += proStep

                        ' Shows the caption or the class in the progress text depending on
                        ' IsCaptionCalc; IIf evaluates both arguments before choosing.
                        Pro.SetProgressCPT("正在处理构件类型" + _
                        IIf(IsCaptionCalc, CurObj.curValue.Caption, CurObj.curValue.cptClass) + _
                                           "-" + curEle.Id.IntegerValue.ToString() + "-" + curEle.Name, curStep)

                        Dim minType As Integer = -1

                        ' Published through a shared field so intersection code can see which
                        ' element is being calculated; it must be set before CurObj.Calc runs.
                        Intersect.s_curCalcElem = curEle
                        '如果按构件类型求交不能正常计算，在用公式test("") 2015年3月17日
                        Select Case minType
                            Case 0
                                Continue For
                            ' With minType left at -1, this branch runs. calcComponentCount rises
                            ' only after Calc returns, so an element whose Calc throws is not
                            ' counted.
                            Case -1
                                CurObj.Calc()
                                calcComponentCount += 1
                            Case Else
                                minType -= 1
                                studParam.Remove(CurObj.curValue.cptClass)
                                studParam.Add(minType, CurObj.curValue.cptClass) '向前计算，然后再向后计算
                                CurObj.Calc()
                        End Select


                        ' The remark is cleared only on success; after an exception the catch path
                        ' leaves the previous remark in curValue.
                        CurObj.curValue.remark = ""
                    Catch ex As Exception
                        CalcLogClass.ErrorLog(curEle)
                    End Try
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Loads the formula of every rule row whose GraphyType is -1 into floorParam.CptCalRule. A
    ''' rule CPTClass of -1 is replaced by the class from CPT_GraphyEx, and GROUP BY drops duplicate
    ''' class and formula pairs.
    ''' </summary>
    Private Sub GetCptCountRule()
        Dim myDataset As DataSet = Nothing
        Dim strSQL As String = ""
        '获取所有构件的计算规则条件
        strSQL = "SELECT CPTClass,Formale FROM " & _
                              "(SELECT A.Method,A.Formale," & _
                              "CASE A.CPTClass WHEN -1 THEN B.CPTClass ELSE A.CPTClass END AS CptClass " & _
                              "FROM CPT_CalCountRule AS A " & _
                              "LEFT OUTER JOIN CPT_GraphyEx AS B " & _
                              "ON A.GraphyType = B.GraphyType " & _
                              "WHERE A.GraphyType = -1) AS t GROUP BY CPTClass,Formale"
        ' g_db is shared, so leftover parameters from an earlier query are cleared; this query
        ' takes none.
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass As Integer
            Dim formulae As String
            Dim itemvalues As Collection = Nothing
            For Each datarow In myDataset.Tables(0).Rows

                cptClass = CInt(datarow("CPTClass"))
                formulae = CStr(datarow("Formale"))
                itemvalues = Nothing
                ' GetItemValues hands back Nothing for an empty formula, so rows with an empty
                ' formula add nothing.
                GetItemValues(formulae, itemvalues)
                If Not itemvalues Is Nothing Then
                    floorParam.CptCalRule.Add(itemvalues, cptClass.ToString)
                End If
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same as GetCptCountRule, but limited to one graphy type. A positive type is resolved with
    ''' GetGraphytypeByType; zero or a negative type is negated and resolved with GetGraphytype, so
    ''' -12 looks up 12.
    ''' </summary>
    Private Sub GetSingleCptCountRule(ByVal type As Integer)
        Dim graphyType As Integer = 0
        If type > 0 Then
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytypeByType(type)    '存过程单次调用限制在63,需要逐个调用
        Else
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytype(-type)    '存过程单次调用限制在63,需要逐个调用
        End If

        Dim myDataset As DataSet = Nothing

        '获取所有构件的计算规则条件
        Dim strSQL As String = "SELECT CPTClass,Formale FROM (SELECT A.Method,A.Formale," & _
                                  "CASE A.CPTClass WHEN -1 THEN B.CPTClass ELSE A.CPTClass END AS CptClass " & _
                                  "FROM CPT_CalCountRule AS A " & _
                                  "LEFT OUTER JOIN CPT_GraphyEx AS B " & _
                                  "ON A.GraphyType = B.GraphyType WHERE A.GraphyType = @GraphyType) AS t GROUP BY CPTClass,Formale"
        SqlPublicModule.g_db.SqlParameters.Clear()
        ' The only parameter in the list is graphyType, which fills @GraphyType in the query.
        SqlPublicModule.g_db.SqlParameters.Add(graphyType)

        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow

            Dim cptClass As Integer
            Dim formulae As String
            Dim itemvalues As Collection = Nothing

            For Each datarow In myDataset.Tables(0).Rows

                cptClass = CInt(datarow("CPTClass"))
                formulae = CStr(datarow("Formale"))
                itemvalues = Nothing

                GetItemValues(formulae, itemvalues)
                If Not itemvalues Is Nothing Then
                    floorParam.CptCalRule.Add(itemvalues, cptClass.ToString)
                End If
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same shape as GetSingleCptCountRule, but it reads the Condition column and fills
    ''' floorParam.CptCalCondition.
    ''' </summary>
    Private Sub GetSingleCptCountCondition(ByVal type As Integer)
        Dim graphyType As Integer = 0
        If type > 0 Then
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytypeByType(type)    '存过程单次调用限制在63
        Else
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytype(-type)    '存过程单次调用限制在63
        End If

        Dim myDataset As DataSet = Nothing

        '获取所有构件的计算规则条件
        Dim strSQL As String = "SELECT CPTClass,Condition FROM (SELECT A.Method,A.Condition,CASE A.CPTClass WHEN -1 THEN B.CPTClass " & _
                    "ELSE A.CPTClass END AS CptClass FROM CPT_CalCountRule AS A " & _
                    "LEFT OUTER JOIN CPT_GraphyEx AS B ON A.GraphyType = B.GraphyType " & _
                     "WHERE A.GraphyType = @GraphyType) AS t GROUP BY CPTClass,Condition"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(graphyType)
        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass As Integer
            Dim strcondition As String
            Dim itemvalues As Collection = Nothing
            For Each datarow In myDataset.Tables(0).Rows

                cptClass = CInt(datarow("CPTClass"))
                strcondition = CStr(datarow("Condition"))
                itemvalues = Nothing
                GetItemValues(strcondition, itemvalues)
                If Not itemvalues Is Nothing Then
                    floorParam.CptCalCondition.Add(itemvalues, cptClass.ToString)
                End If
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Splits a formula into operand and operator tokens. Each character in the delimiter set
    ''' becomes its own token, and the text between delimiters becomes one token. For "[L]*2+H" the
    ''' result is "[", "L", "]", "*", "2", "+", "H". Spaces and dots stay inside operands, and
    ''' "&lt;=" gives two tokens, "&lt;" and "=". An empty input leaves ItemValues as Nothing, which
    ''' callers use to skip the row.
    ''' </summary>
    Private Sub GetItemValues(ByVal formale As String, ByRef ItemValues As Collection)
        '把一个工程量计算规则中的所有工程量计算表达式给分解出来
        ItemValues = Nothing
        If formale <> "" Then
            ' Full-width brackets are turned into ASCII ones so that they split as delimiters too.
            formale = formale.Replace("［", "[")
            formale = formale.Replace("］", "]")

            ItemValues = New Collection
            Dim curstr As String = ""
            Dim curchar As String = ""
            For i As Integer = 0 To formale.Length - 1
                curchar = formale.Substring(i, 1)
                If curchar = "*" Or curchar = "+" Or curchar = "/" _
                    Or curchar = "-" Or curchar = "(" Or curchar = ")" _
                    Or curchar = "=" Or curchar = "&" _
                    Or curchar = "," Or curchar = "<" Or curchar = ">" _
                        Or curchar = "[" Or curchar = "]" Then

                    ' Two delimiters in a row produce no empty operand token between them.
                    If curstr = "" Then
                        ItemValues.Add(curchar)
                    Else
                        ItemValues.Add(curstr)
                        ItemValues.Add(curchar)
                    End If
                    curstr = ""
                Else
                    curstr += curchar
                End If
            Next
            ' Adds the trailing operand, which has no delimiter after it to flush it.
            If curstr <> "" Then ItemValues.Add(curstr)
        End If
    End Sub
    ''' <summary>
    ''' Loads the deduction conditions for all graphy types into floorParam.CptKJCondition. A row
    ''' matches when its Method equals either of the two method names in the query.
    ''' </summary>
    Private Sub GetCptKJCount()

        Dim myDataset As DataSet = Nothing
        Dim strSQL As String = "SELECT CPTClass,Condition FROM (SELECT A.Method,A.Condition,CASE A.CPTClass WHEN -1 THEN B.CPTClass " & _
                               "ELSE A.CPTClass END AS CptClass FROM CPT_CalCountRule AS A " & _
                               "LEFT OUTER JOIN CPT_GraphyEx AS B ON A.GraphyType = B.GraphyType " & _
                                   "WHERE A.Method = '扣减计算' OR A.Method = 'Deduction') AS t GROUP BY CPTClass,Condition"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass As Integer
            Dim condition As String
            Dim itemvalues As Collection = Nothing
            For Each datarow In myDataset.Tables(0).Rows
                cptClass = CInt(datarow("CPTClass"))
                condition = CStr(datarow("Condition"))
                itemvalues = Nothing
                GetItemValues(condition, itemvalues)
                If Not itemvalues Is Nothing Then
                    floorParam.CptKJCondition.Add(itemvalues, cptClass.ToString)
                End If
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Loads every CPTClass and ProperId pair into floorParam.CptCountProper, storing the property
    ''' id under the class number string. No tokenizing is done here.
    ''' </summary>
    Private Sub GetCptCountProper()

        Dim myDataset As DataSet = Nothing
        Dim strSQL As String = "SELECT CPTClass,ProperId FROM CPT_CalCountProper"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass, properid As Integer
            For Each datarow In myDataset.Tables(0).Rows
                cptClass = CInt(datarow("CPTClass"))
                properid = CInt(datarow("ProperId"))
                floorParam.CptCountProper.Add(properid, cptClass.ToString)
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same as GetCptCountProper, but filtered directly on the resolved graphy type, without the
    ''' CPT_GraphyEx join used by the rule loaders.
    ''' </summary>
    Private Sub GetSingleCptCountProper(ByVal type As Integer)
        Dim graphyType As Integer = 0
        If type > 0 Then
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytypeByType(type)    '存过程单次调用限制在63
        Else
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytype(-type)    '存过程单次调用限制在63
        End If

        Dim myDataset As DataSet = Nothing
        Dim strSQL As String = "SELECT CPTClass,ProperId FROM CPT_CalCountProper where GraphyType =@GraphyType"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(graphyType)

        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass, properid As Integer
            For Each datarow In myDataset.Tables(0).Rows
                cptClass = CInt(datarow("CPTClass"))
                properid = CInt(datarow("ProperId"))
                floorParam.CptCountProper.Add(properid, cptClass.ToString)
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Deduction conditions for one graphy type. Unlike GetCptKJCount, only the first of its two
    ''' method names is matched here.
    ''' </summary>
    Private Sub GetSingleCptKJCount(ByVal type As Integer)
        Dim graphyType As Integer = 0
        If type > 0 Then
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytypeByType(type)    '存过程单次调用限制在63
        Else
            graphyType = SqlDbOperating.DBOperationClass.GetGraphytype(-type)    '存过程单次调用限制在63
        End If

        Dim myDataset As DataSet = Nothing
        Dim strSQL As String = "SELECT CPTClass,Condition FROM (SELECT A.Method,A.Condition,CASE A.CPTClass WHEN -1 THEN B.CPTClass " & _
                               "ELSE A.CPTClass END AS CptClass FROM CPT_CalCountRule AS A " & _
                               "LEFT OUTER JOIN CPT_GraphyEx AS B ON A.GraphyType = B.GraphyType WHERE A.GraphyType = @GraphyType " & _
                               "AND A.Method = '扣减计算') AS t GROUP BY CPTClass,Condition "
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.SqlParameters.Add(graphyType)
        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass As Integer
            Dim condition As String
            Dim itemvalues As Collection = Nothing
            For Each datarow In myDataset.Tables(0).Rows
                cptClass = CInt(datarow("CPTClass"))
                condition = CStr(datarow("Condition"))
                itemvalues = Nothing
                GetItemValues(condition, itemvalues)
                If Not itemvalues Is Nothing Then
                    floorParam.CptKJCondition.Add(itemvalues, cptClass.ToString)
                End If
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Has no WHERE clause, so it loads the condition of every rule row, for all graphy types, into
    ''' floorParam.CptCalCondition.
    ''' </summary>
    Private Sub GetCptCountCondition()

        Dim myDataset As DataSet = Nothing
        Dim strSQL As String = "SELECT CPTClass,Condition FROM (SELECT A.Method,A.Condition,CASE A.CPTClass WHEN -1 THEN B.CPTClass " & _
                  "ELSE A.CPTClass END AS CptClass FROM CPT_CalCountRule AS A " & _
                  "LEFT OUTER JOIN CPT_GraphyEx AS B ON A.GraphyType = B.GraphyType) AS t GROUP BY CPTClass,Condition"
        SqlPublicModule.g_db.SqlParameters.Clear()
        SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "")
        If myDataset.Tables(0).Rows.Count <> 0 Then
            Dim datarow As DataRow
            Dim cptClass As Integer
            Dim condition As String
            Dim itemvalues As Collection = Nothing
            For Each datarow In myDataset.Tables(0).Rows
                cptClass = CInt(datarow("CPTClass"))
                condition = CStr(datarow("Condition"))
                itemvalues = Nothing
                GetItemValues(condition, itemvalues)
                If Not itemvalues Is Nothing Then
                    floorParam.CptCalCondition.Add(itemvalues, cptClass.ToString)
                End If
            Next
            myDataset.Dispose()
            myDataset = Nothing
        End If
    End Sub

    '2015年4月8日 接收要工程量计算的图元
    Public Sub CalcSomeCPT(ByVal CadObj As CadCore, ByVal fnos() As Integer, ByVal fids() As Integer, _
                           ByVal PaperId As Integer, ByRef Result As Collection)
        ' The floor number comes from the paper id. The axis object is initialised for that floor
        ' and shared by every element calculated below. GetSomefloorParam must fill floorParam
        ' before the layerData check in the loop.
        curFloorNum = PaperClass.Getlayerfrom(PaperId)
        Dim curBootNum As Integer = PaperClass.GetPaperId(0, curFloorNum)
        Dim ObjAxis As New AxisClass
        ObjAxis.Init(1, curFloorNum, curBootNum, PubModule.m_Doc)

        GetSomefloorParam(curFloorNum)

        For i As Integer = 0 To fnos.Length - 1
            '2016年5月15日  判断某个构件是表示剖面图，那计算时不处理
            Dim NewPaperId As Integer = GraphicsMathLib.LayerObjectClass.GetPaperIdByFno(fnos(i))
            ' Negative paper ids are kept only when divisible by 4: -8 is kept, while -7 Mod 4 is
            ' -3, so it is skipped. Non-negative ids are skipped when Mod 4 is 1: 5 is skipped, 6
            ' is kept.
            If NewPaperId < 0 Then
                If NewPaperId Mod 4 = 0 Then

                Else
                    Continue For
                End If
            Else
                If NewPaperId Mod 4 = 1 Then
                    Continue For
                End If
            End If
            Dim curCalc As New Calc
            Dim rec As New GraphyRec
            ' Fills rec from the CAD core using the parallel fnos and fids arrays; both must have
            ' the same length, and fids must be at least as long.
            CadObj.GetRecByfid(fnos(i), fids(i), rec)
            Dim cadtype As String = ""
            ' A negative record type is a public id and is negated for the lookup; a positive type
            ' is looked up directly.
            If rec.type < 0 Then
                cadtype = DBOperationClass.GetClassNameByPubid(-rec.type)
            Else
                cadtype = DBOperationClass.GetClassName(rec.type)
            End If
            Dim objCalcData As New BaseGraphy

            ' Maps the class name to the class number that floorParam collections and Swalefno are
            ' keyed on.
            Dim curType As Integer = BaseGraphy.GetCPTClass(cadtype, objCalcData)



            ' Records of type 0 are skipped entirely, as are types for which IsHaveCount finds no
            ' rule.
            If rec.type <> 0 Then

                If Not IsHaveCount(rec.type) Then       '没有算量规则
                Else

                    If Not floorParam.layerData.Contains(curType.ToString) Then
                        ' Continue For skips only this element, so later elements in fnos are
                        ' still calculated.
                        Continue For
                    End If

                    ' Each element gets a fresh BaseGraphy object but shares the axis, floorParam
                    ' and result collections. As a result, calcResult builds up across all
                    ' elements of the call.
                    objCalcData.ObjAxis = ObjAxis
                    objCalcData.floorParam = Me.floorParam
                    objCalcData.curValue.floorfrom = curFloorNum
                    ' Cleared for each element so that repeated points from the previous element
                    ' do not carry over.
                    floorParam.repeatPoint.Clear()

                    objCalcData.PaperID = PaperId

                    objCalcData.calcResult = Me.calcResult
                    objCalcData.calcZDYResult = Me.calcZDYResult
                    ' The stored fno is adjusted for the class by Swalefno instead of being used
                    ' raw.
                    objCalcData.curValue.fno = LayerObjectClass.Swalefno(fnos(i), curType)
                    objCalcData.curValue.fid = fids(i)

                    If objCalcData.LoadValue Then  '载入数据
                        Call objCalcData.Calc()
                    End If

                End If

            End If


        Next

        ' Copies the accumulated results into Result, using the collection's 1-based indices;
        ' Result must already exist. Zero-valued entries are then removed by ClearZero.
        If Not (calcResult Is Nothing) Then
            For i As Integer = 1 To calcResult.Count
                Result.Add(calcResult(i))
            Next
        End If
        '出去0值
        Dim clearObj As New Global.CPTCalc.ClearZeroClass()
        Call clearObj.ClearZero(Result)
    End Sub

    '是否有算量规则
    Private Function IsHaveCount(ByVal type As Integer) As Boolean
        ' A negative type is matched by the public id |type| and a non-negative type by CPTClass.
        ' The function returns False when the query fails or no rule row joins, and True
        ' otherwise.
        If type < 0 Then  '属于族文件
            Dim myDataset As DataSet = Nothing
            Dim strSQL As String = "SELECT * FROM CPT_CalCountRule as a inner join cpt_graphyex as b on a.GraphyType=b.GraphyType WHERE b.pubid = @pubid"
            SqlPublicModule.g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.SqlParameters.Add(Math.Abs(type))
            If Not SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "") Then
                Return False
            End If

            If myDataset.Tables(0).Rows.Count = 0 Then
                Return False
            End If

        Else
            Dim myDataset As DataSet = Nothing
            Dim strSQL As String = "SELECT * FROM CPT_CalCountRule as a inner join cpt_graphyex as b on a.GraphyType=b.GraphyType WHERE b.CPTClass = @cptclass"
            SqlPublicModule.g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.SqlParameters.Add(type)
            If Not SqlPublicModule.g_db.QueryInterfacePara(strSQL, myDataset, "") Then
                Return False
            End If

            If myDataset.Tables(0).Rows.Count = 0 Then
                Return False
            End If

        End If
        Return True
    End Function
End Class
