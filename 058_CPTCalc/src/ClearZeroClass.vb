' Cleans formula text held in nested result collections and writes the cleaned records to database
' tables, one class and one floor at a time. The public entry points look each class name up in a
' result collection, pass every record's formula through ClearZero and ClearJJH, gather the
' records into a list and hand that list to a save method chosen by the study-version flag and the
' target table. Most save methods first delete the class's rows for floorfrom and insert only when
' that delete reports success, while the ClearZeroSome path appends without a delete. Several
' saves then call SaveStageData, which repeats the delete-then-insert pattern for stage rows.
' Shared state lives in the three Shared collections, in PubModule flags and row counters, and in
' the single SqlPublicModule.g_db object, whose parameter list is cleared and refilled before
' every statement.
Imports Autodesk.Revit.DB
Imports SqlDbOperating


Public Class ClearZeroClass

    ''' <summary>
    ''' These hold floor-and-class keys from earlier results; floor 3 with class 柱 gives the key
    ''' "3柱". When a key is found, the save methods clear that class and floor even if no new
    ''' records arrive. colResult serves the 4-argument Save and SaveStudy. colZdyResult serves the
    ''' custom and 7-argument saves. colNavisworkResult serves the Navisworks saves.
    ''' </summary>
    Public Shared colResult As Collection
    Public Shared colZdyResult As Collection
    Public Shared colNavisworkResult As Collection
    ''' <summary>
    ''' Nothing is set up here. The result collections above are Shared, and the save methods reach
    ''' the database through SqlPublicModule.g_db, so every instance works on the same state as
    ''' every other instance.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' 清空0公式
    ''' </summary>
    ''' <param name="resultCol"></param>
    ''' <remarks></remarks>
    Public Sub ClearZero(ByRef resultCol As Collection)
        ' Cleans every record's formula in a floor, class, record nesting. The steps are: marked
        ' terms cleared, signs tidied, doubled brackets reduced, leading '+' dropped. If a step
        ' throws, the formula keeps what the previous step set and the loop goes on with the next
        ' record. Nothing is saved here.
        For Each objFloor As Collection In resultCol
            ' The outer level is walked without keys, so every floor and class is cleaned. Each
            ' item must itself be a Collection, or the For Each conversion fails.
            For Each objClass As Collection In objFloor
                ' The Try sits inside the innermost loop, so it guards the cleaning of one record
                ' only. An item of objClass that is not a CptLib.CountRecClass fails in the For
                ' Each conversion itself, outside the Try. That ends the whole sub, and the
                ' records cleaned before it keep their changed formulas.
                For Each obj As CptLib.CountRecClass In objClass
                    Try
                        ' This calls the String overload of ClearZero, passing the formula by
                        ' value and writing the result back. A Nothing formula throws inside that
                        ' overload, because ClearKZH returns early for it and ClearJss then reads
                        ' its Length. The catch then leaves that record's formula as it was.
                        obj.formula = ClearZero(obj.formula)
                        obj.formula = ClearJJH(obj.formula)
                        ' Only this whole-collection pass runs ClearDoubleKH and strips a lone
                        ' final '+'. The per-floor entry points below apply ClearZero and ClearJJH
                        ' only, so a formula saved through them can still hold doubled square
                        ' brackets such as "[[a+b]]".
                        obj.formula = ClearDoubleKH(obj.formula)
                        ' This catches a leading '+' that the earlier steps leave, including a
                        ' formula that is only '+'.
                        If obj.formula.Length > 0 AndAlso obj.formula.Substring(0, 1) = "+" Then
                            obj.formula = obj.formula.Substring(1, obj.formula.Length - 1)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Cleans and appends one floor's records per class. Only the sub-collection keyed by floorfrom
    ''' as text is read; floorto is passed on unchanged. IsZdy picks resultZdyCol over resultCol.
    ''' Nothing is deleted first, so calling twice for the same floor writes the rows twice.
    ''' </summary>
    Public Sub ClearZeroSome(floorfrom As Integer, floorto As Integer, resultCol As Collection, resultZdyCol As Collection, classNames As ArrayList, IsZdy As Boolean, IsQDRule As Boolean, isRoom As Boolean, isStage As Boolean)
        ' The study version routes to SaveStudySome, which stops at a shared row cap.
        If PubModule.IsStudyVersion = True Then
            ' The study branch and the full branch below walk the same way and differ only in the
            ' save they call. Here the outer key is the class name and the inner key is the floor
            ' text. Only records under floorfrom are taken, and records of other floors in the
            ' same class stay uncleaned.
            For i As Integer = 0 To classNames.Count - 1
                If IsZdy = True Then
                    ' VB Collection keys compare without regard to case, so a class name that
                    ' differs from the stored key only in letter case still matches.
                    If resultZdyCol.Contains(classNames(i)) = True Then
                        ' classNames is an ArrayList, so the key reaches Item as an Object. A
                        ' String looks the entry up by key, but a numeric value would be read as a
                        ' 1-based position, so the list must hold strings.
                        Dim objFloor As Collection = resultZdyCol.Item(classNames(i))
                        Dim resul As New ArrayList
                        Dim countRec As CptLib.CountRecClass = Nothing
                        Dim formula As String = ""

                        ' Floors are keyed by their number as text, so an Integer key would not
                        ' match.
                        If objFloor.Contains(CStr(floorfrom)) = True Then
                            Dim objClass As Collection = objFloor.Item(CStr(floorfrom))
                            For Each obj As CptLib.CountRecClass In objClass
                                countRec = obj
                                formula = countRec.formula
                                formula = ClearZero(formula)
                                ' The formula is cleaned on the record object itself, not on a
                                ' copy, so the caller's collection holds the cleaned text
                                ' afterwards. There is no Try here, unlike ClearZero(Collection).
                                ' A record whose formula makes a cleaning step throw, such as a
                                ' Nothing formula, ends the whole call.
                                countRec.formula = ClearJJH(formula)
                                resul.Add(countRec)
                            Next
                            ' countRec stays Nothing when the floor holds no records, so an empty
                            ' floor writes nothing. The table is chosen from the last record's
                            ' cptClass.
                            If countRec IsNot Nothing Then
                                SaveStudySome(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, IsZdy, IsQDRule, isRoom, isStage)
                            End If
                        End If
                    Else
                        ' With no entry for the class, SaveStudySome receives Nothing and returns
                        ' at its first test. It touches no counter and no table, so a missing
                        ' class writes nothing on this path.
                        SaveStudySome(Nothing, floorfrom, floorto, classNames(i), IsZdy, IsQDRule, isRoom, isStage)
                    End If
                Else
                    ' These are the same steps as the IsZdy branch above, reading resultCol in
                    ' place of resultZdyCol. IsZdy still goes on to SaveStudySome, where False
                    ' selects the three 自定义 tables and the recordSomeCount counter.
                    If resultCol.Contains(classNames(i)) = True Then
                        Dim objFloor As Collection = resultCol.Item(classNames(i))
                        Dim resul As New ArrayList
                        Dim countRec As CptLib.CountRecClass = Nothing
                        Dim formula As String = ""

                        If objFloor.Contains(CStr(floorfrom)) = True Then
                            Dim objClass As Collection = objFloor.Item(CStr(floorfrom))
                            For Each obj As CptLib.CountRecClass In objClass
                                countRec = obj
                                formula = countRec.formula
                                formula = ClearZero(formula)
                                countRec.formula = ClearJJH(formula)
                                resul.Add(countRec)
                            Next
                            If countRec IsNot Nothing Then
                                SaveStudySome(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, IsZdy, IsQDRule, isRoom, isStage)
                            End If
                        End If
                    Else
                        SaveStudySome(Nothing, floorfrom, floorto, classNames(i), IsZdy, IsQDRule, isRoom, isStage)
                    End If
                End If
            Next
        Else
            ' The full-version walk has the same lookups and cleaning, but SaveSome writes every
            ' record with no row cap and no shared counter.
            For i As Integer = 0 To classNames.Count - 1
                If IsZdy = True Then
                    If resultZdyCol.Contains(classNames(i)) = True Then
                        Dim objFloor As Collection = resultZdyCol.Item(classNames(i))
                        Dim resul As New ArrayList
                        Dim countRec As CptLib.CountRecClass = Nothing
                        Dim formula As String = ""

                        If objFloor.Contains(CStr(floorfrom)) = True Then
                            Dim objClass As Collection = objFloor.Item(CStr(floorfrom))
                            For Each obj As CptLib.CountRecClass In objClass
                                countRec = obj
                                formula = countRec.formula
                                formula = ClearZero(formula)
                                countRec.formula = ClearJJH(formula)
                                resul.Add(countRec)
                            Next
                            If countRec IsNot Nothing Then
                                SaveSome(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, IsZdy, IsQDRule, isRoom, isStage)
                            End If
                        End If
                    Else
                        ' As in the study branch, a Nothing list makes SaveSome return at once, so
                        ' nothing is appended and no next ID is read.
                        SaveSome(Nothing, floorfrom, floorto, classNames(i), IsZdy, IsQDRule, isRoom, isStage)
                    End If
                Else
                    If resultCol.Contains(classNames(i)) = True Then
                        Dim objFloor As Collection = resultCol.Item(classNames(i))
                        Dim resul As New ArrayList
                        Dim countRec As CptLib.CountRecClass = Nothing
                        Dim formula As String = ""

                        If objFloor.Contains(CStr(floorfrom)) = True Then
                            Dim objClass As Collection = objFloor.Item(CStr(floorfrom))
                            For Each obj As CptLib.CountRecClass In objClass
                                countRec = obj
                                formula = countRec.formula
                                formula = ClearZero(formula)
                                countRec.formula = ClearJJH(formula)
                                resul.Add(countRec)
                            Next
                            If countRec IsNot Nothing Then
                                SaveSome(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, IsZdy, IsQDRule, isRoom, isStage)
                            End If
                        End If
                    Else
                        SaveSome(Nothing, floorfrom, floorto, classNames(i), IsZdy, IsQDRule, isRoom, isStage)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 格式化SQL语句，字符串参数中的单引号转义
    ''' </summary>
    ''' <param name="format">格式串</param>
    ''' <param name="args">参数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function FormatSql(format As String, ParamArray args() As Object) As String
        ' Builds SQL text with String.Format after doubling single quotes in every String
        ' argument, so a'b becomes a''b inside '{4}'. Other types are formatted unchanged. The
        ' args array is changed in place.
        For i As Integer = 0 To args.Length - 1
            ' Only String values are escaped. Integer, Double and other values pass to
            ' String.Format unchanged, which the unquoted slots for ID, fID, pfid and OrderId rely
            ' on.
            If TypeOf args(i) Is String Then
                args(i) = CStr(args(i)).Replace("'", "''")
            End If
        Next
        ' String.Format reads '{' and '}' in the template as placeholder marks, so a literal brace
        ' in new SQL text must be written as '{{' or '}}'. Braces inside the argument values are
        ' copied as they are. Every placeholder number needs a matching argument, or String.Format
        ' throws a FormatException.
        Return String.Format(format, args)
    End Function

    ''' <summary>
    ''' Appends records to one of six tables chosen by the flags. IsZdy False gives the 自定义 tables.
    ''' IsZdy True with IsQDRule gives the 公建 tables. IsZdy True without IsQDRule gives the plain
    ''' ones. Within each group, isStage takes precedence over IsRoom. A null or empty list writes
    ''' nothing.
    ''' </summary>
    Private Sub SaveSome(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, IsZdy As Boolean, IsQDRule As Boolean, IsRoom As Boolean, isStage As Boolean)
        If resul IsNot Nothing AndAlso resul.Count <> 0 Then
            Dim sql As String = ""
            ' The next ID is read once and then counted up locally. The insert branch below must
            ' therefore pick the same table the ID came from, which is why it repeats the flag
            ' choice.
            Dim id As Integer = 0
            ' Worked case: IsZdy True, IsQDRule False, isStage False and IsRoom True read the next
            ' ID of 房间明细表, and the insert chain below takes the same path to 房间明细表. With isStage
            ' and IsRoom both True, the stage table wins in both chains.
            If IsZdy = True Then
                If IsQDRule = True Then
                    If isStage Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("公建工程设计总说明_建筑做法")
                    ElseIf IsRoom Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("公建房间明细表")
                    Else
                        id = sqldboperating.DBOperationClass.GetTableNextID("公建设备衰减率明细表")
                    End If
                Else
                    If isStage Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("工程设计总说明_建筑做法")
                    ElseIf IsRoom Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("房间明细表")
                    Else
                        id = sqldboperating.DBOperationClass.GetTableNextID("设备衰减率明细表")
                    End If
                End If
            Else
                If isStage Then
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义工程设计总说明_建筑做法")
                ElseIf IsRoom Then
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义房间明细表")
                Else
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义设备衰减率明细表")
                End If
            End If
            ' IDs come in order from the one lookup. With a next ID of 50 and three records, the
            ' rows get 50, 51 and 52. The lookup runs once per call, so the number of records in
            ' resul decides how far the IDs advance.
            For i As Integer = 0 To resul.Count - 1
                ' resul holds Object items. Assigning one to a CountRecClass variable converts it
                ' and throws if an item has another type. The record is the caller's object, so
                ' every default and bracket replacement written to it below stays on it after the
                ' call.
                Dim countRec As CptLib.CountRecClass = resul(i)
                ' For a String, = Nothing also matches "". Either way the field becomes "", so the
                ' string calls below and the quoted literals of the insert always get text.
                If countRec.paperName = Nothing Then countRec.paperName = ""
                If countRec.name = Nothing Then
                    countRec.name = ""
                Else
                    If countRec.name.EndsWith("；") Then
                    End If
                End If
                If countRec.TQD = Nothing Then countRec.TQD = ""
                If countRec.remark = Nothing Then
                    countRec.remark = ""
                Else
                    If countRec.remark.EndsWith("；") Then
                        Dim len As Integer = countRec.remark.Length
                    End If
                End If

                If countRec.position = Nothing Then countRec.position = ""
                If countRec.formula = Nothing Then countRec.formula = ""
                ' position is converted in a local copy only, so the record keeps its full-width
                ' bracket. paperName below is rewritten on the record itself. Only the opening
                ' full-width bracket is replaced.
                Dim position As String = countRec.position
                '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                If position IsNot Nothing AndAlso position.Length > 0 Then
                    position = position.Replace("（", "(")
                End If
                '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                    countRec.paperName = countRec.paperName.Replace("（", "(")
                End If
                ' This flag chain must stay in step with the ID chain above, testing the flags in
                ' the same order. result goes through CTDbl and then CDbl, so String.Format
                ' renders a Double in the current culture before it is placed in quotes.
                If IsZdy = True Then
                    If IsQDRule = True Then
                        If isStage Then
                            ' The column list and placeholder order must match. ID, fID, pfid and
                            ' OrderId ({0}, {7}, {12}, {13}) go in unquoted; every other value,
                            ' result included, goes inside quotes.
                            sql = FormatSql("INSERT INTO 公建工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        ElseIf IsRoom Then
                            sql = FormatSql("INSERT INTO 公建房间明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        Else
                            sql = FormatSql("INSERT INTO 公建设备衰减率明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        End If
                    Else
                        If isStage Then
                            sql = FormatSql("INSERT INTO 工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        ElseIf IsRoom Then
                            sql = FormatSql("INSERT INTO 房间明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        Else
                            sql = FormatSql("INSERT INTO 设备衰减率明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        End If
                    End If
                Else
                    If isStage Then
                        sql = FormatSql("INSERT INTO 自定义工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                    ElseIf IsRoom Then
                        sql = FormatSql("INSERT INTO 自定义房间明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                    Else
                        sql = FormatSql("INSERT INTO 自定义设备衰减率明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                    End If
                End If

                ' The ID moves on before the insert runs. A failed insert still uses up its ID,
                ' and the next record takes the following one.
                id += 1
                ' Clearing drops any ? values left over from an earlier statement. The insert text
                ' carries its values inline.
                SqlPublicModule.g_db.SqlParameters.Clear()
                ' The Boolean that ExecSQLPara returns is not read. A failed insert does not stop
                ' the loop, and the later records are still attempted.
                SqlPublicModule.g_db.ExecSQLPara(sql)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Works like SaveSome but stops at PubModule.StudySomeCount rows. Rows are counted across
    ''' calls in one of three shared counters, chosen by IsZdy and IsQDRule.
    ''' </summary>
    Private Sub SaveStudySome(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, IsZdy As Boolean, IsQDRule As Boolean, IsRoom As Boolean, isStage As Boolean)
        ' This method only appends. No delete runs, and the guard does not consult colResult or
        ' colZdyResult, so an empty list never clears anything. The ID lookup below repeats
        ' SaveSome's chain exactly, and the insert chain further down must follow the same order.
        If resul IsNot Nothing AndAlso resul.Count <> 0 Then
            Dim sql As String = ""
            Dim id As Integer = 0
            If IsZdy = True Then
                If IsQDRule = True Then
                    If isStage Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("公建工程设计总说明_建筑做法")
                    ElseIf IsRoom Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("公建房间明细表")
                    Else
                        id = sqldboperating.DBOperationClass.GetTableNextID("公建设备衰减率明细表")
                    End If
                Else
                    If isStage Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("工程设计总说明_建筑做法")
                    ElseIf IsRoom Then
                        id = sqldboperating.DBOperationClass.GetTableNextID("房间明细表")
                    Else
                        id = sqldboperating.DBOperationClass.GetTableNextID("设备衰减率明细表")
                    End If
                End If
            Else
                If isStage Then
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义工程设计总说明_建筑做法")
                ElseIf IsRoom Then
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义房间明细表")
                Else
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义设备衰减率明细表")
                End If
            End If
            ' The counter test comes before the record is read, so a record that would pass the
            ' cap is never defaulted or inserted. Which counter rises depends only on IsZdy and
            ' IsQDRule, so the three tables of one group draw on a single budget.
            For i As Integer = 0 To resul.Count - 1
                If IsZdy = True Then
                    If IsQDRule = True Then
                        ' The counter rises before the test, so it ends one above the cap. With a
                        ' cap of 100 and 95 already written, a list of 10 adds 5 rows and leaves
                        ' the counter at 101.
                        PubModule.recordSomeZdyQDCount += 1
                        If PubModule.recordSomeZdyQDCount > PubModule.StudySomeCount Then
                            ' Return and Exit For end the call the same way, since nothing follows
                            ' the loop. In both cases the rest of the list is dropped for this
                            ' call.
                            Return
                        End If
                    Else
                        PubModule.recordSomeZdyCount += 1
                        If PubModule.recordSomeZdyCount > PubModule.StudySomeCount Then
                            Return
                        End If
                    End If
                Else
                    ' None of the three Some counters is lowered in this class. Once one of them
                    ' passes StudySomeCount, every later call for its group writes nothing until
                    ' code elsewhere resets it.
                    PubModule.recordSomeCount += 1
                    If PubModule.recordSomeCount > PubModule.StudySomeCount Then
                        Exit For
                    End If
                End If


                ' Only records under the cap reach this point. From here on, the defaulting,
                ' bracket conversion, ID use and insert are the same as in SaveSome.
                Dim countRec As CptLib.CountRecClass = resul(i)
                If countRec.paperName = Nothing Then countRec.paperName = ""
                If countRec.name = Nothing Then
                    countRec.name = ""
                Else
                    If countRec.name.EndsWith("；") Then
                    End If
                End If
                If countRec.TQD = Nothing Then countRec.TQD = ""
                If countRec.remark = Nothing Then
                    countRec.remark = ""
                Else
                    If countRec.remark.EndsWith("；") Then
                        Dim len As Integer = countRec.remark.Length
                    End If
                End If

                If countRec.position = Nothing Then countRec.position = ""
                If countRec.formula = Nothing Then countRec.formula = ""
                Dim position As String = countRec.position
                '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                If position IsNot Nothing AndAlso position.Length > 0 Then
                    position = position.Replace("（", "(")
                End If
                '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                    countRec.paperName = countRec.paperName.Replace("（", "(")
                End If
                If IsZdy = True Then
                    If IsQDRule = True Then
                        If isStage Then
                            sql = FormatSql("INSERT INTO 公建工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        ElseIf IsRoom Then
                            sql = FormatSql("INSERT INTO 公建房间明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        Else
                            sql = FormatSql("INSERT INTO 公建设备衰减率明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        End If
                    Else
                        If isStage Then
                            sql = FormatSql("INSERT INTO 工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        ElseIf IsRoom Then
                            sql = FormatSql("INSERT INTO 房间明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        Else
                            sql = FormatSql("INSERT INTO 设备衰减率明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        End If
                    End If
                Else
                    If isStage Then
                        sql = FormatSql("INSERT INTO 自定义工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                    ElseIf IsRoom Then
                        sql = FormatSql("INSERT INTO 自定义房间明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                    Else
                        sql = FormatSql("INSERT INTO 自定义设备衰减率明细表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                    id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                    End If
                End If

                ' The ID advances before the insert runs, and the insert's Boolean result is not
                ' read, the same as in SaveSome.
                id += 1
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.ExecSQLPara(sql)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Clears a whole table with no filter. IsZdy with IsQDRule clears 自定义建筑扣减表, IsZdy alone clears
    ''' 建筑扣减表, and otherwise 自定义建筑扣减研究表 is cleared.
    ''' </summary>
    Public Sub ClearSomeCalcResult(IsZdy As Boolean, IsQDRule As Boolean)
        Dim sql As String = 0
        ' The three tables cleared here are the 扣减 tables, not the detail tables that SaveSome and
        ' SaveStudySome append to. Clearing with the same flags therefore leaves the rows those
        ' methods wrote.
        If IsZdy = True Then
            If IsQDRule = True Then
                sql = "delete 自定义建筑扣减表"
            Else
                sql = "delete 建筑扣减表"
            End If
        Else
            sql = "delete 自定义建筑扣减研究表"
        End If
        SqlPublicModule.g_db.SqlParameters.Clear()
        ' The Boolean from ExecSQLPara is dropped, so the caller cannot tell from this method
        ' whether the table was emptied.
        SqlPublicModule.g_db.ExecSQLPara(sql)
    End Sub
    ''' <summary>
    ''' 清空0公式
    ''' </summary>
    ''' <param name="floorfrom"></param>
    ''' <param name="floorto"></param>
    ''' <param name="resultCol"></param>
    ''' <param name="classNames"></param>
    ''' <remarks></remarks>
    Public Sub ClearZeroByFloorZDY(floorfrom As Integer, floorto As Integer, resultCol As Collection, classNames As List(Of String), individualName As String)
        ' Flattens every sub-collection of each class into one list, cleans the formulas, and
        ' replaces that class's rows on the floor. floorfrom scopes only the delete, not which
        ' records are taken.
        If PubModule.IsStudyVersion = True Then
            ' The study branch calls SaveZDYStudy and the full branch calls SaveZDY. Both get the
            ' same flattened list. Records from every floor under the class are taken, in the
            ' order the inner collections hold them.
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    ' The table choice in the save follows the last record's cptClass.
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        ' The className passed on is the last record's cptClass, not
                        ' classNames(i). It scopes the delete here and in SaveStageData and forms
                        ' the colZdyResult key. So when records carry a cptClass different from
                        ' the key they were filed under, the delete follows the records' class.
                        SaveZDYStudy(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName)
                    End If
                Else
                    ' A class missing from resultCol still reaches the save. There, an entry for
                    ' it in colZdyResult clears its old rows.
                    SaveZDYStudy(Nothing, floorfrom, floorto, classNames(i), individualName)
                End If
            Next
        Else
            ' The full-version walk is identical to the study branch, except that SaveZDY writes
            ' every record with no cap.
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        SaveZDY(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName)
                    End If
                Else
                    SaveZDY(Nothing, floorfrom, floorto, classNames(i), individualName)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Replaces one class's rows on one floor in 自定义建筑扣减表, then its stage rows. Rows are capped by
    ''' PubModule.StudyCount through the shared recordZdyCount. The stage rows are written for the
    ''' whole list, not only for the rows under the cap.
    ''' </summary>
    Private Sub SaveZDYStudy(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String)
        Dim sql As String = ""
        ' This runs when there are records, or when colZdyResult holds the floor-and-class key, so
        ' rows from an earlier run are cleared even when nothing replaces them.
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colZdyResult IsNot Nothing AndAlso colZdyResult.Count <> 0 AndAlso colZdyResult.Contains(CStr(floorfrom) & className)) Then
            If PubModule.IsIndividualComponentCalc Then
                ' In individual-component mode the delete also filters on individualName.
                ' Parameters must be added in the order of the ? marks: class, floor, name.
                sql = "delete 自定义构件建筑扣减表 where cptClass = ? and floorFrom = ? and individualName = ?"
                ' The parameter list lives on the shared g_db object and keeps whatever the last
                ' statement left. It is cleared before the ? values for this delete are added, so
                ' an earlier statement's values cannot shift onto these marks.
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete 自定义建筑扣减表 where cptClass = ? and floorFrom = ? "
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            ' Inserts run only if the delete reports success, so a failed delete never leaves new
            ' rows next to old ones.
            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                ' When the guard passed only because colZdyResult held the key, resul is Nothing
                ' or empty and the method stops here. The class's old rows for the floor are gone
                ' and nothing replaces them. SaveStageData is not called, so stage rows from an
                ' earlier run stay.
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义建筑扣减表")

                    For i As Integer = 0 To resul.Count - 1
                        ' Worked case: with StudyCount at 100, recordZdyCount at 98 and ten
                        ' records, two rows are written and the third pass lifts the counter to
                        ' 101 and leaves the loop. Every later call still runs its delete and its
                        ' stage rows but inserts no row here.
                        PubModule.recordZdyCount += 1
                        If PubModule.recordZdyCount > PubModule.StudyCount Then
                            Exit For
                        End If
                        ' Only records under the cap reach this point. The rest still go to
                        ' SaveStageData below with any Nothing fields, and that method defaults
                        ' them itself.
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        ' There are 21 columns. characteristic sits between TQD and Caption, so
                        ' the placeholders run to {20}.
                        sql = FormatSql("INSERT INTO 自定义建筑扣减表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        ' Each inserted row takes the next ID. Records cut off by the cap take
                        ' none, because the loop ends before reaching this line.
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' Stage rows go to 工程设计总说明_建筑做法 (isZdy True).
                    SaveStageData(resul, floorfrom, floorto, className, True, False, individualName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as SaveZDYStudy, without the row cap.
    ''' </summary>
    Private Sub SaveZDY(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String)
        Dim sql As String = ""
        ' This is the same guard as SaveZDYStudy. For example, floorfrom 12 and className 墙 test
        ' colZdyResult for the key "12墙". A Nothing or empty colZdyResult leaves the decision to
        ' resul alone.
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colZdyResult IsNot Nothing AndAlso colZdyResult.Count <> 0 AndAlso colZdyResult.Contains(CStr(floorfrom) & className)) Then
            If PubModule.IsIndividualComponentCalc Then
                sql = "delete 自定义构件建筑扣减表 where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete 自定义建筑扣减表 where cptClass = ? and floorFrom = ? "
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            ' A failed delete ends the method here with no inserts and no stage write. The class's
            ' rows for the floor then stay as they were.
            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义建筑扣减表")

                    ' No cap applies, so every record in the list is written. This includes
                    ' records the caller gathered from floors other than floorfrom, and those rows
                    ' keep the floorfrom value stored on the record.
                    For i As Integer = 0 To resul.Count - 1
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        sql = FormatSql("INSERT INTO 自定义建筑扣减表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        ' As in the other saves, the insert's Boolean result is not read, so one
                        ' failed row does not stop the rest of the list.
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' SaveStageData runs its own delete before any insert. The stage rows for this
                    ' class and floor are therefore replaced even when no record matches a
                    ' selected stage.
                    SaveStageData(resul, floorfrom, floorto, className, True, False, individualName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ClearZeroByFloorZDY. The target is 自定义建筑扣减清单表.
    ''' </summary>
    Public Sub ClearZeroByFloorZDYQD(floorfrom As Integer, floorto As Integer, resultCol As Collection, classNames As List(Of String), individualName As String)
        ' The study branch goes to SaveZDYQDStudy, capped through recordZdyQDCount, and the full
        ' branch goes to SaveZDYQD. Both receive the last record's cptClass as className.
        If PubModule.IsStudyVersion = True Then
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        SaveZDYQDStudy(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName)
                    End If
                Else
                    SaveZDYQDStudy(Nothing, floorfrom, floorto, classNames(i), individualName)
                End If
            Next
        Else
            ' The full-version walk is identical to the study branch above and calls SaveZDYQD
            ' with no cap.
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        SaveZDYQD(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName)
                    End If
                Else
                    SaveZDYQD(Nothing, floorfrom, floorto, classNames(i), individualName)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Replaces one class's rows on one floor in 自定义建筑扣减清单表 under the same guard and delete rules
    ''' as SaveZDY.
    ''' </summary>
    Private Sub SaveZDYQD(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String)
        Dim sql As String = ""
        ' The guard reads colZdyResult, the same collection SaveZDY reads. One floor-and-class key
        ' there lets both the 扣减表 save and this 清单表 save clear old rows for that class.
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colZdyResult IsNot Nothing AndAlso colZdyResult.Count <> 0 AndAlso colZdyResult.Contains(CStr(floorfrom) & className)) Then
            If PubModule.IsIndividualComponentCalc Then
                sql = "delete 自定义构件建筑扣减清单表 where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete 自定义建筑扣减清单表 where cptClass = ? and floorFrom = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    ' The next ID is read from 自定义建筑扣减清单表, the table the inserts below write, so
                    ' the IDs continue that table's sequence.
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义建筑扣减清单表")

                    For i As Integer = 0 To resul.Count - 1
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        sql = FormatSql("INSERT INTO 自定义建筑扣减清单表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        ' As in SaveZDY, the ID advances before the insert runs, and a failed
                        ' insert does not stop the loop.
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' Stage rows go to 公建工程设计总说明_建筑做法 (isZdyQD True).
                    SaveStageData(resul, floorfrom, floorto, className, False, True, individualName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as SaveZDYQD, capped by PubModule.StudyCount through the shared recordZdyQDCount.
    ''' </summary>
    Private Sub SaveZDYQDStudy(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String)
        Dim sql As String = ""
        ' The guard, delete and ID handling match SaveZDYQD. Only the cap inside the loop differs.
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colZdyResult IsNot Nothing AndAlso colZdyResult.Count <> 0 AndAlso colZdyResult.Contains(CStr(floorfrom) & className)) Then
            If PubModule.IsIndividualComponentCalc Then
                sql = "delete 自定义构件建筑扣减清单表 where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete 自定义建筑扣减清单表 where cptClass = ? and floorFrom = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    id = sqldboperating.DBOperationClass.GetTableNextID("自定义建筑扣减清单表")

                    For i As Integer = 0 To resul.Count - 1
                        ' This counter is shared with the 7-argument SaveStudy, so rows written by
                        ' either method count against the same cap.
                        PubModule.recordZdyQDCount += 1
                        If PubModule.recordZdyQDCount > PubModule.StudyCount Then
                            Exit For
                        End If
                        ' Only records under the cap reach this point. The full list, including
                        ' records past the cap, still goes to SaveStageData below.
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        sql = FormatSql("INSERT INTO 自定义建筑扣减清单表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' The whole list, capped or not, goes to SaveStageData with isZdyQD True.
                    ' Stage rows can therefore exist for records that have no row in 自定义建筑扣减清单表.
                    SaveStageData(resul, floorfrom, floorto, className, False, True, individualName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ClearZeroByFloorZDY. The target is Navisworks扣减清单.
    ''' </summary>
    Public Sub ClearZeroByFloorNaviswork(floorfrom As Integer, floorto As Integer, resultCol As Collection, classNames As List(Of String), individualName As String)
        ' The Navisworks saves read colNavisworkResult in their guard, so the keys that let a
        ' missing class clear old rows come from a different collection than on the ZDY paths.
        If PubModule.IsStudyVersion = True Then
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        ' SaveNavisWorkStudy counts rows in recordNavisworkCount. No other method
                        ' in this class raises that counter, so its budget is separate from every
                        ' other save.
                        SaveNavisWorkStudy(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName)
                    End If
                Else
                    SaveNavisWorkStudy(Nothing, floorfrom, floorto, classNames(i), individualName)
                End If
            Next
        Else
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        SaveNavisWork(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName)
                    End If
                Else
                    SaveNavisWork(Nothing, floorfrom, floorto, classNames(i), individualName)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces rows in Navisworks扣减清单, which has 20 columns and no characteristic column. The
    ''' guard reads colNavisworkResult rather than colZdyResult.
    ''' </summary>
    Private Sub SaveNavisWork(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String)
        Dim sql As String = ""
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colNavisworkResult IsNot Nothing AndAlso colNavisworkResult.Count <> 0 AndAlso colNavisworkResult.Contains(CStr(floorfrom) & className)) Then
            If PubModule.IsIndividualComponentCalc Then
                sql = "delete Navisworks扣减清单 where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete Navisworks扣减清单 where cptClass = ? and floorFrom = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    ' The next ID comes from Navisworks扣减清单, the same table the delete above
                    ' targeted outside individual-component mode.
                    id = sqldboperating.DBOperationClass.GetTableNextID("Navisworks扣减清单")

                    ' No cap applies here, so every record in the list is defaulted and inserted.
                    For i As Integer = 0 To resul.Count - 1
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        ' This insert has 20 columns and leaves out the CalcCount fields. The
                        ' insert that writes calcCount, addStr, unit and prop belongs to the
                        ' 7-argument Save and targets Navisworks扣减研究表.
                        sql = FormatSql("INSERT INTO Navisworks扣减清单(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' Stage rows go to 自定义工程设计总说明_建筑做法 (both flags False).
                    SaveStageData(resul, floorfrom, floorto, className, False, False, individualName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as SaveNavisWork, capped by PubModule.StudyCount through the shared
    ''' recordNavisworkCount.
    ''' </summary>
    Private Sub SaveNavisWorkStudy(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String)
        Dim sql As String = ""
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colNavisworkResult IsNot Nothing AndAlso colNavisworkResult.Count <> 0 AndAlso colNavisworkResult.Contains(CStr(floorfrom) & className)) Then
            If PubModule.IsIndividualComponentCalc Then
                sql = "delete Navisworks扣减清单 where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete Navisworks扣减清单 where cptClass = ? and floorFrom = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    ' The guard, delete and ID lookup match SaveNavisWork. Only the cap inside the
                    ' loop below differs.
                    id = sqldboperating.DBOperationClass.GetTableNextID("Navisworks扣减清单")

                    For i As Integer = 0 To resul.Count - 1
                        ' The counter is shared across all classes and floors for the session.
                        ' Nothing in this class resets it.
                        PubModule.recordNavisworkCount += 1
                        If PubModule.recordNavisworkCount > PubModule.StudyCount Then
                            Exit For
                        End If
                        ' Past the cap, records are neither defaulted nor inserted. They still
                        ' reach SaveStageData, which applies the same defaults before its own
                        ' test.
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        sql = FormatSql("INSERT INTO Navisworks扣减清单(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    SaveStageData(resul, floorfrom, floorto, className, False, False, individualName)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces stage rows for one class and floor. isZdy selects 工程设计总说明_建筑做法; otherwise isZdyQD
    ''' selects 公建工程设计总说明_建筑做法; otherwise 自定义工程设计总说明_建筑做法 is used. The delete runs even for an empty
    ''' list.
    ''' </summary>
    Private Sub SaveStageData(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, isZdy As Boolean, isZdyQD As Boolean, individualName As String)
        Dim sql As String = ""
        ' The callers pass (True, False) from the SaveZDY pair, (False, True) from the SaveZDYQD
        ' pair, (False, False) from the Navisworks pair, and (False, IsQD) from the 7-argument
        ' saves. So the shown callers never set both flags.
        If IsIndividualComponentCalc Then
            If isZdy Then
                sql = "delete 工程设计总说明_建筑做法 where cptClass = ? and floorFrom = ? and individualName = ?"
            ElseIf isZdyQD Then
                sql = "delete 公建工程设计总说明_建筑做法 where cptClass = ? and floorFrom = ? and individualName = ?"
            Else
                sql = "delete 自定义工程设计总说明_建筑做法 where cptClass = ? and floorFrom = ? and individualName = ?"
            End If
        Else
            If isZdy Then
                sql = "delete 工程设计总说明_建筑做法 where cptClass = ? and floorFrom = ? "
            ElseIf isZdyQD Then
                sql = "delete 公建工程设计总说明_建筑做法 where cptClass = ? and floorFrom = ? "
            Else
                sql = "delete 自定义工程设计总说明_建筑做法 where cptClass = ? and floorFrom = ? "
            End If
        End If
        ' The parameter count must match the ? marks in the delete text chosen above, so both
        ' blocks test the same flag.
        If IsIndividualComponentCalc Then
            SqlPublicModule.g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.SqlParameters.Add(className)
            SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            SqlPublicModule.g_db.SqlParameters.Add(individualName)
        Else
            SqlPublicModule.g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.SqlParameters.Add(className)
            SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
        End If
        ' An empty or Nothing list stops after the delete, which is how a call with no records
        ' clears the class's stage rows for the floor. A failed delete stops here too, and the old
        ' stage rows stay.
        If SqlPublicModule.g_db.ExecSQLPara(sql) Then
            If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                ' The next ID is read only when there are records. It comes from the same table
                ' the delete targeted and the insert below writes.
                Dim tableId As Integer = 0
                If isZdy Then
                    tableId = sqldboperating.DBOperationClass.GetTableNextID("工程设计总说明_建筑做法")
                ElseIf isZdyQD Then
                    tableId = sqldboperating.DBOperationClass.GetTableNextID("公建工程设计总说明_建筑做法")
                Else
                    tableId = sqldboperating.DBOperationClass.GetTableNextID("自定义工程设计总说明_建筑做法")
                End If
                ' Every record is defaulted, and '（' in its paperName replaced, before the stage
                ' test. Even records that are never inserted leave this loop with "" in place of
                ' Nothing.
                For i As Integer = 0 To resul.Count - 1
                    Dim countRec As CptLib.CountRecClass = resul(i)
                    If countRec.paperName = Nothing Then countRec.paperName = ""
                    If countRec.name = Nothing Then
                        countRec.name = ""
                    Else
                        If countRec.name.EndsWith("；") Then
                        End If
                    End If
                    If countRec.TQD = Nothing Then countRec.TQD = ""
                    If countRec.remark = Nothing Then
                        countRec.remark = ""
                    Else
                        If countRec.remark.EndsWith("；") Then
                            Dim len As Integer = countRec.remark.Length
                        End If
                    End If
                    If countRec.position = Nothing Then countRec.position = ""
                    If countRec.formula = Nothing Then countRec.formula = ""
                    Dim position As String = countRec.position
                    '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                    If position IsNot Nothing AndAlso position.Length > 0 Then
                        position = position.Replace("（", "(")
                    End If
                    '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                    If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                        countRec.paperName = countRec.paperName.Replace("（", "(")
                    End If
                    ' stageId is reset to 0 for each record and read only inside the inner branch,
                    ' where it has just been set from the element.
                    Dim stageId As Integer = 0
                    ' A record is inserted only when its fid is a key in colStageKeyIsElemId and
                    ' that element's Name is a key in s_colSelectedStageName. Collection keys are
                    ' text, so fid is looked up by its string form.
                    If PubModule.colStageKeyIsElemId IsNot Nothing AndAlso PubModule.colStageKeyIsElemId.Contains(countRec.fid.ToString) Then
                        Dim elem As Element = PubModule.colStageKeyIsElemId(countRec.fid.ToString)
                        ' The selected-stage test uses the element's Name as its key, so stage
                        ' elements that share a name are selected or skipped together.
                        If CalcComponent.s_colSelectedStageName.Contains(elem.Name) Then
                            ' The stage element's id is written to the pfid column in place of the
                            ' record's own pfid.
                            stageId = elem.Id.IntegerValue
                            If isZdy Then
                                sql = FormatSql("INSERT INTO 工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                                    tableId, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), stageId, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                            ElseIf isZdyQD Then
                                sql = FormatSql("INSERT INTO 公建工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                                    tableId, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), stageId, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                            Else
                                sql = FormatSql("INSERT INTO 自定义工程设计总说明_建筑做法(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                                    tableId, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), stageId, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                            End If
                            ' tableId advances only for rows actually inserted, so skipped records
                            ' leave no gaps.
                            tableId += 1
                            SqlPublicModule.g_db.SqlParameters.Clear()
                            ' The insert's Boolean result is not read. tableId has already moved
                            ' on, so a failed insert leaves its ID unused.
                            SqlPublicModule.g_db.ExecSQLPara(sql)
                        End If
                    End If
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' 清空0公式
    ''' </summary>
    ''' <param name="floorfrom"></param>
    ''' <param name="floorto"></param>
    ''' <param name="resultCol"></param>
    ''' <param name="classNames"></param>
    ''' <remarks></remarks>
    Public Sub ClearZeroByFloor(floorfrom As Integer, floorto As Integer, resultCol As Collection, classNames As List(Of String))
        ' Routes to the 4-argument Save or SaveStudy, which write to 建筑扣减表.
        If PubModule.IsStudyVersion = True Then
            ' The study branch stops calling SaveStudy once recordCount reaches StudyCount, while
            ' the full branch below always calls Save.
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    ' Once PubModule.recordCount reaches StudyCount, the class is skipped
                    ' entirely. Neither its delete nor any insert runs, so older rows stay.
                    If countRec IsNot Nothing AndAlso PubModule.recordCount < PubModule.StudyCount Then
                        SaveStudy(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass)
                    End If
                Else
                    ' A class absent from resultCol still reaches SaveStudy with Nothing while the
                    ' counter is under the cap, so an entry for it in colResult can clear its old
                    ' rows. Once the cap is reached, even that clear is skipped.
                    If PubModule.recordCount < PubModule.StudyCount Then
                        SaveStudy(Nothing, floorfrom, floorto, classNames(i))
                    End If
                End If
            Next
        Else
            ' The full-version walk is identical to the study branch, but with no counter check,
            ' so every class reaches Save.
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        Save(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass)
                    End If
                Else
                    Save(Nothing, floorfrom, floorto, classNames(i))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replaces one class's rows on one floor in 建筑扣减表. The guard reads colResult. There is no
    ''' individual-name filter and no stage rows are written.
    ''' </summary>
    Private Sub Save(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String)
        Dim sql As String = ""
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colResult IsNot Nothing AndAlso colResult.Count <> 0 AndAlso colResult.Contains(CStr(floorfrom) & className)) Then
            ' The WHERE clause has no individualName test, so every row of the class on that floor
            ' is removed whatever individual it was written for. The insert still fills the
            ' individualName column from the record.
            sql = "delete 建筑扣减表 where cptClass = ? and floorFrom = ? "
            SqlPublicModule.g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.SqlParameters.Add(className)
            SqlPublicModule.g_db.SqlParameters.Add(floorfrom)

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                ' A guard passed only through colResult leaves resul empty. The rows are then
                ' deleted and nothing is inserted.
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    id = sqldboperating.DBOperationClass.GetTableNextID("建筑扣减表")

                    For i As Integer = 0 To resul.Count - 1
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        sql = FormatSql("INSERT INTO 建筑扣减表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the 4-argument Save, capped by PubModule.StudyCount through recordCount.
    ''' </summary>
    Private Sub SaveStudy(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String)
        Dim sql As String = ""
        ' The guard, delete and ID lookup match the 4-argument Save. Only the cap inside the loop
        ' differs.
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colResult IsNot Nothing AndAlso colResult.Count <> 0 AndAlso colResult.Contains(CStr(floorfrom) & className)) Then
            sql = "delete 建筑扣减表 where cptClass = ? and floorFrom = ? "
            SqlPublicModule.g_db.SqlParameters.Clear()
            SqlPublicModule.g_db.SqlParameters.Add(className)
            SqlPublicModule.g_db.SqlParameters.Add(floorfrom)

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    id = sqldboperating.DBOperationClass.GetTableNextID("建筑扣减表")

                    For i As Integer = 0 To resul.Count - 1
                        ' The counter rises before the test, so it ends at StudyCount + 1 when the
                        ' cap is hit. The caller's check then skips all later classes.
                        PubModule.recordCount += 1
                        If PubModule.recordCount > PubModule.StudyCount Then
                            Exit For
                        End If
                        ' Records past the cap are not inserted, and this method writes no stage
                        ' rows, so they leave no trace in the database.
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        sql = FormatSql("INSERT INTO 建筑扣减表(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' 清空0公式
    ''' </summary>
    ''' <param name="floorfrom"></param>
    ''' <param name="floorto"></param>
    ''' <param name="resultCol"></param>
    ''' <param name="classNames"></param>
    ''' <remarks></remarks>
    Public Sub ClearZeroByFloor(floorfrom As Integer, floorto As Integer, resultCol As Collection, classNames As List(Of String), individualName As String, IsZDY As Boolean, IsQD As Boolean)
        ' Routes to the 7-argument Save or SaveStudy, which choose the table from IsZDY and IsQD.
        If PubModule.IsStudyVersion = True Then
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        ' The overload is chosen by argument count. Seven arguments reach the
                        ' SaveStudy that takes individualName, IsZDY and IsQD, while four reach
                        ' the one that writes 建筑扣减表.
                        SaveStudy(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName, IsZDY, IsQD)
                    End If
                Else
                    ' A missing class passes Nothing, so the save can still clear old rows when
                    ' colZdyResult holds its floor-and-class key.
                    SaveStudy(Nothing, floorfrom, floorto, classNames(i), individualName, IsZDY, IsQD)
                End If
            Next
        Else

            ' The full-version walk has the same flattening and calls the 7-argument Save, which
            ' writes every record with no cap.
            For i As Integer = 0 To classNames.Count - 1
                If resultCol.Contains(classNames(i)) = True Then
                    Dim objFloor As Collection = resultCol.Item(classNames(i))
                    Dim resul As New ArrayList
                    Dim countRec As CptLib.CountRecClass = Nothing
                    Dim formula As String = ""
                    For Each objClass As Collection In objFloor
                        For Each obj As CptLib.CountRecClass In objClass
                            countRec = obj
                            formula = countRec.formula
                            formula = ClearZero(formula)
                            countRec.formula = ClearJJH(formula)
                            resul.Add(countRec)
                        Next
                    Next
                    If countRec IsNot Nothing Then
                        Save(resul, floorfrom, floorto, CType(countRec, CptLib.CountRecClass).cptClass, individualName, IsZDY, IsQD)
                    End If
                Else
                    Save(Nothing, floorfrom, floorto, classNames(i), individualName, IsZDY, IsQD)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' IsZDY with IsQD writes 自定义建筑扣减清单表, IsZDY alone writes 自定义建筑扣减表, and otherwise
    ''' Navisworks扣减研究表 is used. The guard reads colZdyResult for all three.
    ''' </summary>
    Private Sub Save(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String, IsZDY As Boolean, IsQD As Boolean)
        Dim sql As String = ""
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colZdyResult IsNot Nothing AndAlso colZdyResult.Count <> 0 AndAlso colZdyResult.Contains(CStr(floorfrom) & className)) Then
            Dim tableName As String = ""
            ' Worked case: IsZDY True and IsQD False set tableName to 自定义建筑扣减表, so the delete, the
            ' ID lookup and the insert all use that one table. IsQD is ignored when IsZDY is
            ' False.
            If IsZDY Then
                If IsQD Then
                    tableName = "自定义建筑扣减清单表"
                Else
                    tableName = "自定义建筑扣减表"
                End If
            Else
                tableName = "Navisworks扣减研究表"
            End If
            If PubModule.IsIndividualComponentCalc Then
                ' tableName only ever holds one of the three literals above. It is joined into the
                ' text because a table name cannot be a ? parameter.
                sql = "delete " & tableName & " where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete " & tableName & " where cptClass = ? and floorFrom = ? "
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    ' The ID lookup uses tableName, so it always follows the table that the delete
                    ' and the insert name.
                    id = sqldboperating.DBOperationClass.GetTableNextID(tableName)

                    For i As Integer = 0 To resul.Count - 1
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If
                        ' IsZDY picks the column list. The two custom tables get the 21-column
                        ' insert with characteristic, and Navisworks扣减研究表 gets the 25-column
                        ' insert below.
                        If IsZDY Then
                            sql = FormatSql("INSERT INTO " & tableName & "(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                                id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        Else
                            ' The Navisworks form adds calcCount, addStr, unit and prop from
                            ' CalcCount, so placeholders run to {24}. When CalcCount is Nothing,
                            ' ?. yields Nothing and String.Format writes an empty literal.
                            sql = FormatSql("INSERT INTO " & tableName & "(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,calcCount,addStr,unit,prop,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}','{21}','{22}','{23}','{24}')",
                            id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.CalcCount?.countItem, countRec.CalcCount?.addStr, countRec.CalcCount?.unit, countRec.CalcCount?.prop, countRec.projectName)
                        End If
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        ' The insert's Boolean result is not read, so a failed row does not stop
                        ' the loop or the stage write after it.
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' Stage rows are written only for the custom tables. IsQD True writes
                    ' 公建工程设计总说明_建筑做法, and IsQD False writes 自定义工程设计总说明_建筑做法.
                    If IsZDY Then
                        SaveStageData(resul, floorfrom, floorto, className, False, IsQD, individualName)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same table choice and guard as the 7-argument Save, with rows capped by
    ''' PubModule.StudyCount.
    ''' </summary>
    Private Sub SaveStudy(resul As ArrayList, floorfrom As Integer, floorto As Integer, className As String, individualName As String, IsZDY As Boolean, IsQD As Boolean)
        Dim sql As String = ""
        ' The guard and the table choice match the 7-argument Save, so the same colZdyResult key
        ' can clear any of the three tables.
        If (resul IsNot Nothing AndAlso resul.Count <> 0) OrElse (colZdyResult IsNot Nothing AndAlso colZdyResult.Count <> 0 AndAlso colZdyResult.Contains(CStr(floorfrom) & className)) Then
            Dim tableName As String = ""
            If IsZDY Then
                If IsQD Then
                    tableName = "自定义建筑扣减清单表"
                Else
                    tableName = "自定义建筑扣减表"
                End If
            Else
                tableName = "Navisworks扣减研究表"
            End If
            If PubModule.IsIndividualComponentCalc Then
                sql = "delete " & tableName & " where cptClass = ? and floorFrom = ? and individualName = ?"
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
                SqlPublicModule.g_db.SqlParameters.Add(individualName)
            Else
                sql = "delete " & tableName & " where cptClass = ? and floorFrom = ? "
                SqlPublicModule.g_db.SqlParameters.Clear()
                SqlPublicModule.g_db.SqlParameters.Add(className)
                SqlPublicModule.g_db.SqlParameters.Add(floorfrom)
            End If

            If SqlPublicModule.g_db.ExecSQLPara(sql) Then
                If resul IsNot Nothing AndAlso resul.Count <> 0 Then
                    Dim id As Integer = Nothing
                    id = sqldboperating.DBOperationClass.GetTableNextID(tableName)

                    For i As Integer = 0 To resul.Count - 1
                        ' One counter, recordZdyQDCount, caps all three tables together. It is the
                        ' same counter SaveZDYQDStudy uses.
                        PubModule.recordZdyQDCount += 1
                        If PubModule.recordZdyQDCount > PubModule.StudyCount Then
                            Exit For
                        End If
                        ' Records past the cap are not inserted. When IsZDY is True, the whole
                        ' list still goes to SaveStageData below.
                        Dim countRec As CptLib.CountRecClass = resul(i)
                        If countRec.paperName = Nothing Then countRec.paperName = ""
                        If countRec.name = Nothing Then
                            countRec.name = ""
                        Else
                            If countRec.name.EndsWith("；") Then
                            End If
                        End If
                        If countRec.TQD = Nothing Then countRec.TQD = ""
                        If countRec.remark = Nothing Then
                            countRec.remark = ""
                        Else
                            If countRec.remark.EndsWith("；") Then
                                Dim len As Integer = countRec.remark.Length
                            End If
                        End If

                        If countRec.position = Nothing Then countRec.position = ""
                        If countRec.formula = Nothing Then countRec.formula = ""
                        Dim position As String = countRec.position
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If position IsNot Nothing AndAlso position.Length > 0 Then
                            position = position.Replace("（", "(")
                        End If
                        '20210802，建筑工程位置出图表中将90度括号改为半角括号显示
                        If countRec.paperName IsNot Nothing AndAlso countRec.paperName.Length > 0 Then
                            countRec.paperName = countRec.paperName.Replace("（", "(")
                        End If

                        ' This insert uses the 21-column form for all three tables,
                        ' Navisworks扣减研究表 included. On the study path, calcCount, addStr, unit and
                        ' prop are not filled.
                        sql = FormatSql("INSERT INTO " & tableName & "(ID, PID, floorFrom, floorTo, paperName, cptClass, fNo, fID, name, position, formula, result, pfid,OrderId,remark,TQD,characteristic,Caption,guid,individualName,projectName) VALUES ({0}, '{1}', '{2}', '{3}', '{4}','{5}', '{6}', {7}, '{8}', '{9}','{10}', '{11}', {12},{13},'{14}','{15}','{16}','{17}','{18}','{19}','{20}')",
                        id, countRec.pid, countRec.floorfrom, countRec.floorto, countRec.paperName, countRec.cptClass, countRec.fno, countRec.fid, countRec.name, position, countRec.formula, CDbl(GraphicsMathLib.ComponentMath.CTDbl(countRec.result)), countRec.pfid, countRec.OrderId, countRec.remark, countRec.TQD, countRec.characteristic, countRec.Caption, countRec.guid, countRec.individualName, countRec.projectName)
                        id += 1
                        SqlPublicModule.g_db.SqlParameters.Clear()
                        SqlPublicModule.g_db.ExecSQLPara(sql)
                    Next
                    ' Stage rows follow only for the two custom tables, as in the 7-argument Save.
                    If IsZDY Then
                        SaveStageData(resul, floorfrom, floorto, className, False, IsQD, individualName)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' 清空0公式
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearZero(str As String) As String
        ' Order matters. Full-width brackets become square ones first, because the term walks in
        ' GetPresubStr and GetHZsubStr only know ASCII and square brackets. Existing '×' marks are
        ' cleared before braces are turned into marks. Digit-only brackets are unwrapped last,
        ' once the terms around them are gone.
        ClearKZH(str)
        ' str is passed by reference into ClearKZH and ClearL, and each replaces it, so every step
        ' works on the previous step's output. str must not be Nothing: ClearKZH returns early for
        ' it, and ClearJss then reads its Length and throws.
        ClearL(str)

        ' Worked case: "a+{类[b]}+1". The first ClearL finds no '×' and changes nothing. IshaveKH
        ' turns the text into "a+×类[b]×+1" and returns True, so ClearL runs again. The first mark
        ' cuts the '+' before it, and the term 类[b] together with the second mark is skipped,
        ' leaving "a+1". IshaveKH then finds no brace and the loop ends.
        While IshaveKH(str)
            ClearL(str)
        End While

        ClearKH(str)
        '20100706如果开头是加号，则去掉
        If str.Length > 1 AndAlso str.Substring(0, 1) = "+" Then
            ' A formula that is only '+' is left here. ClearZero(Collection) removes it with its
            ' own check.
            ClearZero = str.Substring(1, str.Length - 1)
        Else
            ClearZero = str
        End If
    End Function
    ''' <summary>
    ''' Strips one layer from doubled square brackets, so "[[a+b]]" becomes "[a+b]". Full-width
    ''' brackets count as square ones during the scan. Pairs inside round brackets are not recorded.
    ''' If no pair closes, or the pair list has an odd length, the text comes back unchanged.
    ''' </summary>
    Private Function ClearDoubleKH(str As String) As String
        Dim leftKH As New Collection '左括号
        Dim rightKH As New Collection '右括号
        Dim isDoubleKH As Boolean = False '是否双括号

        For i As Integer = 0 To str.Length - 1
            Dim ch As String = str.Substring(i, 1)
            ' Round brackets do not nest here. The first ')' ends the span opened by any earlier
            ' '(', and square-bracket tracking resumes after it.
            If ch = ")" Then isDoubleKH = False
            If isDoubleKH = False Then
                If ch = "[" OrElse ch = "（" Then
                    ch = ch.Replace(ch, "[")
                ElseIf ch = "]" OrElse ch = "）" Then
                    ch = ch.Replace(ch, "]")
                End If
                If ch = "[" Then
                    ' VB Collections are 1-based, so leftKH(leftKH.Count) is the position added
                    ' last, and Remove(leftKH.Count) pops it.
                    leftKH.Add(i)
                ElseIf ch = "]" Then
                    ' This pops the most recent open position, so pairs are recorded in closing
                    ' order and an inner pair always comes before the pair that encloses it. A ']'
                    ' with no open bracket left makes this index throw.
                    Dim val As Integer = leftKH(leftKH.Count)
                    leftKH.Remove(leftKH.Count)
                    ' rightKH is a flat list of (open, close) positions. Counting from 1, odd
                    ' slots hold opens and even slots hold closes.
                    rightKH.Add(val)
                    rightKH.Add(i)
                ElseIf ch = "(" Then
                    isDoubleKH = True
                End If
            End If
        Next
        If rightKH.Count = 0 Then
            Return str
        Else
            ' An odd count means a pair was only half recorded, and the pairing below would read
            ' the wrong slots.
            If rightKH.Count Mod 2 <> 0 Then Return str
            Dim restr As String
            Dim rk As New Collection
            ' Each recorded pair is compared with the pair that closed after it. For "[[x]]" the
            ' list is 1,3,0,4. The inner close 3 sits right before the outer close 4, and the
            ' inner open 1 sits right after the outer open 0, so positions 1 and 3 are marked for
            ' removal.
            For i As Integer = 1 To rightKH.Count - 2 Step 2
                ' Adjacent closes alone are not enough. "[[a]+b]" records 1,3,0,6, and 6 minus 3
                ' is not 1, so nothing is removed. Three layers work pairwise: "[[[x]]]" records
                ' 2,4,1,5,0,6. The first comparison marks 2 and 4, the second marks 1 and 5, and
                ' "[x]" is left.
                Dim v1 As Integer = rightKH(i + 1)
                If CInt(rightKH(i + 3)) - v1 = 1 Then
                    Dim v2 As Integer = rightKH(i)
                    If Math.Abs(CInt(rightKH(i + 2)) - v2) = 1 Then
                        ' Keys are the positions as text, so the rebuild below can test each index
                        ' by membership.
                        rk.Add(v2, CStr(v2))
                        rk.Add(v1, CStr(v1))
                    End If
                End If
            Next
            If rk.Count > 0 Then
                restr = ""
                ' The result is rebuilt from the original text, so brackets that were only treated
                ' as square during the scan keep their full-width form.
                For i As Integer = 0 To str.Length - 1
                    If Not rk.Contains(CStr(i)) Then
                        restr &= str.Substring(i, 1)
                    End If
                Next
                Return restr
            Else
                Return str
            End If
        End If
    End Function

    ''' <summary>
    ''' 将全角括号替换为方括号
    ''' </summary>
    ''' <param name="str">计算式</param>
    ''' <remarks></remarks>
    Private Sub ClearKZH(ByRef str As String)
        ' This must run before ClearJss, whose term walks match only ASCII and square brackets.
        If str = "" Then Return
        Dim strTemp As String = ""
        Dim strTemp1 As String = ""
        ' Each character is copied, with '（' and '）' turned into '[' and ']'. "（a+1）×2" becomes
        ' "[a+1]×2", and every other character passes through unchanged.
        For i As Integer = 0 To str.Length - 1
            strTemp1 = str.Substring(i, 1)

            If strTemp1 = "（" Then
                strTemp1 = "["
            ElseIf strTemp1 = "）" Then
                strTemp1 = "]"
            End If

            strTemp = strTemp & strTemp1
        Next
        str = strTemp
    End Sub

    ''' <summary>
    ''' This wraps ClearJss with the same ByRef string, so each call from ClearZero is one pass of
    ''' mark removal.
    ''' </summary>
    Private Sub ClearL(ByRef str As String)
        ClearJss(str)
    End Sub

    '去掉正负号+-
    Private Function ClearJJH(str As String) As String
        ' Drops one trailing '+', any '+' directly before '-', and any '+' directly after '('.
        ' "3+-2+" becomes "3-2" and "(+4)" becomes "(4)". A leading '+' is kept.
        Dim strBack As String = ""
        ' Only one trailing '+' is cut here. A single final '+' therefore never reaches the
        ' look-ahead below, which reads the character after each '+'.
        If str.Length > 0 AndAlso str.Substring(str.Length - 1, 1) = "+" Then
            '将最后的加号去掉
            str = str.Substring(0, str.Length - 1)
        End If
        Dim strTemp As String = ""
        For i As Integer = 0 To str.Length - 1
            strTemp = str.Substring(i, 1)
            If strTemp = "+" Then
                If str.Substring(i + 1, 1) <> "-" Then
                    If i > 0 Then
                        ' Only '(' counts as an opening bracket for this test. A '+' after '[' is
                        ' kept, so "[+4]" stays as it is.
                        If str.Substring(i - 1, 1) <> "(" Then
                            strBack = strBack & strTemp
                        End If
                    Else
                        ' A '+' at index 0 is kept unless a '-' follows it. This is why
                        ' ClearZero(Collection) strips a leading '+' after this step.
                        strBack = strBack & strTemp
                    End If
                End If
            Else
                strBack = strBack & strTemp
            End If
        Next
        Return strBack
    End Function

    ''' <summary>
    ''' 删除空括号()
    ''' </summary>
    ''' <param name="str"></param>
    ''' <remarks></remarks>
    Private Sub ClearKH(ByRef str As String)
        ' Unwraps brackets that hold only digits, so "[0]+(3)" becomes "0+3" and "()" disappears.
        ' When another character comes first, the opening bracket is kept and the content is
        ' copied one character at a time.
        Dim tmpStr = ""
        Dim yjs As Boolean = False
        Dim chr As String = ""
        For i As Integer = 0 To str.Length - 1
            chr = str.Substring(i, 1)
            '如果有已计算的括号，或者右括号，则直接添加到结果中
            If yjs = True Then
                tmpStr = tmpStr & chr
            Else '如果是括号
                ' When '(' is followed only by digits up to the end of the text, the inner loop
                ' ends without appending the bracket and the outer loop then copies the digits, so
                ' "2+(12" becomes "2+12". A '(' at the very end disappears the same way.
                If chr = "(" Then
                    '将后面到右括号之间的所有的内容，不包括右括号放到一个临时变量中
                    Dim shortStr As String = chr
                    For k As Integer = i + 1 To str.Length - 1
                        '添加零，使删除括号部分的算法兼容空括号中的0
                        If str.Substring(k, 1) = "0" Then
                            shortStr = shortStr & str.Substring(k, 1)
                        ElseIf IsNumeric(str.Substring(k, 1)) Then
                            shortStr = shortStr & str.Substring(k, 1)
                        Else
                            If str.Substring(k, 1) = ")" Then
                                '如果是右括号，则如果临时变量不包含任何运算符，则认为该括号为0括号，需要将括号删除掉
                                shortStr = shortStr.Substring(1, shortStr.Length - 1)
                                ' i moves onto the closing bracket so the loop resumes after it.
                                ' The pair is dropped and the digits are kept.
                                i = k
                                tmpStr = tmpStr & shortStr
                                Exit For
                            End If
                            '如果没有右括号则终止继续处理，将括号及内容添加到返回结果中
                            tmpStr = tmpStr & chr
                            Exit For
                        End If
                    Next
                ElseIf chr = "[" Then
                    '将后面到右括号之间的所有的内容，不包括右括号放到一个临时变量中
                    Dim shortStr As String = chr
                    For k As Integer = i + 1 To str.Length - 1
                        '添加零，使删除括号部分的算法兼容空括号中的0
                        If str.Substring(k, 1) = "0" Then
                            shortStr = shortStr & str.Substring(k, 1)
                        ElseIf IsNumeric(str.Substring(k, 1)) Then
                            shortStr = shortStr & str.Substring(k, 1)
                        Else
                            If str.Substring(k, 1) = "]" Then
                                '如果是右括号，则如果临时变量不包含任何运算符，则认为该括号为0括号，需要将括号删除掉
                                shortStr = shortStr.Substring(1, shortStr.Length - 1)
                                i = k
                                tmpStr = tmpStr & shortStr
                                Exit For
                            End If
                            '如果没有右括号则终止继续处理，将括号及内容添加到返回结果中
                            tmpStr = tmpStr & chr
                            Exit For
                        End If
                    Next

                    '如果遇到右括号则返回
                ElseIf chr = ")" Then
                    ' After the first ')' that was not unwrapped, the rest of the text is copied
                    ' as is. So "(a+1)+(2)" keeps both bracket pairs.
                    yjs = True
                    tmpStr = tmpStr & chr
                ElseIf chr = "(" Then
                    yjs = False
                    tmpStr = tmpStr & chr
                Else
                    tmpStr = tmpStr & chr
                End If
            End If
        Next

        str = tmpStr
    End Sub
    Private Sub AddTextKH(ByRef str As String)
        Dim tmpStr = ""
        Dim chr As String = ""
        For i As Integer = 0 To str.Length - 1
            chr = str.Substring(i, 1)
            If chr = "0" Or chr = "(" Or chr = ")" Or chr = "[" Or chr = "]" Or chr = "+" Or chr = "-" Or chr = "类" Or chr = "Ф" Then
                tmpStr = tmpStr & chr
            ElseIf Not IsNumeric(chr) Then
                If chr = """" Then
                    Dim shortStr As String = chr
                    For k As Integer = i + 1 To str.Length - 1
                        If str.Substring(k, 1) = """" Then
                            shortStr = shortStr & str.Substring(k, 1)
                            i = k
                            tmpStr = tmpStr & shortStr
                            Exit For
                        Else
                            shortStr = shortStr & str.Substring(k, 1)
                        End If
                    Next
                Else
                    Dim shortStr As String = "[" & chr
                    For k As Integer = i + 1 To str.Length - 1
                        Dim strn As String = str.Substring(k, 1)
                        If strn = "0" Or strn = "(" Or strn = ")" Or strn = "[" Or strn = "]" Or strn = "+" Or strn = "-" Or strn = "类" Or strn = "Ф" Then

                            shortStr = shortStr & "]" & strn
                            i = k
                            tmpStr = tmpStr & shortStr
                            Exit For
                        ElseIf Not IsNumeric(strn) Then
                            shortStr = shortStr & strn
                        Else
                            shortStr = shortStr & "]" & strn
                            i = k
                            tmpStr = tmpStr & shortStr
                            Exit For
                        End If
                    Next
                End If
            Else
                tmpStr = tmpStr & chr
            End If
        Next

        str = tmpStr
    End Sub
    ''' <summary>
    ''' Removes terms flagged by '×'. A mark whose neighbours are not digits or '(' drops the term
    ''' before it, the term after it, or both. A '×' between digits, as in 10×10×8, is kept as
    ''' multiplication.
    ''' </summary>
    Private Sub ClearJss(ByRef restr As String)
        ' restr is rebuilt from scratch while str keeps the input. restr is the text kept so far,
        ' and GetPresubStr reads back from its end whenever a mark drops the term before it.
        Dim str As String = restr
        restr = ""
        Dim presubStr As String = ""
        Dim chr As String = ""
        Dim chrStr As String = ""
        Dim subStr As String = ""
        ' The loop variable i is moved forward inside the body to skip a dropped term. VB uses the
        ' changed value at Next, so the character right after the term is the next one examined.
        For i As Integer = 0 To str.Length - 1
            chr = str.Substring(i, 1)
            If chr = "×" Then
                ' A leading mark can only drop the term after it. A lone '×' leaves an empty
                ' result.
                If i = 0 Then
                    If i >= str.Length - 1 Then Exit For
                    Dim behindStr As String = str.Substring(i + 1, 1)
                    ' A digit or '(' after a leading mark keeps the mark, so "×2+a" comes back
                    ' unchanged.
                    If Not IsNumeric(behindStr) AndAlso Not behindStr = "(" Then
                        subStr = str.Substring(i, str.Length - i)
                        presubStr = GetHZsubStr(subStr)
                        ' GetHZsubStr returns the term without the '×', so adding its length puts
                        ' i on the term's last character and the loop moves past it. With
                        ' "×类[a]+1" the term is "类[a]", i becomes 4, and "+1" is kept.
                        i = i + presubStr.Length
                    Else
                        restr = restr & chr
                    End If
                ElseIf i < str.Length - 1 Then '不是第一个钢筋保护层,中间
                    ' This reads the last character already kept. If nothing has been kept at this
                    ' point, Substring throws.
                    Dim behindStr As String = str.Substring(i + 1, 1)
                    Dim restrTemp As String = restr.Substring(restr.Length - 1, 1)
                    '处理形如10*10*8，当在循环过程中遇到这种问题
                    If Not IsNumeric(restrTemp) AndAlso Not restrTemp = "(" AndAlso _
                       Not IsNumeric(behindStr) AndAlso Not behindStr = "(" Then
                        chrStr = restr & "×"
                        ' When the kept text ends in a bracket, GetPresubStr returns "" and only
                        ' the term after the mark goes. "1+类[a]×类[b]+2" becomes "1+类[a]+2".
                        restrTemp = GetPresubStr(chrStr)
                        ' The term before the mark, including its leading sign, is cut from what
                        ' has been kept so far. The term after the mark is then skipped as in the
                        ' leading case.
                        restr = restr.Substring(0, restr.Length - restrTemp.Length)
                        ' Worked case: "2+ab×类c+1" has kept "2+ab" when it reaches the mark.
                        ' GetPresubStr cuts "+ab", GetHZsubStr returns "类c" so i jumps past it,
                        ' and the loop then copies "+1", leaving "2+1".
                        subStr = str.Substring(i, str.Length - i)
                        presubStr = GetHZsubStr(subStr)
                        i = i + presubStr.Length
                    Else
                        ' The mark stays whenever either neighbour is a digit or '(', so "a×3" and
                        ' "3×a" both keep it.
                        restr = restr & chr
                    End If
                ElseIf i = str.Length - 1 Then '最后一个钢筋保护层
                    ' A trailing mark only drops the term before it.
                    Dim restrTemp As String = restr.Substring(restr.Length - 1, 1)
                    '取到前一个数值
                    If Not IsNumeric(restrTemp) AndAlso Not restrTemp = "(" Then
                        ' Worked case: "3+ab×" cuts "+ab" and leaves "3". "3×" keeps the mark,
                        ' because the character before it is a digit.
                        chrStr = restr & "×"
                        presubStr = GetPresubStr(chrStr)
                        restr = restr.Substring(0, restr.Length - presubStr.Length)
                    Else
                        restr = restr & chr
                    End If
                End If
            Else '如果不是×符号则加入到返回结果中
                restr = restr & chr
            End If
        Next
    End Sub
    ''' <summary>
    ''' 找出最后一个计算式
    ''' </summary>
    ''' <param name="str">待处理计算式</param>
    ''' <returns>返回最后一个计算式</returns>
    ''' <remarks></remarks>
    Private Function GetPresubStr(str As String) As String
        ' The input is the kept text with a '×' appended. It returns the tail to cut: the term
        ' ending just before the '×', with its leading '+' or '-' when one bounds it. It returns
        ' "" when that character is a bracket or there is nothing before the '×'.
        Dim presubStr As String = ""
        'if前面没有计算式了,直接退出
        If str = "" OrElse str.Length = 1 Then
            Return presubStr
        End If
        ' The character at Length − 2 is the last kept one, just before the appended '×'. It
        ' decides which of the walks below runs.
        Dim chr As String = str.Substring(str.Length - 2, 1) '前一个字符
        '如果是+-号，表示前面的计算式结束，返回结果
        If chr = "+" Or chr = "-" Then
            ' A sign right before the mark means there is no term, so only the sign is returned
            ' and cut.
            presubStr = chr
            Return presubStr
        ElseIf chr = "类" Then
            ' A term ending in 类 reaches back over balanced brackets. It stops at an unmatched
            ' opening bracket, which is left out, or at a '+' or '-' outside brackets, which is
            ' kept.
            presubStr = presubStr & chr

            Dim chr1 As String = "" '前面一个字符赋值
            Dim rightKH As Integer = 0
            Dim leftKH As Integer = 0
            ' The walk starts at the third character from the end. The last character is the
            ' appended '×', and the one before it, 类, is already in presubStr.
            For i As Integer = 3 To str.Length
                ' Worked case: "2+[x]类×" walks back over ']', 'x' and '[' until the count is zero
                ' again, then stops at the '+'. It returns "+[x]类", which the caller cuts to leave
                ' "2".
                chr1 = str.Substring(str.Length - i, 1)
                presubStr = chr1 & presubStr
                '用于计算当截到括号到左括号时，在右括号的数量
                If chr1 = "]" Then
                    rightKH = rightKH + 1
                ElseIf chr1 = ")" Then
                    leftKH = leftKH + 1
                ElseIf chr1 = "[" Then
                    If rightKH = 0 Then
                        presubStr = presubStr.Substring(1, presubStr.Length - 1)
                        Return presubStr
                    Else
                        rightKH = rightKH - 1
                    End If
                ElseIf chr1 = "(" Then
                    If leftKH = 0 Then
                        presubStr = presubStr.Substring(1, presubStr.Length - 1)
                        Return presubStr
                    Else
                        leftKH = leftKH - 1
                    End If
                ElseIf (chr1 = "+" Or chr1 = "-") AndAlso rightKH = 0 AndAlso leftKH = 0 Then
                    Return presubStr
                End If
            Next
        ElseIf Not (chr = "(" Or chr = ")" Or chr = "[" Or chr = "]") Then
            Dim sz As String = ""
            ' This walk starts again at the character just before the '×'. Example: "2+ab×" gives
            ' "+ab".
            For i As Integer = 2 To str.Length
                sz = str.Substring(str.Length - i, 1)
                '当发现括号时退出
                If sz = "(" Or sz = ")" Or sz = "[" Or sz = "]" Then
                    Return presubStr
                End If
                If sz = "+" Or sz = "-" Then
                    presubStr = sz & presubStr
                    Return presubStr
                End If
                ' A 类 inside the term switches to the bracket-balancing walk, and that walk's
                ' result is final.
                If sz = "类" Then
                    Dim rightKH As Integer = 0
                    Dim leftKH As Integer = 0
                    ' j starts at i, so the 类 itself is added first.
                    For j As Integer = i To str.Length
                        sz = str.Substring(str.Length - j, 1)
                        presubStr = sz & presubStr
                        If sz = "]" Then
                            rightKH = rightKH + 1
                        ElseIf sz = ")" Then
                            leftKH = leftKH + 1
                        ElseIf sz = "[" Then
                            If rightKH = 0 Then
                                presubStr = presubStr.Substring(1, presubStr.Length - 1)
                                Return presubStr
                            Else
                                rightKH = rightKH - 1
                            End If
                        ElseIf sz = "(" Then
                            If leftKH = 0 Then
                                presubStr = presubStr.Substring(1, presubStr.Length - 1)
                                Return presubStr
                            Else
                                leftKH = leftKH - 1
                            End If
                        ElseIf (sz = "+" Or sz = "-") AndAlso rightKH = 0 AndAlso leftKH = 0 Then
                            Return presubStr
                        End If
                    Next
                    ' This is reached when the walk hits the start of the text without a bound, so
                    ' the whole text is returned.
                    Return presubStr
                End If
                '当上面的判断都不满足时,将当前的字符加入到计算式中
                presubStr = sz & presubStr
            Next
        Else
            '如果前面不是计算式则返回空
            Return ""
        End If
        ' The walks fall through here when they reach the start of the text. "ab类×" returns "ab类"
        ' and "ab×" returns "ab", so the caller cuts everything it has kept.
        Return presubStr
    End Function

    ''' <summary>
    ''' The input starts at a '×'. It returns the term after it, without the '×' and without the
    ''' bracket or sign that ends the term. Only a term starting with 类 or Ф is returned. Anything
    ''' else gives "", so the caller drops the '×' alone.
    ''' </summary>
    Private Function GetHZsubStr(str As String) As String
        Dim hzsubStr As String = ""
        If str = "" Or str.Length = 1 Then
            Return hzsubStr
        End If
        ' Index 1 is the character right after the '×'. A '+' or '-' there means no term follows.
        Dim chr As String = str.Substring(1, 1) '后一个字符
        '如果是+-号，表示后面的计算式结束，返回结果
        If chr = "+" Or chr = "-" Then
            Return hzsubStr
        ElseIf chr = "类" Or chr = "Ф" Then
            hzsubStr = hzsubStr & chr

            Dim chr1 As String = "" '后面一个字符赋值
            Dim rightKH As Integer = 0
            Dim leftKH As Integer = 0
            ' Brackets opened inside the term must close before an outer ']' or ')' or a top-level
            ' '+' or '-' can end it. Reaching the end of the text returns everything after the
            ' '×'.
            For i As Integer = 2 To str.Length - 1
                chr1 = str.Substring(i, 1)
                ' Worked case: "×类[a+b]+c" counts the '[', passes the '+' inside the brackets,
                ' comes back to zero at ']' and stops at the outer '+', giving "类[a+b]".
                hzsubStr = hzsubStr & chr1
                '用于计算截到右括号时，左括号的数量
                If chr1 = "[" Then
                    rightKH = rightKH + 1
                ElseIf chr1 = "(" Then
                    leftKH = leftKH + 1
                ElseIf chr1 = "]" Then
                    If rightKH = 0 Then
                        hzsubStr = hzsubStr.Substring(0, hzsubStr.Length - 1)
                        Return hzsubStr
                    Else
                        rightKH = rightKH - 1
                    End If
                ElseIf chr1 = ")" Then
                    If leftKH = 0 Then
                        hzsubStr = hzsubStr.Substring(0, hzsubStr.Length - 1)
                        Return hzsubStr
                    Else
                        leftKH = leftKH - 1
                    End If
                ElseIf (chr1 = "+" Or chr1 = "-") AndAlso rightKH = 0 AndAlso leftKH = 0 Then
                    hzsubStr = hzsubStr.Substring(0, hzsubStr.Length - 1)
                    Return hzsubStr
                End If
            Next
        Else
            '如果后面不是计算式则返回空
            Return ""
        End If
        ' This is reached when the text ends inside the term. Everything after the '×' is
        ' returned, including any bracket still open.
        Return hzsubStr
    End Function

    ''' <summary>
    ''' 判断算式中是否包括括号
    ''' </summary>
    ''' <param name="restr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IshaveKH(ByRef restr As String) As Boolean
        ' This turns every '{' and '}' into the '×' mark as a side effect and reports whether any
        ' were found. ClearZero relies on the side effect: its loop runs one more ClearL pass over
        ' the new marks, then ends because ClearL adds no braces.
        Dim pos1 As Integer = restr.IndexOf("{")
        Dim pos2 As Integer = restr.IndexOf("}")
        ' Both searches are plain ones, so a lone '{' or '}' counts too, and every brace is
        ' replaced whether or not it has a partner.
        If pos1 = -1 AndAlso pos2 = -1 Then
            Return False
        Else
            ' Both braces become the same mark, so a braced term is cut as if it had a '×' on each
            ' side.
            restr = restr.Replace("{", "×")

            restr = restr.Replace("}", "×")
            Return True
        End If
    End Function

    Private Function GetMacAddress() As String
        Dim macAddress As String = String.Empty
        Dim mc As New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration")
        For Each mo As System.Management.ManagementObject In mc.GetInstances()
            If CBool(mo("IPEnabled")) = True Then
                macAddress = CStr(mo("MacAddress"))
            End If
        Next
        Return macAddress
    End Function

End Class
