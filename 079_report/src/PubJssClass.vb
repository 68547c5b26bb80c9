' Shared helpers for the report side: emptying a fixed set of jss_ work tables, reading the single
' project row from prj_project, and composing the display names of bill items and quota items. All
' database work goes through the global g_db, whose SqlParameters list is shared, so every method
' clears it before adding its own values. The name builders share one pattern: rows from
' sys_qd_xmtz2 for a given fx_no, in orderid order, become numbered lines "(1)…", "(2)…" joined by
' CrLf. Concrete strength text has "砼强度" stripped before use, and a remark is appended last.
' PrintField is a separate holder for one printed column's layout.
Imports Func

Public Class PubJssClass

    Public Shared SgFloornum As Integer = 1000
    Public Shared ShouG As String = "手工计算"
    Public Shared sgCptClass As String = "手工"
    ''' <summary>
    ''' Both background colours start at the same RGB 215,215,255. They are Shared and writable, so
    ''' a change made anywhere is seen by every later reader.
    ''' </summary>
    Public Shared bkCol As Color = Color.FromArgb(215, 215, 255)
    Public Shared csBkCol As Color = Color.FromArgb(215, 215, 255)
    Public Shared bbKCol As Brush = Brushes.AntiqueWhite
    Public Shared IsTz As Boolean = True

    ''' <summary>
    ''' Each Delete sub in this run has no WHERE clause, so it empties its whole table. The Boolean
    ''' and the message text are handed to ExecSQLPara. The sub ends the same way whether the call
    ''' returns True or False, so callers get no result back.
    ''' </summary>
    Public Shared Sub Deletejss_gj_datas()
        Dim strsql As String
        strsql = "delete from jss_gj_datas  "
        ' Clearing the shared list keeps values left over from an earlier parameterised query from
        ' being bound to this statement.
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除构件显示清单表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_gjde_datas()
        Dim strsql As String
        strsql = "delete from jss_gjde_datas  "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除构件显示清单表失败") Then Exit Sub
    End Sub

    Public Shared Sub DeleteQdTable()
        Dim strsql As String
        strsql = "delete from jss_fbqd_data "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除清单计算式表失败") Then Exit Sub
    End Sub

    Public Shared Sub DeleteFbNameTable()
        Dim strsql As String
        strsql = "delete from jss_fbqd_fbname "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除分部名称表失败") Then Exit Sub
    End Sub

    Public Shared Sub DeleteQdDeTable()
        Dim strsql As String
        strsql = "delete from jss_fbde_datas "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除清单定额数据") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_fbjj_data()
        Dim strsql As String
        strsql = "delete from jss_fbjj_data "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除分部名称表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_cs_qd()
        Dim strsql As String
        strsql = "delete from jss_cs_qd "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除措施清单表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_cs_qdde()
        Dim strsql As String
        strsql = "delete from jss_cs_qdde "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除措施清单定额表失败") Then Exit Sub
    End Sub


    Public Shared Sub Deletejss_cs_dedata()
        Dim strsql As String
        strsql = "delete from jss_cs_dedata "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除措施清单定额表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_dorletor_fbqd_data()
        Dim strsql As String
        strsql = "delete from jss_dorletor_fbqd_data "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除工程量清单表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_dorletor_fbde_data()
        Dim strsql As String
        strsql = "delete from jss_dorletor_fbde_data "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除工程量定额表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_dorletor_csqd_data()
        Dim strsql As String
        strsql = "delete from jss_dorletor_csqd_data "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除工程量措施定额表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_dorletor_csde_data()
        Dim strsql As String
        strsql = "delete from jss_dorletor_csde_data "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除工程量措施定额表失败") Then Exit Sub
    End Sub


    Public Shared Sub Deletejss_dorletor_fbde_data_de()
        Dim strsql As String
        strsql = "delete from jss_dorletor_fbde_data_de "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除工程量措施定额表失败") Then Exit Sub
    End Sub

    Public Shared Sub Deletejss_dorletor_csde_data_de()
        Dim strsql As String
        strsql = "delete from jss_dorletor_csde_data_de "
        g_db.SqlParameters.Clear()
        If Not g_db.ExecSQLPara(strsql, True, _
                                "删除工程量措施定额表失败") Then Exit Sub
    End Sub

    ''' <summary>
    ''' Returns False when the query fails or prj_project has no rows, and leaves name unchanged in
    ''' both cases. Otherwise it copies name from the first row only. With no declared return type,
    ''' the Boolean comes back as Object.
    ''' </summary>
    Public Shared Function GetPrjName(ByRef name As String)

        Dim comprs As DataSet = Nothing

        Dim strsql As String = "select name from  prj_project "

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strsql, comprs, "查询构件类型表不成功！") Then
            Return False
        End If

        If comprs.Tables(0).Rows.Count = 0 Then
            comprs.Dispose()
            comprs = Nothing
            Return False
        End If

        name = comprs.Tables(0).Rows(0)("name")
        comprs.Dispose()
        comprs = Nothing

        Return True
    End Function

    ''' <summary>
    ''' Fills the four ByRef strings from the first project row: name, designunit, createunit and
    ''' writer. On query failure or an empty table it exits before any assignment, so the caller's
    ''' values stay unchanged.
    ''' </summary>
    Public Shared Sub GetPrj(ByRef prjname As String, ByRef sjdw As String, ByRef jsdw As String, ByRef bjr As String)

        Dim comprs As DataSet = Nothing

        Dim strsql As String = "select name ,designunit,createunit,writer from  prj_project "

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strsql, comprs, "查询构件类型表不成功！") Then
            Exit Sub
        End If

        If comprs.Tables(0).Rows.Count = 0 Then
            comprs.Dispose()
            comprs = Nothing
            Exit Sub
        End If

        prjname = comprs.Tables(0).Rows(0)("name")
        sjdw = comprs.Tables(0).Rows(0)("designunit")
        jsdw = comprs.Tables(0).Rows(0)("createunit")
        bjr = comprs.Tables(0).Rows(0)("writer")
        comprs.Dispose()
        comprs = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as GetPrjName, but it reads the mode column into an Integer.
    ''' </summary>
    Public Shared Function GetMode(ByRef mode As Integer)

        Dim comprs As DataSet = Nothing

        Dim strsql As String = "select mode from  prj_project "

        g_db.SqlParameters.Clear()
        If Not g_db.QueryInterfacePara(strsql, comprs, "查询构件类型表不成功！") Then
            Return False
        End If

        If comprs.Tables(0).Rows.Count = 0 Then
            comprs.Dispose()
            comprs = Nothing
            Return False
        End If

        mode = comprs.Tables(0).Rows(0)("mode")
        comprs.Dispose()
        comprs = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Thin pass-through so report code can call the formatter through this class.
    ''' </summary>
    Public Shared Function CTDbl(ByVal value As Double) As String
        CTDbl = ComponentMath.CTDbl(value)
    End Function

    ''' <summary>
    ''' Builds the numbered feature list for one bill number into tzStr. Example rows
    ''' ("材料","C30",islook True), ("部位","",True), ("","说明",False) give "(1)材料:C30" + CrLf + "(2)说明".
    ''' The blank-content row is skipped and does not use up a number.
    ''' </summary>
    Public Shared Sub GetOnlyTz(ByVal qd_no As String, ByRef tzStr As String, ByVal value As String, ByVal remark As String)
        tzStr = ""
        ' A null bill number yields an empty tzStr without touching the database. tzStr was
        ' already reset on the line above, so a failed query also leaves it "".
        If qd_no Is Nothing Then
            Exit Sub
        End If
        Dim bh As String = ""
        Dim na As String = ""
        Dim ds As DataSet = Nothing
        Dim strsql As String = " select tz_na,tz_nr,islook from sys_qd_xmtz2 where fx_no=? order by orderid  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        If Not g_db.QueryInterfacePara(strsql, ds, "工程量清单表的清单号出错") Then Return

        Dim varStr As String
        Dim orders As Integer = 1

        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Rows with a NULL name or content are skipped, as are rows whose content is only
            ' blanks. Skipping happens before orders is incremented, which keeps the numbering
            ' gap-free.
            If IsDBNull(ds.Tables(0).Rows(i)(0)) Or IsDBNull(ds.Tables(0).Rows(i)(1)) Then Continue For
            If CStr(ds.Tables(0).Rows(i)(1)).Trim.Length = 0 Then Continue For
            na = CStr(ds.Tables(0).Rows(i)(0))
            varStr = CStr(ds.Tables(0).Rows(i)(1))
            ' For the concrete-strength feature, a non-blank caller value replaces the stored
            ' content.
            If na = "混凝土强度等级" And Not Trim(value) = "" Then
                varStr = value
            End If

            ''是否显示特征值
            If CBool(ds.Tables(0).Rows(i)("islook")) Then
                If CStr(ds.Tables(0).Rows(i)(0)).Trim.Length = 0 Then
                    ' The first numbered line starts tzStr fresh and later ones are prefixed with
                    ' CrLf, so the text never begins with a line break.
                    If orders = 1 Then
                        tzStr = "(" & CStr(orders) & ")" & varStr

                    Else
                        tzStr = tzStr + vbCrLf + "(" & CStr(orders) & ")" & varStr

                    End If
                Else
                    If orders = 1 Then
                        tzStr = "(" & CStr(orders) & ")" & na & ":" & varStr

                    Else
                        tzStr = tzStr + vbCrLf + "(" & CStr(orders) & ")" & na & ":" & varStr

                    End If
                End If
            Else
                If orders = 1 Then
                    tzStr = "(" & CStr(orders) & ")" & varStr

                Else
                    tzStr = tzStr + vbCrLf + "(" & CStr(orders) & ")" & varStr

                End If
            End If
            orders += 1

        Next
        ' The remark follows the last feature after three spaces, on the same line.
        If remark <> "" Then
            tzStr = tzStr & "   " & remark
        Else
            tzStr = tzStr
        End If

        ds.Dispose()
        ds = Nothing
    End Sub
    ''' <summary>
    ''' Rewrites qdname as: name, CrLf, optional concrete strength, the feature list, then the
    ''' remark. Example: qdname "柱", TQD "砼强度C30", countitem containing "体积", features "(1)材料:C30"
    ''' gives "柱" + CrLf + "C30(1)材料:C30". The feature list is built only when bn is true.
    ''' </summary>
    Public Shared Sub GetTz(ByVal qd_no As String, ByVal result As DataResluts, ByRef qdname As String, ByRef TQD As String, ByVal remark As String, ByVal bn As Boolean, ByVal addfloorcol As Collection)
        Dim tzStr As String = ""
        Dim na As String = ""
        Dim bh As String = ""
        If bn Then
            Dim ds As DataSet = Nothing
            Dim strsql As String = " select tz_na,tz_nr,islook from sys_qd_xmtz2 where fx_no=? order by orderid  "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qd_no)
            ' On query failure it returns before qdname is touched.
            If Not g_db.QueryInterfacePara(strsql, ds, "工程量清单表的清单号出错") Then Return

            Dim varStr As String
            Dim orders As Integer = 1

            For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                If IsDBNull(ds.Tables(0).Rows(i)(0)) Or IsDBNull(ds.Tables(0).Rows(i)(1)) Then Continue For
                If CStr(ds.Tables(0).Rows(i)(1)).Trim.Length = 0 Then Continue For
                na = CStr(ds.Tables(0).Rows(i)(0))
                varStr = CStr(ds.Tables(0).Rows(i)(1))
                ' Here the strength text comes from TQD with "砼强度" removed, not from a separate
                ' value as in GetOnlyTz.
                If na = "混凝土强度等级" And Not Trim(TQD) = "" Then
                    varStr = TQD.Replace("砼强度", "")
                End If

                ''是否显示特征值
                If CBool(ds.Tables(0).Rows(i)("islook")) Then
                    If CStr(ds.Tables(0).Rows(i)(0)).Trim.Length = 0 Then
                        If orders = 1 Then
                            tzStr = "(" & CStr(orders) & ")" & varStr

                        Else
                            tzStr = tzStr + vbCrLf + "(" & CStr(orders) & ")" & varStr

                        End If
                    Else
                        If orders = 1 Then
                            tzStr = "(" & CStr(orders) & ")" & na & ":" & varStr

                        Else
                            tzStr = tzStr + vbCrLf + "(" & CStr(orders) & ")" & na & ":" & varStr

                        End If
                    End If
                Else
                    If orders = 1 Then
                        tzStr = "(" & CStr(orders) & ")" & varStr

                    Else
                        tzStr = tzStr + vbCrLf + "(" & CStr(orders) & ")" & varStr

                    End If
                End If
                orders += 1
            Next
            ds.Dispose()
            ds = Nothing
        End If
        ' The strength is placed on the name line only for items whose countitem contains "体积".
        ' Otherwise an empty string is passed, which still adds the CrLf.
        If result.countitem.Contains("体积") Then
            GetQDNameAddTQD(qdname, TQD)

        Else
            GetQDNameAddTQD(qdname, "")
        End If

        If tzStr <> "" Then
            qdname = qdname & tzStr
        End If

        If remark <> "" Then
            qdname = qdname & "   " & remark
        Else
            qdname = qdname
        End If
    End Sub
    ''' <summary>
    ''' Strips the floor text stored in addfloorcol under the key "parent_id,fid" from the item's
    ''' remark. Example: remark "梁,2F" with "2F" stored under "5,12" becomes "梁,". Its trailing
    ''' comma is then dropped, giving "梁". Replace removes every occurrence, and at most one
    ''' trailing comma is trimmed.
    ''' </summary>
    Public Shared Function GetReMark(ByVal result As DataResluts, ByVal addfloorcol As Collection) As String
        Dim remark As String
        remark = result.remark
        If remark <> "" Then
            Dim ctrlkey As String = result.parent_id.ToString + "," + result.fid.ToString
            If addfloorcol.Contains(ctrlkey) Then
                Dim floorval As String = addfloorcol(ctrlkey)
                remark = remark.Replace(floorval, "")
                ' A remark of length 1, such as a lone ",", is returned as is.
                If remark.Length > 1 Then
                    If remark.Substring(remark.Length - 1, 1) = "," Then
                        remark = remark.Substring(0, remark.Length - 1)
                    End If
                End If
            End If
            Return remark
        Else
            Return remark
        End If
    End Function
    ''' <summary>
    ''' Returns the raw feature rows (tz_na, tz_nr, islook) for callers that format them themselves.
    ''' It uses the same query as GetOnlyTz and GetTz.
    ''' </summary>
    Public Shared Sub GetTzDs(ByVal qd_no As String, ByRef ds As DataSet)

        Dim strsql As String = " select tz_na,tz_nr,islook from sys_qd_xmtz2 where fx_no=? order by orderid  "
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qd_no)
        If Not g_db.QueryInterfacePara(strsql, ds, "工程量清单表的清单号出错") Then Return
    End Sub
    ''' <summary>
    ''' Appends the floor-cleaned remark after one space, but only when the original remark is
    ''' non-blank. If cleaning empties it, dename still gains the trailing space.
    ''' </summary>
    Public Shared Sub GetDeNamedqmode(ByRef dename As String, ByVal result As DataResluts, ByVal addfloorcol As Collection)
        Dim remark As String
        remark = result.remark
        If remark IsNot Nothing Then
            If Trim(remark) <> "" Then
                remark = GetReMark(result, addfloorcol)
                dename = dename & " " & remark
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends the given remark after one space when it is non-blank. No floor text is removed in
    ''' this overload.
    ''' </summary>
    Public Shared Sub GetDeNamedqmode(ByRef dename As String, ByVal remark As String, Optional ByVal addfloorcol As Collection = Nothing)
        If remark IsNot Nothing Then
            If Trim(remark) <> "" Then
                dename = dename & " " & remark
            End If
        End If

    End Sub

    ''' <summary>
    ''' Quota-mode naming: the strength text (minus "砼强度") is appended with no separator, and only
    ''' for "体积" items. The remark is then appended after a space whatever the countitem.
    ''' </summary>
    Public Shared Sub GetDeNameDemode(ByRef dename As String, ByVal result As DataResluts)
        If result.TQD IsNot Nothing Then
            If result.TQD <> "" Then
                If result.countitem.Contains("体积") Then
                    dename = dename & result.TQD.Replace("砼强度", "")
                End If
            End If
        End If
        If result.remark IsNot Nothing Then
            If Trim(result.remark) <> "" Then
                dename = dename & " " & result.remark
            End If
        End If


    End Sub
    ''获取清单名称（借用自定义）
    Public Shared Sub GetsgQdName(ByRef qdname As String, ByVal TQD As String, ByVal remark As String)
        ' Unlike GetQDNameAddTQD, the strength is appended directly with no line break, and the
        ' remark follows two spaces.
        If TQD IsNot Nothing Then
            If Trim(TQD) <> "" Then
                qdname = qdname & TQD.Replace("砼强度", "")

            Else
                qdname = qdname
            End If
        Else
            qdname = qdname
        End If

        If remark IsNot Nothing Then
            If Trim(remark) <> "" Then
                qdname = qdname & "  " & remark

            Else
                qdname = qdname
            End If
        Else
            qdname = qdname
        End If

    End Sub
    '根据定额库计算规则，将特征填入清单名称中
    Public Shared Sub GetQDNameAddTQD(ByRef qdname As String, ByVal TQD As String)


        ' Every branch appends CrLf, so qdname always ends with a line break even when TQD is
        ' Nothing or blank. GetTz relies on this to put the features on a new line.
        If TQD IsNot Nothing Then
            If Trim(TQD) <> "" Then
                qdname = qdname + vbCrLf + TQD.Replace("砼强度", "")

            Else
                qdname = qdname + vbCrLf

            End If
        Else
            qdname = qdname + vbCrLf

        End If

    End Sub
    ''' <summary>
    ''' Left-pads every run of digits in str with Strvalue until the run is at least Constlen long.
    ''' Example: "A1B23" with 3 and "0" becomes "A001B023". Runs already that long are left alone,
    ''' and a Nothing input gives Nothing.
    ''' </summary>
    Public Shared Function SetStrValue(ByVal str As String, ByVal Constlen As Integer, ByVal Strvalue As String) As String
        If str Is Nothing Then
            Return Nothing
        End If
        Dim strint As Integer = 0
        Dim NumFlag As Boolean = False
        Dim leftPtr As Integer = 0, rightPtr As Integer, numStart As Integer = -1
        rightPtr = -1
        ' The loop runs to str.Length inclusive, so the position past the end acts as a non-digit.
        ' That lets a digit run at the very end be padded too.
        While leftPtr <= str.Length
            If leftPtr <> str.Length AndAlso Char.IsDigit(str(leftPtr)) Then
                NumFlag = True
                strint = strint + 1
                If numStart = -1 Then numStart = leftPtr
                rightPtr = -1
            Else
                If rightPtr = -1 Then rightPtr = leftPtr
                If NumFlag Then
                    ' rightPtr holds the first non-digit after the run, so the run spans numStart
                    ' to rightPtr-1.
                    Dim strValueTemp As String = str.Substring(numStart, rightPtr - numStart)
                    While strValueTemp.Length < Constlen
                        strValueTemp = Strvalue + strValueTemp
                    End While
                    str = str.Remove(numStart, rightPtr - numStart)
                    str = str.Insert(numStart, strValueTemp)
                    ' Moving leftPtr to the last inserted character keeps the scan from re-reading
                    ' the padding, which may itself be digits, as a new run.
                    leftPtr = numStart + strValueTemp.Length - 1
                End If
                NumFlag = False
                strint = 0
                numStart = -1
            End If
            leftPtr = leftPtr + 1
        End While

        Return str
    End Function

    '根据体征值获取特征描述和特征值
    Public Shared Sub GetTZValue(ByVal tqd As String, ByRef Col As Collection)
        ' Adds two entries keyed "砼强度" and "混凝土种类". The first holds tqd with "砼强度" removed, or ""
        ' when tqd lacks that text; the second is always "". Col must not already hold either key,
        ' because VB Collection.Add rejects a duplicate key.
        If tqd.Contains("砼强度") Then
            Dim strtqd As String
            strtqd = tqd.Replace("砼强度", "")
            Col.Add(strtqd, "砼强度")
            Col.Add("", "混凝土种类")
        Else
            Col.Add("", "砼强度")
            Col.Add("", "混凝土种类")
        End If
    End Sub

    Public Shared Sub ReadPrjParam(ByVal elementid As Integer, ByRef Col As Collection)
        ' Seeds two empty entries keyed "土壤类别" and "挖土机械". As with GetTZValue, the collection must
        ' not already contain these keys.
        Col.Add("", "土壤类别")
        Col.Add("", "挖土机械")
    End Sub
End Class
''' <summary>
''' Layout settings for one printed column. It defaults to near horizontal and centred vertical
''' alignment, a width of 100 and no wrapping.
''' </summary>
Public Class PrintField

    Public Alignment As StringAlignment = StringAlignment.Near
    Public LineAlignment As StringAlignment = StringAlignment.Center
    Public width As Single = 100.0F
    Public title As String
    Public AutoWrap As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it reads 0 until the printing code sets it.
    ''' </summary>
    Public actualHeight As Single
End Class
