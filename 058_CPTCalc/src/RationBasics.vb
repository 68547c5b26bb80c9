''' <summary>
''' Loads material, conversion and category records from a SQLite database file into in-memory
''' collections that other code reads through the public fields. Connection must run first, because
''' every Get method queries through the connection object it creates, and Disconnection disposes
''' that object afterwards. Each Get method runs one SELECT and replaces its own field, turning DB
''' nulls into 0 or empty strings. GetAllRationCategory must precede GetRationCatagoryLevel1, which
''' must precede GetRationCatagoryLevel2, since each builds on the field the previous one fills.
''' CLB, CLZC and CLLB are plain records holding one row each.
''' </summary>
Public Class RationBasics
    ''' <summary>
    ''' ÍÁ×ÊÔ´¿âÎÄ¼þÂ·¾¶
    ''' </summary>
    Public m_filePath As String
    ''' <summary>
    ''' ²ÄÁÏ¿â°´ÕÕ±àºÅ×öKey×ÖµäÊý¾Ý,Value CLBÊµÌå
    ''' </summary>
    Public m_dicCLBKeyIsBH As Dictionary(Of String, CLB)
    ''' <summary>
    ''' ²ÄÁÏ¿â°´ÕÕID×öKey×ÖµäÊý¾Ý,Value CLBÊµÌå
    ''' </summary>
    Public m_dicCLBKeyIsID As Dictionary(Of Integer, CLB)
    ''' <summary>
    ''' CLzcKeyIsParentId,ValueÎªId¼¯ºÏ
    ''' ÆäÖÐId´ú±í²ãÖ§ÐÅÏ¢
    ''' </summary>
    Public m_dicCLZC As Dictionary(Of Integer, Collection)
    ''' <summary>
    ''' Shared by all query methods; it is Nothing until Connection runs and again after
    ''' Disconnection.
    ''' </summary>
    Private m_sqlitedbClass As SQLiteDbClass
    ''' <summary>
    ''' ËùÓÐÎï×Ê
    ''' </summary>
    Public m_colCLLB As Collection
    ''' <summary>
    ''' Ò»¼¶·ÖÀà£¬keyÊÇid£¬valueÊÇÊµÌå
    ''' </summary>
    Public m_dicCLLB1 As Dictionary(Of Integer, CLLB)
    ''' <summary>
    ''' ¶þ¼¶·ÖÀà£¬keyÊÇid£¬valueÊÇÊµÌå
    ''' </summary>
    Public m_dicCLLB2 As Dictionary(Of Integer, CLLB)

    ''' <summary>
    ''' A new database object is created on every call, but login happens only when m_filePath is
    ''' non-blank, so a blank path leaves an object that was never logged in.
    ''' </summary>
    Public Sub Connection()
        Me.m_sqlitedbClass = New SQLiteDbClass()
        If Not String.IsNullOrWhiteSpace(Me.m_filePath) Then

            Me.m_sqlitedbClass.DbLogin(Me.m_filePath, "")
        End If
    End Sub

    ''' <summary>
    ''' Requires a prior Connection, since the field is dereferenced without a Nothing check.
    ''' </summary>
    Public Sub Disconnection()
        Me.m_sqlitedbClass.Dispose()
        Me.m_sqlitedbClass = Nothing
    End Sub

    ''' <summary>
    ''' »ñÈ¡²ÄÁÏ¿âÄÚ²ÄÁÏ
    ''' </summary>
    Public Sub GetMaterialKeyIsBH()
        ' The dictionary is replaced, not cleared, so callers holding the old instance keep the
        ' previous data.
        Me.m_dicCLBKeyIsBH = New Dictionary(Of String, CLB)
        Dim sql As String = "SELECT id,clbh,clmc,cldw,gg,lb FROM clb"
        Dim ds As DataSet = Nothing
        ' The result arrives through ds; when no table comes back, the guard below leaves the new
        ' dictionary empty.
        Me.m_sqlitedbClass.QueryInterfacePara(sql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim id As Integer = 0
                Dim clbh As String = ""
                If Not IsDBNull(dr("id")) Then id = dr("id")
                If Not IsDBNull(dr("clbh")) Then clbh = dr("clbh")
                ' Rows with id 0 or an empty code are skipped, including rows where either column
                ' was null and kept its default.
                If Not (id = 0 OrElse clbh = "") Then
                    Dim clmc As String = ""
                    Dim cldw As String = ""
                    Dim gg As String = ""
                    Dim lb As String = ""
                    If Not IsDBNull(dr("clmc")) Then clmc = dr("clmc")
                    If Not IsDBNull(dr("cldw")) Then cldw = dr("cldw")
                    If Not IsDBNull(dr("gg")) Then gg = dr("gg")
                    If Not IsDBNull(dr("lb")) Then lb = dr("lb")
                    ' When several rows share a code, the first row returned wins and later ones
                    ' are dropped silently.
                    If Not Me.m_dicCLBKeyIsBH.ContainsKey(clbh) Then
                        Dim material As New CLB() With {.id = id, .CLBH = clbh, .CLDW = cldw, .CLGG = gg, .CLLB = lb, .CLMC = clmc}
                        Me.m_dicCLBKeyIsBH.Add(clbh, material)
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' »ñÈ¡²ÄÁÏÃû³Æ£¬ÒÔCLID×ökey
    ''' </summary>
    Public Sub GetMaterialKeyIsID()
        ' Runs the same query as GetMaterialKeyIsBH but keys by id; a row still needs a non-empty
        ' clbh to be kept.
        Me.m_dicCLBKeyIsID = New Dictionary(Of Integer, CLB)
        Dim sql As String = "SELECT id,clbh,clmc,cldw,gg,lb FROM clb"
        Dim ds As DataSet = Nothing
        Me.m_sqlitedbClass.QueryInterfacePara(sql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim id As Integer = 0
                Dim clbh As String = ""
                If Not IsDBNull(dr("id")) Then id = dr("id")
                If Not IsDBNull(dr("clbh")) Then clbh = dr("clbh")
                If Not (id = 0 OrElse clbh = "") Then
                    Dim clmc As String = ""
                    Dim cldw As String = ""
                    Dim gg As String = ""
                    Dim lb As String = ""
                    If Not IsDBNull(dr("clmc")) Then clmc = dr("clmc")
                    If Not IsDBNull(dr("cldw")) Then cldw = dr("cldw")
                    If Not IsDBNull(dr("gg")) Then gg = dr("gg")
                    If Not IsDBNull(dr("lb")) Then lb = dr("lb")
                    ' Duplicate ids keep the first row returned.
                    If Not Me.m_dicCLBKeyIsID.ContainsKey(id) Then
                        Dim material As New CLB() With {.id = id, .CLBH = clbh, .CLDW = cldw, .CLGG = gg, .CLLB = lb, .CLMC = clmc}
                        Me.m_dicCLBKeyIsID.Add(id, material)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' »ñÈ¡²ÄÁÏ¸ù¾Ý·Ö±ð
    ''' </summary>
    Public Sub GetMaterialElement()
        ' Groups every clzc row under its pid, so each key maps to a Collection of CLZC elements.
        Me.m_dicCLZC = New Dictionary(Of Integer, Collection)
        Dim sql As String = "select id,pid,ycl_id,change,px from clzc"
        Dim ds As DataSet = Nothing
        Me.m_sqlitedbClass.QueryInterfacePara(sql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            ' Reassigned for each kept row to the existing or newly created group for that pid.
            Dim col As Collection = Nothing
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim id As Integer = 0
                Dim clid As Integer = 0
                If Not IsDBNull(dr("pid")) Then id = dr("pid")
                If Not IsDBNull(dr("ycl_id")) Then clid = dr("ycl_id")
                ' Rows with a null or zero pid or ycl_id are dropped.
                If Not (id = 0 OrElse clid = 0) Then
                    Dim changeValue As Double = 0.0
                    Dim px As Integer = 0
                    If Not IsDBNull(dr("change")) Then changeValue = dr("change")
                    If Not IsDBNull(dr("px")) Then px = dr("px")
                    Dim element As New CLZC() With {.parentId = id, .CLID = clid, .transformValue = changeValue, .sort = px}
                    ' Example: rows (pid 5, ycl_id 10), (pid 5, ycl_id 11), (pid 7, ycl_id 10)
                    ' give key 5 with two elements and key 7 with one, in query order; px is
                    ' stored but not used for ordering, and duplicate rows are all added.
                    If Me.m_dicCLZC.ContainsKey(id) Then
                        col = Me.m_dicCLZC(id)
                    Else
                        col = New Collection
                        Me.m_dicCLZC.Add(id, col)
                    End If
                    col.Add(element)
                End If
            Next

        End If

    End Sub
    ''' <summary>
    ''' »ñÈ¡ËùÓÐÎï×Ê
    ''' </summary>
    Public Sub GetAllRationCategory()
        ' Holds every cllb row with a non-zero id in query order, without removing duplicates.
        Me.m_colCLLB = New Collection
        Dim sql As String = "select id,lbmc,lb,lbbm,pid,px from cllb"
        Dim ds As DataSet = Nothing
        Me.m_sqlitedbClass.QueryInterfacePara(sql, ds, "")
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim id As Integer = 0
                If Not IsDBNull(dr("id")) Then id = dr("id")
                If id <> 0 Then
                    Dim lbmc As String = ""
                    Dim gi As String = ""
                    Dim lbbm As String = ""
                    Dim pid As Integer = 0
                    Dim px As Integer = 0
                    If Not IsDBNull(dr("lbmc")) Then lbmc = dr("lbmc")
                    If Not IsDBNull(dr("lb")) Then gi = dr("lb")
                    If Not IsDBNull(dr("lbbm")) Then lbbm = dr("lbbm")
                    ' A null pid becomes 0, which GetRationCatagoryLevel1 treats as top level.
                    If Not IsDBNull(dr("pid")) Then pid = dr("pid")
                    If Not IsDBNull(dr("px")) Then px = dr("px")
                    Dim category As New CLLB() With {.id = id, .LBMC = lbmc, .gi = gi, .LBBM = lbbm, .parentId = pid, .sort = px}
                    Me.m_colCLLB.Add(category)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' »ñÈ¡²ÄÁÏÀà±ðµÄÒ»¼¶²ã
    ''' </summary>
    Public Sub GetRationCatagoryLevel1()
        ' Takes categories whose parentId is 0; if GetAllRationCategory has not run, the
        ' dictionary stays empty.
        Me.m_dicCLLB1 = New Dictionary(Of Integer, CLLB)
        If Me.m_colCLLB IsNot Nothing AndAlso Me.m_colCLLB.Count > 0 Then
            For Each ration As CLLB In Me.m_colCLLB
                ' A repeated id keeps the first category seen.
                If ration.parentId = 0 AndAlso Not Me.m_dicCLLB1.ContainsKey(ration.id) Then
                    Me.m_dicCLLB1.Add(ration.id, ration)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' »ñÈ¡²ÄÁÏÀà±ðµÄ¶þ¼¶²ã
    ''' </summary>
    Public Sub GetRationCatagoryLevel2()
        ' Example: categories id 1 (pid 0), id 2 (pid 1) and id 3 (pid 2) give level 1 {1} and
        ' level 2 {2}; id 3 lands in neither dictionary.
        Me.m_dicCLLB2 = New Dictionary(Of Integer, CLLB)
        ' An empty level-1 dictionary leaves level 2 empty as well.
        If Me.m_colCLLB IsNot Nothing AndAlso Me.m_colCLLB.Count > 0 AndAlso Me.m_dicCLLB1 IsNot Nothing AndAlso Me.m_dicCLLB1.Count > 0 Then
            For Each ration As CLLB In Me.m_colCLLB
                If Me.m_dicCLLB1.ContainsKey(ration.parentId) AndAlso Not Me.m_dicCLLB2.ContainsKey(ration.id) Then
                    Me.m_dicCLLB2.Add(ration.id, ration)
                End If
            Next
        End If
    End Sub
End Class
''' <summary>
''' ²ÄÁÏ¿â²ÄÁÏ
''' </summary>
Public Class CLB
    Public id As Integer
    Public CLBH As String
    Public CLMC As String
    Public CLDW As String
    ''' <summary>
    ''' Filled from the gg column.
    ''' </summary>
    Public CLGG As String
    ''' <summary>
    ''' Text from the lb column, not a link to a CLLB object.
    ''' </summary>
    Public CLLB As String
End Class
''' <summary>
''' ÅäÖÃ±í£¬¸ù¾Ý¸ù·Ö±ð»ñÈ¡
''' </summary>
Public Class CLZC
    ''' <summary>
    ''' The pid value that also serves as the grouping key in m_dicCLZC.
    ''' </summary>
    Public parentId As Integer
    Public CLID As Integer
    ''' <summary>
    ''' Read from the change column; stays 0.0 when that column is null.
    ''' </summary>
    Public transformValue As Double
    ''' <summary>
    ''' Read from px; stored only, not applied to order here.
    ''' </summary>
    Public sort As Integer
End Class
''' <summary>
''' ²ÄÁÏÀà±ð
''' </summary>
Public Class CLLB
    Public id As Integer
    Public LBMC As String
    ''' <summary>
    ''' Filled from the lb column.
    ''' </summary>
    Public gi As String
    Public LBBM As String
    ''' <summary>
    ''' 0 marks a top-level category, including rows whose pid was null.
    ''' </summary>
    Public parentId As Integer
    Public sort As Integer
End Class
