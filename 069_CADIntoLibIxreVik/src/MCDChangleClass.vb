' Turns CAD door and window labels into Revit family instances hosted on walls. SetCol supplies
' label texts grouped under the keys M, C, PC and MLC, plus the opening centerlines and the wall
' centerlines. MCDChangle then matches each label to an opening centerline with TextSelectLine,
' matches that centerline to a wall with LineSelectWall, and places a door or window at the
' centerline's midpoint projected onto the wall. Matching consumes its inputs: matched texts leave
' their signDic collection and picked centerlines leave mcdLineCol, so each centerline serves one
' label. In match mode the grouped results pass through a preview dialog before placement, and
' every placement or failure is logged in mReFailList.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports RebarChange
Imports RevitLibIxreVik
Imports System.Text.RegularExpressions

''' <summary>
''' SetCol must run before MCDChangle or MCDChangle1, because both read signDic and the line
''' collections it stores.
''' </summary>
Public Class MCDChangleClass
    Inherits BaseComponet

    Public paperid As Integer
    ''' <summary>
    ''' This is a 1-based VB Collection of RebarChange.LineType opening centerlines. TextSelectLine
    ''' removes each line it picks, and ZHmlcCenterLine replaces each joined pair with one merged
    ''' line.
    ''' </summary>
    Private mcdLineCol As Collection
    Private mcdArcCol As Collection
    ''' <summary>
    ''' Each wall centerline's Tag holds the ElementId of its Revit wall, which LineSelectWall uses
    ''' to read the wall type thickness.
    ''' </summary>
    Private wallLineCol As Collection
    Private wallArcCol As Collection

    ''' <summary>
    ''' Label texts are keyed by M, C, PC and MLC. Every key is read through the indexer, and
    ''' textSelectCenterLineAndWall removes matched texts from these collections.
    ''' </summary>
    Private signDic As Dictionary(Of String, Collection)
    ''' <summary>
    ''' Door and window types are keyed by type name and filled by RevitCPUClass.GetMCDTypeData.
    ''' DrawMCDInRevit looks types up here before it duplicates or creates one.
    ''' </summary>
    Private CPTProCol As New Dictionary(Of String, Element)
    Private mReFailList As New List(Of InspectClass)

    ''' <summary>
    ''' This matches an explicit size inside a label, such as 900×2100, 900X2100 or 900*2100.
    ''' </summary>
    Private regexSize As New Regex("\d+(x|X|×|\*)\d+")

    ''' <summary>
    ''' This counts the instances placed by both DrawMCDInRevit overloads. SetCol does not reset it.
    ''' </summary>
    Private mConponentSucNum As Integer
    Private changeType As MCDChangeTypeEnum
    Private PreviewTypeDatas As New List(Of PreviewTypeDataClass)

    ''' <summary>
    ''' Because this list is shared, the SetCol call on any instance replaces it with an empty list.
    ''' It therefore holds the instances placed since the latest SetCol call.
    ''' </summary>
    Public Shared succeedElemList As List(Of Element)

    Public Overrides Sub Init()

    End Sub

    ''' <summary>
    ''' The caller's dictionary, collections and failure list are kept as references. Removals made
    ''' during matching and entries added to the failure list are therefore visible to the caller.
    ''' </summary>
    Public Sub SetCol(signDic As Dictionary(Of String, Collection), mcdLineCol As Collection, _
                      mcdArcCol As Collection, wallLineCol As Collection, wallArcCol As Collection, _
                      mReFailList As List(Of InspectClass), changeType As MCDChangeTypeEnum)
        Me.signDic = signDic
        Me.mcdLineCol = mcdLineCol
        Me.mcdArcCol = mcdArcCol
        Me.wallLineCol = wallLineCol
        Me.wallArcCol = wallArcCol
        Me.mReFailList = mReFailList
        Me.changeType = changeType
        succeedElemList = New List(Of Element)
    End Sub
    ''' <summary>
    ''' In autoChange mode every matched label is placed at once; any other mode builds preview
    ''' groups and places nothing unless the dialog returns OK. The function returns True whenever
    ''' placement ran and False only when the dialog is cancelled.
    ''' </summary>
    Public Function MCDChangle() As Boolean
        ' Existing door and window types are loaded first, so labels that name an existing type
        ' reuse it.
        RevitCPUClass.GetMCDTypeData(CPTProCol, BuiltInCategory.OST_Doors)
        RevitCPUClass.GetMCDTypeData(CPTProCol, BuiltInCategory.OST_Windows)

        If changeType = MCDChangeTypeEnum.autoChange Then
            Dim col As Collection = Nothing
            Dim progressBar As New FuncIxreVik.MarqueeProgressClass
            progressBar.StartProgress("正在进行门窗洞转化")
            Try
                ' Doors are placed at level elevation, because a z of 0 means no offset.
                col = signDic("M")

                Dim mcdList = textSelectCenterLineAndWall(col)
                For Each mcd In mcdList
                    DrawMCDInRevit(mcd, "M")
                Next

                col = signDic("C")
                mcdList = textSelectCenterLineAndWall(col)
                For Each mcd In mcdList
                    ' Windows pass 800, which DrawMCDInRevit turns into 800 mm above the floor
                    ' level.
                    DrawMCDInRevit(mcd, "C", 800)
                Next

                ' PC labels are placed as windows, the same as C labels.
                col = signDic("PC")
                mcdList = textSelectCenterLineAndWall(col)
                For Each mcd In mcdList
                    DrawMCDInRevit(mcd, "C", 800)
                Next

                col = signDic("MLC")
                ' Merging runs only when MLC labels exist. It runs after the M, C and PC labels
                ' have already taken their centerlines, so only the leftover lines get joined.
                If col.Count <> 0 Then
                    ZHmlcCenterLine()
                End If
                mcdList = textSelectCenterLineAndWall(col)
                For Each mcd In mcdList
                    DrawMCDInRevit(mcd, "M")
                Next

                ' The view depth is set to the height from the active floor level to the next
                ' level.
                Dim levelLower = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
                Dim levelUpper = RevitCPUClass.GetNextFloorLevel(m_doc, levelLower)
                Dim deptData As Double
                If levelLower Is Nothing OrElse levelUpper Is Nothing Then
                    ' If either level is missing, a fixed depth in feet (Revit internal units) is
                    ' used instead.
                    deptData = 3.93700787401575
                Else
                    deptData = levelUpper.Elevation - levelLower.Elevation
                End If
                RevitCPUClass.SetViewPlanAndDepthPlane(
                4,
                deptData,
                3.93700787401575
                )
            Catch ex As Exception

            End Try
            progressBar.EndProgress()
            Return True
        Else
            ' In match mode the results are gathered per type key rather than drawn. PC results
            ' join C and MLC results join M, so the preview shows only doors and windows.
            Dim mcdDic As New Dictionary(Of String, List(Of MCD))
            Dim col As Collection = signDic("M")
            Dim mcdList = textSelectCenterLineAndWall(col)
            If mcdList IsNot Nothing AndAlso mcdList.Count > 0 Then
                mcdDic.Add("M", mcdList)
            End If

            col = signDic("C")
            mcdList = textSelectCenterLineAndWall(col)
            If mcdList IsNot Nothing AndAlso mcdList.Count > 0 Then
                mcdDic.Add("C", mcdList)
            End If

            col = signDic("PC")
            mcdList = textSelectCenterLineAndWall(col)
            If mcdList IsNot Nothing AndAlso mcdList.Count > 0 Then
                If mcdDic.ContainsKey("C") Then
                    mcdDic("C").AddRange(mcdList)
                Else
                    mcdDic.Add("C", mcdList)
                End If
            End If

            col = signDic("MLC")
            If col.Count <> 0 Then
                ZHmlcCenterLine()
            End If
            mcdList = textSelectCenterLineAndWall(col)
            If mcdList IsNot Nothing AndAlso mcdList.Count > 0 Then
                If mcdDic.ContainsKey("M") Then
                    mcdDic("M").AddRange(mcdList)
                Else
                    mcdDic.Add("M", mcdList)
                End If
            End If

            ' The caller reads ChangeType and ElmenType back from PreviewTypeDatas after the
            ' dialog closes. ChangeType "门" maps to key M and "窗" maps to key C.
            If TurnPreviewData(mcdDic) Then
                Dim progressBar As New FuncIxreVik.MarqueeProgressClass
                progressBar.StartProgress("正在进行门窗洞转化")
                For Each ptdc In PreviewTypeDatas
                    Dim elemCol = ptdc.CadElems
                    Dim rebarSize = ptdc.ChangeType
                    If rebarSize = "门" Then
                        rebarSize = "M"
                    ElseIf rebarSize = "窗" Then
                        rebarSize = "C"
                    End If
                    For Each elem In elemCol
                        Dim z = 0
                        ' Windows again get an 800 mm offset above the level, and doors stay at
                        ' level elevation.
                        If rebarSize = "C" Then
                            z = 800
                        End If
                        ' Types are re-read before each element, because the previous element may
                        ' have duplicated or created a type.
                        RevitCPUClass.GetMCDTypeData(CPTProCol, BuiltInCategory.OST_Doors)
                        RevitCPUClass.GetMCDTypeData(CPTProCol, BuiltInCategory.OST_Windows)
                        Try
                            ' A failure on one element is logged as not changed, and the loop goes
                            ' on to the next element.
                            DrawMCDInRevit(CType(elem, CadMCD), rebarSize, ptdc.ElmenType, z)
                        Catch ex As Exception
                            mReFailList.Add(InspectClass.AddNotChangeData(CType(elem, CadMCD).Obj))
                        End Try
                    Next elem
                Next ptdc


                Dim levelLower = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
                Dim levelUpper = RevitCPUClass.GetNextFloorLevel(m_doc, levelLower)
                Dim deptData As Double
                If levelLower Is Nothing OrElse levelUpper Is Nothing Then
                    deptData = 3.93700787401575
                Else
                    deptData = levelUpper.Elevation - levelLower.Elevation
                End If
                RevitCPUClass.SetViewPlanAndDepthPlane(
                4,
                deptData,
                3.93700787401575
                )

                progressBar.EndProgress()
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Each matched MCD becomes a CadMCD holding its label, its opening line and its wall line as
    ''' graphics, and the wall's id. Elements are grouped by label text alone, so an M entry and a C
    ''' entry with the same text share one group. A dialog then lets the user review the groups, and
    ''' the function returns True only on OK.
    ''' </summary>
    Private Function TurnPreviewData(mcdDic As Dictionary(Of String, List(Of MCD))) As Boolean
        Dim cmdList As New List(Of CadElement)
        For Each kvp In mcdDic
            Dim type = kvp.Key
            Dim lst = kvp.Value
            For Each mcd In lst
                Dim cmd = New CadMCD
                cmd.Name = mcd.TextObj
                cmd.type = type
                cmd.Obj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(mcd.MCDCenterLine.Pt1, _
                           mcd.MCDCenterLine.Pt2)
                cmd.HostObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(mcd.WallCenterLine.Pt1, _
                           mcd.WallCenterLine.Pt2)
                ' The wall centerline Tag is an ElementId, and its integer value is stored so
                ' DrawMCDInRevit can rebuild the ElementId later.
                cmd.HostObjId = CType(mcd.WallCenterLine.Tag, ElementId).IntegerValue
                cmdList.Add(cmd)
            Next
        Next

        Dim dcCadElementByName As New Dictionary(Of String, List(Of CadElement))
        For Each cadElem In cmdList
            Dim cmd = CType(cadElem, CadMCD)
            Dim mcdName = cmd.Name.TextStr
            Dim cadElems As List(Of CadElement) = Nothing
            If Not dcCadElementByName.TryGetValue(mcdName, cadElems) Then
                cadElems = New List(Of CadElement)
                dcCadElementByName.Add(mcdName, cadElems)
            End If
            cadElems.Add(cadElem)
        Next

        Dim dc = RevitCPUClass.GetElemType("CX门")
        PreviewTypeDatas = New List(Of PreviewTypeDataClass)
        For Each kvp In dcCadElementByName
            Dim ptdc = New PreviewTypeDataClass
            ptdc.Name = kvp.Value.First.Name.TextStr
            ptdc.Poly = kvp.Key
            ptdc.CadElems = kvp.Value
            ' A group's kind comes from its first element's type key.
            If CType(kvp.Value.First, CadMCD).type = "M" Then
                ptdc.ChangeType = "门"

                ' If no type has the label's name, the first door or window type found in
                ' CPTProCol is proposed. If there is none, ElmenType keeps its default.
                If CPTProCol.ContainsKey(ptdc.Name) Then
                    ptdc.ElmenType = ptdc.Name
                Else
                    For Each kvpElem In CPTProCol
                        If kvpElem.Value.Category.Id.IntegerValue = BuiltInCategory.OST_Doors Then
                            ptdc.ElmenType = kvpElem.Key
                            Exit For
                        End If
                    Next

                End If
            Else
                ptdc.ChangeType = "窗"

                If CPTProCol.ContainsKey(ptdc.Name) Then
                    ptdc.ElmenType = ptdc.Name
                Else
                    For Each kvpElem In CPTProCol
                        If kvpElem.Value.Category.Id.IntegerValue = BuiltInCategory.OST_Windows Then
                            ptdc.ElmenType = kvpElem.Key
                            Exit For
                        End If
                    Next
                End If
            End If

            PreviewTypeDatas.Add(ptdc)
        Next

        ' The dialog is owned by the current process's main window, so it shows as modal over it.
        Using previewFrm As New ComPreviewFrm
            Dim currentHandle As IntPtr = System.Diagnostics.Process.GetCurrentProcess.MainWindowHandle
            previewFrm.Init(PreviewChangeType.DoorOrWinDow, PreviewTypeDatas)
            If previewFrm.ShowDialog(System.Windows.Forms.Control.FromHandle(currentHandle)) = System.Windows.Forms.DialogResult.OK Then
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' This is the angle test TextSelectLine uses to decide whether a label's direction fits a
    ''' centerline.
    ''' </summary>
    Delegate Function Compare(angle1 As Double, angle2 As Double) As Boolean
    ''' <summary>
    ''' This collects every matched label into the caller's list in the order M, C, PC, MLC, without
    ''' placing anything. It has the same consumption and MLC merge steps as MCDChangle.
    ''' </summary>
    Public Sub MCDChangle1(ByRef list As List(Of MCD))
        RevitCPUClass.GetMCDTypeData(CPTProCol, BuiltInCategory.OST_Doors)
        RevitCPUClass.GetMCDTypeData(CPTProCol, BuiltInCategory.OST_Windows)

        Dim col As Collection = Nothing
        col = signDic("M")
        list.AddRange(textSelectCenterLineAndWall(col))
        col = signDic("C")
        list.AddRange(textSelectCenterLineAndWall(col))

        col = signDic("PC")
        list.AddRange(textSelectCenterLineAndWall(col))

        col = signDic("MLC")
        If col.Count <> 0 Then
            ZHmlcCenterLine()
        End If
        list.AddRange(textSelectCenterLineAndWall(col))
    End Sub

    ''' <summary>
    ''' This joins pairs of parallel centerlines in mcdLineCol that nearly touch end to end into one
    ''' line. It is applied to every line still in the collection, not only the MLC ones.
    ''' </summary>
    Private Sub ZHmlcCenterLine()
        For i = 1 To mcdLineCol.Count
            ' The For bounds are fixed when the loop starts, but merges shrink the collection, so
            ' both loops stop once the index passes the current count.
            If i > mcdLineCol.Count Then Exit For
            Dim shortlinetype As RebarChange.LineType = CType(mcdLineCol(i), RebarChange.LineType)
            For j = 1 To mcdLineCol.Count
                If j > mcdLineCol.Count Then Exit For
                Dim longlinetype As RebarChange.LineType = CType(mcdLineCol(j), RebarChange.LineType)
                If ComponentMath.IsParallel(shortlinetype.Pt1, shortlinetype.Pt2, _
                                            longlinetype.Pt1, longlinetype.Pt2) Then
                    ' Parallel lines more than 100 apart are not joined. The distance is taken
                    ' from the long line's Pt1 to the short line.
                    If ComponentMath.GetPtToLine(shortlinetype.Pt1, shortlinetype.Pt2, longlinetype.Pt1) > 100 Then
                        Continue For
                    End If
                    ' The lines must meet end to end within 5, either short.Pt2 at long.Pt1 or
                    ' short.Pt1 at long.Pt2.
                    If GraphicsMathLib.ComponentMath.CalcDistance(shortlinetype.Pt2, longlinetype.Pt1) > 5 AndAlso _
                        GraphicsMathLib.ComponentMath.CalcDistance(shortlinetype.Pt1, longlinetype.Pt2) > 5 Then
                        Continue For
                    End If
                    ' The long line's ends are projected onto the short line, so all four points
                    ' lie on one line before they are ordered.
                    longlinetype.Pt1 = ComponentMath.NormalLineInterSect(longlinetype.Pt1, shortlinetype.Pt1, shortlinetype.Pt2)
                    longlinetype.Pt2 = ComponentMath.NormalLineInterSect(longlinetype.Pt2, shortlinetype.Pt1, shortlinetype.Pt2)
                    ' After ordering, the first and last points are taken as the ends of the
                    ' merged line.
                    Dim tmpArr() As CadLib.PointDouble = {shortlinetype.Pt1, shortlinetype.Pt2, longlinetype.Pt1, longlinetype.Pt2}
                    OrderClass.PtOrder(tmpArr, 2)
                    shortlinetype.Pt1 = tmpArr(0)
                    shortlinetype.Pt2 = tmpArr(3)
                    ' The merged line is written back by inserting it before index i. The old
                    ' entry shifts to i+1 and is removed there, and then the long line at j is
                    ' removed.
                    mcdLineCol.Add(shortlinetype, , i)
                    mcdLineCol.Remove(i + 1)
                    mcdLineCol.Remove(j)
                    Continue For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' This overload places one preview element using the type chosen in the dialog. If that type's
    ''' width or height differs from the size in the label, it reuses or creates a "type-label"
    ''' copy, so that writing the label's size does not resize the chosen type.
    ''' </summary>
    Private Sub DrawMCDInRevit(cmd As CadMCD, typeKey As String, typeNme As String, Optional z As Double = 0)
        Dim cmdname As String = cmd.Name.TextStr
        Dim dx As Double = 0
        Dim dy As Double = 0
        ' For example, the label "M1 900×2100" gives "900X2100", which sets dx to 900 and dy to
        ' 2100.
        If regexSize.IsMatch(cmdname) Then
            Dim sizeStr = regexSize.Match(cmdname).Value.ToUpper _
                    .Replace("×", "X").Replace("*", "X")
            Dim sizeArr = sizeStr.Split("X"c)
            If sizeArr.Length > 1 Then
                dx = CInt(sizeArr(0))
                dy = CInt(sizeArr(1))
            End If
        Else
            ' Without an explicit size, a 4- or 5-digit number is read as width and height in
            ' hundreds. For example, "M1021" gives "1021", which sets dx to 1000 and dy to 2100.
            ' Any other digit count leaves both at 0.
            Dim numStr = PublicMethod.GetNumber(cmdname)
            If numStr.Length > 5 OrElse numStr.Length < 4 Then
            Else
                dx = CInt(numStr.Substring(0, 2)) * 100
                dy = CInt(numStr.Substring(2)) * 100
            End If
        End If
        Dim begPt As CadLib.PointDouble = Nothing
        Dim endPt As CadLib.PointDouble = Nothing
        cmd.Obj.GetBegEndPoint(begPt, endPt)
        ' The insertion point is the midpoint of the opening line, dropped perpendicularly onto
        ' the wall centerline.
        Dim insertPt = CADComponentMath.GetCenterPtByLine(begPt, endPt)
        cmd.HostObj.GetBegEndPoint(begPt, endPt)
        insertPt = ComponentMath.NormalLineInterSect(insertPt, begPt, endPt)

        Dim type As FamilySymbol = Nothing
        If CPTProCol.ContainsKey(typeNme) Then
            Dim ele = CPTProCol(typeNme)
            type = m_doc.GetElement(ele.Id)
            ' A missing width or height parameter counts as a match. The parameters are compared
            ' through their display strings converted with CInt.
            If (RevitVersionClass.GetElemParameter(type, "宽度") Is Nothing OrElse CInt(RevitVersionClass.GetElemParameter(type, "宽度").AsValueString) = CInt(dx)) AndAlso
            (RevitVersionClass.GetElemParameter(type, "高度") Is Nothing OrElse CInt(RevitVersionClass.GetElemParameter(type, "高度").AsValueString) = CInt(dy)) Then
            Else
                ' A copy named "type-label" is reused if it already exists in CPTProCol; otherwise
                ' the chosen type is duplicated under that name.
                If CPTProCol.ContainsKey(type.Name & "-" & cmdname) Then
                    ele = CPTProCol(type.Name & "-" & cmdname)
                    type = ele
                Else
                    type = type.Duplicate(type.Name & "-" & cmdname)
                End If
            End If
        Else
            ' An unknown type name falls back to creating a symbol named after the label in the
            ' CX门, CX窗 or CX洞 family. Any other key leaves the type as Nothing.
            If typeKey = "M" Then
                type = TypeFactory.NewFamilySymbol(m_doc, "CX门", cmdname, False)
            ElseIf typeKey = "C" Then
                type = TypeFactory.NewFamilySymbol(m_doc, "CX窗", cmdname, False)
            ElseIf typeKey = "D" Then
                type = TypeFactory.NewFamilySymbol(m_doc, "CX洞", cmdname, False)
            End If

        End If

        ' When no type can be found or created, the opening line is logged as not changed and
        ' nothing is placed.
        If type Is Nothing Then
            mReFailList.Add(InspectClass.AddNotChangeData(cmd.Obj))
            Exit Sub
        End If

        ' A family symbol must be active before Revit can place an instance of it.
        If Not type.IsActive Then
            type.Activate()
        End If
        AddProperty(type, typeKey)
        Dim wallElem = m_doc.GetElement(New ElementId(cmd.HostObjId))
        Dim level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        ' Here z is an offset in mm above the floor level, converted to feet. For example, 800
        ' gives the level elevation plus 800/304.8 ≈ 2.625 ft.
        If z = 0 Then
            z = level.Elevation
        Else
            z = level.Elevation + z / 304.8
        End If
        ' CAD coordinates are in mm and are divided by 304.8 to get Revit feet.
        Dim location As New XYZ(insertPt.X / 304.8, insertPt.Y / 304.8, z)
        Dim instance = m_doc.Create.NewFamilyInstance(location, type,
                              wallElem, level,
                              Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)

        If instance IsNot Nothing Then
            mReFailList.Add(InspectClass.AddCorrectData(instance))

            ' The label size is written to the type, not the instance, and only when both width
            ' and height were parsed.
            If Not dx = 0 AndAlso Not dy = 0 Then
                Dim param = RevitVersionClass.GetElemParameter(type, "宽度")
                If param IsNot Nothing Then
                    param.SetValueString(dx.ToString())
                End If
                param = RevitVersionClass.GetElemParameter(type, "高度")
                If param IsNot Nothing Then
                    param.SetValueString(dy.ToString())
                End If
            End If

            ' The instance's 底高度 is taken from the type's 默认底高度, or else from its 默认窗台高度.
            If RevitVersionClass.GetElemParameter(type, "默认底高度") IsNot Nothing Then
                Dim prm = RevitVersionClass.GetElemParameter(type, "默认底高度").AsDouble
                RevitVersionClass.GetElemParameter(instance, "底高度").Set(prm)
            ElseIf RevitVersionClass.GetElemParameter(type, "默认窗台高度") IsNot Nothing Then
                Dim prm = RevitVersionClass.GetElemParameter(type, "默认窗台高度").AsDouble
                RevitVersionClass.GetElemParameter(instance, "底高度").Set(prm)
            End If


            succeedElemList.Add(instance)
            mConponentSucNum += 1
        End If
    End Sub

    ''' <summary>
    ''' This overload is used in auto mode. It looks the type up by the label text itself, with no
    ''' size comparison, no duplication and no AddProperty call, so a parsed size is written onto an
    ''' existing type of that name.
    ''' </summary>
    Private Sub DrawMCDInRevit(cmd As MCD, typeKey As String, Optional z As Double = 0)
        Dim cmdname As String = cmd.TextObj.TextStr
        Dim dx As Double = 0
        Dim dy As Double = 0
        If regexSize.IsMatch(cmdname) Then
            Dim sizeStr = regexSize.Match(cmdname).Value.ToUpper _
                    .Replace("×", "X").Replace("*", "X")
            Dim sizeArr = sizeStr.Split("X"c)
            If sizeArr.Length > 1 Then
                dx = CInt(sizeArr(0))
                dy = CInt(sizeArr(1))
            End If
        Else
            Dim numStr = PublicMethod.GetNumber(cmdname)
            If numStr.Length > 5 OrElse numStr.Length < 4 Then
            Else
                dx = CInt(numStr.Substring(0, 2)) * 100
                dy = CInt(numStr.Substring(2)) * 100
            End If

        End If


        Dim insertPt = CADComponentMath.GetCenterPtByLine(cmd.MCDCenterLine.Pt1, cmd.MCDCenterLine.Pt2)
        insertPt = ComponentMath.NormalLineInterSect(insertPt, cmd.WallCenterLine.Pt1, cmd.WallCenterLine.Pt2)

        Dim type As FamilySymbol = Nothing
        If CPTProCol.ContainsKey(cmdname) Then
            Dim ele = CPTProCol(cmdname)
            type = m_doc.GetElement(ele.Id)
        Else
            If typeKey = "M" Then
                type = TypeFactory.NewFamilySymbol(m_doc, "CX门", cmdname, False)
            ElseIf typeKey = "C" Then
                type = TypeFactory.NewFamilySymbol(m_doc, "CX窗", cmdname, False)
            ElseIf typeKey = "D" Then
                type = TypeFactory.NewFamilySymbol(m_doc, "CX洞", cmdname, False)
            End If
        End If

        If type Is Nothing Then
            mReFailList.Add(InspectClass.AddNotChangeData(cmd.MCDCenterLine))
            Exit Sub
        End If

        If Not type.IsActive Then
            type.Activate()
        End If

        ' The host wall comes directly from the ElementId stored in the wall centerline Tag.
        Dim wallElem = m_doc.GetElement(CType(cmd.WallCenterLine.Tag, ElementId))
        Dim level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        If z = 0 Then
            z = level.Elevation
        Else
            z = level.Elevation + z / 304.8
        End If
        Dim location As New XYZ(insertPt.X / 304.8, insertPt.Y / 304.8, z)
        Dim instance = m_doc.Create.NewFamilyInstance(location, type,
                              wallElem, level,
                              Autodesk.Revit.DB.Structure.StructuralType.UnknownFraming)

        If instance IsNot Nothing Then
            mReFailList.Add(InspectClass.AddCorrectData(instance))

            If Not dx = 0 AndAlso Not dy = 0 Then

                Dim param = RevitVersionClass.GetElemParameter(type, "宽度")
                If param IsNot Nothing Then
                    param.SetValueString(dx.ToString())
                End If
                param = RevitVersionClass.GetElemParameter(type, "高度")
                If param IsNot Nothing Then
                    param.SetValueString(dy.ToString())
                End If
            End If


            If RevitVersionClass.GetElemParameter(type, "默认底高度") IsNot Nothing Then
                Dim prm = RevitVersionClass.GetElemParameter(type, "默认底高度").AsDouble
                RevitVersionClass.GetElemParameter(instance, "底高度").Set(prm)
            ElseIf RevitVersionClass.GetElemParameter(type, "默认窗台高度") IsNot Nothing Then
                Dim prm = RevitVersionClass.GetElemParameter(type, "默认窗台高度").AsDouble
                RevitVersionClass.GetElemParameter(instance, "底高度").Set(prm)
            End If

            succeedElemList.Add(instance)
            mConponentSucNum += 1
        End If
    End Sub

    ''' <summary>
    ''' The type key is mapped to the category text passed to SetCptTypeProperty. Keys other than M,
    ''' C and MLC set nothing.
    ''' </summary>
    Private Sub AddProperty(type As FamilySymbol, typeKey As String)

        Select Case typeKey
            Case "M"
                RevitCPUClass.SetCptTypeProperty(type, "门")
            Case "C"
                RevitCPUClass.SetCptTypeProperty(type, "窗")
            Case "MLC"
                RevitCPUClass.SetCptTypeProperty(type, "门联窗")
        End Select
    End Sub

    ''' <summary>
    ''' This picks the opening centerline nearest to the label's insertion point, among lines that
    ''' pass the angle test and lie alongside the text. The picked line is removed from mcdLineCol,
    ''' so no later label can take it.
    ''' </summary>
    Private Function TextSelectLine(textobj As CadLib.TextObjectBlock, func As Compare) As RebarChange.LineType
        ' Lines farther than 2000 from the insertion point are ignored. This cap is below the
        ' starting selectDistance of 3000, so 2000 is the effective limit.
        Dim mindistance As Double = 2000
        Dim sizef As New System.Drawing.SizeF
        Using fontsizepath As New System.Drawing.Drawing2D.GraphicsPath(), fontFam As New System.Drawing.FontFamily("arial")
            fontsizepath.AddString(textobj.TextStr, fontFam, _
                                   CInt(2), CSng(textobj.TextSize), _
                                   New System.Drawing.PointF(0, 0), System.Drawing.StringFormat.GenericDefault)
            Dim rect = fontsizepath.GetBounds()
        End Using
        Dim selectDistance As Double = 3000
        Dim SelectedLineType As New RebarChange.LineType

        Dim selectedIndex As Integer = -1
        Dim ptBer As New CadLib.PointDouble(textobj.X, textobj.Y)
        ' The label's far end is found by going from the insertion point along the text angle by
        ' MBR.XMax.
        Dim pt2 = GraphicsMathLib.ComponentMath.GetExtendPt(ptBer, textobj.Angle, textobj.MBR.XMax)
        For i = 1 To mcdLineCol.Count
            Dim line = CType(mcdLineCol(i), RebarChange.LineType)
            Dim ptDistance = ComponentMath.GetPtToLine(line.Pt1, line.Pt2, ptBer)
            line.Angle = ComponentMath.GetLineAngle(line.Pt1, line.Pt2)

            If ComponentMath.GetPtToLine(line.Pt1, line.Pt2, ptBer) > mindistance OrElse _
                Not func(textobj.Angle, line.Angle) Then
                Continue For
            End If
            Dim pt0 = ComponentMath.NormalLineInterSect(ptBer, line.Pt1, line.Pt2)


            Dim pt1 = ComponentMath.NormalLineInterSect(pt2, line.Pt1, line.Pt2)
            Dim ptCenter = ComponentMath.NormalLineInterSect( _
                CADComponentMath.GetCenterPtByLine(ptBer, pt2), line.Pt1, line.Pt2)

            ' The label start, the label end and the label middle are each projected onto the
            ' line, and at least one of them must pass ComponentMath.IsBreakLine.
            If Not (ComponentMath.IsBreakLine(line.Pt1, line.Pt2, ptCenter) OrElse _
                    ComponentMath.IsBreakLine(line.Pt1, line.Pt2, pt0) OrElse
                    ComponentMath.IsBreakLine(line.Pt1, line.Pt2, pt1)) Then '中心点为前提
                Continue For
            End If

            If ptDistance < selectDistance Then
                selectDistance = ptDistance
                SelectedLineType = CType(line, RebarChange.LineType)
                selectedIndex = i

            End If
        Next
        ' When no line qualifies, the returned value has a Nothing Tag, which is how callers
        ' detect a miss.
        If Not SelectedLineType.Tag Is Nothing Then
            mcdLineCol.Remove(selectedIndex)
            Return SelectedLineType
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Labels are matched in two passes. The first pass looks for centerlines at the same angle as
    ''' the label, and the second pass looks for perpendicular ones among the labels still left.
    ''' Matched labels are removed from textCol, which is the caller's signDic collection.
    ''' </summary>
    Public Function textSelectCenterLineAndWall(textCol As Collection) As List(Of MCD)
        Dim lstConponent As List(Of MCD) = New List(Of MCD)()
        Dim i As Integer = 1
        ' The index only advances on a miss, because removing a matched text shifts the next text
        ' into slot i.
        While Not i > textCol.Count
            Dim textObj As CadLib.TextObjectBlock = CType(textCol(i), CadLib.TextObjectBlock)
            Dim mcdCenterLine = TextSelectLine(textObj, AddressOf ComponentMath.IsSameAngle)
            If mcdCenterLine.Tag Is Nothing Then
                i = i + 1
                Continue While
            End If
            ' In the first pass, a label with no line stays unlogged so the second pass can retry
            ' it. A line with no wall is logged as off-host, but that line has already been
            ' removed from mcdLineCol.
            Dim wallcenerLine = LineSelectWall(mcdCenterLine)
            If wallcenerLine.Tag Is Nothing Then
                If Not mReFailList Is Nothing Then
                    Dim ptList As CadLib.GraphicsBlock = _
                    GraphicsMathLib.LayerObjectClass.ConstructGraphy(mcdCenterLine.Pt1, mcdCenterLine.Pt2)
                    mReFailList.Add(InspectClass.AddNonOnHostData(ptList))
                End If
                i = i + 1
                Continue While
            End If

            Dim col As MCD = New MCD()
            col.TextObj = textObj
            col.WallCenterLine = wallcenerLine
            col.MCDCenterLine = mcdCenterLine
            lstConponent.Add(col)
            textCol.Remove(i)
        End While
        i = 1
        ' In the second pass the label must be perpendicular to the line within a tolerance of 2.
        While Not i > textCol.Count
            Dim textObject As CadLib.TextObjectBlock = CType(textCol(i), CadLib.TextObjectBlock)
            Dim mcdCenterLine = TextSelectLine(textObject,
                                               Function(angle1, angle2) ComponentLib.CADComponentMath.IsVerticalAngle(angle1, angle2, 2))
            If mcdCenterLine.Tag Is Nothing Then
                ' A label that matches in neither pass is logged as unmatched.
                mReFailList.Add(InspectClass.AddNonData(CType(textObject, CadLib.TextObjectBlock)))
                i = i + 1
                Continue While
            End If
            Dim wallcenerLine = LineSelectWall(mcdCenterLine)
            If wallcenerLine.Tag Is Nothing Then
                If Not mReFailList Is Nothing Then
                    mReFailList.Add(InspectClass.AddNonData(CType(textObject, CadLib.TextObjectBlock)))
                    Dim ptList As CadLib.GraphicsBlock =
                    GraphicsMathLib.LayerObjectClass.ConstructGraphy(mcdCenterLine.Pt1, mcdCenterLine.Pt2)
                    mReFailList.Add(InspectClass.AddNonOnHostData(ptList))
                End If
                i = i + 1
                Continue While
            End If

            Dim col As MCD = New MCD()
            col.TextObj = textObject
            col.WallCenterLine = wallcenerLine
            col.MCDCenterLine = mcdCenterLine
            lstConponent.Add(col)
            textCol.Remove(i)
        End While
        Return lstConponent
    End Function

    ''' <summary>
    ''' This returns the first wall centerline in collection order whose outline contains both test
    ''' points. On a miss, it returns the input line with its Tag cleared.
    ''' </summary>
    Public Function LineSelectWall(mcdline As RebarChange.LineType) As RebarChange.LineType

        ' The two test points are the centerline ends, each shifted by a distance of -2 along the
        ' line through GetExtendPt.
        Dim pt2 As CadLib.PointDouble = ComponentMath.GetExtendPt(mcdline.Pt2, mcdline.Pt1, -2)
        Dim pt1 As CadLib.PointDouble = ComponentMath.GetExtendPt(mcdline.Pt1, mcdline.Pt2, -2)
        Dim wallcount As Integer = Me.wallLineCol.Count
        For i = 1 To wallcount
            Dim wallline = CType(Me.wallLineCol(i), RebarChange.LineType)
            Dim wall As Wall = m_doc.GetElement(CType(wallline.Tag, ElementId))
            Dim walltype As WallType = m_doc.GetElement(wall.GetTypeId)
            Dim wallWidth As Double = 0
            If Not RevitVersionClass.GetElemParameter(walltype, "厚度") Is Nothing Then
                ' The wall type thickness is converted from feet to mm. Walls whose type has no 厚度
                ' parameter are skipped.
                wallWidth = RevitVersionClass.GetElemParameter(walltype, "厚度").AsDouble * 304.8
            Else
                Continue For
            End If
            ' The thickness gets 4 mm of tolerance. For example, a 200 mm wall gives 204, and the
            ' outline is built 102 to each side of the centerline.
            wallWidth = wallWidth + 4

            Dim GraphyPs1() As CadLib.PointDouble = Nothing, GraphyPs2() As CadLib.PointDouble = Nothing
            Func.GraphySizeClass.GetGirderPs(wallline.Pt1, wallline.Pt2, CInt(wallWidth / 2), GraphyPs1, GraphyPs2)
            Dim wallGraphy = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphyPs2)
            ' The non-short-circuit And evaluates both visibility tests, and the wall is accepted
            ' only when both points fall inside its outline.
            Dim result As Boolean = GraphicsMathLib.LayerObjectClass.IsVisible(wallGraphy, pt2) And GraphicsMathLib.LayerObjectClass.IsVisible(wallGraphy, pt1)
            If result Then
                Return wallline
            End If
        Next

        ' Clearing the Tag marks the miss, because callers test the returned line's Tag for
        ' Nothing.
        mcdline.Tag = Nothing
        Return mcdline
    End Function
    ''' <summary>
    ''' This returns the number of instances placed since this object was created.
    ''' </summary>
    Public Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    ''' <summary>
    ''' autoChange places everything at once, while matchChange shows the preview dialog first.
    ''' </summary>
    Public Enum MCDChangeTypeEnum
        autoChange
        matchChange
    End Enum

End Class
