' Turns rows of a CAD rebar table for columns or beams into rebar data objects, and collects
' matching Revit structural family data. GetPoleRebarData reads the source grid row's cells whose
' headers appear in headers and passes each one to GetRebarData. For level columns, GetRebarData
' converts the level text into floor numbers through a CADFloorChangeClass built from floorlist
' and the offset textbox. SetRightAndErrCount then flags floor duplicates, counts recognised and
' pending rows in TableRebarDataList, and rebinds the result grid. The shared GetComponentData and
' GetComponentTypeData query m_doc for column or framing families, filtered by the "构件类型" property
' and, for columns always, by section shape.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Imports Autodesk.Revit.DB

Imports CADIntoLibIxreVik.CADToRevitHelper
Imports CADIntoLibIxreVik.PoleOfCADToRevit

Imports CadLib

Imports ProjectXmlAndImge

Imports RebarChange

Partial Public Class TableChangeFrm
    Inherits System.Windows.Forms.Form
    Implements FuncIxreVik.BaseFormInterFace
    Implements FuncIxreVik.IModelChangeUpdata

    ''' <summary>
    ''' 设置合理的文字和不合理的文字数
    ''' </summary>
    Private Sub SetRightAndErrCount()
        ' For any table kind other than the two handled, rebarStrName stays empty and neither
        ' Select branch runs, so all three labels report zero.
        Dim rebarStrName As String = ""
        Select Case Me.ComboBoxLX.Text
            Case "柱钢筋表"
                rebarStrName = "柱"
            Case "梁钢筋表"
                rebarStrName = "梁"
        End Select
        Dim SuccessCount As Integer = 0
        Dim ErrCount As Integer = 0
        For f As Integer = 0 To TableRebarDataList.Count - 1
            Select Case Me.ComboBoxLX.Text
                Case "柱钢筋表"
                    Dim PoleRebarData As PoleRebarTableDataClass = TableRebarDataList(f)
                    If PoleRebarData Is Nothing Then
                        Continue For
                    End If
                    ' A row is flagged as a duplicate only when both Floor and Kind are filled and
                    ' FloorRepetition returns true; the flag overwrites whatever GroupCaption the
                    ' row had.
                    If Not String.IsNullOrEmpty(PoleRebarData.Floor) AndAlso Not String.IsNullOrEmpty(PoleRebarData.Kind) AndAlso FloorRepetition(PoleRebarData, Me.ComboBoxLX.Text) Then
                        PoleRebarData.GroupCaption = "所属楼层重复选择"
                        PoleRebarData.IsCF = True
                    End If
                    ' This keeps IsCF in step with the caption, so a row whose caption was set to
                    ' something else loses the flag.
                    If PoleRebarData.GroupCaption <> "所属楼层重复选择" Then
                        PoleRebarData.IsCF = False
                    End If
                    ' Only the exact caption "正确识别到柱配筋" counts as success; every other caption,
                    ' including the duplicate one, counts as needing adjustment.
                    If PoleRebarData.GroupCaption = "正确识别到" & rebarStrName & "配筋" Then
                        SuccessCount += 1
                    Else
                        ErrCount += 1
                    End If
                Case "梁钢筋表"
                    Dim BeamRebarData As BeamRebarTableDataClass = TableRebarDataList(f)
                    If BeamRebarData Is Nothing Then
                        Continue For
                    End If
                    If Not String.IsNullOrEmpty(BeamRebarData.Floor) AndAlso Not String.IsNullOrEmpty(BeamRebarData.Kind) AndAlso FloorRepetition(BeamRebarData, Me.ComboBoxLX.Text) Then
                        BeamRebarData.GroupCaption = "所属楼层重复选择"
                        BeamRebarData.IsCF = True
                    End If
                    If BeamRebarData.GroupCaption <> "所属楼层重复选择" Then
                        BeamRebarData.IsCF = False
                    End If
                    If BeamRebarData.GroupCaption = "正确识别到" & rebarStrName & "配筋" Then
                        SuccessCount += 1
                    Else
                        ErrCount += 1
                    End If
            End Select
        Next
        ' The list is rebound and RefreshData is called so the grid shows the captions and flags
        ' changed above.
        Me.grddestData.DataSource = TableRebarDataList
        Me.GridView1.RefreshData()
        ' The total is the sum of the two counts, so null entries are left out: 10 entries with
        ' one null and 6 successes give 9 in all, 6 correct and 3 to adjust.
        Me.Label4.Text = "共有" & rebarStrName & "配筋：" & (ErrCount + SuccessCount) & "个"
        Me.Label5.Text = "已正确识别" & rebarStrName & "配筋：" & SuccessCount & "个"
        Me.Label6.Text = "需要调整" & rebarStrName & "配筋：" & ErrCount & "个"
    End Sub
    ''' <summary>
    ''' 获取柱钢筋表中的数据
    ''' </summary>
    ''' <param name="index"></param>
    ''' <param name="id">当前行id</param>
    ''' <param name="TableRebarData"></param>
    ''' <returns></returns>
    Private Function GetPoleRebarData(index As Integer, id As String, TableRebarData As RebarTableDataClass) As Boolean
        ' The result stays False unless at least one column with a known header is read.
        Dim StrFlag = False
        ' If any row already in GridView1 has a TagId equal to id, the function returns False
        ' without reading the row, so the same source row is not loaded twice.
        If Me.GridView1.RowCount <> 0 Then
            Select Case Me.ComboBoxLX.Text
                Case "柱钢筋表"
                    For f As Integer = 0 To Me.GridView1.RowCount - 1
                        Dim PoleRebarData As PoleRebarTableDataClass = Me.GridView1.GetRow(f)
                        If PoleRebarData Is Nothing Then
                            Continue For
                        End If
                        If PoleRebarData.TagId = id Then
                            Return StrFlag
                        End If
                    Next
                Case "梁钢筋表"
                    For f As Integer = 0 To Me.GridView1.RowCount - 1
                        Dim BeamRebarData As BeamRebarTableDataClass = Me.GridView1.GetRow(f)
                        If BeamRebarData Is Nothing Then
                            Continue For
                        End If
                        If BeamRebarData.TagId = id Then
                            Return StrFlag
                        End If
                    Next
            End Select
        End If
        ' Reading starts at column 2, so the first two columns are never mapped. StrFlag becomes
        ' True even when the cell is empty, and an empty cell is passed on as "".
        For j As Integer = 2 To Me.grdSrcData.ColumnCount - 1
            Dim headString = Me.grdSrcData.Columns(j).HeaderText
            If Not headers.Contains(headString) Then
                Continue For
            End If
            Dim value As String = ""
            If Me.grdSrcData.Rows(index).Cells(j).Value IsNot Nothing Then
                value = Me.grdSrcData.Rows(index).Cells(j).Value.ToString
            End If
            StrFlag = True
            GetRebarData(TableRebarData, headString, value)
        Next
        Return StrFlag
    End Function
    ''' <summary>
    ''' Maps one header to its property on TableRebarData; unknown headers are ignored. The column
    ''' size header and the beam section header both write Size.
    ''' </summary>
    Private Sub GetRebarData(TableRebarData As RebarTableDataClass, heardname As String, value As String)
        Select Case heardname
            Case "标高", "楼层号/标高"
                TableRebarData.Level = value
                Dim cadFloorList As New List(Of RebarChange.CADFloorDefinition)
                ' The floor list is converted again for every level cell. CInt throws if the
                ' offset textbox does not hold a number.
                cadFloorList = RevitTransCadGraphy.FloorDefinitionChangeCad(floorlist)
                Dim CADfloorchangeClass = New RebarChange.CADFloorChangeClass(cadFloorList, CInt(Me.txtLevelOffset.Text))
                ' Floors is only replaced when the conversion yields a non-empty string; otherwise
                ' any earlier value stays.
                Dim sslv = CADfloorchangeClass.ChangeStrFloor(value, False)
                If Not String.IsNullOrEmpty(sslv) Then
                    Dim floornames = GetFloorName(sslv)
                    TableRebarData.Floors = floornames
                End If
            Case "编号"
                TableRebarData.Name = value
            Case "BxH(圆柱直径)"
                TableRebarData.Size = value
            Case "BxH梁截面"
                TableRebarData.Size = value
            Case "全部纵向钢筋"
                TableRebarData.ZXSteel = value
            Case "角筋"
                TableRebarData.AngleSteel = value
            Case "B边一侧中部筋"
                TableRebarData.BCentralTendon = value
            Case "H边一侧中部筋"
                TableRebarData.HCentralTendon = value
            Case "箍筋配筋", "箍筋"
                TableRebarData.Hooping = value
            Case "箍筋类型"
                TableRebarData.TypeSteel = value
            Case "核心区配筋"
                TableRebarData.kernelStrrl = value
            Case "上部通长筋"
                TableRebarData.UpperSteel = value
            Case "下部通长筋"
                TableRebarData.LowerSteel = value
            Case "侧面筋(总配筋值)"
                TableRebarData.LateralSteel = value
            Case "拉筋"
                TableRebarData.StretchingSteel = value
        End Select
    End Sub
    ''' <summary>
    ''' Keeps each comma-separated entry that equals the Number of a floor in floorlist, joining
    ''' matches with commas in input order. For example, "1,3,9" against floors numbered 1 to 5
    ''' gives "1,3".
    ''' </summary>
    Private Function GetFloorName(floor As String) As String
        Dim Floors() As String = floor.Split(",")
        Dim floornames = ""
        For Each sfloor As String In Floors
            ' f runs only to Count - 2, so the last entry of floorlist is never compared, and a
            ' list with fewer than two floors gives an empty result.
            For f As Integer = 0 To floorlist.Count - 2
                Dim cedingi = floorlist(f)
                Dim cedingi1 = floorlist(f + 1)

                If cedingi.Number = sfloor Then
                    If String.IsNullOrEmpty(floornames) Then
                        floornames = cedingi.Number.ToString
                    Else
                        floornames = floornames & "," & cedingi.Number.ToString
                    End If
                    Exit For
                End If
            Next
        Next
        Return floornames
    End Function

    ''' <summary>
    ''' 从revit中获取标记id对应构件类型为'str中的类型'的柱|梁集合
    ''' </summary>
    ''' <param name="str">构件类型范围</param>
    ''' <returns></returns>
    Friend Shared Function GetComponentData(str As String) As Collection
        ' The result is nested: the outer Collection is keyed by the level id as a string, and
        ' each inner Collection maps an instance Name to its FamilySymbol. Only the first instance
        ' with a given name on a level is kept.
        Dim col As New Collection
        Dim elemtyletabll As IList(Of Element) = Nothing
        Dim scodlist() As String
        Select Case str
            Case "柱钢筋表"
                scodlist = {"墙柱", "构造柱", "框架柱", "柱帽", "砌体柱"}
                elemtyletabll = New FilteredElementCollector(m_doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements
            Case "梁钢筋表"
                scodlist = {"框架梁", "次梁", "独立梁", "连梁", "暗梁", "楼梯梁", "梁加腋"}
                elemtyletabll = New FilteredElementCollector(m_doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements
        End Select

        For Each elemst As FamilyInstance In elemtyletabll
            ' Instances whose level cannot be resolved are skipped before any property lookup.
            Dim eleml As Level = RevitLibIxreVik.RevitFloorClass.GetElemFloorLevel(m_doc, elemst)
            Dim tagid As String = elemst.Name
            If eleml Is Nothing Then
                Continue For
            End If
            Dim flrid As String = eleml.Id.IntegerValue.ToString
            Dim familyTag = DirectCast(m_doc.GetElement(elemst.GetTypeId), FamilySymbol)
            Dim cpType = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(familyTag, "构件类型", m_doc)
            ' The type's "构件类型" value must exactly equal one of the listed kinds.
            If Not scodlist.Contains(cpType) Then
                Continue For
            End If
            Dim graphy As CadLib.GraphicsBlock = Nothing
            ' GetGraphy fills graphy by reference. Types with no graphics, graphics that are not a
            ' UnionBlock, or a section other than a rectangle or circle are skipped.
            Graphics2DLib.Graphics2D.GetGraphy(m_doc, m_app, familyTag, graphy)
            If graphy Is Nothing Then
                Continue For
            End If
            Dim ubck = TryCast(graphy, CadLib.UnionBlock)
            If ubck Is Nothing Then
                Continue For
            End If
            If GraphicsMathLib.SameGraphyClass.GetJMType(ubck) <> "矩形" AndAlso GraphicsMathLib.SameGraphyClass.GetJMType(ubck) <> "圆形" Then
                Continue For
            End If
            ' Collection.Contains checks keys, so the first instance of a level creates its inner
            ' collection and later ones are added to it.
            If col.Contains(flrid) Then
                Dim tagidCollction As Collection = col(flrid)
                If Not tagidCollction.Contains(tagid) Then
                    tagidCollction.Add(familyTag, tagid)
                End If
            Else
                Dim tagidcol As New Collection
                tagidcol.Add(familyTag, tagid)
                col.Add(tagidcol, flrid)
            End If
        Next
        Return col
    End Function
    ''' <summary>
    ''' Builds a flat Collection of FamilySymbols keyed by type name. Column types pass the same
    ''' graphics and shape checks as in GetComponentData, while beam types are filtered only by
    ''' component kind. Any other str returns an empty collection.
    ''' </summary>
    Friend Shared Function GetComponentTypeData(str As String) As Collection
        Dim col As New Collection
        Select Case str
            Case "柱钢筋表"
                Dim scodlistU() As String = {"墙柱", "构造柱", "框架柱", "柱帽", "砌体柱"}
                Dim elamtyletab As IList(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralColumns).ToElements
                '形成所有族文字名称集合
                For Each elamst As FamilySymbol In elamtyletab
                    Dim tagid As String = elamst.Name
                    Dim familyTag = elamst
                    Dim cptype = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(familyTag, "构件类型", m_doc)
                    If Not scodlistU.Contains(cptype) Then
                        Continue For
                    End If
                    Dim graphy As CadLib.GraphicsBlock = Nothing
                    Graphics2DLib.Graphics2D.GetGraphy(m_doc, m_app, familyTag, graphy)
                    If graphy Is Nothing Then
                        Continue For
                    End If
                    Dim ubck = TryCast(graphy, CadLib.UnionBlock)
                    If ubck Is Nothing Then
                        Continue For
                    End If
                    If GraphicsMathLib.SameGraphyClass.GetJMType(ubck) <> "矩形" AndAlso GraphicsMathLib.SameGraphyClass.GetJMType(ubck) <> "圆形" Then
                        Continue For
                    End If
                    ' The first symbol with a given name wins, which avoids the duplicate-key
                    ' error that Collection.Add raises.
                    If Not col.Contains(tagid) Then
                        col.Add(familyTag, tagid)
                    End If
                Next
            Case "梁钢筋表"
                Dim scodlist() As String = {"框架梁", "次梁", "独立梁", "连梁", "暗梁", "楼梯梁", "梁加腋"}
                Dim elamtyletab = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_StructuralFraming).ToElements

                For Each elamst As FamilySymbol In elamtyletab
                    Dim tagid As String = elamst.Name
                    Dim familyTag = elamst
                    Dim cptype = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(familyTag, "构件类型", m_doc)
                    If Not scodlist.Contains(cptype) Then
                        Continue For
                    End If
                    If Not col.Contains(tagid) Then
                        col.Add(familyTag, tagid)
                    End If
                Next
        End Select
        Return col
    End Function
    ''' <summary>
    ''' 构件名称库中是否存在构件名称
    ''' </summary>
    ''' <param name="beamNameList"></param>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Private Function IsExistFamilySymbol(beamNameList As List(Of String), ByVal value As String) As Boolean
        ' Only value is uppercased, so the match against library names is case-sensitive on their
        ' side.
        value = value.ToUpper
        Dim expression As New Regex("[A-Za-z0-9]")
        For Each beamn As String In beamNameList
            If Not beamn.Contains(value) Then
                Continue For
            End If
            ' Only the first occurrence is tested. A match counts when it ends the name or is
            ' followed by a character other than a letter or digit: "KL1" matches "KL1(2)" but not
            ' "KL12".
            Dim f As Integer = beamn.IndexOf(value)
            Dim flagi As Integer = f + value.Length
            If beamn.Length = flagi Then
                Return True
            End If
            ' Indexing gives a Char, which is converted to a one-character string for the regex.
            Dim flagstr As String = beamn(flagi)
            If expression.IsMatch(flagstr) Then
                Continue For
            Else
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub LoadGrddestBySpecialTable()
        Dim headersCol As New Collection
        For f As Integer = 0 To headers.Length - 1
            ' Each header maps to its 1-based position; a repeated header would make
            ' Collection.Add throw on the duplicate key.
            headersCol.Add(f + 1, headers(f))
        Next
        '计算所属楼层
        Dim revitFloors As List(Of RevitLibIxreVik.FloorDefinition)
        revitFloors = New List(Of RevitLibIxreVik.FloorDefinition)
        revitFloors = RevitLibIxreVik.RevitDBOClass.GetRevitFloor(m_doc)
        '获取活动视图对应楼层 到时候标高前面加上+或者-
        Dim activeViewLevel As Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim activeFloor As String = Nothing
        For Each FloorDeding As RevitLibIxreVik.FloorDefinition In revitFloors
            ' Floors are matched by integer element id. If none matches, activeFloor stays
            ' Nothing; if several match, the last one wins.
            If FloorDeding.mElementId.IntegerValue = activeViewLevel.Id.IntegerValue Then
                activeFloor = FloorDeding.Number
            End If
        Next
        '构件名称库中的属性
        Dim idCol As New Collection
        ' InitData receives the girder key and type tables together with a new, empty idCol.
        InitData(GirderHeadColumn.ClassTypeKeys, GirderHeadColumn.ClassTypes, idCol)
    End Sub
    ''' <summary>
    ''' Rewrites the string in place through ByRef, turning full-width parentheses and square and
    ''' angle brackets into ASCII parentheses, so "KL1（2）" becomes "KL1(2)".
    ''' </summary>
    Private Sub ChangeStr(ByRef strName As String)
        strName = strName.Replace("（", "(")
        strName = strName.Replace("）", ")")
        strName = strName.Replace("[", "(")
        strName = strName.Replace("]", ")")
        strName = strName.Replace("<", "(")
        strName = strName.Replace(">", ")")
    End Sub
    ''' <summary>
    ''' The letters are tested in the order M, C, D, so a name containing both M and C returns the M
    ''' entry. A missing key in mcdCol throws.
    ''' </summary>
    Private Function GetMCDTypes(mcdName As String, mcdCol As Collection) As String
        If mcdName Is Nothing Then
            Return ""
        ElseIf mcdName.Contains("M") Then
            Return mcdCol("M").ToString
        ElseIf mcdName.Contains("C") Then
            Return mcdCol("C").ToString
        ElseIf mcdName.Contains("D") Then
            Return mcdCol("D").ToString
        End If
        Return ""
    End Function
    ''' <summary>
    ''' LL, KL and DL are tested before L because each of them contains L; "KL3" therefore returns
    ''' the KL entry and "LL2" the LL entry.
    ''' </summary>
    Private Function GetGirderTypes(GirderName As String, GirderCol As Collection) As String
        If GirderName Is Nothing Then
            Return ""
        ElseIf GirderName.Contains("LL") Then
            Return GirderCol("LL").ToString
        ElseIf GirderName.Contains("KL") Then
            Return GirderCol("KL").ToString
        ElseIf GirderName.Contains("DL") Then
            Return GirderCol("DL").ToString
        ElseIf GirderName.Contains("L") Then
            Return GirderCol("L").ToString
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns the entry for the first key in ClassTypeKeys that occurs in strName, so the key
    ''' order decides between overlapping keys such as KL and L.
    ''' </summary>
    Private Function GetTypes(strName As String, typeCol As Collection, ClassTypeKeys() As String) As String
        If strName Is Nothing Then
            Return ""
        End If
        For Each stys As String In ClassTypeKeys
            If strName.Contains(stys) Then
                Return typeCol(stys).ToString
            End If
        Next
        Return ""
    End Function
End Class
