' Handles a Revit external event that calculates the selected element and fills the two comparison
' grids of a SingleCalcResultComparison form. Execute works out which element to use, switching to
' the element returned for an attached one, and decides whether a new calculation is needed. It
' then unjoins geometry inside a transaction, runs CalcClass.CalcSingleCPT and parks the two
' result collections in SingleCalcResultModule. AddSingleCalcData loads reference rows into
' m_colStanderResult, then LoadQDDECalcResult fills grdJG and LoadZDYCalcResult fills grdJG1. Each
' grid row pairs a calculated record with the reference formula and result found under its fid
' plus count item, and a second query per row appends extra formula text and amount. All queries
' go through the shared g_db object, whose parameter list is cleared before every query.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports RevitLib
Imports CptLib
Imports SqlDbOperating

Imports System.Data.SqlClient
''' <summary>
''' Revit calls Execute when the associated external event is raised, so the model can be read and
''' transactions opened there. All UI output goes to the form passed to the constructor.
''' </summary>
Public Class UpdateCalcResultComparison
    Implements IExternalEventHandler
    ''' <summary>
    ''' Form whose grids, labels, rich-text controls and result lists are written by the load
    ''' methods. It is also read by Execute to clear the display on failure.
    ''' </summary>
    Private m_SngCalc As SingleCalcResultComparison
    ''' <summary>
    ''' Reference results keyed by fid joined to count item. It is never cleared, so entries from
    ''' earlier runs stay, and a key already present keeps its first CalcResultData.
    ''' </summary>
    Dim m_colStanderResult As New Collection
    ''' <summary>
    ''' The form is stored and every later write goes through it. The load methods take it again as
    ''' a parameter with the same name, which shadows this field inside them.
    ''' </summary>
    Sub New(ByVal calcForm As SingleCalcResultComparison)
        m_SngCalc = calcForm
    End Sub

    ''' <summary>
    ''' Returns four numbers read from project properties, in a fixed order, through a new
    ''' Collection that replaces whatever the caller passed in.
    ''' </summary>
    Public Shared Sub GetLTTJParam(ByRef LTTJParam As Collection)
        LTTJParam = New Collection
        ' Each value comes from the first element of the type that GerPrjProperVales looks up. A
        ' property that is not found comes back as that method's default string.
        Dim MS_JGA As String = GerPrjProperVales(PubModule.m_doc, GetString(24660))
        Dim MS_JGB As String = GerPrjProperVales(PubModule.m_doc, GetString(24682))
        Dim MS_JGC As String = GerPrjProperVales(PubModule.m_doc, GetString(24694))
        Dim MS_JGD As String = GerPrjProperVales(PubModule.m_doc, GetString(24718))
        Dim MS_JGAnumber As Double = 0
        Dim MS_JGBnumber As Double = 0
        Dim MS_JGCnumber As Double = 0
        Dim MS_JGDnumber As Double = 0
        ' Only numeric text is converted, so Nothing or non-numeric text leaves 0. For example
        ' "12.5" gives 12.5, and "abc" gives 0.
        If Not MS_JGA Is Nothing AndAlso IsNumeric(MS_JGA) Then
            MS_JGAnumber = MS_JGA
        End If
        If Not MS_JGB Is Nothing AndAlso IsNumeric(MS_JGB) Then
            MS_JGBnumber = MS_JGB
        End If
        If Not MS_JGC Is Nothing AndAlso IsNumeric(MS_JGC) Then
            MS_JGCnumber = MS_JGC
        End If
        If Not MS_JGD Is Nothing AndAlso IsNumeric(MS_JGD) Then
            MS_JGDnumber = MS_JGD
        End If
        ' The order A, B, C, D is the only way callers can tell the values apart, because the
        ' collection has no keys.
        LTTJParam.Add(MS_JGAnumber)
        LTTJParam.Add(MS_JGBnumber)
        LTTJParam.Add(MS_JGCnumber)
        LTTJParam.Add(MS_JGDnumber)
    End Sub
    ''' <summary>
    ''' Looks up a property by display name on the first element returned for a fixed element type.
    ''' If there is no such element or no matching property, it returns a fixed default string.
    ''' </summary>
    Public Shared Function GerPrjProperVales(ByVal doc As Document, ByVal name As String) As String
        Dim elems As New List(Of Element)
        ' Only elems(0) is read further down, so when several elements of this type exist, the
        ' others are ignored.
        elems = GetRevitElementClass.GetElementType(doc, GetString(51890))
        If elems.Count = 0 Then
            Return GetString(13518)
        Else
            ' Starts from the same default as the empty case, so the caller gets the same string
            ' whether the element or the property is missing.
            Dim value As String = GetString(13518)
            Dim lstData As New List(Of PropertyData)
            lstData = RevitDBOClass.GetProperties(elems(0))
            If lstData.Count > 0 Then
                For Each s As PropertyData In lstData
                    ' The names must match exactly, and the first matching PropertyData wins
                    ' because of Exit For.
                    If s.propertyName = name Then
                        value = s.propertyValue
                        Exit For
                    End If
                Next
            End If
            Return value
        End If
    End Function
    ''' <summary>
    ''' Fills m_colStanderResult from one parameterless query, one CalcResultData per row. Columns
    ''' holding DBNull leave that field at its default.
    ''' </summary>
    Private Sub GetStanderResult()
        Dim strSQL As String = GetString(49132)

        Dim CalRe As DataSet = Nothing
        ' Parameters left over from an earlier call would otherwise be sent with this query.
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(strSQL, CalRe, "")
        If Not CalRe Is Nothing AndAlso CalRe.Tables.Count > 0 Then
            For Each row As DataRow In CalRe.Tables(0).Rows
                Dim CalcData As New CalcResultData
                ' Each of the four columns is checked on its own, so a row with a null formula
                ' still yields its fid, count item and result.
                If Not IsDBNull(row(GetString(49088))) Then
                    CalcData.fid = row(GetString(49088))
                End If
                If Not IsDBNull(row(GetString(37888))) Then
                    CalcData.countItem = row(GetString(37888))
                End If
                If Not IsDBNull(row(GetString(37920))) Then
                    CalcData.formula = row(GetString(37920))
                End If
                If Not IsDBNull(row(GetString(49116))) Then
                    CalcData.result = row(GetString(49116))
                End If
                ' The key is the two values joined with nothing between them. For example, fid 12
                ' and count item 5 give the key "125", and a later row with the same key is
                ' skipped.
                If Not m_colStanderResult.Contains(row(GetString(49088)) & row(GetString(37888))) Then
                    m_colStanderResult.Add(CalcData, row(GetString(49088)) & row(GetString(37888)))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Refreshes both grids from the result collections left in SingleCalcResultModule. When a
    ''' collection is empty its grid is cleared, and when it is Nothing the grid is left untouched.
    ''' </summary>
    Private Sub AddSingleCalcData(ByVal m_SngCalc As SingleCalcResultComparison)
        ' The form gets the same Collection object, so the rows GetStanderResult adds on the next
        ' line are visible to it.
        m_SngCalc.m_colStanderResult = m_colStanderResult
        ' Must run before the loaders, because they look up reference formula and result in
        ' m_colStanderResult by key.
        GetStanderResult()
        ' After loading, the module result is set to Nothing. A later call that has no new
        ' calculation then takes neither branch and leaves the grid as it is.
        If Not SingleCalcResultModule.SingleCalcQDDEResult Is Nothing AndAlso SingleCalcResultModule.SingleCalcQDDEResult.Count > 0 Then
            LoadQDDECalcResult(m_SngCalc)
            SingleCalcResultModule.SingleCalcQDDEResult = Nothing
        ElseIf Not SingleCalcResultModule.SingleCalcQDDEResult Is Nothing Then
            m_SngCalc.grdJG.Rows.Clear()
            m_SngCalc.lblComponentNameQD.Content = ""
            SingleCalcResultModule.SingleCalcQDDEResult = Nothing
        End If
        ' Same handling as above for the second result set and the second grid, grdJG1.
        If Not SingleCalcResultModule.SingleCalcZDYResult Is Nothing AndAlso SingleCalcResultModule.SingleCalcZDYResult.Count > 0 Then
            LoadZDYCalcResult(m_SngCalc)
            SingleCalcResultModule.SingleCalcZDYResult = Nothing
        ElseIf Not SingleCalcResultModule.SingleCalcZDYResult Is Nothing Then
            m_SngCalc.grdJG1.Rows.Clear()
            m_SngCalc.lblComonentNameItem.Content = ""
            SingleCalcResultModule.SingleCalcZDYResult = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds one SingleGJZDYCount per record that the pid query finds. Only records whose result
    ''' is above zero are shown in grdJG1, but the full list is handed to the form.
    ''' </summary>
    Private Sub LoadZDYCalcResult(ByVal m_SngCalc As SingleCalcResultComparison)
        If Not (SingleCalcResultModule.SingleCalcZDYResult Is Nothing OrElse SingleCalcResultModule.SingleCalcZDYResult.Count = 0) Then
            m_SngCalc.grdJG1.Rows.Clear()
            m_SngCalc.lblComonentNameItem.Content = ""
            Dim arrZdyData As New ArrayList
            Dim countRec As CountRecClass
            Dim nodeuse As Collection = Nothing
            Dim sigleZDYCount As SingleGJZDYCount
            ' The result has three levels of nesting: collections of collections whose items are
            ' CountRecClass records. Only the innermost records produce rows.
            For Each node As Collection In SingleCalcResultModule.SingleCalcZDYResult
                nodeuse = CType(node, Collection)
                Dim colTemp As Collection = Nothing
                For Each colTemp In nodeuse
                    For Each countRec In colTemp
                        ' The label takes the name of the last record with a non-empty name,
                        ' because each such record overwrites it.
                        If Not IsDBNull(countRec.name) AndAlso countRec.name.Length > 0 Then
                            m_SngCalc.lblComonentNameItem.Content = GetString(51902) & countRec.name
                        End If
                        Dim CalRe As DataSet = Nothing
                        Dim strSQL As String = GetString(51918)
                        g_db.SqlParameters.Clear()
                        ' The query takes the record's pid as its single parameter. When it
                        ' returns no rows, the record is skipped.
                        g_db.SqlParameters.Add(countRec.pid)
                        If g_db.QueryInterfacePara(strSQL, CalRe, "") Then
                            ' Only the first returned row is used, even if the pid matches
                            ' several.
                            If CalRe.Tables(0).Rows.Count = 0 Then

                            Else
                                sigleZDYCount = New SingleGJZDYCount
                                sigleZDYCount.fid = countRec.fid
                                ' Each column is checked for both Nothing and DBNull, so a missing
                                ' value leaves that field at its default instead of failing the
                                ' cast.
                                If Not CalRe.Tables(0).Rows(0)(GetString(2728)) Is Nothing AndAlso Not IsDBNull(CalRe.Tables(0).Rows(0)(GetString(2728))) Then
                                    sigleZDYCount.id = CType(CalRe.Tables(0).Rows(0)(GetString(2728)), String)
                                End If
                                If Not CalRe.Tables(0).Rows(0)(GetString(52008)) Is Nothing AndAlso Not IsDBNull(CalRe.Tables(0).Rows(0)(GetString(52008))) Then
                                    sigleZDYCount.propert = CType(CalRe.Tables(0).Rows(0)(GetString(52008)), String)
                                End If
                                If Not CalRe.Tables(0).Rows(0)(GetString(37888)) Is Nothing AndAlso Not IsDBNull(CalRe.Tables(0).Rows(0)(GetString(37888))) Then
                                    sigleZDYCount.countitem = CType(CalRe.Tables(0).Rows(0)(GetString(37888)), String)
                                End If
                                If Not CalRe.Tables(0).Rows(0)(GetString(45574)) Is Nothing AndAlso Not IsDBNull(CalRe.Tables(0).Rows(0)(GetString(45574))) Then
                                    sigleZDYCount.qd_no = CType(CalRe.Tables(0).Rows(0)(GetString(45574)), String)
                                End If
                                If Not CalRe.Tables(0).Rows(0)(GetString(49098)) Is Nothing AndAlso Not IsDBNull(CalRe.Tables(0).Rows(0)(GetString(49098))) Then
                                    ' The display name is the queried name, a fixed separator
                                    ' string, and the record's remark. The commas are then
                                    ' removed, for example "a,b" plus "c" becomes "abc".
                                    sigleZDYCount.qd_na = CType(CalRe.Tables(0).Rows(0)(GetString(49098)), String) & GetString(52028) & countRec.remark
                                    Dim temp As String = sigleZDYCount.qd_na
                                    Dim ca As String = ""
                                    If Not temp Is Nothing AndAlso temp.Length > 0 Then
                                        ' The pieces are joined with no separator, so every comma
                                        ' is dropped and nothing is put in its place.
                                        Dim aaaTemp() As String = temp.Split(",")
                                        For Each a As String In aaaTemp
                                            ca = ca & a
                                        Next
                                        sigleZDYCount.qd_na = ca
                                    End If

                                End If
                                If Not CalRe.Tables(0).Rows(0)(GetString(52036)) Is Nothing AndAlso Not IsDBNull(CalRe.Tables(0).Rows(0)(GetString(52036))) Then
                                    sigleZDYCount.dw = CType(CalRe.Tables(0).Rows(0)(GetString(52036)), String)
                                End If
                                sigleZDYCount.formula = countRec.formula
                                ' The result is converted to a Double here, so the check above
                                ' zero later on is numeric.
                                sigleZDYCount.result = ComponentMath.CTDbl(countRec.result)
                                arrZdyData.Add(sigleZDYCount)
                            End If
                        End If
                    Next
                Next
            Next

            ' Each candidate is wrapped in a one-item collection because IsResultMorethanZero
            ' takes a Collection and reads only its first item.
            If arrZdyData.Count > 0 Then
                Dim colll As New Collection
                For tempi As Integer = 0 To arrZdyData.Count - 1
                    colll.Clear()
                    colll.Add(arrZdyData(tempi))
                    ' Only results strictly above zero get a row, so a result of 0 or below is
                    ' left out of the grid but kept in ZDYArrResult.
                    If IsResultMorethanZero(colll) Then
                        Dim Fid As String = CType(arrZdyData(tempi), SingleGJZDYCount).fid.ToString
                        Dim jsItem As String = CType(arrZdyData(tempi), SingleGJZDYCount).countitem
                        Dim formula As String = ""
                        Dim jg As String = ""
                        ' When no reference entry has this key, the two comparison cells stay
                        ' empty strings.
                        If Me.m_colStanderResult.Contains(Fid & jsItem) Then
                            formula = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).formula
                            jg = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).result
                        End If
                        ' There are ten cells in a fixed order: fid, id, countitem, qd_no, qd_na,
                        ' dw, formula, result, reference formula, reference result.
                        ' AddZDYJDSZFormula reads cells 0, 1, 6 and 7 by index.
                        m_SngCalc.grdJG1.Rows.Add(CType(arrZdyData(tempi), SingleGJZDYCount).fid, CType(arrZdyData(tempi), SingleGJZDYCount).id, CType(arrZdyData(tempi), SingleGJZDYCount).countitem, CType(arrZdyData(tempi), SingleGJZDYCount).qd_no, CType(arrZdyData(tempi), SingleGJZDYCount).qd_na, CType(arrZdyData(tempi), SingleGJZDYCount).dw, CType(arrZdyData(tempi), SingleGJZDYCount).formula, CType(arrZdyData(tempi), SingleGJZDYCount).result, formula, jg)
                    End If
                Next
                ' This list holds every record that was found, including those filtered out of the
                ' grid.
                m_SngCalc.ZDYArrResult = arrZdyData
            End If
            ' Runs on every call, because it walks the rows that were just added to grdJG1.
            AddZDYJDSZFormula(m_SngCalc)
        End If
    End Sub

    ''' <summary>
    ''' For each grdJG1 row, queries extra formula text and an amount and appends them to the
    ''' formula and result cells. It then shows the extra formula and amount for the current row in
    ''' singleZDYCalcCtrl.
    ''' </summary>
    Private Sub AddZDYJDSZFormula(ByVal m_SngCalc As SingleCalcResultComparison)
        If m_SngCalc.grdJG1.RowCount > 0 Then
            For i As Integer = 0 To m_SngCalc.grdJG1.RowCount - 1
                ' Both query parameters come from the grid. The one called countitem is taken from
                ' cell 1, which holds the id column in the row layout above.
                Dim Fid As Integer = CType(m_SngCalc.grdJG1.Rows(i).Cells(0).Value, Integer)
                Dim countitem As Integer = CType(m_SngCalc.grdJG1.Rows(i).Cells(1).Value, Integer)
                Dim strSQL As String = ""
                Dim CalRe As DataSet = Nothing
                strSQL = GetString(51458)
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Fid)
                g_db.SqlParameters.Add(countitem)

                ' The Boolean return is not checked. The DataSet checks that follow decide whether
                ' anything is appended.
                g_db.QueryInterfacePara(strSQL, CalRe, "")
                If Not CalRe Is Nothing AndAlso Not CalRe.Tables Is Nothing AndAlso Not CalRe.Tables.Count = 0 AndAlso CalRe.Tables(0).Rows.Count > 0 Then
                    ' When the row already has a formula, the extra text is joined with a
                    ' separator. When the row has no formula, the extra text is wrapped between
                    ' two fixed strings instead.
                    If Not m_SngCalc.grdJG1.Rows(i).Cells(6).Value Is Nothing AndAlso CType(m_SngCalc.grdJG1.Rows(i).Cells(6).Value, String).Length > 0 Then
                        If Not CalRe.Tables(0).Rows(0)(0) Is Nothing AndAlso CalRe.Tables(0).Rows(0)(0).ToString.Length > 0 Then
                            ' If the extra text starts with one particular string, that first
                            ' character is dropped and a different separator is used. For example,
                            ' a leading match on "x5" appends the separator plus "5".
                            If CalRe.Tables(0).Rows(0)(0).ToString.Substring(0, 1) = GetString(4064) Then
                                m_SngCalc.grdJG1.Rows(i).Cells(6).Value += GetString(50722) & CalRe.Tables(0).Rows(0)(0).ToString.Substring(1)
                            Else
                                m_SngCalc.grdJG1.Rows(i).Cells(6).Value += GetString(50736) & CalRe.Tables(0).Rows(0)(0).ToString
                            End If
                            ' The new result is round(old + round(extra, 3), 3), stored as text.
                            ' For example, 2.5 with 1.23456 becomes 2.5 + 1.235 = "3.735".
                            m_SngCalc.grdJG1.Rows(i).Cells(7).Value = CStr(Math.Round(CType(m_SngCalc.grdJG1.Rows(i).Cells(7).Value, Double) + Math.Round(CType(CalRe.Tables(0).Rows(0)(1), Double), 3), 3))
                        End If
                    Else
                        ' Here the result is increased whatever the extra text is. In the branch
                        ' above, empty extra text skips both the formula and the result update.
                        m_SngCalc.grdJG1.Rows(i).Cells(6).Value += GetString(50750) & CalRe.Tables(0).Rows(0)(0).ToString & GetString(5344)
                        m_SngCalc.grdJG1.Rows(i).Cells(7).Value = CStr(Math.Round(CType(m_SngCalc.grdJG1.Rows(i).Cells(7).Value, Double) + Math.Round(CType(CalRe.Tables(0).Rows(0)(1), Double), 3), 3))
                    End If
                End If
            Next

        End If
        ' Runs the same query again for the row that is current after the loop, and shows its raw
        ' formula and amount rather than the combined cell values.
        If Not m_SngCalc.grdJG1.CurrentRow Is Nothing Then
            Dim Fid As Integer = CType(m_SngCalc.grdJG1.CurrentRow.Cells(0).Value, Integer)
            Dim countitem As Integer = CType(m_SngCalc.grdJG1.CurrentRow.Cells(1).Value, Integer)
            m_SngCalc.singleZDYCalcCtrl.RichTxtbds.Text = ""
            m_SngCalc.singleZDYCalcCtrl.RichTxtjg.Text = GetString(13518)
            Dim strSQL As String = ""
            Dim CalRe As DataSet = Nothing
            strSQL = GetString(51458)
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Fid)
            g_db.SqlParameters.Add(countitem)

            g_db.QueryInterfacePara(strSQL, CalRe, "")
            ' If the query returns no DataSet or no tables, the boxes keep the empty and default
            ' values set just above.
            If Not CalRe Is Nothing AndAlso Not CalRe.Tables Is Nothing AndAlso Not CalRe.Tables.Count = 0 Then
                If CalRe.Tables(0).Rows.Count > 0 Then
                    m_SngCalc.singleZDYCalcCtrl.RichTxtbds.Text = CalRe.Tables(0).Rows(0)(0)
                    m_SngCalc.singleZDYCalcCtrl.RichTxtjg.Text = CalRe.Tables(0).Rows(0)(1)
                Else
                    m_SngCalc.singleZDYCalcCtrl.RichTxtbds.Text = ""
                    m_SngCalc.singleZDYCalcCtrl.RichTxtjg.Text = GetString(13518)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds one SingleGJCount per record that the pid query finds, then adds the rows above zero
    ''' to grdJG. A database setting decides whether the rows are grouped by parent and child or
    ''' listed flat.
    ''' </summary>
    Private Sub LoadQDDECalcResult(ByVal m_SngCalc As SingleCalcResultComparison)
        If Not (SingleCalcResultModule.SingleCalcQDDEResult Is Nothing OrElse SingleCalcResultModule.SingleCalcQDDEResult.Count = 0) Then
            m_SngCalc.grdJG.Rows.Clear()
            m_SngCalc.lblComponentNameQD.Content = ""
            Dim singleComponentResult As SingleGJCount = New SingleGJCount
            Dim arrResult As New ArrayList
            Dim countRec As CountRecClass
            Dim nodeuse As Collection = Nothing

            ' The two branches differ only in the SQL text chosen by DBOperationClass.GetMode. The
            ' record handling is the same in both.
            If DBOperationClass.GetMode = 1 Then
                For Each node As Collection In SingleCalcResultModule.SingleCalcQDDEResult
                    nodeuse = CType(node, Collection)
                    Dim colTemp As Collection = Nothing
                    For Each colTemp In nodeuse
                        For Each countRec In colTemp
                            If Not IsDBNull(countRec.name) AndAlso countRec.name.Length > 0 Then
                                m_SngCalc.lblComponentNameQD.Content = GetString(51902) & countRec.name
                            End If
                            Dim CalRe As DataSet = Nothing
                            Dim strSQL As String = GetString(52050)
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(countRec.pid)
                            If g_db.QueryInterfacePara(strSQL, CalRe, "") Then
                                If CalRe.Tables(0).Rows.Count = 0 Then

                                Else
                                    singleComponentResult.fid = countRec.fid
                                    ' Unlike the loader for the second grid, these columns are
                                    ' cast with no DBNull check, so every column the query returns
                                    ' must hold a value.
                                    singleComponentResult.id = CType(CalRe.Tables(0).Rows(0)(GetString(2728)), String)
                                    singleComponentResult.parentId = CType(CalRe.Tables(0).Rows(0)(GetString(52352)), String)
                                    singleComponentResult.propert = CType(CalRe.Tables(0).Rows(0)(GetString(52008)), String)
                                    singleComponentResult.countitem = CType(CalRe.Tables(0).Rows(0)(GetString(37888)), String)
                                    singleComponentResult.qd_no = CType(CalRe.Tables(0).Rows(0)(GetString(45574)), String)
                                    ' Same display-name rule as in LoadZDYCalcResult: name,
                                    ' separator and remark, with all commas removed.
                                    singleComponentResult.qd_na = CType(CalRe.Tables(0).Rows(0)(GetString(49098)), String) & GetString(52028) & countRec.remark
                                    Dim temp As String = singleComponentResult.qd_na
                                    Dim ca As String = ""
                                    If Not temp Is Nothing AndAlso temp.Length > 0 Then
                                        Dim aaaTemp() As String = temp.Split(",")
                                        For Each a As String In aaaTemp
                                            ca = ca & a
                                        Next
                                        singleComponentResult.qd_na = ca
                                    End If
                                    singleComponentResult.dw = CType(CalRe.Tables(0).Rows(0)(GetString(52036)), String)
                                    singleComponentResult.formula = countRec.formula
                                    singleComponentResult.result = ComponentMath.CTDbl(countRec.result)
                                    arrResult.Add(singleComponentResult)
                                End If
                            End If
                        Next

                    Next

                Next
            Else
                For Each node As Collection In SingleCalcResultModule.SingleCalcQDDEResult
                    nodeuse = CType(node, Collection)
                    Dim colTemp As Collection = Nothing
                    For Each colTemp In nodeuse
                        For Each countRec In colTemp
                            If Not IsDBNull(countRec.name) AndAlso countRec.name.Length > 0 Then
                                m_SngCalc.lblComponentNameQD.Content = GetString(51902) & countRec.name
                            End If
                            Dim CalRe As DataSet = Nothing
                            Dim strSQL As String = GetString(52374)
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(countRec.pid)
                            If g_db.QueryInterfacePara(strSQL, CalRe, "") Then
                                If CalRe.Tables(0).Rows.Count = 0 Then

                                Else
                                    singleComponentResult.fid = countRec.fid
                                    singleComponentResult.id = CType(CalRe.Tables(0).Rows(0)(GetString(2728)), String)
                                    singleComponentResult.parentId = CType(CalRe.Tables(0).Rows(0)(GetString(52352)), String)
                                    singleComponentResult.propert = CType(CalRe.Tables(0).Rows(0)(GetString(52008)), String)
                                    singleComponentResult.countitem = CType(CalRe.Tables(0).Rows(0)(GetString(37888)), String)
                                    singleComponentResult.qd_no = CType(CalRe.Tables(0).Rows(0)(GetString(45574)), String)
                                    singleComponentResult.qd_na = CType(CalRe.Tables(0).Rows(0)(GetString(49098)), String) & GetString(52028) & countRec.remark
                                    Dim temp As String = singleComponentResult.qd_na
                                    Dim ca As String = ""
                                    If Not temp Is Nothing AndAlso temp.Length > 0 Then
                                        Dim aaaTemp() As String = temp.Split(",")
                                        For Each a As String In aaaTemp
                                            ca = ca & a
                                        Next
                                        singleComponentResult.qd_na = ca
                                    End If
                                    singleComponentResult.dw = CType(CalRe.Tables(0).Rows(0)(GetString(52036)), String)
                                    singleComponentResult.formula = countRec.formula
                                    singleComponentResult.result = ComponentMath.CTDbl(countRec.result)
                                    arrResult.Add(singleComponentResult)
                                End If
                            End If
                        Next

                    Next

                Next
            End If


            ' This settings query has no null or row-count check, so it must return a table with
            ' at least one row.
            If arrResult.Count > 0 Then
                Dim stringsql As String = GetString(52568)
                Dim myds As DataSet = Nothing
                g_db.SqlParameters.Clear()
                g_db.QueryInterfacePara(stringsql, myds, "")
                Dim sigleData As New Collection
                ' A value of 0 selects grouped order. Each parent-kind entry is followed by its
                ' child-kind entries, and the third kind is added at the end. Any other value
                ' lists all positive entries in their original order.
                If CType(myds.Tables(0).Rows(0)(GetString(52628)), Integer) = 0 Then
                    For i As Integer = 0 To arrResult.Count - 1
                        ' Entries whose propert matches none of the three kinds compared in this
                        ' branch are never shown in grouped order.
                        If CType(arrResult(i), SingleGJCount).propert = GetString(52640) Then
                            sigleData.Clear()
                            sigleData.Add(arrResult(i))
                            If IsResultMorethanZero(sigleData) Then
                                Dim Fid As String = CType(arrResult(i), SingleGJCount).fid.ToString
                                Dim jsItem As String = CType(arrResult(i), SingleGJCount).countitem
                                Dim formula As String = ""
                                Dim jg As String = ""
                                If Me.m_colStanderResult.Contains(Fid & jsItem) Then
                                    formula = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).formula
                                    jg = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).result
                                End If
                                m_SngCalc.grdJG.Rows.Add(CType(arrResult(i), SingleGJCount).fid, CType(arrResult(i), SingleGJCount).id, CType(arrResult(i), SingleGJCount).countitem, CType(arrResult(i), SingleGJCount).qd_no, CType(arrResult(i), SingleGJCount).qd_na, CType(arrResult(i), SingleGJCount).dw, CType(arrResult(i), SingleGJCount).formula, CType(arrResult(i), SingleGJCount).result, formula, jg)
                                ' Children are found by parentId equal to the parent's id, and are
                                ' listed only under a parent that passed the check above zero. A
                                ' child whose parent is filtered out does not appear.
                                For j As Integer = 0 To arrResult.Count - 1
                                    If CType(arrResult(j), SingleGJCount).propert = GetString(52648) Then
                                        If CType(arrResult(j), SingleGJCount).parentId = CType(arrResult(i), SingleGJCount).id Then
                                            sigleData.Clear()
                                            sigleData.Add(arrResult(j))
                                            If IsResultMorethanZero(sigleData) Then
                                                Fid = CType(arrResult(j), SingleGJCount).fid.ToString
                                                jsItem = CType(arrResult(j), SingleGJCount).countitem
                                                formula = ""
                                                jg = ""
                                                If Me.m_colStanderResult.Contains(Fid & jsItem) Then
                                                    formula = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).formula
                                                    jg = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).result
                                                End If
                                                m_SngCalc.grdJG.Rows.Add(CType(arrResult(j), SingleGJCount).fid, CType(arrResult(j), SingleGJCount).id, CType(arrResult(j), SingleGJCount).countitem, CType(arrResult(j), SingleGJCount).qd_no, CType(arrResult(j), SingleGJCount).qd_na, CType(arrResult(j), SingleGJCount).dw, CType(arrResult(j), SingleGJCount).formula, CType(arrResult(j), SingleGJCount).result, formula, jg)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    Next
                    ' Third-kind entries are listed after all parents and children, each kept only
                    ' if its result is above zero.
                    For j As Integer = 0 To arrResult.Count - 1
                        If CType(arrResult(j), SingleGJCount).propert = GetString(52656) Then
                            sigleData.Clear()
                            sigleData.Add(arrResult(j))
                            If IsResultMorethanZero(sigleData) Then
                                Dim Fid As String = CType(arrResult(j), SingleGJCount).fid.ToString
                                Dim jsItem As String = CType(arrResult(j), SingleGJCount).countitem
                                Dim formula As String = ""
                                Dim jg As String = ""
                                If Me.m_colStanderResult.Contains(Fid & jsItem) Then
                                    formula = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).formula
                                    jg = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).result
                                End If
                                m_SngCalc.grdJG.Rows.Add(CType(arrResult(j), SingleGJCount).fid, CType(arrResult(j), SingleGJCount).id, CType(arrResult(j), SingleGJCount).countitem, CType(arrResult(j), SingleGJCount).qd_no, CType(arrResult(j), SingleGJCount).qd_na, CType(arrResult(j), SingleGJCount).dw, CType(arrResult(j), SingleGJCount).formula, CType(arrResult(j), SingleGJCount).result, formula, jg)
                            End If
                        End If
                    Next
                Else
                    ' Flat mode keeps the original order and applies only the check above zero.
                    For i As Integer = 0 To arrResult.Count - 1
                        sigleData.Clear()
                        sigleData.Add(arrResult(i))
                        If IsResultMorethanZero(sigleData) Then
                            Dim Fid As String = CType(arrResult(i), SingleGJCount).fid.ToString
                            Dim jsItem As String = CType(arrResult(i), SingleGJCount).countitem
                            Dim formula As String = ""
                            Dim jg As String = ""
                            If Me.m_colStanderResult.Contains(Fid & jsItem) Then
                                formula = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).formula
                                jg = CType(Me.m_colStanderResult(Fid & jsItem), CalcResultData).result
                            End If
                            m_SngCalc.grdJG.Rows.Add(CType(arrResult(i), SingleGJCount).fid, CType(arrResult(i), SingleGJCount).id, CType(arrResult(i), SingleGJCount).countitem, CType(arrResult(i), SingleGJCount).qd_no, CType(arrResult(i), SingleGJCount).qd_na, CType(arrResult(i), SingleGJCount).dw, CType(arrResult(i), SingleGJCount).formula, CType(arrResult(i), SingleGJCount).result, formula, jg)
                        End If
                    Next
                End If
                ' The form receives the full list, including entries that were not added to the
                ' grid.
                m_SngCalc.arrResult = arrResult
            End If
            ' Appends the extra formula text and amounts to the rows of grdJG, in the same way
            ' AddZDYJDSZFormula does for grdJG1.
            AddJDSZFormula(m_SngCalc)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the first item is a SingleGJCount or SingleGJZDYCount whose result is
    ''' strictly above zero. An empty collection, Nothing or any other item type gives False.
    ''' </summary>
    Public Function IsResultMorethanZero(ByVal sngResultCol As Collection) As Boolean
        If sngResultCol Is Nothing OrElse sngResultCol.Count = 0 Then
            Return False
        End If
        Dim obj As Object
        ' A VB Collection is 1-based, so index 1 is the first item. Any further items are ignored.
        obj = sngResultCol(1)
        Dim result As Double = 0
        ' An item of another type leaves result at 0, which makes the method return False.
        If TypeOf obj Is SingleGJCount Then
            result = CType(obj, SingleGJCount).result
        ElseIf TypeOf obj Is SingleGJZDYCount Then
            result = CType(obj, SingleGJZDYCount).result
        End If
        If result > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Same algorithm as AddZDYJDSZFormula, but for grdJG and singleQDDECalcCtrl, using a different
    ''' query string.
    ''' </summary>
    Private Sub AddJDSZFormula(ByVal m_SngCalc As SingleCalcResultComparison)
        ' The two query parameters are again read from cells 0 and 1, the fid and id columns of
        ' the ten-cell row.
        If m_SngCalc.grdJG.RowCount > 0 Then
            For i As Integer = 0 To m_SngCalc.grdJG.RowCount - 1
                Dim Fid As Integer = CType(m_SngCalc.grdJG.Rows(i).Cells(0).Value, Integer)
                Dim countitem As Integer = CType(m_SngCalc.grdJG.Rows(i).Cells(1).Value, Integer)
                Dim strSQL As String = ""
                Dim CalRe As DataSet = Nothing
                strSQL = GetString(51306)
                g_db.SqlParameters.Clear()
                g_db.SqlParameters.Add(Fid)
                g_db.SqlParameters.Add(countitem)

                g_db.QueryInterfacePara(strSQL, CalRe, "")
                If Not CalRe Is Nothing AndAlso Not CalRe.Tables Is Nothing AndAlso Not CalRe.Tables.Count = 0 AndAlso CalRe.Tables(0).Rows.Count > 0 Then
                    ' A non-empty formula gets a separator that depends on the first character of
                    ' the extra text. An empty formula gets the extra text wrapped in fixed
                    ' strings. Both cases add round(extra, 3) to cell 7, rounded to three places.
                    If Not m_SngCalc.grdJG.Rows(i).Cells(6).Value Is Nothing AndAlso CType(m_SngCalc.grdJG.Rows(i).Cells(6).Value, String).Length > 0 Then
                        If Not CalRe.Tables(0).Rows(0)(0) Is Nothing AndAlso CalRe.Tables(0).Rows(0)(0).ToString.Length > 0 Then
                            If CalRe.Tables(0).Rows(0)(0).ToString.Substring(0, 1) = GetString(4064) Then
                                m_SngCalc.grdJG.Rows(i).Cells(6).Value += GetString(50722) & CalRe.Tables(0).Rows(0)(0).ToString.Substring(1)
                            Else
                                m_SngCalc.grdJG.Rows(i).Cells(6).Value += GetString(50736) & CalRe.Tables(0).Rows(0)(0).ToString
                            End If
                            m_SngCalc.grdJG.Rows(i).Cells(7).Value = CStr(Math.Round(CType(m_SngCalc.grdJG.Rows(i).Cells(7).Value, Double) + Math.Round(CType(CalRe.Tables(0).Rows(0)(1), Double), 3), 3))
                        End If
                    Else
                        m_SngCalc.grdJG.Rows(i).Cells(6).Value += GetString(50750) & CalRe.Tables(0).Rows(0)(0).ToString & GetString(5344)
                        m_SngCalc.grdJG.Rows(i).Cells(7).Value = CStr(Math.Round(CType(m_SngCalc.grdJG.Rows(i).Cells(7).Value, Double) + Math.Round(CType(CalRe.Tables(0).Rows(0)(1), Double), 3), 3))
                    End If
                End If
            Next

        End If
        ' The detail boxes show the queried values for the current row only. Without a current row
        ' they are left as they were.
        If Not m_SngCalc.grdJG.CurrentRow Is Nothing Then
            Dim Fid As Integer = CType(m_SngCalc.grdJG.CurrentRow.Cells(0).Value, Integer)
            Dim countitem As Integer = CType(m_SngCalc.grdJG.CurrentRow.Cells(1).Value, Integer)
            m_SngCalc.singleQDDECalcCtrl.RichTxtbds.Text = ""
            m_SngCalc.singleQDDECalcCtrl.RichTxtjg.Text = GetString(13518)
            Dim strSQL As String = ""
            Dim CalRe As DataSet = Nothing
            strSQL = GetString(51306)
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(Fid)
            g_db.SqlParameters.Add(countitem)

            g_db.QueryInterfacePara(strSQL, CalRe, "")
            If Not CalRe Is Nothing AndAlso Not CalRe.Tables Is Nothing AndAlso Not CalRe.Tables.Count = 0 Then
                If CalRe.Tables(0).Rows.Count > 0 Then
                    m_SngCalc.singleQDDECalcCtrl.RichTxtbds.Text = CalRe.Tables(0).Rows(0)(0)
                    m_SngCalc.singleQDDECalcCtrl.RichTxtjg.Text = CalRe.Tables(0).Rows(0)(1)
                Else
                    m_SngCalc.singleQDDECalcCtrl.RichTxtbds.Text = ""
                    m_SngCalc.singleQDDECalcCtrl.RichTxtjg.Text = GetString(13518)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Recalculates only when needed, then always refreshes the grids from the module results. With
    ''' nothing selected, it shows any pending results and then forgets both the results and the
    ''' former selection.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' Only the first selected id is used. Any other selected elements are ignored.
        Dim ids As List(Of ElementId) = app.ActiveUIDocument.Selection.GetElementIds()
        Dim doc As Document = app.ActiveUIDocument.Document
        PubModule.m_uiApp = app
        PubModule.m_doc = doc
        PubModule.m_app = app.Application
        Dim arrResult As Collection = Nothing
        Dim arrZdyResult As Collection = Nothing
        ' The else branch handles an empty selection.
        If ids.Count > 0 Then
            Dim elem As Element = doc.GetElement(ids(0))
            Dim dwAttach As Element = Nothing
            ' When the element is reported as attached, the element returned through the second
            ' argument is used for the comparison and the calculation.
            Dim isAttach As Boolean = BaseGraphy.IsAttachElem(elem, dwAttach)
            If isAttach Then
                elem = dwAttach
            End If
            Dim doCalc As Boolean = False
            ' A recalculation happens when there is no previous element, when the element differs
            ' from the previous one, or when the model was flagged as modified or the command was
            ' explicitly clicked.
            If SingleCalcResultComparison.m_FormerIds Is Nothing OrElse SingleCalcResultComparison.m_FormerIds.Count = 0 Then
                doCalc = True
            Else
                ' Compares against the id saved below, which is the host id in the attached case,
                ' so selecting the same attached element again does not trigger a new calculation.
                If SingleCalcResultComparison.m_FormerIds(0).IntegerValue <> elem.Id.IntegerValue Then
                    doCalc = True
                Else
                    If SingleCalcResultModule.IsSingleModelModified OrElse PubModule.isClickSingleCalcCmd Then
                        doCalc = True
                    End If
                End If
            End If
            If doCalc Then
                ' The attached case replaces the saved selection with the single host id, so the
                ' comparison above works on the element that was actually calculated.
                SingleCalcResultComparison.m_FormerIds = app.ActiveUIDocument.Selection.GetElementIds()
                If isAttach Then
                    SingleCalcResultComparison.m_FormerIds = New List(Of ElementId)
                    SingleCalcResultComparison.m_FormerIds.Add(elem.Id)
                End If
                ' Init has to prepare condition, data and memory properties before the
                ' calculation. The Finally block clears them again even when the calculation
                ' throws.
                Dim calcClass As New CalcClass
                Dim init As New Init
                init.InitCondition(doc)
                init.InitData(doc)
                init.InitMemoryProper()
                Dim floorAttachElem As Element = Nothing
                ' A second attachment check is made on the element already chosen, and a match
                ' switches again to the element it returns.
                If BaseGraphy.IsAttachElem(elem, floorAttachElem) Then
                    elem = floorAttachElem
                End If
                ' This flag is set before unjoining and calculating and is not reset in this
                ' method.
                PubModule.IsSingleComponentCalc = True
                ' The unjoin runs in its own transaction before the Try block. It rolls itself
                ' back on failure, so the calculation still proceeds.
                UnJoinGeometry(doc, elem)
                Try

                    Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, PubModule.m_doc, GetString(4326))

                    Dim replaceSucess As Boolean = False
                    ' For four component class names, a Floor element is recreated from its edges
                    ' and the new element is used for the calculation. If creation returns
                    ' Nothing, the original element is kept.
                    If className = GetString(3796) OrElse className = GetString(2244) OrElse className = GetString(16506) OrElse className = GetString(16526) Then
                        If TypeOf elem Is Floor Then
                            Dim creationClass As New CreationClass
                            Dim replaceElem As Element = creationClass.CreateFloorByEdgeArray(doc, doc.Application, elem, Nothing)
                            If Not replaceElem Is Nothing Then
                                elem = replaceElem
                                replaceSucess = True
                            End If
                        End If

                    End If

                    ' An empty class name clears both labels and grids, but the calculation below
                    ' still runs.
                    If className Is Nothing OrElse className = "" Then
                        m_SngCalc.lblComonentNameItem.Content = ""
                        m_SngCalc.lblComponentNameQD.Content = ""
                        m_SngCalc.grdJG.Rows.Clear()
                        m_SngCalc.grdJG1.Rows.Clear()
                    End If
                    ' The two collections the call returns through its arguments are stored in the
                    ' module, where AddSingleCalcData reads them.
                    calcClass.CalcSingleCPT(elem, arrResult, arrZdyResult, Nothing)
                    SingleCalcResultModule.SingleCalcQDDEResult = arrResult
                    SingleCalcResultModule.SingleCalcZDYResult = arrZdyResult
                    ' For one of the four class names, the selection is moved to the recreated
                    ' floor, so the element selected is the one that was calculated.
                    If replaceSucess AndAlso Not elem Is Nothing AndAlso TypeOf elem Is Floor Then
                        If className = GetString(3796) Then
                            RevitVersionClass.SetSelectElemId(app.ActiveUIDocument, elem.Id)
                        End If

                    End If

                Catch ex As Exception
                    ' On any exception the display is cleared and the message is shown for the
                    ' element. The module results are not changed here.
                    m_SngCalc.lblComonentNameItem.Content = ""
                    m_SngCalc.lblComponentNameQD.Content = ""
                    m_SngCalc.grdJG.Rows.Clear()
                    m_SngCalc.grdJG1.Rows.Clear()
                    Dim prompt As New Prompt
                    prompt.ShowExceptionMessage(elem, ex.ToString)
                Finally
                    ' The modified flag is reset even when the calculation fails, so the same
                    ' element is not recalculated until it is flagged again or the command is
                    ' clicked.
                    init.ClearMemoryProper()
                    init.ClearData()
                    SingleCalcResultModule.IsSingleModelModified = False
                End Try
                ' Runs only after a calculation. When no recalculation is needed, the grids keep
                ' their current contents.
                AddSingleCalcData(m_SngCalc)
            End If
        Else
            ' Loads any results still held in the module before they are cleared on the next two
            ' lines.
            AddSingleCalcData(m_SngCalc)
            SingleCalcResultModule.SingleCalcQDDEResult = Nothing
            SingleCalcResultModule.SingleCalcZDYResult = Nothing
            ' Clearing the former ids makes the next non-empty selection always trigger a
            ' calculation.
            If SingleCalcResultComparison.m_FormerIds IsNot Nothing Then
                SingleCalcResultComparison.m_FormerIds.Clear()
            End If
            SingleCalcResultModule.IsSingleModelModified = False
        End If
        ' The explicit-click flag affects only one Execute call, whichever branch was taken.
        PubModule.isClickSingleCalcCmd = False
    End Sub

    ''' <summary>
    ''' Removes the joins at both ends of a wall, then recurses into each element that was joined
    ''' there. Elements that are not walls are left unchanged.
    ''' </summary>
    Public Sub UnjoinWall(doc As Document, elem As Element)
        Dim trans As New Transaction(doc, GetString(52664))
        Try
            If TypeOf elem Is Wall Then
                Dim locationCurve As LocationCurve = elem.Location
                ' ElementsAtJoin(0) is read before the join is disallowed, so the list still holds
                ' the elements to recurse into.
                Dim joints As ElementArray = locationCurve.ElementsAtJoin(0)
                If joints.Size > 0 Then
                    ' One Transaction object is started and committed twice per end: first to
                    ' disallow the join, then to set the join type to the value cast from -1.
                    trans.Start()
                    WallUtils.DisallowWallJoinAtEnd(elem, 0)
                    trans.Commit()
                    trans.Start()
                    locationCurve.JoinType(0) = CType(-1, JoinType)
                    trans.Commit()
                    ' Each joined element is passed back into this method, where the TypeOf check
                    ' skips any that is not a wall.
                    For Each joint As Element In joints
                        UnjoinWall(doc, joint)
                    Next
                End If
                Dim joints1 As ElementArray = locationCurve.ElementsAtJoin(1)
                If joints1.Size > 0 Then
                    trans.Start()
                    WallUtils.DisallowWallJoinAtEnd(elem, 1)
                    trans.Commit()
                    trans.Start()
                    locationCurve.JoinType(1) = CType(-1, JoinType)
                    trans.Commit()
                    For Each joint As Element In joints1
                        UnjoinWall(doc, joint)
                    Next
                End If
            End If
        Catch ex As Exception
            ' Only an open transaction is rolled back. Changes already committed at an earlier end
            ' or in an earlier recursion stay in the model.
            If trans.HasStarted Then
                trans.RollBack()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Picks an unjoin routine by the element's component name property and runs it inside one
    ''' transaction. Any exception rolls back every change made by that routine.
    ''' </summary>
    Private Sub UnJoinGeometry(ByVal doc As Document, ByVal curElem As Element)
        Dim trans As New Transaction(doc, GetString(924))
        trans.Start()
        Try
            Dim ComponentName As String = String.Empty
            ComponentName = RevitDBOClass.GetProperValue(curElem, doc, GetString(4326))

            ' Two names only remove element cutting, and a group of six names use UnjoinGirder.
            ' One name unjoins geometry with the flag True.
            If ComponentName = GetString(2142) OrElse ComponentName = GetString(7440) Then
                UnJoinElems.RemoveElementCutting(doc, curElem)
            ElseIf ComponentName = GetString(3206) OrElse ComponentName = GetString(6788) OrElse ComponentName = GetString(6798) OrElse ComponentName = GetString(6780) OrElse
            ComponentName = GetString(6806) OrElse ComponentName = GetString(2286) Then
                UnJoinElems.UnjoinGirder(doc, curElem)
            ElseIf ComponentName = GetString(11722) Then
                RevitVersionClass.UnjoinGeometry(doc, curElem, True)

            Else
                ' Four names unjoin the wall with its decoration before unjoining geometry. All
                ' other names unjoin geometry first and then remove element cutting.
                If ComponentName = GetString(4488) OrElse ComponentName = GetString(4500) OrElse ComponentName = GetString(4468) OrElse ComponentName = GetString(4478) Then
                    UnJoinElems.UnjoinWallSingleWithDecorate(doc, curElem)
                    RevitVersionClass.UnjoinGeometry(doc, curElem, False)
                Else
                    RevitVersionClass.UnjoinGeometry(doc, curElem, False)
                    UnJoinElems.RemoveElementCutting1(doc, curElem)
                End If
            End If

            ' The commit is inside the Try block, so a failure during commit also leads to a
            ' rollback.
            trans.Commit()
        Catch ex As Exception
            trans.RollBack()
        End Try
    End Sub
    ''' <summary>
    ''' Revit reads this name for the external event handler. The text comes from the resource
    ''' lookup.
    ''' </summary>
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return GetString(52680)
    End Function
End Class
