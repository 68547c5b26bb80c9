' Runs the single-element quantity calculation for the current Revit selection and fills the
' result window with what it produces. Execute resolves the selected element and decides whether a
' fresh calculation is needed. If so, it unjoins the element's geometry in its own transaction,
' runs CalcClass.CalcSingleCPT and stores the three result sets in shared globals.
' AddSingleCalcData then reads those globals back through three loaders, one per grid, which turn
' each count record into a row using database lookups. Each loader then calls a formula helper
' that folds stored base-setting values into the rows. Every query goes through the shared
' g_db.SqlParameters list, which is cleared and refilled in placeholder order before each call.
Imports System.Data
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection

Imports BaseControlLib
Imports CptLib
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports ElevationLib
Imports GraphicsMathLib
Imports LockClass
Imports SqlDB
Imports SqlDbOperating
Imports RevitLib

Imports Microsoft.VisualBasic.CompilerServices
Imports Autodesk.Revit.DB.Architecture

''' <summary>
''' External event handler, so Revit calls Execute in a context where the document may be read and
''' changed; the instance keeps the window that every loader writes into.
''' </summary>
Public Class UpdateCalcResult
    Implements IExternalEventHandler
    ''' <summary>
    ''' Set once by the constructor; the private loaders also take the window as a parameter of the
    ''' same name, which hides this field inside them.
    ''' </summary>
    Dim m_SngCalc As WPFSingleCalcResult
    Public Sub New(calcForm As WPFSingleCalcResult)
        m_SngCalc = calcForm
    End Sub

    ''' <summary>
    ''' 获取工程属性中的层间标高参数
    ''' </summary>
    Shared Sub GetLTTJParam(ByRef LTTJParam As Collection)
        LTTJParam = New Collection
        Dim LTDJCStr As String = GerPrjProperVales(m_doc, g_str_ShapingHeight)
        Dim LTDJHStr As String = GerPrjProperVales(m_doc, g_str_BearingBeamHeight)
        Dim JBDJStr As String = GerPrjProperVales(m_doc, g_str_WalkSillHeight)
        Dim JBDJCStr As String = GerPrjProperVales(m_doc, g_str_LintelHeight)

        Dim LTDJCValue As Double = 0
        Dim LTDJHValue As Double = 0
        Dim JBDJValue As Double = 0
        Dim JBDJCValue As Double = 0

        ' Only numeric text is converted; a missing or non-numeric property leaves the slot at 0
        ' rather than failing. For example "3.6" becomes 3.6 and "abc" stays 0.
        If Not LTDJCStr Is Nothing AndAlso IsNumeric(LTDJCStr) Then LTDJCValue = LTDJCStr
        If Not LTDJHStr Is Nothing AndAlso IsNumeric(LTDJHStr) Then LTDJHValue = LTDJHStr
        If Not JBDJStr Is Nothing AndAlso IsNumeric(JBDJStr) Then JBDJValue = JBDJStr
        If Not JBDJCStr Is Nothing AndAlso IsNumeric(JBDJCStr) Then JBDJCValue = JBDJCStr


        ' The order of these four Add calls fixes the positions callers depend on; reordering them
        ' silently swaps the meaning of the values.
        LTTJParam.Add(LTDJCValue)
        LTTJParam.Add(LTDJHValue)
        LTTJParam.Add(JBDJValue)
        LTTJParam.Add(JBDJCValue)
    End Sub

    ''' <summary>
    ''' Reads a project-level property by name from the first element whose type matches
    ''' g_CLS_CptObject. It returns an empty string when there is no such element or no property
    ''' matches, and the first matching property wins.
    ''' </summary>
    Shared Function GerPrjProperVales(doc As Document, name As String) As String
        Dim eleslist As List(Of Element)
        eleslist = GetRevitElementClass.GetElementType(doc, g_CLS_CptObject)
        If eleslist.Count = 0 Then
            Return ""
        End If
        Dim strValue As String = ""
        Dim proplist As New List(Of PropertyData)
        ' Only the first element of the list is inspected, even when the document holds several.
        proplist = RevitDBOClass.GetProperties(eleslist(0))
        If proplist.Count > 0 Then
            For Each prop As PropertyData In proplist
                If prop.propertyName = name Then
                    strValue = prop.propertyValue
                    Return strValue
                End If
            Next
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Sets tab, button and column visibility from isCaptionCalc, then loads each of the three
    ''' shared result sets. A set with items goes through its loader, an empty but existing set only
    ''' blanks its label, and a set that is Nothing leaves that part of the window untouched.
    ''' </summary>
    Private Sub AddSingleCalcData(m_SngCalc As WPFSingleCalcResult)
        If isCaptionCalc = True Then
            m_SngCalc.tabQDDE.Visibility = System.Windows.Visibility.Collapsed
            m_SngCalc.tabZDYDE.Visibility = System.Windows.Visibility.Collapsed

            m_SngCalc.btnShowCalcRule.Visibility = System.Windows.Visibility.Collapsed
            m_SngCalc.btnCheck.Visibility = System.Windows.Visibility.Collapsed
            m_SngCalc.tabZDYQD.Header = "子目清单"
            ' Columns are hidden by index, so columns 2 and 3 of grdJG1QD must keep their place in
            ' the grid layout for this toggle to hide the right ones.
            Dim columnccgsmc As System.Windows.Forms.DataGridViewColumn = m_SngCalc.grdJG1QD.Columns(2)
            columnccgsmc.Visible = False
            Dim columnqdms As System.Windows.Forms.DataGridViewColumn = m_SngCalc.grdJG1QD.Columns(3)
            columnqdms.Visible = False
        Else
            m_SngCalc.tabQDDE.Visibility = System.Windows.Visibility.Visible
            m_SngCalc.tabZDYDE.Visibility = System.Windows.Visibility.Visible

            m_SngCalc.btnShowCalcRule.Visibility = System.Windows.Visibility.Visible
            m_SngCalc.btnCheck.Visibility = System.Windows.Visibility.Visible
            m_SngCalc.tabZDYQD.Header = "自定义清单定额"
            Dim columnccgsmc As System.Windows.Forms.DataGridViewColumn = m_SngCalc.grdJG1QD.Columns(2)
            columnccgsmc.Visible = True
            Dim columnqdms As System.Windows.Forms.DataGridViewColumn = m_SngCalc.grdJG1QD.Columns(3)
            columnqdms.Visible = True
        End If
        ' The two branches only differ on Count, so a set that is Nothing is skipped entirely,
        ' including the label reset.
        If Not SingleCalcQDDEResult Is Nothing AndAlso SingleCalcQDDEResult.Count > 0 Then
            LoadQDDECalcResult(m_SngCalc)
        ElseIf Not SingleCalcQDDEResult Is Nothing Then
            m_SngCalc.lblComponentNameQD.Content = ""
        End If
        If Not SingleCalcZDYResult Is Nothing AndAlso SingleCalcZDYResult.Count > 0 Then
            LoadZDYCalcResult(m_SngCalc)
        ElseIf Not SingleCalcZDYResult Is Nothing Then
            m_SngCalc.lblComonentNameItem.Content = ""

        End If

        If Not SingleCalcZDYQDResult Is Nothing AndAlso SingleCalcZDYQDResult.Count > 0 Then
            LoadZDYQDCalcResult(m_SngCalc)
        ElseIf Not SingleCalcZDYQDResult Is Nothing Then
            m_SngCalc.lblComonentNameItemQD.Content = ""
        End If
    End Sub

    ''' <summary>
    ''' Walks three nested levels: result set, then one collection per component, then collections
    ''' of CountRecClass records. Each record is looked up in COMPONENTS by pid, turned into a
    ''' SingleGJZDYCount, and given its calculation rule. Records with a result above zero go into
    ''' grdJG1 and grdJG1Rule, and the base-setting formulas are folded in at the end.
    ''' </summary>
    Private Sub LoadZDYCalcResult(m_SngCalc As WPFSingleCalcResult)
        If SingleCalcZDYResult Is Nothing Then Return
        If SingleCalcZDYResult.Count = 0 Then Return

        ' Rows are cleared first so a repeated load replaces the grid instead of appending to it.
        m_SngCalc.grdJG1.Rows.Clear()
        m_SngCalc.lblComonentNameItem.Content = ""
        'ZdyCountRecord
        Dim countrec As CountRecClass
        Dim ArrResult As New ArrayList
        Dim singleZdyColumn As Collection = Nothing    '获取的是一个构件中显示的信息
        Dim sngCount As New SingleGJZDYCount

        For Each singleZdyColumn In SingleCalcZDYResult '主要是将符合条件的结果全部添加到结果集中
            Dim ModelOrQD As Collection = Nothing
            For Each ModelOrQD In singleZdyColumn
                For Each countrec In ModelOrQD
                    If Not IsDBNull(countrec.name) AndAlso countrec.name.Length > 0 Then
                        ' The label is overwritten for every record that carries a name, so it
                        ' ends up describing the last named record in the walk.
                        m_SngCalc.lblComonentNameItem.Content = "计算：" + countrec.name + "中的工程量" + IIf(isCaptionCalc, countrec.Caption, countrec.cptClass)
                    End If
                    Dim DS As DataSet = Nothing
                    Dim STR As String = "select * from [dbo].[COMPONENTS] com where Id=@ID"
                    ' g_db.SqlParameters is shared by every query in this class; clearing it first
                    ' stops values from an earlier query from being sent with this one.
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(countrec.pid)
                    If g_db.QueryInterfacePara(STR, DS, "") Then
                        ' A pid with no COMPONENTS row drops that record and moves on to the next
                        ' one in the same inner collection.
                        If DS.Tables(0).Rows.Count = 0 Then Continue For
                        ' A fresh object per record is needed because ArrayList keeps references;
                        ' reusing one instance would make every entry show the last record's
                        ' values.
                        sngCount = New SingleGJZDYCount
                        sngCount.fid = countrec.fid
                        ' Each column is copied only when it holds a value, so a database null
                        ' leaves the matching field at its default.
                        If Not DS.Tables(0).Rows(0)("Id") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("Id")) Then
                            sngCount.id = DS.Tables(0).Rows(0)("Id")
                        End If
                        If Not DS.Tables(0).Rows(0)("Properti") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("Properti")) Then
                            sngCount.propert = DS.Tables(0).Rows(0)("Properti")
                        End If
                        If Not DS.Tables(0).Rows(0)("CountItem") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("CountItem")) Then
                            sngCount.countitem = DS.Tables(0).Rows(0)("CountItem")
                        End If
                        If Not DS.Tables(0).Rows(0)("QD_No") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("QD_No")) Then
                            sngCount.qd_no = DS.Tables(0).Rows(0)("QD_No")
                        End If
                        If Not DS.Tables(0).Rows(0)("QD_Na") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("QD_Na")) Then
                            ' The name is joined with the record's remark and then every comma is
                            ' removed. For example "A,B" plus remark "r" gives "A,B:r", which
                            ' becomes "AB:r".
                            sngCount.qd_na = DS.Tables(0).Rows(0)("QD_Na") & ":" & countrec.remark
                            Dim input_str As String = sngCount.qd_na
                            Dim str_collect As String = ""
                            If Not input_str Is Nothing AndAlso input_str.Length > 0 Then
                                Dim arr As String() = input_str.Split(",")
                                For Each str_Temp As String In arr
                                    str_collect = str_collect & str_Temp
                                Next
                                sngCount.qd_na = str_collect
                            End If
                        End If
                        If Not DS.Tables(0).Rows(0)("DW") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("DW")) Then
                            sngCount.dw = DS.Tables(0).Rows(0)("DW")
                        End If
                        DS = Nothing
                        '查询计算规则
                        STR = "select * from COMPONENTSQDDE CD where CD.QD_No = @QDNO and CD.CountItem = @CountItem"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(countrec.cptClass)
                        g_db.SqlParameters.Add(sngCount.countitem)
                        If g_db.QueryInterfacePara(STR, DS, "") AndAlso DS.Tables(0).Rows.Count <> 0 Then
                            If Not DS.Tables(0).Rows(0)("CalcRule") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("CalcRule")) Then
                                sngCount.calcRule = DS.Tables(0).Rows(0)("CalcRule")
                            End If
                        End If
                        sngCount.formula = countrec.formula
                        ' Stored through ComponentMath.CTDbl because the zero filter below
                        ' compares this field as a Double.
                        sngCount.result = ComponentMath.CTDbl(countrec.result)
                        ArrResult.Add(sngCount)
                    End If
                Next
            Next
        Next
        '将符合条件的结果大于0的添加到表中吧
        If ArrResult.Count > 0 Then
            ' IsResultMorethanZero takes a collection and reads its first item, so one collection
            ' is reused and refilled with a single record for each test.
            Dim SNG As Collection = New Collection
            For i = 0 To ArrResult.Count - 1
                SNG.Clear()
                SNG.Add(ArrResult(i))
                If IsResultMorethanZero(SNG) Then
                    ' Cell order is fid, id, count item, number, name, unit, formula, result.
                    ' AddZDYJDSZFormula reads cells 0, 1, 6 and 7 by index, so this order must not
                    ' change.
                    m_SngCalc.grdJG1.Rows.Add(
        DirectCast(ArrResult(i), SingleGJZDYCount).fid,
        DirectCast(ArrResult(i), SingleGJZDYCount).id,
        DirectCast(ArrResult(i), SingleGJZDYCount).countitem,
        DirectCast(ArrResult(i), SingleGJZDYCount).qd_no,
        DirectCast(ArrResult(i), SingleGJZDYCount).qd_na,
        DirectCast(ArrResult(i), SingleGJZDYCount).dw,
        DirectCast(ArrResult(i), SingleGJZDYCount).formula,
        DirectCast(ArrResult(i), SingleGJZDYCount).result)
                    ' The rule grid gets a row only when the main grid does, keeping row i of both
                    ' grids about the same record.
                    m_SngCalc.grdJG1Rule.Rows.Add(
        DirectCast(ArrResult(i), SingleGJZDYCount).countitem,
        DirectCast(ArrResult(i), SingleGJZDYCount).calcRule)
                End If
            Next
            ' The window receives the full list, including records at or below zero that were not
            ' shown. When nothing was collected the previous list is left in place.
            m_SngCalc.ZDYArrResult = ArrResult
        End If
        ' Called even when no rows were added; in that case it only refreshes the formula boxes
        ' for the current row, if there is one.
        AddZDYJDSZFormula(m_SngCalc)

    End Sub
    ''' <summary>
    ''' Follows the same steps as LoadZDYCalcResult, but reads the COMPONENTSQD table and writes to
    ''' grdJG1QD, grdJG1QDRule and ZDYQDArrResult. The rule lookup still uses COMPONENTSQDDE, so a
    ''' change to one of these two loaders usually has to be made to the other as well.
    ''' </summary>
    Private Sub LoadZDYQDCalcResult(m_SngCalc As WPFSingleCalcResult)
        If SingleCalcZDYQDResult Is Nothing Then Return
        If SingleCalcZDYQDResult.Count = 0 Then Return
        m_SngCalc.grdJG1QD.Rows.Clear()
        m_SngCalc.lblComonentNameItemQD.Content = ""
        'ZdyCountRecord
        Dim countrec As CountRecClass
        Dim ArrResult As New ArrayList
        Dim singleZdyColumn As Collection = Nothing    '获取的是一个构件中显示的信息
        Dim sngCount As New SingleGJZDYCount

        For Each singleZdyColumn In SingleCalcZDYQDResult '主要是将符合条件的结果全部添加到结果集中
            Dim ModelOrQD As Collection = Nothing
            For Each ModelOrQD In singleZdyColumn
                For Each countrec In ModelOrQD
                    If Not IsDBNull(countrec.name) AndAlso countrec.name.Length > 0 Then
                        m_SngCalc.lblComonentNameItemQD.Content = "计算：" + countrec.name + "中的工程量" + IIf(isCaptionCalc, countrec.Caption, countrec.cptClass)
                    End If
                    Dim DS As DataSet = Nothing
                    ' Only the source table differs from the other custom loader; the fields
                    ' copied and the null handling are the same.
                    Dim STR As String = "select * from [dbo].[COMPONENTSQD] com where Id=@ID"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(countrec.pid)
                    If g_db.QueryInterfacePara(STR, DS, "") Then
                        ' An unknown pid skips this record only, not the rest of its collection.
                        If DS.Tables(0).Rows.Count = 0 Then Continue For
                        sngCount = New SingleGJZDYCount
                        sngCount.fid = countrec.fid
                        If Not DS.Tables(0).Rows(0)("Id") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("Id")) Then
                            sngCount.id = DS.Tables(0).Rows(0)("Id")
                        End If
                        If Not DS.Tables(0).Rows(0)("Properti") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("Properti")) Then
                            sngCount.propert = DS.Tables(0).Rows(0)("Properti")
                        End If
                        If Not DS.Tables(0).Rows(0)("CountItem") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("CountItem")) Then
                            sngCount.countitem = DS.Tables(0).Rows(0)("CountItem")
                        End If
                        If Not DS.Tables(0).Rows(0)("QD_No") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("QD_No")) Then
                            sngCount.qd_no = DS.Tables(0).Rows(0)("QD_No")
                        End If
                        If Not DS.Tables(0).Rows(0)("QD_Na") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("QD_Na")) Then
                            ' Same comma stripping as the other loaders, for example "A,B" with
                            ' remark "r" gives "AB:r".
                            sngCount.qd_na = DS.Tables(0).Rows(0)("QD_Na") & ":" & countrec.remark
                            Dim input_str As String = sngCount.qd_na
                            Dim str_collect As String = ""
                            If Not input_str Is Nothing AndAlso input_str.Length > 0 Then
                                Dim arr As String() = input_str.Split(",")
                                For Each str_Temp As String In arr
                                    str_collect = str_collect & str_Temp
                                Next
                                sngCount.qd_na = str_collect
                            End If
                        End If
                        If Not DS.Tables(0).Rows(0)("DW") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("DW")) Then
                            sngCount.dw = DS.Tables(0).Rows(0)("DW")
                        End If
                        DS = Nothing
                        '查询计算规则
                        STR = "select * FROM  COMPONENTSQDDE CD where CD.QD_No=@QDNO and CD.CountItem=@CountItem"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(countrec.cptClass)
                        g_db.SqlParameters.Add(sngCount.countitem)
                        If g_db.QueryInterfacePara(STR, DS, "") AndAlso DS.Tables(0).Rows.Count <> 0 Then
                            If Not DS.Tables(0).Rows(0)("CalcRule") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("CalcRule")) Then
                                sngCount.calcRule = DS.Tables(0).Rows(0)("CalcRule")
                            End If
                        End If
                        sngCount.formula = countrec.formula
                        sngCount.result = ComponentMath.CTDbl(countrec.result)
                        ArrResult.Add(sngCount)
                    End If
                Next
            Next
        Next
        '将符合条件的结果大于0的添加到表中吧
        If ArrResult.Count > 0 Then
            Dim SNG As Collection = New Collection
            For i = 0 To ArrResult.Count - 1
                SNG.Clear()
                SNG.Add(ArrResult(i))
                If IsResultMorethanZero(SNG) Then
                    ' Same eight-cell order as grdJG1, because AddZDYJDSZFormulaQD reads cells 0,
                    ' 1, 6 and 7 by index.
                    m_SngCalc.grdJG1QD.Rows.Add(
        DirectCast(ArrResult(i), SingleGJZDYCount).fid,
        DirectCast(ArrResult(i), SingleGJZDYCount).id,
        DirectCast(ArrResult(i), SingleGJZDYCount).countitem,
        DirectCast(ArrResult(i), SingleGJZDYCount).qd_no,
        DirectCast(ArrResult(i), SingleGJZDYCount).qd_na,
        DirectCast(ArrResult(i), SingleGJZDYCount).dw,
        DirectCast(ArrResult(i), SingleGJZDYCount).formula,
        DirectCast(ArrResult(i), SingleGJZDYCount).result)
                    m_SngCalc.grdJG1QDRule.Rows.Add(
        DirectCast(ArrResult(i), SingleGJZDYCount).countitem,
        DirectCast(ArrResult(i), SingleGJZDYCount).calcRule)
                End If
            Next
            ' Stores the unfiltered list, so the window can hold records that have no visible row.
            m_SngCalc.ZDYQDArrResult = ArrResult
        End If
        AddZDYJDSZFormulaQD(m_SngCalc)
    End Sub


    ''' <summary>
    ''' For each grdJG1 row, looks up ComponentsJCSZ by the row's fid and id from cells 0 and 1.
    ''' When a match exists, the first query column is appended to the formula in cell 6 and the
    ''' second query column is added to the result in cell 7. Afterwards the current row's stored
    ''' pair is shown in the two rich text boxes.
    ''' </summary>
    Private Sub AddZDYJDSZFormula(m_SngCalc As WPFSingleCalcResult)
        If m_SngCalc.grdJG1.RowCount > 0 Then
            For i As Integer = 0 To m_SngCalc.grdJG1.RowCount - 1 '获取自定义的基础设置公式
                ' The cell values are converted implicitly to Integer, so these cells must hold
                ' numeric fid and id values.
                Dim fid As Integer = m_SngCalc.grdJG1.Rows(i).Cells(0).Value
                Dim id As Integer = m_SngCalc.grdJG1.Rows(i).Cells(1).Value
                Dim Str As String = ""
                Dim ds As DataSet = Nothing
                Str = "select CtrId,CalculationFormula from ComponentsJCSZ Where FID = @FID AND ID = @ID"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(fid)
                g_db.SqlParameters.Add(id)
                g_db.QueryInterfacePara(Str, ds, "")
                If Not ds Is Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    ' Two paths are taken. A row that already has formula text gets the stored
                    ' text attached with its sign flipped, while a row with empty formula text
                    ' gets a labelled remainder.
                    If Not m_SngCalc.grdJG1.Rows(i).Cells(6).Value Is Nothing AndAlso CStr(m_SngCalc.grdJG1.Rows(i).Cells(6).Value).Length > 0 Then
                        If Not ds.Tables(0).Rows(0)(0) Is Nothing AndAlso ds.Tables(0).Rows(0)(0).ToString.Length > 0 Then
                            ' The leading sign of the stored text is flipped when it is appended.
                            ' For example, formula "2*3" with stored "-1.5" becomes "2*3+1.5", and
                            ' with stored "0.4" it becomes "2*3-0.4".
                            If ds.Tables(0).Rows(0)(0).ToString.Substring(0, 1) = "-" Then
                                m_SngCalc.grdJG1.Rows(i).Cells(6).Value += "+" & ds.Tables(0).Rows(0)(0).ToString.Substring(1)
                            Else
                                m_SngCalc.grdJG1.Rows(i).Cells(6).Value += "-" & ds.Tables(0).Rows(0)(0).ToString
                            End If
                            ' The stored value is rounded to three places, added, and the sum is
                            ' rounded again and written back as text. For example, cell 7 "6" with
                            ' a stored "-1.5" becomes "4.5".
                            m_SngCalc.grdJG1.Rows(i).Cells(7).Value = CStr(Math.Round(CDbl(m_SngCalc.grdJG1.Rows(i).Cells(7).Value) + Math.Round(CDbl(ds.Tables(0).Rows(0)(1)), 3), 3))
                        End If
                    Else
                        ' Unlike the branch above, this path does not check that the stored text
                        ' is non-empty before appending it together with the "-1" suffix.
                        m_SngCalc.grdJG1.Rows(i).Cells(6).Value += "基础设置中的剩余量：" & ds.Tables(0).Rows(0)(0).ToString + "-1"
                        m_SngCalc.grdJG1.Rows(i).Cells(7).Value = CStr(Math.Round(CDbl(m_SngCalc.grdJG1.Rows(i).Cells(7).Value) + Math.Round(CDbl(ds.Tables(0).Rows(0)(1)), 3), 3))
                    End If
                End If
            Next
        End If
        ' With no current row the method returns early, leaving the formula boxes as they were.
        If m_SngCalc.grdJG1.CurrentRow Is Nothing Then Return
        Dim fidcur As Integer = m_SngCalc.grdJG1.CurrentRow.Cells(0).Value
        Dim idcur As Integer = m_SngCalc.grdJG1.CurrentRow.Cells(1).Value
        ' The boxes are cleared before the query, so they end up empty when the lookup returns no
        ' dataset.
        m_SngCalc.singleZDYCalcCtrl.RichTxtbds.Text = ""
        m_SngCalc.singleZDYCalcCtrl.RichTxtjg.Text = ""
        Dim Str1 As String = ""
        Dim DS1 As DataSet = Nothing

        Str1 = "select CtrId,CalculationFormula from ComponentsJCSZ Where FID = @FID AND ID = @ID"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fidcur)
        g_db.SqlParameters.Add(idcur)
        ' The query's return value is ignored; the guard below checks the dataset directly.
        g_db.QueryInterfacePara(Str1, DS1, "")
        If Not DS1 Is Nothing AndAlso DS1.Tables IsNot Nothing AndAlso DS1.Tables.Count <> 0 Then
            If DS1.Tables(0).Rows.Count > 0 Then
                m_SngCalc.singleZDYCalcCtrl.RichTxtbds.Text = DS1.Tables(0).Rows(0)(0)
                m_SngCalc.singleZDYCalcCtrl.RichTxtjg.Text = DS1.Tables(0).Rows(0)(1)
            Else
                m_SngCalc.singleZDYCalcCtrl.RichTxtbds.Text = ""
                m_SngCalc.singleZDYCalcCtrl.RichTxtjg.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as AddZDYJDSZFormula, but it reads ComponentsJCSZQD and works on grdJG1QD and
    ''' singleZDYQDCalcCtrl.
    ''' </summary>
    Private Sub AddZDYJDSZFormulaQD(m_SngCalc As WPFSingleCalcResult)
        If m_SngCalc.grdJG1QD.RowCount > 0 Then
            For i As Integer = 0 To m_SngCalc.grdJG1QD.RowCount - 1 '获取自定义的基础设置公式
                Dim fid As Integer = m_SngCalc.grdJG1QD.Rows(i).Cells(0).Value
                Dim id As Integer = m_SngCalc.grdJG1QD.Rows(i).Cells(1).Value
                Dim Str As String = ""
                Dim ds As DataSet = Nothing
                Str = "select CtrId,CalculationFormula from ComponentsJCSZQD Where FID = @FID AND ID = @ID"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(fid)
                g_db.SqlParameters.Add(id)
                g_db.QueryInterfacePara(Str, ds, "")
                If Not ds Is Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    If Not m_SngCalc.grdJG1QD.Rows(i).Cells(6).Value Is Nothing AndAlso CStr(m_SngCalc.grdJG1QD.Rows(i).Cells(6).Value).Length > 0 Then
                        If Not ds.Tables(0).Rows(0)(0) Is Nothing AndAlso ds.Tables(0).Rows(0)(0).ToString.Length > 0 Then
                            ' Same sign flip as the other formula helpers: a leading "-" becomes
                            ' "+", and any other text is prefixed with "-".
                            If ds.Tables(0).Rows(0)(0).ToString.Substring(0, 1) = "-" Then
                                m_SngCalc.grdJG1QD.Rows(i).Cells(6).Value += "+" & ds.Tables(0).Rows(0)(0).ToString.Substring(1)
                            Else
                                m_SngCalc.grdJG1QD.Rows(i).Cells(6).Value += "-" & ds.Tables(0).Rows(0)(0).ToString
                            End If
                            ' The result is updated the same way, by adding the stored second
                            ' column rounded to three places.
                            m_SngCalc.grdJG1QD.Rows(i).Cells(7).Value = CStr(Math.Round(CDbl(m_SngCalc.grdJG1QD.Rows(i).Cells(7).Value) + Math.Round(CDbl(ds.Tables(0).Rows(0)(1)), 3), 3))
                        End If
                    Else
                        m_SngCalc.grdJG1QD.Rows(i).Cells(6).Value += "基础设置中的剩余量：" & ds.Tables(0).Rows(0)(0).ToString + "-1"
                        m_SngCalc.grdJG1QD.Rows(i).Cells(7).Value = CStr(Math.Round(CDbl(m_SngCalc.grdJG1QD.Rows(i).Cells(7).Value) + Math.Round(CDbl(ds.Tables(0).Rows(0)(1)), 3), 3))
                    End If
                End If
            Next
        End If
        If m_SngCalc.grdJG1QD.CurrentRow Is Nothing Then Return
        Dim fidcur As Integer = m_SngCalc.grdJG1QD.CurrentRow.Cells(0).Value
        Dim idcur As Integer = m_SngCalc.grdJG1QD.CurrentRow.Cells(1).Value
        m_SngCalc.singleZDYQDCalcCtrl.RichTxtbds.Text = ""
        m_SngCalc.singleZDYQDCalcCtrl.RichTxtjg.Text = ""
        Dim Str1 As String = ""
        Dim DS1 As DataSet = Nothing

        ' The current row is looked up separately from the loop, so the boxes show its stored pair
        ' even when that row was not changed above.
        Str1 = "select CtrId,CalculationFormula from ComponentsJCSZQD Where FID = @FID AND ID = @ID"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fidcur)
        g_db.SqlParameters.Add(idcur)
        g_db.QueryInterfacePara(Str1, DS1, "")
        If Not DS1 Is Nothing AndAlso DS1.Tables IsNot Nothing AndAlso DS1.Tables.Count <> 0 Then
            If DS1.Tables(0).Rows.Count > 0 Then
                m_SngCalc.singleZDYQDCalcCtrl.RichTxtbds.Text = DS1.Tables(0).Rows(0)(0)
                m_SngCalc.singleZDYQDCalcCtrl.RichTxtjg.Text = DS1.Tables(0).Rows(0)(1)
            Else
                m_SngCalc.singleZDYQDCalcCtrl.RichTxtbds.Text = ""
                m_SngCalc.singleZDYQDCalcCtrl.RichTxtjg.Text = ""
            End If
        End If
    End Sub


    ''' <summary>
    ''' Collects SingleGJCount records from the same three-level walk. DBOperationClass.GetMode()
    ''' chooses the source: mode 1 reads Projects by Id alone, and any other mode reads Components
    ''' by FID and ID. The DeductTmplate setting then decides whether rows are grouped by parent or
    ''' listed in collection order.
    ''' </summary>
    Private Sub LoadQDDECalcResult(m_SngCalc As WPFSingleCalcResult)
        If SingleCalcQDDEResult Is Nothing Then Return
        If SingleCalcQDDEResult.Count = 0 Then Return
        m_SngCalc.grdJG.Rows.Clear()
        m_SngCalc.lblComponentNameQD.Content = ""
        'QDDECountRecord
        Dim sngCount As New SingleGJCount
        Dim ArrResult As New ArrayList
        Dim singleZdyColumn As Collection = Nothing    '获取的是一个构件中显示的信息

        Dim countrec As CountRecClass
        If DBOperationClass.GetMode() = 1 Then
            For Each singleZdyColumn In SingleCalcQDDEResult
                Dim ModelOrQD As Collection = Nothing 'ModelItems or QDItems
                For Each ModelOrQD In singleZdyColumn
                    For Each countrec In ModelOrQD
                        If Not IsDBNull(countrec.name) AndAlso countrec.name.Length > 0 Then
                            m_SngCalc.lblComponentNameQD.Content = "计算：" + countrec.name + "中的工程量" + IIf(isCaptionCalc, countrec.Caption, countrec.cptClass)
                        End If
                        Dim DS As DataSet = Nothing
                        Dim STR As String = "select * from [dbo].[Projects] com where Id=@ID"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(countrec.pid)
                        ' The record is skipped when the query fails or returns no row; otherwise
                        ' a new object is built so each ArrayList entry stays distinct.
                        If g_db.QueryInterfacePara(STR, DS, "") AndAlso DS.Tables(0).Rows.Count <> 0 Then
                            sngCount = New SingleGJCount
                            sngCount.fid = countrec.fid
                            ' Unlike the custom loaders, these columns are assigned without null
                            ' checks.
                            sngCount.id = DS.Tables(0).Rows(0)("Id")
                            sngCount.parentId = DS.Tables(0).Rows(0)("ParentId")
                            sngCount.propert = DS.Tables(0).Rows(0)("Properti")
                            sngCount.countitem = DS.Tables(0).Rows(0)("CountItem")
                            sngCount.qd_no = DS.Tables(0).Rows(0)("QD_No")
                            ' Same comma stripping as elsewhere, for example "A,B" plus remark "r"
                            ' gives "AB:r".
                            sngCount.qd_na = CStr(DS.Tables(0).Rows(0)("QD_Na")) & ":" & countrec.remark
                            Dim input_str As String = sngCount.qd_na
                            Dim str_collect As String = ""
                            If Not input_str Is Nothing AndAlso input_str.Length > 0 Then
                                Dim arr As String() = input_str.Split(",")
                                For Each str_Temp As String In arr
                                    str_collect = str_collect & str_Temp
                                Next
                                sngCount.qd_na = str_collect
                            End If

                            sngCount.dw = DS.Tables(0).Rows(0)("DW")
                            DS = Nothing
                            ' Both branches choose the same table and filter and differ only in
                            ' spacing, so the same two parameters serve either text.
                            If sngCount.propert = "QD:" Then
                                STR = "select * FROM  COMPONENTSQDDE CD where CD.QD_No=@QDNO and CD.CountItem=@CountItem"
                            Else
                                STR = "select * from COMPONENTSQDDE CD where CD.QD_No = @QDNO and CD.CountItem = @CountItem"
                            End If
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(countrec.cptClass)
                            g_db.SqlParameters.Add(sngCount.countitem)
                            If g_db.QueryInterfacePara(STR, DS, "") AndAlso DS.Tables(0).Rows.Count <> 0 Then
                                If Not DS.Tables(0).Rows(0)("CalcRule") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("CalcRule")) Then
                                    sngCount.calcRule = DS.Tables(0).Rows(0)("CalcRule")
                                End If
                            End If
                            sngCount.formula = countrec.formula
                            sngCount.result = ComponentMath.CTDbl(countrec.result)
                            ArrResult.Add(sngCount)
                        End If
                    Next
                Next
            Next
        Else
            For Each singleZdyColumn In SingleCalcQDDEResult
                Dim ModelOrQD As Collection = Nothing 'ModelItems or QDItems
                For Each ModelOrQD In singleZdyColumn
                    For Each countrec In ModelOrQD
                        If Not IsDBNull(countrec.name) AndAlso countrec.name.Length > 0 Then
                            m_SngCalc.lblComponentNameQD.Content = "计算：" + countrec.name + "中的工程量" + IIf(isCaptionCalc, countrec.Caption, countrec.cptClass)
                        End If
                        Dim DS As DataSet = Nothing
                        ' Two parameters bound in placeholder order, first fid for @FID and then
                        ' pid for @ID.
                        Dim STR As String = "SELECT * FROM Components WHERE FID = @FID AND ID = @ID"
                        g_db.SqlParameters.Clear()
                        g_db.SqlParameters.Add(countrec.fid)
                        g_db.SqlParameters.Add(countrec.pid)
                        If g_db.QueryInterfacePara(STR, DS, "") AndAlso DS.Tables(0).Rows.Count <> 0 Then
                            sngCount = New SingleGJCount
                            sngCount.fid = countrec.fid
                            sngCount.id = DS.Tables(0).Rows(0)("Id")
                            sngCount.parentId = DS.Tables(0).Rows(0)("ParentId")
                            sngCount.propert = DS.Tables(0).Rows(0)("Properti")
                            sngCount.countitem = DS.Tables(0).Rows(0)("CountItem")
                            sngCount.qd_no = DS.Tables(0).Rows(0)("QD_No")
                            sngCount.qd_na = CStr(DS.Tables(0).Rows(0)("QD_Na")) & ":" & countrec.remark
                            Dim input_str As String = sngCount.qd_na
                            Dim str_collect As String = ""
                            If Not input_str Is Nothing AndAlso input_str.Length > 0 Then
                                Dim arr As String() = input_str.Split(",")
                                For Each str_Temp As String In arr
                                    str_collect = str_collect & str_Temp
                                Next
                                sngCount.qd_na = str_collect
                            End If

                            sngCount.dw = DS.Tables(0).Rows(0)("DW")
                            DS = Nothing
                            If sngCount.propert = "QD:" Then
                                STR = "select * FROM  COMPONENTSQDDE CD where CD.QD_No=@QDNO and CD.CountItem=@CountItem"
                            Else
                                STR = "select * from COMPONENTSQDDE CD where CD.QD_No = @QDNO and CD.CountItem = @CountItem"
                            End If
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(countrec.cptClass)
                            g_db.SqlParameters.Add(sngCount.countitem)
                            If g_db.QueryInterfacePara(STR, DS, "") AndAlso DS.Tables(0).Rows.Count <> 0 Then
                                If Not DS.Tables(0).Rows(0)("CalcRule") Is Nothing AndAlso Not IsDBNull(DS.Tables(0).Rows(0)("CalcRule")) Then
                                    sngCount.calcRule = DS.Tables(0).Rows(0)("CalcRule")
                                End If
                            End If
                            sngCount.formula = countrec.formula
                            sngCount.result = ComponentMath.CTDbl(countrec.result)
                            ArrResult.Add(sngCount)
                        End If
                    Next
                Next
            Next
        End If


        If ArrResult.Count > 0 Then
            ' Only the first row of DeductTmplate is read; the parameter list is still cleared
            ' because it is shared with every other query.
            Dim sql As String = "select OnlySingleCjgs,LimitType from DeductTmplate"
            Dim dsl As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(sql, dsl, "")
            Dim sngresult As New Collection
            ' When OnlySingleCjgs is 0, the grid is grouped. Each "QD:" row with a positive result
            ' is followed by the "ADD" rows whose parentId equals its id, and all "SUB:" rows come
            ' last. For example, [QD id 5, SUB, ADD parent 5, QD id 7] shows QD 5, ADD, QD 7, SUB.
            If CInt(dsl.Tables(0).Rows(0)("OnlySingleCjgs")) = 0 Then
                For i = 0 To ArrResult.Count - 1
                    ' In the grouped layout, a record whose propert is none of these three values
                    ' is never shown, and an "ADD" row appears only under a parent that passed the
                    ' zero test.
                    If DirectCast(ArrResult(i), SingleGJCount).propert = "QD:" Then
                        sngresult.Clear()
                        sngresult.Add(ArrResult(i))
                        If IsResultMorethanZero(sngresult) Then
                            ' Nine cells are added here; the ninth is an empty string, while
                            ' AddJDSZFormula still uses cells 0, 1, 6 and 7.
                            m_SngCalc.grdJG.Rows.Add(
                    DirectCast(ArrResult(i), SingleGJCount).fid,
                    DirectCast(ArrResult(i), SingleGJCount).id,
                DirectCast(ArrResult(i), SingleGJCount).countitem,
                DirectCast(ArrResult(i), SingleGJCount).qd_no,
                DirectCast(ArrResult(i), SingleGJCount).qd_na,
                DirectCast(ArrResult(i), SingleGJCount).dw,
                DirectCast(ArrResult(i), SingleGJCount).formula,
                DirectCast(ArrResult(i), SingleGJCount).result, "")

                            ' This rule grid also carries propert, making three cells per row in
                            ' the same order as the main grid.
                            m_SngCalc.grdJGRule.Rows.Add(
               DirectCast(ArrResult(i), SingleGJCount).countitem,
                DirectCast(ArrResult(i), SingleGJCount).propert,
                DirectCast(ArrResult(i), SingleGJCount).calcRule)
                            ' The inner scan runs over the whole list for each parent, so the cost
                            ' grows with the square of the record count.
                            For j = 0 To ArrResult.Count - 1
                                If DirectCast(ArrResult(j), SingleGJCount).propert = "ADD" Then
                                    If DirectCast(ArrResult(j), SingleGJCount).parentId = DirectCast(ArrResult(i), SingleGJCount).id Then
                                        sngresult.Clear()
                                        sngresult.Add(ArrResult(j))
                                        If IsResultMorethanZero(sngresult) Then
                                            m_SngCalc.grdJG.Rows.Add(
                            DirectCast(ArrResult(j), SingleGJCount).fid,
                            DirectCast(ArrResult(j), SingleGJCount).id,
                                DirectCast(ArrResult(j), SingleGJCount).countitem,
                                DirectCast(ArrResult(j), SingleGJCount).qd_no,
                                DirectCast(ArrResult(j), SingleGJCount).qd_na,
                                DirectCast(ArrResult(j), SingleGJCount).dw,
                                DirectCast(ArrResult(j), SingleGJCount).formula,
                                DirectCast(ArrResult(j), SingleGJCount).result, "")
                                            m_SngCalc.grdJGRule.Rows.Add(
                               DirectCast(ArrResult(j), SingleGJCount).countitem,
                               DirectCast(ArrResult(j), SingleGJCount).propert,
                                DirectCast(ArrResult(j), SingleGJCount).calcRule)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
                ' This second pass runs after all parents and their children, which is why the
                ' "SUB:" rows always end the grouped grid.
                For i = 0 To ArrResult.Count - 1
                    If DirectCast(ArrResult(i), SingleGJCount).propert = "SUB:" Then
                        sngresult.Clear()
                        sngresult.Add(ArrResult(i))
                        If IsResultMorethanZero(sngresult) Then
                            m_SngCalc.grdJG.Rows.Add(
                    DirectCast(ArrResult(i), SingleGJCount).fid,
                    DirectCast(ArrResult(i), SingleGJCount).id,
                DirectCast(ArrResult(i), SingleGJCount).countitem,
                DirectCast(ArrResult(i), SingleGJCount).qd_no,
                DirectCast(ArrResult(i), SingleGJCount).qd_na,
                DirectCast(ArrResult(i), SingleGJCount).dw,
                DirectCast(ArrResult(i), SingleGJCount).formula,
                DirectCast(ArrResult(i), SingleGJCount).result, "")
                            m_SngCalc.grdJGRule.Rows.Add(
                               DirectCast(ArrResult(i), SingleGJCount).countitem,
                               DirectCast(ArrResult(i), SingleGJCount).propert,
                                DirectCast(ArrResult(i), SingleGJCount).calcRule)
                        End If
                    End If
                Next
            Else
                ' Any non-zero setting lists every positive record in collection order, without
                ' grouping.
                For i = 0 To ArrResult.Count - 1
                    sngresult.Clear()
                    sngresult.Add(ArrResult(i))
                    If IsResultMorethanZero(sngresult) Then
                        m_SngCalc.grdJG.Rows.Add(
                 DirectCast(ArrResult(i), SingleGJCount).fid,
                 DirectCast(ArrResult(i), SingleGJCount).id,
                DirectCast(ArrResult(i), SingleGJCount).countitem,
                DirectCast(ArrResult(i), SingleGJCount).qd_no,
                DirectCast(ArrResult(i), SingleGJCount).qd_na,
                DirectCast(ArrResult(i), SingleGJCount).dw,
                DirectCast(ArrResult(i), SingleGJCount).formula,
                DirectCast(ArrResult(i), SingleGJCount).result, "")
                        m_SngCalc.grdJGRule.Rows.Add(
                               DirectCast(ArrResult(i), SingleGJCount).countitem,
                               DirectCast(ArrResult(i), SingleGJCount).propert,
                                DirectCast(ArrResult(i), SingleGJCount).calcRule)
                    End If
                Next
            End If
            ' Holds every collected record, including those filtered out of the grid.
            m_SngCalc.arrResult = ArrResult
        End If
        AddJDSZFormula(m_SngCalc)
    End Sub

    ''' <summary>
    ''' Reads the first item of the collection (Collection is 1-based) and tests its result. An
    ''' empty collection, or an item of another type, gives False. The test is strictly greater than
    ''' zero, so zero and negative results are hidden.
    ''' </summary>
    Function IsResultMorethanZero(sngResultCol As Collection) As Boolean
        If sngResultCol Is Nothing OrElse sngResultCol.Count = 0 Then Return False
        Dim sng As Object = sngResultCol(1)
        Dim dblResult As Double = 0
        If TypeOf sng Is SingleGJCount Then
            dblResult = CType(sng, SingleGJCount).result
        ElseIf TypeOf sng Is SingleGJZDYCount Then
            dblResult = CType(sng, SingleGJZDYCount).result
        End If
        If dblResult > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Same steps as AddZDYJDSZFormula, applied to grdJG with ComponentsJCSZ and feeding
    ''' singleQDDECalcCtrl.
    ''' </summary>
    Private Sub AddJDSZFormula(m_SngCalc As WPFSingleCalcResult)
        If m_SngCalc.grdJG.RowCount > 0 Then
            For i As Integer = 0 To m_SngCalc.grdJG.RowCount - 1 '获取自定义的基础设置公式
                Dim fid As Integer = m_SngCalc.grdJG.Rows(i).Cells(0).Value
                Dim id As Integer = m_SngCalc.grdJG.Rows(i).Cells(1).Value
                Dim Str As String = ""
                Dim ds As DataSet = Nothing
                Str = "select CtrId,CalculationFormula from ComponentsJCSZ Where FID = @FID AND ID = @ID"
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(fid)
                g_db.SqlParameters.Add(id)
                g_db.QueryInterfacePara(Str, ds, "")
                If Not ds Is Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables.Count <> 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    If Not m_SngCalc.grdJG.Rows(i).Cells(6).Value Is Nothing AndAlso CStr(m_SngCalc.grdJG.Rows(i).Cells(6).Value).Length > 0 Then
                        If Not ds.Tables(0).Rows(0)(0) Is Nothing AndAlso ds.Tables(0).Rows(0)(0).ToString.Length > 0 Then
                            If ds.Tables(0).Rows(0)(0).ToString.Substring(0, 1) = "-" Then
                                ' Same sign flip as the other helpers; the result update below is
                                ' likewise rounded to three places before and after the addition.
                                m_SngCalc.grdJG.Rows(i).Cells(6).Value += "+" & ds.Tables(0).Rows(0)(0).ToString.Substring(1)
                            Else
                                m_SngCalc.grdJG.Rows(i).Cells(6).Value += "-" & ds.Tables(0).Rows(0)(0).ToString
                            End If
                            m_SngCalc.grdJG.Rows(i).Cells(7).Value = CStr(Math.Round(CDbl(m_SngCalc.grdJG.Rows(i).Cells(7).Value) + Math.Round(CDbl(ds.Tables(0).Rows(0)(1)), 3), 3))
                        End If
                    Else
                        m_SngCalc.grdJG.Rows(i).Cells(6).Value += "基础设置中的剩余量：" & ds.Tables(0).Rows(0)(0).ToString + "-1"
                        m_SngCalc.grdJG.Rows(i).Cells(7).Value = CStr(Math.Round(CDbl(m_SngCalc.grdJG.Rows(i).Cells(7).Value) + Math.Round(CDbl(ds.Tables(0).Rows(0)(1)), 3), 3))
                    End If
                End If
            Next
        End If
        ' The current-row lookup runs even when the grid was empty, and returns early if no row is
        ' current.
        If m_SngCalc.grdJG.CurrentRow Is Nothing Then Return
        Dim fidcur As Integer = m_SngCalc.grdJG.CurrentRow.Cells(0).Value
        Dim idcur As Integer = m_SngCalc.grdJG.CurrentRow.Cells(1).Value
        m_SngCalc.singleQDDECalcCtrl.RichTxtbds.Text = ""
        m_SngCalc.singleQDDECalcCtrl.RichTxtjg.Text = ""
        Dim Str1 As String = ""
        Dim DS1 As DataSet = Nothing

        Str1 = "select CtrId,CalculationFormula from ComponentsJCSZ Where FID = @FID AND ID = @ID"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fidcur)
        g_db.SqlParameters.Add(idcur)
        g_db.QueryInterfacePara(Str1, DS1, "")
        If Not DS1 Is Nothing AndAlso DS1.Tables IsNot Nothing AndAlso DS1.Tables.Count <> 0 Then
            If DS1.Tables(0).Rows.Count > 0 Then
                m_SngCalc.singleQDDECalcCtrl.RichTxtbds.Text = DS1.Tables(0).Rows(0)(0)
                m_SngCalc.singleQDDECalcCtrl.RichTxtjg.Text = DS1.Tables(0).Rows(0)(1)
            Else
                m_SngCalc.singleQDDECalcCtrl.RichTxtbds.Text = ""
                m_SngCalc.singleQDDECalcCtrl.RichTxtjg.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves the selected element, decides whether to recalculate, and refreshes the window.
    ''' With no selection, it clears the grids, the shared result sets and the remembered ids. A
    ''' selection of more than one element is reduced to the first and nothing is computed on that
    ''' call.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute

        Dim select_collection As List(Of ElementId) = app.ActiveUIDocument.Selection.GetElementIds()
        Dim doc As Document = app.ActiveUIDocument.Document

        ' These globals are set before anything else because helpers such as GerPrjProperVales
        ' read m_doc.
        m_uiApp = app
        m_doc = doc
        m_app = app.Application
        Dim fullSngResult As Collection = Nothing '全清单定额的内容
        Dim singleGJResult As Collection = Nothing '原标准清单定额的内容
        Dim sngResult As Collection = Nothing '自定义清单、
        ' More than one selected element makes the selection the first one and returns with the
        ' window unchanged.
        If select_collection.Count > 1 Then
            RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, select_collection(0))
            Return
        End If
        If select_collection.Count > 0 Then
            Dim selction As Element = doc.GetElement(select_collection(0))
            '-------20171031 修改：附加构件计算中使用
            Dim eleMain As Element = Nothing
            ' An attached element is swapped for its main element, so the checks and the
            ' calculation below work on the main one.
            Dim isAttached = BaseGraphy.IsAttachElem(selction, eleMain)
            If isAttached Then
                selction = eleMain
            End If
            '--------20171031 修改：附加构件计算中使用
            If isClickSingleRoomCalcCmd Then
                ' In room mode only a Room is accepted, and otherwise Rooms are skipped. Returning
                ' here leaves the grids as they were and does not reset isClickSingleCalcCmd.
                If Not TypeOf selction Is Room Then
                    Return
                End If
            Else
                If TypeOf selction Is Room Then
                    Return
                End If
            End If
            ' A recalculation is needed when no ids are remembered, when the element differs, or
            ' when the model changed or the command was clicked. Reselecting the same unchanged
            ' element keeps the current grids.
            Dim checkSingle As Boolean = False
            If CType(WPFSingleCalcResult.m_FormerIds, List(Of ElementId)) Is Nothing OrElse
               CType(WPFSingleCalcResult.m_FormerIds, List(Of ElementId)).Count = 0 Then
                checkSingle = True
            ElseIf CType(WPFSingleCalcResult.m_FormerIds, List(Of ElementId))(0).IntegerValue <> selction.Id.IntegerValue Then
                checkSingle = True
            ElseIf IsSingleModelModified OrElse isClickSingleCalcCmd Then
                checkSingle = True
            End If
            If checkSingle Then
                ' For an attached element, the main element's id is stored instead, so the
                ' comparison above matches on the next call.
                WPFSingleCalcResult.m_FormerIds = app.ActiveUIDocument.Selection.GetElementIds
                If isAttached Then
                    WPFSingleCalcResult.m_FormerIds = New List(Of ElementId)
                    WPFSingleCalcResult.m_FormerIds.Add(selction.Id)
                End If
                Dim sngcalc As New CalcClass
                Dim sngInit As New Init

                '初始化条件,添加
                sngInit.InitCondition(doc)
                ' The initialised data is released in the Finally block below, so it is cleared
                ' even when the calculation throws.
                sngInit.InitData(doc)
                sngInit.InitMemoryProper()

                Dim attacheElem As Element = Nothing
                '--- 20171108 将CJB类型的构件转换赋值到楼板上
                If BaseGraphy.IsAttachElem(selction, attacheElem) Then
                    ' A second attachment check runs after initialisation; if the element is
                    ' attached, the calculation uses that element instead.
                    selction = attacheElem
                End If
                '---20171108 将CJB类型的构件转换赋值到楼板上
                IsSingleComponentCalc = True
                '-----------1、墙柱梁板添加一些条件，以便求交处理，2、交处理
                UnJoinGeometry(doc, selction)
                '----------- 20171108 将楼梯，扶手等构件转换到楼板下，防止有楼板生成之后不再计算
                Try
                    Dim className As String = MemoryProperDataClass.GetComponentClassName(selction, m_doc, g_str_Class)
                    Dim isCopyFloor As Boolean = False
                    ' For the five listed class names on a Floor, a new floor is built from the
                    ' selected floor's edges and the calculation runs on that copy; isCopyFloor
                    ' records that this happened.
                    If className = "台阶" OrElse className = "楼梯" OrElse
                                   className = "阳台" OrElse className = "坡道" OrElse
                                   className = "室外坡道" Then
                        If TypeOf selction Is Floor Then
                            Dim D As Document = doc
                            Dim curApp As Autodesk.Revit.ApplicationServices.Application = doc.Application
                            Dim fe As Element = selction

                            Dim fl As New CreationClass
                            Dim newFloor As Element = fl.CreateFloorByEdgeArray(D, curApp, fe, Nothing)
                            If Not newFloor Is Nothing Then
                                selction = newFloor
                                isCopyFloor = True
                            End If
                        End If
                    End If
                    ' A missing class name blanks the labels and main grids. A Ceiling retries
                    ' with its type element's class, and when that class matches the listed name
                    ' the Exit Sub skips the reload below; the Finally block still runs.
                    If className Is Nothing OrElse className = "" Then
                        m_SngCalc.lblComonentNameItem.Content = ""
                        m_SngCalc.lblComonentNameItemQD.Content = ""
                        m_SngCalc.lblComponentNameQD.Content = ""
                        m_SngCalc.grdJG.Rows.Clear()
                        m_SngCalc.grdJG1.Rows.Clear()
                        m_SngCalc.grdJG1QD.Rows.Clear()
                        If TypeOf selction Is Ceiling Then
                            className = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(selction.GetTypeId), m_doc, g_str_Class)
                            If className = "天棚" Then
                                Exit Sub
                            End If
                        End If
                    End If
                    ' CalcSingleCPT fills the three ByRef collections, and storing them in the
                    ' shared globals is what AddSingleCalcData and the loaders read from.
                    sngcalc.CalcSingleCPT(selction, singleGJResult, sngResult, fullSngResult)
                    SingleCalcQDDEResult = singleGJResult
                    SingleCalcZDYResult = sngResult
                    SingleCalcZDYQDResult = fullSngResult
                    ' The second name list holds four of the five names checked above, so for the
                    ' remaining class the new floor is not selected after calculation.
                    If isCopyFloor AndAlso selction IsNot Nothing AndAlso TypeOf selction Is Floor Then
                        If className = "台阶" OrElse className = "楼梯" OrElse
                                   className = "坡道" OrElse className = "室外坡道" Then
                            RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, selction.Id)
                        End If
                    End If
                Catch ex As Exception

                    ' The shared result sets are not reset here, so the AddSingleCalcData call
                    ' below reloads whatever they held before the failure.
                    m_SngCalc.lblComonentNameItem.Content = ""
                    m_SngCalc.lblComonentNameItemQD.Content = ""
                    m_SngCalc.lblComponentNameQD.Content = ""
                    m_SngCalc.grdJG.Rows.Clear()
                    m_SngCalc.grdJG1.Rows.Clear()
                    m_SngCalc.grdJG1QD.Rows.Clear()
                    m_SngCalc.grdJGRule.Rows.Clear()
                    m_SngCalc.grdJG1Rule.Rows.Clear()
                    m_SngCalc.grdJG1QDRule.Rows.Clear()
                    Dim perr As New Prompt
                    perr.ShowExceptionMessage(selction, ex.ToString)
                Finally
                    sngInit.ClearMemoryProper()
                    sngInit.ClearData()
                    ' Resetting the flag means that reselecting the same element later skips
                    ' recalculation until the model is marked modified again.
                    IsSingleModelModified = False
                End Try
                ' The loaders clear only their main grids, so all six grids are cleared here to
                ' keep the rule grids from piling up rows.
                m_SngCalc.grdJG.Rows.Clear()
                m_SngCalc.grdJG1.Rows.Clear()
                m_SngCalc.grdJG1QD.Rows.Clear()
                m_SngCalc.grdJGRule.Rows.Clear()
                m_SngCalc.grdJG1Rule.Rows.Clear()
                m_SngCalc.grdJG1QDRule.Rows.Clear()
                AddSingleCalcData(m_SngCalc)

            End If
            ' The click flag is reset after each single selection, so the next call with the same
            ' element needs the flag or a model change to recalculate.
            isClickSingleCalcCmd = False
        Else
            ' With nothing selected, the data is loaded first and the grids are cleared right
            ' after. Only the visibility settings from AddSingleCalcData remain, and the grids end
            ' up empty.
            AddSingleCalcData(m_SngCalc)
            m_SngCalc.grdJG.Rows.Clear()
            m_SngCalc.grdJG1.Rows.Clear()
            m_SngCalc.grdJG1QD.Rows.Clear()
            m_SngCalc.grdJGRule.Rows.Clear()
            m_SngCalc.grdJG1Rule.Rows.Clear()
            m_SngCalc.grdJG1QDRule.Rows.Clear()
            m_SngCalc.lblComonentNameItem.Content = ""
            m_SngCalc.lblComonentNameItemQD.Content = ""
            m_SngCalc.lblComponentNameQD.Content = ""

            ' With these set to Nothing, a later AddSingleCalcData skips all three loaders and
            ' leaves the labels alone.
            SingleCalcQDDEResult = Nothing
            SingleCalcZDYResult = Nothing
            SingleCalcZDYQDResult = Nothing
            ' An empty id list makes the next selection always recalculate, through the Count = 0
            ' check above.
            If Not WPFSingleCalcResult.m_FormerIds Is Nothing Then
                WPFSingleCalcResult.m_FormerIds.Clear()
            End If
            IsSingleModelModified = False
            isClickSingleCalcCmd = False
        End If
    End Sub
    ''' <summary>
    ''' Works only on walls. For each end, 0 then 1, that has joined elements and still allows
    ''' joins, it disallows the join, resets the join type in a second transaction, and then
    ''' recurses into each element that was joined there. A wall end already disallowed is not
    ''' processed again, which ends the recursion back through neighbours.
    ''' </summary>
    Sub UnjoinWall(doc As Document, elem As Element)
        Dim t As New Transaction(doc, "UnjoinGeometry")
        Try
            If TypeOf elem Is Wall Then
                Dim firstLocCurve As LocationCurve = TryCast(elem.Location, LocationCurve)
                ' ElementsAtJoin is read before the end is disallowed, so the recursion still
                ' reaches the elements that were joined there.
                Dim startElemArray = firstLocCurve.ElementsAtJoin(0)
                If startElemArray.Size > 0 Then
                    t.Start()
                    If (WallUtils.IsWallJoinAllowedAtEnd(elem, 0)) Then
                        WallUtils.DisallowWallJoinAtEnd(elem, 0)
                        t.Commit()
                        t.Start()
                        ' Nothing assigns the enum's default value to the join type at this end.
                        Dim myNull As JoinType = Nothing
                        firstLocCurve.JoinType(0) = myNull
                        t.Commit()
                        '-----------------
                        For Each subElem As Element In startElemArray
                            UnjoinWall(doc, subElem)
                        Next
                    End If
                End If
                Dim endElemArray = firstLocCurve.ElementsAtJoin(1)
                If endElemArray.Size > 0 Then

                    t.Start()
                    If (WallUtils.IsWallJoinAllowedAtEnd(elem, 1)) Then
                        WallUtils.DisallowWallJoinAtEnd(elem, 1)
                        t.Commit()
                        t.Start()
                        Dim myNull As JoinType = Nothing
                        firstLocCurve.JoinType(1) = myNull
                        t.Commit()
                        '--------------------------
                        For Each subElem As Element In endElemArray
                            UnjoinWall(doc, subElem)
                        Next

                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception rolls back only the transaction open at that moment and stops this
            ' call quietly; changes already committed by earlier steps stay.
            If t.HasStarted Then
                t.RollBack()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' 几何拆分，拆分构件几何形体到不同的单元
    ''' </summary>
    Private Sub UnJoinGeometry(doc As Document, curElem As Element)
        Dim t As New Transaction(doc, "计算单一图元时，拆分几何")
        t.Start()
        Try
            Dim componentClass As String = String.Empty


            componentClass = RevitDBOClass.GetProperValue(curElem, doc, g_str_Class)
            ' Plain wall and decoration classes have element cutting removed instead of a geometry
            ' unjoin.
            If componentClass = g_Cls_BM_W Or componentClass = g_Cls_Deco_W Then
                UnJoinElems.RemoveElementCutting(doc, curElem)
            ElseIf componentClass = g_Cls_Beam_BM_L Or
                             componentClass = g_Cls_Beam_BM_L_Beam Or
                             componentClass = g_Cls_Beam_BM_L_LL Or
                             componentClass = g_Cls_Beam_BM_L_GL Or
                             componentClass = g_Cls_Beam_BM_L_WL Or
                             componentClass = g_Cls_Beam_BM_L_YWL Then
                UnJoinElems.UnjoinGirder(doc, curElem) '进行拆分：主要是梁和地下室围梁进行拆分主要是因为，立面标注用到了跨中的支座的宽度，不能靠折弯来解决
            ElseIf componentClass = g_Cls_Beam_BM_RoofBeam_L Then
                ' Roof beams use the general unjoin with True, while every other general call
                ' below passes False.
                RevitVersionClass.UnjoinGeometry(doc, curElem, True)
            ElseIf componentClass = g_Cls_BM_W_LM_ZY Or
                componentClass = g_Cls_BM_W_LM_CQ Or
                componentClass = g_Cls_BM_W_LM_WQ Or
                componentClass = g_Cls_BM_W_LM_KT Then
                ' The four listed wall classes are unjoined from their decoration first and then
                ' go through the general unjoin.
                UnJoinElems.UnjoinWallSingleWithDecorate(doc, curElem)
                RevitVersionClass.UnjoinGeometry(doc, curElem, False)
            Else
                ' Any class not matched above, including an empty one, gets the general unjoin
                ' followed by RemoveElementCutting1.
                RevitVersionClass.UnjoinGeometry(doc, curElem, False)
                UnJoinElems.RemoveElementCutting1(doc, curElem)
            End If
            t.Commit()

        Catch ex As Exception
            t.RollBack()
        End Try
    End Sub


    ''' <summary>
    ''' Revit uses this returned text to identify the handler, and it stays fixed for every call.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "计算单一图元"
    End Function
End Class
