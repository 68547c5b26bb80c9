' Turns each input row into a RoomSettingData whose ids point at Revit floor types (楼地面, 天棚) and
' basic wall types (踢脚线, 墙裙, 内墙面), reusing a same-named type when one exists and creating one
' otherwise. All model changes for the batch run inside one transaction, committed once after the
' last row. Only after that commit does RefreshRoomData merge the built records into
' Decorate.m_roomDataCol and m_roomTypes. isRightName screens every name first and records
' rejected ones in the caller's error list. CheckWallMaterialtems keeps a per-document material
' list, held as properties on a text note type, in step with the wall materials the rows name.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik
Imports System.Windows.Forms
Imports System.Windows.Documents
Imports DevExpress.XtraTab
Imports DevExpress.XtraTreeList.Data
Imports ComponentFunctionLib
Imports DevExpress.Utils
Imports DevExpress.XtraTreeList.Nodes

Partial Public Class AutoRoomForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each finish column is handled the same way: validate the name, scan existing types for a
    ''' match, then create a type when none matches. Problems with single names are reported by
    ''' message box or through errorList rather than thrown, so one bad name does not stop the
    ''' batch. Ids that could not be resolved stay Nothing on the record.
    ''' </summary>
    Private Sub AddNewZsData(ByRef addList As List(Of ZSExcel), ByRef errorList As List(Of errorZs))
        Dim roomDatas As New List(Of RoomSettingData)
        ' One transaction covers every row, so the types and property values created here appear
        ' in the model only when Commit runs after the loop.
        Dim t As New Transaction(doc, "AddZs")
        t.Start()
        For i As Integer = 0 To addList.Count - 1
            Dim datas As ZSExcel = addList(i)
            ' A row with an empty room name is skipped here, and the rows after it are still
            ' processed.
            If datas.roomName = "" Then
                Continue For
            End If
            ' Every row that passes the name check yields a record, even if all its finish columns
            ' are empty or fail. bCreate is still set to "1" for such a row.
            Dim roomData As New RoomSettingData

            roomData.Name = addList(i).roomName
            '楼地面
            If datas.ldmName <> "" Then
                ' A name containing a forbidden character is skipped without a message box; it
                ' only appears in errorList.
                If (isRightName(datas.ldmName, "楼地面", errorList) = True) Then
                    Dim ldmExists As Boolean = False
                    Dim ldmType2 As FloorType
                    ' A fresh collector is built for each column, so a type created for an earlier
                    ' row or column is found again by name in later rows and is reused, not
                    ' duplicated.
                    Dim ldmtypes2 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(FloorType))
                    Dim ldmtype1 As ElementType = Nothing

                    ' Only types whose family name parameter is "楼板" count. The last such type
                    ' seen before a match, or the last one overall when nothing matches, becomes
                    ' the template for a new type. If there is none, Nothing is passed as the
                    ' template.
                    For Each ldmtype2 In ldmtypes2.ToElements
                        '遍历已有类型
                        If ldmtype2.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "楼板" Then
                            ldmtype1 = ldmtype2
                            If datas.ldmName = ldmtype2.Name Then

                                ldmExists = True
                                ' A name match with a different 构件类型 still sets ldmExists, so no
                                ' new type is created and LdmId stays Nothing for this row.
                                If RevitDBOClass.GetPropertyValue(ldmtype2, "构件类型", doc) = "楼地面" Then
                                    roomData.LdmId = ldmtype2.Id
                                Else
                                    MsgBox("楼地面名称：(" & datas.ldmName & ")已被占用，且构件类型不为楼地面")
                                End If

                                Exit For
                            End If
                        End If
                    Next
                    If Not ldmExists Then
                        Try
                            ' The template, the thickness value passed as is, the name and the
                            ' category are handed to GeometryClass. The new type then gets the
                            ' CX楼地面 material through SetZsMaterial.
                            roomData.LdmId = GeometryClass.NewFloorTypeByName(doc, 0.0131233, datas.ldmName, ldmtype1, "楼地面").Id
                            SetZsMaterial(doc, doc.GetElement(roomData.LdmId), "CX楼地面")
                        Catch ex As Exception
                            MsgBox("'" & datas.ldmName & "'" & "不符合命名规范", , "提示")
                        End Try
                    End If
                End If

            End If
            '天棚
            If datas.tpName <> "" Then
                If (isRightName(datas.tpName, "天棚", errorList) = True) Then
                    Dim tpExists As Boolean = False
                    Dim tpType2 As FloorType
                    Dim tptypes2 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(FloorType))
                    Dim tptype1 As ElementType = Nothing

                    For Each tpType2 In tptypes2.ToElements
                        '遍历已有类型
                        If tpType2.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "楼板" Then
                            tptype1 = tpType2
                            If datas.tpName = tpType2.Name Then

                                tpExists = True
                                If RevitDBOClass.GetPropertyValue(tpType2, "构件类型", doc) = "天棚" Then
                                    roomData.TpId = tpType2.Id
                                Else
                                    MsgBox("天棚名称：(" & datas.tpName & ")已被占用，且构件类型不为天棚")

                                End If

                                Exit For
                            End If
                        End If
                    Next
                    If Not tpExists Then
                        Try
                            roomData.TpId = GeometryClass.NewFloorTypeByName(doc, 0.0131233, datas.tpName, tptype1, "天棚").Id
                            SetZsMaterial(doc, doc.GetElement(roomData.TpId), "CX天棚")
                            ' The ceiling height is written only when the column is non-empty;
                            ' otherwise the new type keeps whatever value it was created with.
                            If datas.tpHigh <> Nothing And datas.tpHigh <> "" Then
                                RevitDBOClass.SetPropertyValue(doc.GetElement(roomData.TpId), "天棚吊顶高度", datas.tpHigh, doc)

                            End If
                        Catch ex As Exception
                            MsgBox("'" & datas.tpName & "'" & "不符合命名规范", , "提示")
                        End Try
                    Else
                        ' For an existing type, the height is applied only if the match had 构件类型
                        ' 天棚. A name taken by another kind of type leaves TpId Nothing, and that
                        ' type is left untouched.
                        If roomData.TpId IsNot Nothing Then
                            If datas.tpHigh <> Nothing And datas.tpHigh <> "" Then

                                RevitDBOClass.SetPropertyValue(doc.GetElement(roomData.TpId), "天棚吊顶高度", datas.tpHigh, doc)
                            End If
                        End If
                    End If
                End If

            End If

            ' Skirting uses basic wall types (family 基本墙) instead of floor types. Its height goes
            ' to 无连接高度 instead of a ceiling property.
            If datas.tjName <> "" Then
                If (isRightName(datas.tjName, "踢脚线", errorList) = True) Then
                    If datas.tjName <> "" Then
                        Dim tjExists As Boolean = False
                        Dim tjType2 As WallType
                        Dim tjtypes2 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(WallType))
                        Dim tjtype1 As ElementType = Nothing

                        For Each tjType2 In tjtypes2.ToElements
                            '遍历已有类型
                            If tjType2.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本墙" Then
                                tjtype1 = tjType2
                                If datas.tjName = tjType2.Name Then

                                    tjExists = True
                                    If RevitDBOClass.GetPropertyValue(tjType2, "构件类型", doc) = "踢脚线" Then
                                        roomData.TjxId = tjType2.Id
                                    Else
                                        MsgBox("踢脚线名称：(" & datas.tjName & ")已被占用，且构件类型不为踢脚线")
                                    End If

                                    Exit For
                                End If
                            End If
                        Next
                        If Not tjExists Then
                            Try
                                ' Wall types for 踢脚线, 墙裙 and 内墙面 are all created with the same
                                ' thickness value passed as is. The category string given to
                                ' GeometryClass is what later lets a scan recognise the type by
                                ' 构件类型.
                                roomData.TjxId = GeometryClass.NewWallTypeByName(doc, 0.13123359580052493, datas.tjName, tjtype1, "踢脚线").Id
                                SetZsMaterial(doc, doc.GetElement(roomData.TjxId), "CX踢脚线")
                                If datas.tjHigh <> Nothing And datas.tjHigh <> "" Then
                                    RevitDBOClass.SetPropertyValue(doc.GetElement(roomData.TjxId), "无连接高度", datas.tjHigh, doc)
                                End If

                            Catch ex As Exception
                                MsgBox("'" & datas.tjName & "'" & "不符合命名规范", , "提示")
                            End Try
                        Else
                            ' As with the ceiling, an existing name that belongs to another 构件类型
                            ' gets no height update.
                            If roomData.TjxId IsNot Nothing Then
                                If datas.tjHigh <> Nothing And datas.tjHigh <> "" Then
                                    RevitDBOClass.SetPropertyValue(doc.GetElement(roomData.TjxId), "无连接高度", datas.tjHigh, doc)
                                End If
                            End If
                        End If
                    End If
                End If


            End If


            If datas.qqName <> "" Then
                ' Names, heights and materials are parallel ';'-separated lists matched by
                ' position m. For example, qqName "A;B" with qqHigh "1200" gives heights only to
                ' A: at m = 1, qqHigh.Count is 1, so B's height is left alone.
                Dim qqname() As String = datas.qqName.Split(";")
                Dim qqHigh() As String = datas.qqHigh.Split(";")
                Dim qqMaterial() As String = datas.qqMaterial.Split(";")

                Dim qqIds As New List(Of ElementId)
                ' Splitting keeps empty pieces, so "A;;B" still lines B up with the third height
                ' and material entry; the empty middle name is skipped.
                For m As Integer = 0 To qqname.Count - 1
                    Dim qqchongshi As String = qqname(m)
                    If qqchongshi <> "" Then
                        ' isRightName rejects ';' itself, so a piece produced by the split can
                        ' never contain the separator.
                        If (isRightName(qqchongshi, "墙裙", errorList)) Then

                            Dim qqId As ElementId = Nothing
                            Dim qqExists As Boolean = False
                            Dim qqType0 As WallType
                            Dim qqtypes0 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(WallType))
                            Dim qqtype1 As ElementType = Nothing

                            For Each qqType0 In qqtypes0.ToElements
                                '遍历已有类型
                                If qqType0.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本墙" Then
                                    qqtype1 = qqType0
                                    If qqchongshi = qqType0.Name Then

                                        qqExists = True
                                        If RevitDBOClass.GetPropertyValue(qqType0, "构件类型", doc) = "墙裙" Then
                                            qqId = qqType0.Id
                                            ' A matching existing type is added once, as a new
                                            ' one is below, so a name repeated in the list yields
                                            ' a single id.
                                            If Not qqIds.Contains(qqId) Then
                                                qqIds.Add(qqId)
                                            End If
                                        Else
                                            MsgBox("墙裙名称：(" & qqchongshi & ")已被占用，且构件类型不为墙裙")
                                        End If

                                        Exit For
                                    End If
                                End If
                            Next
                            ' A new wainscot type always receives a value for 依附墙体材质. That is the
                            ' row's material when one exists at this position, and "所有墙体通用"
                            ' otherwise.
                            If Not qqExists Then
                                Try
                                    qqId = GeometryClass.NewWallTypeByName(doc, 0.13123359580052493, qqchongshi, qqtype1, "墙裙").Id
                                    SetZsMaterial(doc, doc.GetElement(qqId), "CX墙裙")
                                    If qqHigh.Count > m Then


                                        If qqHigh(m) <> "" Then
                                            RevitDBOClass.SetPropertyValue(doc.GetElement(qqId), "无连接高度", qqHigh(m), doc)
                                        End If
                                    End If
                                    ' A non-empty material is first passed to
                                    ' CheckWallMaterialtems, so a "kind-name" entry is added to
                                    ' the document's material list before the type refers to it.
                                    If qqMaterial.Count > m AndAlso qqMaterial(m) <> "" Then
                                        CheckWallMaterialtems(qqMaterial(m))
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(qqId), "依附墙体材质", qqMaterial(m), doc)
                                    Else
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(qqId), "依附墙体材质", "所有墙体通用", doc)
                                    End If
                                    If Not qqIds.Contains(qqId) Then
                                        qqIds.Add(qqId)
                                    End If
                                Catch ex As Exception
                                    MsgBox("'" & qqchongshi & "'" & "不符合命名规范", , "提示")
                                End Try
                            Else
                                ' When the name matched a type of the right category, its height
                                ' and material are overwritten with this row's values. Several
                                ' rows naming the same wainscot therefore leave it with the last
                                ' row's values.
                                If qqId IsNot Nothing Then
                                    If qqHigh.Count > m Then


                                        If qqHigh(m) <> "" Then
                                            RevitDBOClass.SetPropertyValue(doc.GetElement(qqId), "无连接高度", qqHigh(m), doc)
                                        End If
                                    End If
                                    If qqMaterial.Count > m AndAlso qqMaterial(m) <> "" Then
                                        CheckWallMaterialtems(qqMaterial(m))
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(qqId), "依附墙体材质", qqMaterial(m), doc)
                                    Else
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(qqId), "依附墙体材质", "所有墙体通用", doc)
                                    End If
                                    If Not qqIds.Contains(qqId) Then
                                        qqIds.Add(qqId)
                                    End If
                                End If
                            End If

                        End If
                    End If

                Next
                ' QqIds is set only when the column is non-empty; a record for a row without
                ' wainscots keeps the default value of QqIds.
                roomData.QqIds = qqIds
            End If

            ' Inner wall faces follow the wainscot steps, but without a height column; only 依附墙体材质
            ' is set, by the same material rule.
            If datas.nqmName <> "" Then
                Dim nqmname() As String = datas.nqmName.Split(";")
                Dim nqmMaterial() As String = datas.nqmMaterial.Split(";")
                Dim nqmIds As New List(Of ElementId)
                For m As Integer = 0 To nqmname.Count - 1
                    Dim nqmchongshi As String = nqmname(m)
                    If nqmchongshi <> "" Then
                        If (isRightName(nqmchongshi, "内墙面", errorList)) Then
                            Dim nqmId As ElementId = Nothing
                            Dim nqmExists As Boolean = False
                            Dim nqmType0 As WallType
                            Dim nqmtypes0 As FilteredElementCollector = (New FilteredElementCollector(doc)).OfClass(GetType(WallType))
                            Dim nqmtype1 As ElementType = Nothing

                            For Each nqmType0 In nqmtypes0.ToElements
                                '遍历已有类型
                                If nqmType0.Parameter(BuiltInParameter.ALL_MODEL_FAMILY_NAME).AsString = "基本墙" Then
                                    nqmtype1 = nqmType0
                                    If nqmchongshi = nqmType0.Name Then

                                        nqmExists = True
                                        If RevitDBOClass.GetPropertyValue(nqmType0, "构件类型", doc) = "内墙面" Then
                                            nqmId = nqmType0.Id
                                            If Not nqmIds.Contains(nqmId) Then
                                                nqmIds.Add(nqmId)
                                            End If
                                        Else
                                            MsgBox("内墙面名称：(" & nqmchongshi & ")已被占用，且构件类型不为内墙面")
                                        End If

                                        Exit For
                                    End If
                                End If
                            Next
                            If Not nqmExists Then
                                Try
                                    ' The template nqmtype1 comes from the same 基本墙 scan as for
                                    ' wainscots, so it may be any basic wall type, whatever its
                                    ' 构件类型.
                                    nqmId = GeometryClass.NewWallTypeByName(doc, 0.13123359580052493, nqmchongshi, nqmtype1, "内墙面").Id
                                    SetZsMaterial(doc, doc.GetElement(nqmId), "CX内墙面")
                                    If nqmMaterial.Count > m AndAlso nqmMaterial(m) <> "" Then
                                        CheckWallMaterialtems(nqmMaterial(m))
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(nqmId), "依附墙体材质", nqmMaterial(m), doc)
                                    Else
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(nqmId), "依附墙体材质", "所有墙体通用", doc)
                                    End If
                                    If Not nqmIds.Contains(nqmId) Then
                                        nqmIds.Add(nqmId)
                                    End If
                                Catch ex As Exception
                                    MsgBox("'" & nqmchongshi & "'" & "不符合命名规范", , "提示")
                                End Try
                            Else
                                ' A name owned by another 构件类型 leaves nqmId Nothing, so neither
                                ' its material nor the id list is touched.
                                If nqmId IsNot Nothing Then
                                    If nqmMaterial.Count > m AndAlso nqmMaterial(m) <> "" Then
                                        CheckWallMaterialtems(nqmMaterial(m))
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(nqmId), "依附墙体材质", nqmMaterial(m), doc)
                                    Else
                                        RevitDBOClass.SetPropertyValue(doc.GetElement(nqmId), "依附墙体材质", "所有墙体通用", doc)
                                    End If
                                    If Not nqmIds.Contains(nqmId) Then
                                        nqmIds.Add(nqmId)
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
                roomData.NqmIds = nqmIds
            End If
            ' bCreate is a string flag; RefreshRoomData copies it onto any existing record with
            ' the same name.
            roomData.bCreate = "1"

            roomDatas.Add(roomData)
        Next
        ' The commit comes before RefreshRoomData, so the shared collection only receives ids of
        ' types that have been committed to the document.
        t.Commit()
        RefreshRoomData(roomDatas)

    End Sub
    ''' <summary>
    ''' Returns True only when the string has a '-' and its leading part is one of the three known
    ''' kinds. The callers here ignore the result.
    ''' </summary>
    Private Function CheckWallMaterialtems(ByVal MaterialStr As String) As Boolean
        If MaterialStr.Contains("-") Then
            Dim Materialnote As TextNoteType = Nothing
            ' The list lives as property values on an element type found through 墙体材质类型. When
            ' several match, only the first is read and updated.
            Dim typelist As List(Of Element) = GetRevitElementClass.GetElementType(doc, "墙体材质类型")
            If typelist Is Nothing OrElse typelist.Count = 0 _
                Then
                ' When no holder type exists, a text note type named WallMaterial is created to
                ' carry the entity. It is seeded with default lists for all three kinds before the
                ' new material is merged in.
                Materialnote = GeometryClass.NewTextNoteType(doc, "WallMaterial", -1, 0, False, 0.004938)
                RevitDBOClass.AddProperty(Materialnote, (RevitDBOClass.GetEntity("墙体材质类型", doc, Nothing, "")))
                RevitDBOClass.SetPropertyValue(Materialnote, "砼墙材质", "混凝土", doc)
                RevitDBOClass.SetPropertyValue(Materialnote, "砌体墙材质", "普通砖,加气砼", doc)
                RevitDBOClass.SetPropertyValue(Materialnote, "栏板材质", "混凝土,砖", doc)
            Else
                Materialnote = typelist(0)

            End If
            ' Only the part before the first '-' picks the kind, while the suffix below is taken
            ' by length. So "砼墙-a-b" adds "a-b" to the 砼墙 list.
            Dim Materials() As String = MaterialStr.Split("-")
            Dim Materialkind As String = Materials(0)
            Select Case Materialkind
                Case "砼墙"
                    Dim Materialstr1 As String = RevitDBOClass.GetPropertyValue(Materialnote, "砼墙材质", doc)
                    Dim MaterialList As List(Of String) = Materialstr1.Split(",").ToList
                    ' Right with Length - 3 drops the two-character kind plus the hyphen. For
                    ' example, "砼墙-C30" has length 6, so Right(…, 3) gives "C30".
                    If Not MaterialList.Contains(Microsoft.VisualBasic.Right(MaterialStr, MaterialStr.Length - 3)) Then
                        MaterialList.Add(Microsoft.VisualBasic.Right(MaterialStr, MaterialStr.Length - 3))
                    End If
                    ' The list is rebuilt with its first entry kept as is, and later blank entries
                    ' are dropped. For example, a stored "混凝土,,X" with C30 added becomes
                    ' "混凝土,X,C30".
                    Dim Materialstr2 As String = MaterialList(0)
                    For i = 1 To MaterialList.Count - 1
                        If Trim(MaterialList(i)) <> "" Then
                            Materialstr2 = Materialstr2 + "," + MaterialList(i)
                        End If
                    Next
                    RevitDBOClass.SetPropertyValue(Materialnote, "砼墙材质", Materialstr2, doc)

                Case "砌体墙"
                    Dim Materialstr1 As String = RevitDBOClass.GetPropertyValue(Materialnote, "砌体墙材质", doc)
                    Dim MaterialList As List(Of String) = Materialstr1.Split(",").ToList
                    ' 砌体墙 is three characters, so four are removed to drop the kind and its
                    ' hyphen.
                    If Not MaterialList.Contains(Microsoft.VisualBasic.Right(MaterialStr, MaterialStr.Length - 4)) Then
                        MaterialList.Add(Microsoft.VisualBasic.Right(MaterialStr, MaterialStr.Length - 4))
                    End If
                    Dim Materialstr2 As String = MaterialList(0)
                    For i = 1 To MaterialList.Count - 1
                        If Trim(MaterialList(i)) <> "" Then
                            Materialstr2 = Materialstr2 + "," + MaterialList(i)
                        End If
                    Next
                    RevitDBOClass.SetPropertyValue(Materialnote, "砌体墙材质", Materialstr2, doc)
                Case "栏板"
                    Dim Materialstr1 As String = RevitDBOClass.GetPropertyValue(Materialnote, "栏板材质", doc)
                    Dim MaterialList As List(Of String) = Materialstr1.Split(",").ToList
                    If Not MaterialList.Contains(Microsoft.VisualBasic.Right(MaterialStr, MaterialStr.Length - 3)) Then
                        MaterialList.Add(Microsoft.VisualBasic.Right(MaterialStr, MaterialStr.Length - 3))
                    End If
                    Dim Materialstr2 As String = MaterialList(0)
                    For i = 1 To MaterialList.Count - 1
                        If Trim(MaterialList(i)) <> "" Then
                            Materialstr2 = Materialstr2 + "," + MaterialList(i)
                        End If
                    Next
                    RevitDBOClass.SetPropertyValue(Materialnote, "栏板材质", Materialstr2, doc)
                ' An unknown kind leaves the lists unchanged. The holder type may still have been
                ' created above when none existed.
                Case Else
                    Return False
            End Select
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only the first forbidden character found matters: one errorZs holding the name and its
    ''' finish type is added, and False is returned. A clean name adds nothing and returns True.
    ''' </summary>
    Public Function isRightName(ByVal elemName As String, ByVal zsType As String, ByRef errorList As List(Of errorZs)) As Boolean
        ' There are thirteen forbidden characters. ';' is among them because it separates multiple
        ' wainscot and inner wall names.
        Dim arr() As String = New String() {"\", ":", "{", "}", "[", "]", "|", ";", "<", ">", "?", "`", "~"}
        '不能包含字符数组里面的特殊字符
        For Each item As String In arr
            If elemName.Contains(item) Then
                Dim errorzs As New errorZs
                errorzs.zsName = elemName
                errorzs.zsType = zsType
                errorList.Add(errorzs)
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Merges records by room name. A name already present keeps its stored object, and the six
    ''' fields are copied onto it, so other holders of that object see the new ids.
    ''' </summary>
    Public Sub RefreshRoomData(ByVal roomDatas As List(Of RoomSettingData))
        For Each rd In roomDatas
            If Decorate.m_roomDataCol.Contains(rd.Name) Then
                Dim roomData As RoomSettingData = CType(Decorate.m_roomDataCol(rd.Name), RoomSettingData)
                ' Fields are overwritten even when the incoming value is Nothing. Re-importing a
                ' room without a 楼地面 name therefore clears an LdmId set earlier.
                roomData.LdmId = rd.LdmId
                roomData.TpId = rd.TpId
                roomData.TjxId = rd.TjxId
                roomData.QqIds = rd.QqIds
                roomData.NqmIds = rd.NqmIds
                roomData.bCreate = rd.bCreate
            Else
                ' A new room is stored keyed by its name. If addList held the same room twice, the
                ' first row is added here and the second then overwrites its fields, so the later
                ' row wins.
                Decorate.m_roomDataCol.Add(rd, rd.Name)
            End If
            ' m_roomTypes gains each room name once, whether the record was new or merged.
            If Not m_roomTypes.Contains(rd.Name) Then
                m_roomTypes.Add(rd.Name)
            End If
        Next

    End Sub
End Class
