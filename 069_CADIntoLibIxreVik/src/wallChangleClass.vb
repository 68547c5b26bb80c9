' Turns CAD wall outlines into Revit walls. Pairs of parallel lines, and concentric arcs, whose
' spacing matches a configured thickness become centre-line walls. These are then extended across
' nearby window groups, merged where collinear, named from nearby text, previewed by width and
' created in the active document. SetProper must run first; it hands over the raw lines, arcs,
' window graphics, name texts and the shared mReFailList. The lines list is consumed and refilled
' as pairing proceeds, and mReFailList collects both created-wall records and error records.
' Wchangle1 and Wchangle2 run only the geometric stages and create nothing in Revit.
Imports System.Data.SqlClient
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports System.Text.RegularExpressions
Imports GraphicsMathLib

Imports PublicFunctionClass = RebarChange.CADCommGraphyClass
Imports System.Math
Imports PublicType = RebarChange.PublicClass
Imports Wall = ComponentLib.Wall
''' <summary>
''' State is filled by SetProper and read by every stage. Wall, used throughout, is
''' ComponentLib.Wall through the Imports alias, while the Revit wall class is always written out as
''' Autodesk.Revit.DB.Wall.
''' </summary>
Public Class wallChangleClass
    Inherits BaseComponet

    ''' <summary>
    ''' Wall category text passed through to each PreviewTypeDataClass and InspectClass;
    ''' DrawWall(CadWall, ...) compares its own type argument with "建筑墙" and "结构墙" to set the
    ''' structural flag.
    ''' </summary>
    Dim type As String
    ''' <summary>
    ''' Prefix put in front of generated wall type names by NewWallType, GetWallName and
    ''' ChangeWallName; an empty value means no prefix.
    ''' </summary>
    Dim prename As String = ""
    Dim wallCz As String
    ''' <summary>
    ''' Accepted wall thicknesses. Items are read as strings and compared numerically, each matching
    ''' a measured spacing within PrecisionOfWallThick; where the matching width itself is needed,
    ''' the first matching item wins.
    ''' </summary>
    Dim widthcol As Collection
    Dim WallNameCol As Collection
    Dim PrecisionOfWallThick As Double
    ''' <summary>
    ''' Largest gap, in drawing units, across which GetCLinesWall joins two collinear wall pieces of
    ''' equal width into one wall.
    ''' </summary>
    Dim MaxDistanceBtnWallConnections As Integer
    ''' <summary>
    ''' Margin by which a window group's bounding box is grown when looking for walls beside it;
    ''' also the nearest-distance limit passed to IsNearLine and the reach limit used by
    ''' FindAllLine.
    ''' </summary>
    Dim MaxDistanceBtnWallAndMcd As Integer
    ''' <summary>
    ''' Raw wall edge lines. GetLinesWall1 removes lines as it pairs them, GetNewLine appends
    ''' trimmed-off tails back, and GetOtherLine removes the collinear pieces it absorbs, so the
    ''' contents change throughout a run.
    ''' </summary>
    Dim lines As New List(Of LineShape)
    ''' <summary>
    ''' Raw arc edges as ArcShape items; GetArcsWall removes each pair it turns into a wall and
    ''' reports the arcs that remain.
    ''' </summary>
    Dim arcs As Collection

    ''' <summary>
    ''' Window graphics as handed in; Wchangle and Wchangle2 copy them into a list and group them
    ''' before matching them against walls.
    ''' </summary>
    Dim mcdCol As Collection
    ''' <summary>
    ''' Number of walls created by DrawWall and DrawArcWall on this instance, returned by
    ''' GetComponentNum.
    ''' </summary>
    Dim mConponentSucNum As Integer
    Dim mElemCol As New Collection
    ''' <summary>
    ''' Groups of name text with leader lines; GetWallName removes each group that names a wall and
    ''' reports the texts of the groups left over.
    ''' </summary>
    Dim TextAndLineList As List(Of RebarChange.UnionGraphyClass.GraphicsGroupClass)
    ''' <summary>
    ''' One entry per wall width. TurnPreviewData builds the entries, the preview dialog edits them,
    ''' and Wchangle then reads them to create the walls.
    ''' </summary>
    Dim PreviewTypeDatas As New List(Of PreviewTypeDataClass)
    ''' <summary>
    ''' Result list shared with the caller. It receives error records (NameErr, NonLineErr) and, for
    ''' each created wall, a record holding the new element id and the type text.
    ''' </summary>
    Dim mReFailList As New List(Of InspectClass)

    Public BfName As String = ""
    Public Overrides Sub Init()
    End Sub

    ''' <summary>
    ''' Stores references to the caller's collections. The lines, arcs, name texts, text groups and
    ''' mReFailList passed here are therefore the same objects that later stages remove from or
    ''' append to. Must be called before Wchangle, Wchangle1 or Wchangle2.
    ''' </summary>
    Public Sub SetProper(ByVal type As String, ByVal prename As String, ByVal wallCZ As String, ByVal PrecisionOfWallThick As Integer, _
                         ByVal MaxDistanceBtnWallConnections As Integer, ByVal MaxDistanceBtnWallAndMcd As Integer, ByVal widthcol As Collection,
                         ByVal wallNamesCol As Collection, ByVal lines As List(Of LineShape), ByVal arcs As Collection, ByVal mcdCol As Collection, ByVal TextAndLineList As List(Of RebarChange.UnionGraphyClass.GraphicsGroupClass), ByVal mReFailList As List(Of InspectClass))
        Me.type = type
        Me.prename = prename
        Me.wallCz = wallCZ
        Me.widthcol = widthcol
        Me.lines = lines
        Me.arcs = arcs
        Me.mcdCol = mcdCol
        Me.WallNameCol = wallNamesCol
        Me.TextAndLineList = TextAndLineList
        Me.mReFailList = mReFailList
        ' succeedElemList is Shared, so this clears the created-wall list for every instance of
        ' the class, not only this one.
        succeedElemList = New List(Of Autodesk.Revit.DB.Element)
        ' The Integer argument is widened into the Double field that all thickness comparisons
        ' use.
        Me.PrecisionOfWallThick = PrecisionOfWallThick
        Me.MaxDistanceBtnWallConnections = MaxDistanceBtnWallConnections
        Me.MaxDistanceBtnWallAndMcd = MaxDistanceBtnWallAndMcd
    End Sub
    ''' <summary>
    ''' Shared list of every Revit wall created by DrawWall and DrawArcWall since the last SetProper
    ''' call on any instance.
    ''' </summary>
    Public Shared succeedElemList As New List(Of Autodesk.Revit.DB.Element)


    ''' <summary>
    ''' Replaces the thickness list used by every later pairing and matching step; results of stages
    ''' already run are kept as they are.
    ''' </summary>
    Public Sub UpdateWidthcol(ByVal widthcol As Collection)
        Me.widthcol = widthcol
    End Sub


    ''' <summary>
    ''' Builds, for each grouped window in windowslist, the list of directions in degrees that its
    ''' pieces run in, each with its perpendicular added by AddAngle. The output is index-aligned
    ''' with windowslist: UnionWall reads windowsDirect(i) as the directions of windowslist(i), and
    ''' DeleteMcdInWall2 removes from both lists at the same index. Every entry is cast to
    ''' UnionBlock, so a group of any other kind makes the cast throw.
    ''' </summary>
    Private Sub GetWindowsDirect(ByVal windowslist As List(Of CadLib.GraphicsBlock), ByRef windowsDirect As List(Of List(Of Double)))
        windowsDirect = New List(Of List(Of Double))
        For i As Integer = 0 To windowslist.Count - 1
            Dim ubj = CType(windowslist(i), CadLib.UnionBlock)
            Dim tem As New List(Of Double)
            ' ubj.data is a 1-based Collection. Polylines are handled in this first pass, so their
            ' directions head each list and arc directions follow.
            For j As Integer = 1 To ubj.data.Count
                Dim linej As CadLib.GraphicsBlock = CType(ubj.data.Item(j), CadLib.GraphicsBlock)
                If TypeOf linej Is CadLib.PolyLineBlock Then
                    Dim Begj As New CadLib.PointDouble
                    Dim Endj As New CadLib.PointDouble
                    ' Only the begin and end points are used, so a polyline's direction is the
                    ' chord from its first point to its last.
                    linej.GetBegEndPoint(Begj, Endj)
                    Dim angj As Double = GraphicsMathLib.ComponentMath.GetLineAngle(Begj, Endj)
                    ' An angle of 360 is folded to 0 so that it compares equal to a 0-degree
                    ' direction already in the list.
                    If angj = 360 Then
                        angj = 0
                    End If
                    AddAngle(tem, angj)
                End If

            Next


            For j As Integer = 1 To ubj.data.Count
                Dim lineG As CadLib.GraphicsBlock = ubj.data.Item(j)
                Dim arcblock As CadLib.ArcBlock = TryCast(lineG, CadLib.ArcBlock)


                If arcblock Is Nothing Then
                Else
                    ' For an arc, the start and end angles themselves are taken as directions,
                    ' each together with its perpendicular.
                    Dim angj As Double = arcblock.StartAng
                    If angj = 360 Then
                        angj = 0
                    End If
                    AddAngle(tem, angj)
                    angj = arcblock.EndAng
                    If angj = 360 Then
                        angj = 0
                    End If
                    AddAngle(tem, angj)
                End If
            Next
            windowsDirect.Add(tem)
        Next
    End Sub

    ''' <summary>
    ''' Adds angle and its perpendicular to Directlist, skipping each value that IsSameAngle finds
    ''' already there. The perpendicular is angle - 90 when angle is 180 or more and angle + 90
    ''' otherwise, so for inputs in 0 to 360 it falls between 90 and 270. Example: on an empty list,
    ''' 30 gives {30, 120}; adding 120 next finds 120 present and appends only 210.
    ''' </summary>
    Public Sub AddAngle(ByRef Directlist As List(Of Double), ByVal angle As Double)

        If Directlist.Count > 0 Then
            Dim angle2 As Double = angle
            Dim isfirst As Boolean = False
            Dim isSec As Boolean = False
            If angle >= 180 Then
                angle2 = angle - 90
            Else
                angle2 = angle + 90
            End If


            For j As Integer = 0 To Directlist.Count - 1
                If GraphicsMathLib.ComponentMath.IsSameAngle(Directlist.Item(j), angle) Then
                    isfirst = True
                End If
                If GraphicsMathLib.ComponentMath.IsSameAngle(Directlist.Item(j), angle2) Then
                    isSec = True
                End If
            Next
            If Not isfirst Then
                Directlist.Add(angle)
            End If

            If Not isSec Then
                Directlist.Add(angle2)
            End If

        Else

            ' For an empty list both values are added without a duplicate check; for example, 200
            ' gives {200, 110}.
            If angle >= 180 Then
                Directlist.Add(angle)
                Directlist.Add(angle - 90)
            Else
                Directlist.Add(angle)
                Directlist.Add(angle + 90)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the whole conversion: pairs edges into walls, extends them across windows, merges
    ''' collinear pieces, reports unusable edges, names the walls and shows the preview. Only when
    ''' the preview is confirmed with OK does it create one Revit wall per previewed element.
    ''' Returns True after creation and False when the preview is cancelled. With no lines and no
    ''' arcs nothing runs and the Function falls through to its default False. midDT is set to the
    ''' moment creation starts, after the dialog has closed.
    ''' </summary>
    Public Function Wchangle(ByRef midDT As DateTime) As Boolean
        If (lines Is Nothing OrElse lines.Count = 0) AndAlso (arcs Is Nothing OrElse arcs.Count = 0) Then
        Else
            Dim walllinecol As New Collection '墙直线集合
            Dim arcswallcol As New Collection '墙曲线集合
            Dim NoUseLines As New List(Of CadLib.GraphicsBlock) '墙被删去的边集合
            ' Consumes the lines field and fills walllinecol with straight centre-line walls;
            ' edges left without a partner go to NoUseLines.
            GetLinesWall1(walllinecol, NoUseLines)
            ' Pairs the arcs field into WallArc items; unpaired arcs are reported straight to
            ' mReFailList.
            GetArcsWall(arcswallcol)

            Dim windowscol As New List(Of CadLib.GraphicsBlock)
            ' mcdCol is read here without a null check, so Wchangle needs a window collection,
            ' even an empty one.
            For windowsi As Integer = 1 To mcdCol.Count
                Dim window As CadLib.GraphicsBlock = CType(mcdCol.Item(windowsi), CadLib.GraphicsBlock)
                windowscol.Add(window)
            Next
            Dim windowsGroupList As New List(Of CadLib.GraphicsBlock)
            ' The grouped window list drives the rest of the run; each group gets one entry in
            ' windowsDict at the same index.
            PublicMethod.UnionGraphicsGroup(windowscol, windowsGroupList)
            Dim windowsDict As New List(Of List(Of Double))
            GetWindowsDirect(windowsGroupList, windowsDict)

            ' Creates extra walls that bridge across window groups and appends them to
            ' walllinecol. It exits at once when there are no walls or no groups. The
            ' DeleteMcdInWall2 call inside it removes groups from windowsGroupList and windowsDict
            ' together.
            UnionlineWall12(walllinecol, windowsGroupList, windowsDict)
            '再拆分未延伸到窗户两侧的墙
            Dim MCDWallList As List(Of Wall) = GetCLinesWall(walllinecol)
            ' The GetCLinesWall call above emptied walllinecol, so MCDWallList is now the only
            ' wall list. DelUnusedLine drops leftover edges that lie on those walls and reports
            ' the rest as NonLineErr.
            DelUnusedLine(NoUseLines, MCDWallList)
            ' Names the walls from WallNameCol texts first and then from TextAndLineList leaders;
            ' every name left unmatched is reported.
            GetWallName(MCDWallList, WallNameCol)
            ' Shows the modal preview; on cancel the method returns before anything is created in
            ' Revit.
            Dim result As Boolean = TurnPreviewData(MCDWallList, arcswallcol)
            If result = False Then
                Return False
            End If


            Dim Process As New FuncIxreVik.MarqueeProgressClass
            Process.StartProgress("正在进行墙转化")
            midDT = Date.Now
            ' Types are looked up after the dialog because SetPreviewTypeData may have created new
            ' ones and the user may have chosen another name. A name that is not found leaves
            ' elmentType as Nothing, and DrawWall then builds a type from the wall's own name and
            ' width.
            Dim typeDic = RevitCPUClass.GetWallType()

            For Each PreData As PreviewTypeDataClass In PreviewTypeDatas
                Dim changetype = PreData.ChangeType
                Dim elmentName = PreData.ElmenType
                Dim elmentType As Autodesk.Revit.DB.WallType = Nothing
                typeDic.TryGetValue(elmentName, elmentType)
                For Each CadElem As CadElement In PreData.CadElems
                    ' Any exception while creating one wall is swallowed, so the loop moves on and
                    ' that wall simply gets no record in mReFailList or succeedElemList.
                    Try
                        DrawWall(CadElem, changetype, elmentType)
                    Catch ex As Exception

                    End Try
                Next
            Next

            ' After creation the plan view depth is set to the elevation difference between the
            ' current floor level and the next one. When either level is missing, 2100 mm
            ' converted to feet (304.8 mm per foot) is used instead.
            Dim FloorLevel As Autodesk.Revit.DB.Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
            Dim NextFloLevel As Autodesk.Revit.DB.Level = GetNextFloorLevel(m_doc, FloorLevel)
            Dim ViewDepthPlane As Double
            If FloorLevel Is Nothing Or NextFloLevel Is Nothing Then
                ViewDepthPlane = 2100 / 304.8
            Else
                ViewDepthPlane = (NextFloLevel.Elevation - FloorLevel.Elevation)
            End If
            RevitCPUClass.SetViewPlanAndDepthPlane(4, ViewDepthPlane, 2100 / 304.8, 0)


            Process.EndProgress()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Wraps every straight and arc wall in a CadWall that carries the id, the width, a text object
    ''' holding the name and a line or arc graphic. It then groups the walls by width, builds one
    ''' PreviewTypeDataClass per width and shows ComPreviewFrm modally. Returns True only when the
    ''' dialog closes with OK; PreviewTypeDatas is replaced on every call.
    ''' </summary>
    Private Function TurnPreviewData(walls As List(Of Wall), wallArcCol As Collection) As Boolean
        Dim CadElems As New List(Of CadElement)

        For Each wall As Wall In walls
            Dim cadwall As New CadWall

            cadwall.Id = wall.id
            cadwall.Width = wall.width
            Dim circ As New CadLib.TextObjectBlock
            circ.TextStr = wall.wallname
            cadwall.Name = circ
            cadwall.Obj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall.pt0, wall.pt1)
            CadElems.Add(cadwall)
        Next

        ' wallArcCol must hold only WallArc items, because For Each casts each one.
        For Each wall As WallArc In wallArcCol
            Dim cadWallArc As New CadWall

            cadWallArc.Id = wall.id
            cadWallArc.Width = wall.width
            Dim circ As New CadLib.TextObjectBlock
            circ.TextStr = wall.wallName
            cadWallArc.Name = circ
            cadWallArc.Obj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall.originpt, wall.radius, wall.startAng, wall.EndAng)
            CadElems.Add(cadWallArc)
        Next

        ' The dictionary keys are Integer, so Width is converted on insertion, and walls whose
        ' widths convert to the same integer share one preview entry. Example: three walls of
        ' width 200 and one of width 240 give two entries, holding 3 walls and 1 wall.
        Dim LenDatas As New Dictionary(Of Integer, List(Of CadElement))
        For Each celm As CadElement In CadElems
            Dim Len = DirectCast(celm, CadWall).Width
            Dim PlineDatas As List(Of CadElement) = Nothing
            If LenDatas.TryGetValue(Len, PlineDatas) = False Then
                PlineDatas = New List(Of CadElement)
                LenDatas.Add(Len, PlineDatas)
            End If
            PlineDatas.Add(celm)
        Next
        Dim typeDic = RevitCPUClass.GetWallType()
        PreviewTypeDatas = New List(Of PreviewTypeDataClass)

        ' Each width group gets its type suggestion from SetPreviewTypeData.
        For Each LenData As KeyValuePair(Of Integer, List(Of CadElement)) In LenDatas

            Dim Data = SetPreviewTypeData(LenData, typeDic)
            PreviewTypeDatas.Add(Data)
        Next

        Dim Win As New ComPreviewFrm
        ' The dialog is owned by the current process's main window, which keeps it modal over the
        ' host application.
        Dim hwnd As IntPtr = Process.GetCurrentProcess.MainWindowHandle
        Win.Init(PreviewChangeType.wallChange, PreviewTypeDatas)

        Dim DResult = Win.ShowDialog(System.Windows.Forms.Control.FromHandle(hwnd))
        If DResult = System.Windows.Forms.DialogResult.OK Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Suggests the wall type for one width group. With a single distinct name, that name is used
    ''' directly; with several, the most frequent name that is not Nothing wins. A non-blank name
    ''' creates or fetches a type through NewWallType. A blank name falls back to an existing type
    ''' whose name contains the width digits, or else to the first type in typeDic. If NewWallType
    ''' throws, ElmenType stays unset.
    ''' </summary>
    Function SetPreviewTypeData(wallData As KeyValuePair(Of Integer, List(Of CadElement)), typeDic As Dictionary(Of String, Autodesk.Revit.DB.Element)) As PreviewTypeDataClass
        Dim dv As New PreviewTypeDataClass

        Dim FindNames = wallData.Value.Select(Function(x) x.Name.TextStr).Distinct().ToList
        Dim maxName As String = ""
        If FindNames.Count = 1 Then
            maxName = FindNames(0)
        ElseIf FindNames.Count > 1 Then
            '查找最大名称,所有名称-数量大于1的-取大值,否则值为当前
            Dim countDic = New Dictionary(Of String, Integer)

            For Each tname In wallData.Value.Select(Function(x) x.Name.TextStr)
                ' Nothing names are not counted, but an empty string is; an empty winner leads to
                ' the fallback branch below.
                If tname Is Nothing Then
                    Continue For
                End If
                If countDic.ContainsKey(tname) = True Then
                    countDic(tname) += 1
                Else
                    countDic.Add(tname, 1)
                End If
            Next

            ' Example: names A, A and B give counts 2 and 1, so A is picked. On a tie, the tied
            ' name that countDic enumerates last wins, because OrderBy keeps equal counts in their
            ' original order.
            maxName = countDic.OrderBy(Function(x) x.Value).Last().Key
        End If

        If maxName IsNot Nothing AndAlso maxName <> "" Then
            Try
                ' Any failure while creating the type is swallowed, leaving ElmenType empty for
                ' this width.
                Dim curType As Autodesk.Revit.DB.WallType = NewWallType(maxName, wallData.Key)
                dv.ElmenType = curType.Name
            Catch ex As Exception

            End Try
        Else
            ' The Integer width is converted to text for Contains; for example, width 200 matches
            ' a type named "Q-200mm".
            Dim typeNames = typeDic.Keys.Where(Function(x) x.Contains(wallData.Key)).ToList
            If typeNames.Count > 0 Then
                dv.ElmenType = typeNames.First
            Else
                dv.ElmenType = typeDic.Keys.First
            End If
        End If

        ' Poly carries the width, CadElems the walls and ChangeType the category text given to
        ' SetProper.
        dv.Poly = wallData.Key
        dv.CadElems = wallData.Value
        dv.ChangeType = type
        Return dv
    End Function

    ''' <summary>
    ''' Builds the name prename + name + "-" + width + "mm" and asks CreateDetailElement.NewWallType
    ''' for a type of that name, with the width converted from millimetres to feet. Example: with an
    ''' empty prename, name "Q1" and width 200 give "Q1-200mm" with a width of about 0.656 feet.
    ''' </summary>
    Public Function NewWallType(name As String, Width As Double) As Autodesk.Revit.DB.WallType
        '建筑墙,构件类型名
        '结构墙,前缀-构件类型名
        If Not String.IsNullOrEmpty(prename) Then
            name = prename & name & "-"
        Else
            name = name & "-"
        End If


        name = name & Width.ToString & "mm"
        Return RevitLibIxreVik.CreateDetailElement.NewWallType(m_doc, name, Width / 304.8, False)
    End Function

    ''' <summary>
    ''' Pairs lines and arcs, merges collinear walls and names them, returning the straight walls in
    ''' list. There is no window handling, preview, leftover reporting or Revit creation here. Arc
    ''' pairing still runs and reports unpaired arcs to mReFailList.
    ''' </summary>
    Public Sub Wchangle1(ByRef list As List(Of Wall), ByRef arclist As Collection)
        If (lines Is Nothing OrElse lines.Count = 0) AndAlso (arcs Is Nothing OrElse arcs.Count = 0) Then
        Else

            Dim walllinecol As New Collection '墙直线集合
            Dim arcswallcol As New Collection '墙曲线集合
            Dim NoUseLines As New List(Of CadLib.GraphicsBlock) '墙被删去的边集合
            GetLinesWall1(walllinecol, NoUseLines)
            GetArcsWall(arcswallcol)

            list = GetCLinesWall(walllinecol)
            GetWallName(list, WallNameCol)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same geometric stages as Wchangle up to window bridging and collinear merging, but
    ''' uses UnionlineWall13, which never looks at existing Revit walls. It returns the merged walls
    ''' in list without naming them, reporting leftovers or creating anything in Revit.
    ''' </summary>
    Public Sub Wchangle2(ByRef list As List(Of Wall), ByRef arclist As Collection)
        If (lines Is Nothing OrElse lines.Count = 0) AndAlso (arcs Is Nothing OrElse arcs.Count = 0) Then
        Else
            Dim walllinecol As New Collection '墙直线集合
            Dim arcswallcol As New Collection '墙曲线集合
            Dim NoUseLines As New List(Of CadLib.GraphicsBlock) '墙被删去的边集合
            GetLinesWall1(walllinecol, NoUseLines)
            GetArcsWall(arcswallcol)

            Dim windowscol As New List(Of CadLib.GraphicsBlock)
            For windowsi As Integer = 1 To mcdCol.Count
                Dim window As CadLib.GraphicsBlock = CType(mcdCol.Item(windowsi), CadLib.GraphicsBlock)
                windowscol.Add(window)
            Next
            Dim windowsGroupList As New List(Of CadLib.GraphicsBlock)
            PublicMethod.UnionGraphicsGroup(windowscol, windowsGroupList)
            Dim windowsDict As New List(Of List(Of Double))
            GetWindowsDirect(windowsGroupList, windowsDict)

            UnionlineWall13(walllinecol, windowsGroupList, windowsDict)
            '再拆分未延伸到窗户两侧的墙
            list = GetCLinesWall(walllinecol)

        End If
    End Sub

    ''' <summary>
    ''' Assigns names in two passes and reports every name that finds no wall. Pass one gives each
    ''' free text to the nearest still-unnamed wall whose bounding box, grown by 1000 on every side,
    ''' overlaps the text's box. Pass two gives a text-and-leader group's first text to the first
    ''' unnamed wall whose outline is crossed by one of the group's leader lines. Walls that already
    ''' have a name are skipped in both passes, so each wall takes at most one name.
    ''' </summary>
    Private Sub GetWallName(list As List(Of Wall), wallNameCol As Collection)
        If wallNameCol IsNot Nothing Then
            Dim wallNameColCount As Integer = wallNameCol.Count
            ' Walks the texts from last to first so that Remove by index does not shift texts not
            ' yet visited; as a result, the last text in the collection gets first pick of the
            ' walls.
            For wallNameColIndex = wallNameColCount To 1 Step -1
                Dim wallnameText = DirectCast(wallNameCol.Item(wallNameColIndex), CadLib.TextObjectBlock)
                Dim MinDis As Double = Double.MaxValue
                Dim MinIndex As Integer = -1
                For wallIndex As Integer = 0 To list.Count - 1
                    Dim wall = list(wallIndex)
                    If wall.wallname <> "" Then Continue For
                    Dim mbr As New CadLib.MBRVar
                    GraphicsMathLib.LayerObjectClass.GetMbrValue(wall.pt0, wall.pt1, mbr)
                    Dim wallMbr As New CadLib.MBRDoubleVar
                    ' Example: a wall from (0,0) to (5000,0) gets a search box from x -1000 to
                    ' 6000 and y -1000 to 1000; any text whose box touches it is a candidate.
                    wallMbr.XMax = mbr.XMax + 1000
                    wallMbr.XMin = mbr.XMin - 1000
                    wallMbr.YMax = mbr.YMax + 1000
                    wallMbr.YMin = mbr.YMin - 1000
                    If GraphicsMathLib.OverlayClass.IsMbrOver(wallnameText.DblMbr, wallMbr) Then
                        Dim pang = GraphicsMathLib.ComponentMath.GetLineAngle(wall.pt0, wall.pt1)
                        If pang >= 180 Then
                            pang -= 180
                        End If
                        ' Among the candidates, the wall whose segment comes closest to the text's
                        ' box wins; on a tie the earlier wall in list is kept.
                        Dim distance As Double = GraphicsMathLib.ComponentMath.GetLineToMbrMinLength(wall.pt0, wall.pt1, wallnameText.MBR)
                        If distance < MinDis Then
                            MinDis = distance
                            MinIndex = wallIndex
                        End If
                    End If
                Next
                If MinIndex = -1 Then
                    Continue For
                End If
                ' The renamed wall is put back at the same index, so list keeps its order for the
                ' later pass and for callers.
                Dim tempWall As Wall = list(MinIndex)
                tempWall.wallname = wallnameText.TextStr
                list.RemoveAt(MinIndex)
                list.Insert(MinIndex, tempWall)
                ' Removing the matched text leaves only unmatched texts in wallNameCol, and the
                ' next block reports those as NameErr.
                wallNameCol.Remove(wallNameColIndex)
            Next
        End If


        If wallNameCol IsNot Nothing Then
        For tindex As Integer = wallNameCol.Count To 1 Step -1
            Dim tempText As CadLib.TextObjectBlock = wallNameCol(tindex)
            Dim tInspect As New InspectClass
            tInspect.TextObj = tempText
            tInspect.ErrList.Add(IssueEnum.NameErr)
            mReFailList.Add(tInspect)
        Next
        End If


        If TextAndLineList Is Nothing OrElse TextAndLineList.Count = 0 Then
            Exit Sub
        End If
        ' Runs backwards so that RemoveAt(i) on a matched group does not disturb the groups still
        ' to be visited.
        For i As Integer = TextAndLineList.Count - 1 To 0 Step -1
            Dim lines = TextAndLineList(i).GraphyObjs
            For Each line In lines
                Dim foundIndex As Integer = -1
                Dim linePt0 As New CadLib.PointDouble, linePt1 As New CadLib.PointDouble
                line.GetBegEndPoint(linePt0, linePt1)
                '查找当前Index
                For wallIndex As Integer = 0 To list.Count - 1
                    Dim wall = list(wallIndex)
                    If wall.wallname <> "" Then Continue For
                    Dim wallBlock As CadLib.GraphicsBlock = Nothing
                    ' Each wall is tested as an outline extending half its width to each side of
                    ' its centre line, with width/2 rounded by CInt.
                    wallBlock = RebarChange.CADCommGraphyClass.GetAreaObj(CType(GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall.pt0, wall.pt1), CadLib.PolyLineBlock), CInt(wall.width / 2))
                    If GraphicsMathLib.LayerObjectClass.IsIntersection(line, wallBlock) = True Then
                        foundIndex = wallIndex
                        Exit For
                    End If
                Next
                If foundIndex = -1 Then
                    Continue For
                Else
                    Dim tempWall As Wall = list(foundIndex)
                    ' Only the group's first text is used. The group is then removed and the
                    ' leader loop exited, so one group names at most one wall.
                    tempWall.wallname = TextAndLineList(i).TextList(0).TextStr
                    list.RemoveAt(foundIndex)
                    list.Insert(foundIndex, tempWall)
                    TextAndLineList.RemoveAt(i)
                    Exit For
                End If
            Next
        Next
        '记录没有附着墙体的墙体名称
        For i As Integer = TextAndLineList.Count - 1 To 0 Step -1
            ' The groups left here named no wall, and every text in them is reported.
            For Each Text In TextAndLineList(i).TextList
                Dim tInspect As New InspectClass
                tInspect.TextObj = Text
                tInspect.ErrList.Add(IssueEnum.NameErr)
                mReFailList.Add(tInspect)
            Next
        Next


    End Sub

    ''' <summary>
    ''' Collects the current floor level's elements for each class name in m_WallClassNames into
    ''' sub-collections keyed by element name. Each entry holds the type id, the element id and the
    ''' CAD graphic of the element's location curve. Elements whose location curve yields no graphic
    ''' are skipped.
    ''' </summary>
    Private Function GetFloorLineElemCol() As Collection
        Dim returnElemCol As New Collection
        Dim elmClsNames = RevitLibIxreVik.RevitDBOClass.m_WallClassNames
        Dim currentFloorLevel = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        For Each elmClsName In elmClsNames
            Dim levelBoxElmIds = RevitLibIxreVik.GetRevitElementClass.GetLevelBoxElementIdByClassName(m_doc, elmClsName, currentFloorLevel)
            For Each elmId In levelBoxElmIds
                Dim curElm = m_doc.GetElement(elmId)
                Dim curLocationCurve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(curElm)
                Dim graphyElem = FuncIxreVik.CADConvertClass.GetGraphyByElem(curLocationCurve)
                If graphyElem Is Nothing Then
                    Continue For
                End If
                Dim curElemData As New ElemData
                curElemData.TypeId = curElm.GetTypeId().IntegerValue
                curElemData.Id = curElm.Id.IntegerValue
                curElemData.InsertObj = graphyElem
                Dim curElemTypeName = curElm.Name
                ' The Collection keys are element names, so elements sharing a name go into one
                ' sub-collection.
                If returnElemCol.Contains(curElemTypeName) Then
                    Dim tempCol As Collection = returnElemCol.Item(curElemTypeName)
                    tempCol.Add(curElemData)
                Else
                    Dim tempCol As New Collection
                    tempCol.Add(curElemData)
                    returnElemCol.Add(tempCol, curElemTypeName)
                End If

            Next

        Next

        Return returnElemCol

    End Function

    ''' <summary>
    ''' Merges straight walls that lie on one line and have the same width, then drops walls covered
    ''' by another wall. The input collection works as a queue and is empty on return: item 1 is the
    ''' current wall, every later same-width collinear wall is moved into its group, and item 1 is
    ''' then removed. Within a group, pieces are sorted along the line and joined while they overlap
    ''' or the gap between them is below MaxDistanceBtnWallConnections.
    ''' </summary>
    Private Function GetCLinesWall(wallLineCol As Collection) As List(Of Wall)
        Dim RWall As New List(Of Wall)
        Dim PartI As Integer = 1
        ' PartI stays 1 because each pass removes the front item, so the loop ends when the
        ' collection is empty.
        While PartI <= wallLineCol.Count
            Dim WallI As Wall = wallLineCol.Item(PartI)

            Dim Partj As Integer = 2
            Dim WallListTem As New ArrayList()
            Dim WallLine As PublicType.WallLineShape
            While Partj <= wallLineCol.Count
                Dim Wallj As Wall = wallLineCol.Item(Partj)
                ' Only walls of exactly equal width are merged; a 200 wall next to a 240 wall on
                ' the same line stays separate.
                If WallI.width <> Wallj.width Then
                    Partj += 1
                    Continue While
                End If


                If ComponentLib.CADComponentMath.IsOnTheSameLine(WallI.pt0, WallI.pt1, Wallj.pt0, Wallj.pt1, 0.5, 3) = False Then
                    Partj += 1
                    Continue While
                End If

                Dim ptx As New PublicType.WallLineShape
                Dim temp() As CadLib.PointDouble = {Wallj.pt0, Wallj.pt1}
                ComponentLib.OrderClass.PtOrder(temp, 2)
                ptx.Pt1 = temp(0)
                ptx.pt2 = temp(1)
                WallListTem.Add(ptx)

                ' Partj is not advanced after Remove because the next wall shifts into this
                ' position.
                wallLineCol.Remove(Partj)
            End While
            Dim pt1f As New PublicType.WallLineShape
            Dim temp1() As CadLib.PointDouble = {WallI.pt0, WallI.pt1}
            ComponentLib.OrderClass.PtOrder(temp1, 2)
            pt1f.Pt1 = temp1(0)
            pt1f.pt2 = temp1(1)
            WallListTem.Add(pt1f)

            ComponentLib.OrderClass.WallLineSort(WallListTem)
            If wallLineCol.Count() <> 0 Then
                wallLineCol.Remove(PartI)
            End If

            ' A group of one is copied straight to the result with the first wall's width.
            If WallListTem.Count < 2 Then
                Dim Line As PublicType.WallLineShape = CType(WallListTem.Item(0), PublicType.WallLineShape)
                Dim tempwall As Wall = Nothing
                tempwall.pt0 = Line.Pt1
                tempwall.pt1 = Line.pt2
                tempwall.width = WallI.width
                ComponentLib.OrderClass.PtOrder(tempwall.pt0, tempwall.pt1)
                RWall.Add(tempwall)
            Else
                Dim WallFinalList As New Collection '最终加入缝合墙的集合
                ' Sweeps over the sorted pieces. Setting ListI = ListJ inside the inner loop moves
                ' the outer loop past every merged piece, since a For variable may be changed in
                ' its body. Example with a connection gap of 200: pieces 0-1000, 900-2000 and
                ' 3000-4000 give 0-2000 (by overlap) and then 3000-4000, because a 1000 gap is too
                ' wide.
                For ListI As Integer = 0 To WallListTem.Count - 1 Step 1
                    Dim IlinePt1 As PublicType.WallLineShape = CType(WallListTem.Item(ListI), PublicType.WallLineShape)
                    For ListJ As Integer = ListI + 1 To WallListTem.Count - 1
                        Dim ComplineJ As Boolean = False

                        Dim IlinePt2 As PublicType.WallLineShape = CType(WallListTem.Item(ListJ), PublicType.WallLineShape)

                        ' For overlapping pieces, the current piece is stretched to the farthest
                        ' of the four ordered points.
                        If ComponentLib.CADComponentMath.LineProjectionline(IlinePt1.Pt1, IlinePt1.pt2, IlinePt2.Pt1, IlinePt2.pt2, 1.0#) = True Then
                            Dim ptsTempL() As CadLib.PointDouble = {IlinePt1.Pt1, IlinePt1.pt2, IlinePt2.Pt1, IlinePt2.pt2}
                            ComponentLib.OrderClass.PtOrder(ptsTempL, 2)
                            IlinePt1.pt2 = ptsTempL(3)
                            ListI = ListJ
                            ComplineJ = True
                        Else
                            ' The gap is measured between the current piece's end and the next
                            ' piece's start, in drawing units.
                            If ComponentMath.CalcDistance(IlinePt1.pt2, IlinePt2.Pt1) < MaxDistanceBtnWallConnections Then
                                IlinePt1.pt2 = IlinePt2.pt2
                                ListI = ListJ
                                ComplineJ = True
                            End If
                            ' The first piece that neither overlaps nor lies close ends the run;
                            ' the current piece is emitted and the outer loop resumes after the
                            ' last merged piece.
                            If Not ComplineJ Then
                                Exit For
                            End If
                        End If
                    Next
                    WallFinalList.Add(IlinePt1)
                Next

                For Each ptsyu In WallFinalList
                    Dim objItem As PublicType.WallLineShape = CType(ptsyu, PublicType.WallLineShape)
                    Dim wklt As New Wall
                    wklt.pt0 = objItem.Pt1
                    wklt.pt1 = objItem.pt2
                    wklt.width = WallI.width
                    ComponentLib.OrderClass.PtOrder(wklt.pt0, wklt.pt1)
                    RWall.Add(wklt)
                Next
            End If


        End While

        ' Second phase: each wall is grown into a rectangle extending half its width plus 1 to
        ' each side, built from its end points moved 1 unit further along the wall. Any other wall
        ' whose four corner points all fall inside that rectangle is removed. Walls with the same
        ' end points as the tested wall, including the wall itself, are passed over.
        Dim wCI As Integer = 0
        While wCI <= RWall.Count - 1
            Dim wkltest As Wall = RWall(wCI)
            Dim polypoints(3) As CadLib.PointDouble
            polypoints(0) = GraphicsMathLib.ComponentMath.GetExtendPt(RWall(wCI).pt1, RWall(wCI).pt0, 1)
            polypoints(1) = GraphicsMathLib.ComponentMath.GetExtendPt(RWall(wCI).pt0, RWall(wCI).pt1, 1)
            polypoints(2) = GraphicsMathLib.ComponentMath.GetExtendPt(RWall(wCI).pt0, RWall(wCI).pt1, 1)
            polypoints(3) = GraphicsMathLib.ComponentMath.GetExtendPt(RWall(wCI).pt1, RWall(wCI).pt0, 1)
            GraphicsMathLib.ComponentMath.MoveByCross(polypoints(0), polypoints(1), -CInt(((wkltest.width / 2 + 1))))
            GraphicsMathLib.ComponentMath.MoveByCross(polypoints(3), polypoints(2), CInt(((wkltest.width) / 2 + 1)))
            Dim CADw = GraphicsMathLib.LayerObjectClass.ConstructGraphy(polypoints)
            Dim CWMI As Integer = 0
            While CWMI <= RWall.Count - 1
                Dim wbij1 = RWall(CWMI)
                If GraphicsMathLib.ComponentMath.IsSamePoint(wkltest.pt0, wbij1.pt0) AndAlso GraphicsMathLib.ComponentMath.IsSamePoint(wkltest.pt1, wbij1.pt1) Then
                    CWMI += 1
                    Continue While
                End If
                Dim polypointsO(3) As CadLib.PointDouble
                polypointsO(0) = RWall(CWMI).pt0
                polypointsO(1) = RWall(CWMI).pt1
                polypointsO(2) = RWall(CWMI).pt0
                polypointsO(3) = RWall(CWMI).pt1
                GraphicsMathLib.ComponentMath.MoveByCross(polypointsO(0), polypointsO(1), -CInt(((wbij1.width) / 2)))
                GraphicsMathLib.ComponentMath.MoveByCross(polypointsO(2), polypointsO(3), CInt((((wbij1.width) / 2))))

                If GraphicsMathLib.OverlayClass.IsPointInGraphy(CADw, polypointsO(0)) AndAlso GraphicsMathLib.OverlayClass.IsPointInGraphy(CADw, polypointsO(1)) AndAlso GraphicsMathLib.OverlayClass.IsPointInGraphy(CADw, polypointsO(2)) AndAlso GraphicsMathLib.OverlayClass.IsPointInGraphy(CADw, polypointsO(3)) Then
                    ' CWMI is not advanced after RemoveAt because the next wall shifts into this
                    ' index.
                    RWall.RemoveAt(CWMI)
                Else
                    CWMI += 1
                End If

            End While

            wCI += 1
        End While

        Return RWall
    End Function

    ''' <summary>
    ''' Builds a type name from a wall name and width: prename, then the name (or "Q" when the name
    ''' is empty), then "-", the width and "mm". Example: prename "P", an empty name and width 200
    ''' give "PQ-200mm"; no prename and name "Q2" give "Q2-200mm".
    ''' </summary>
    Private Function GetWallName(wallName As String, Wallwidth As Double) As String
        Dim NewName As String = ""

        '查找墙的名字
        If wallName = "" Then
            Dim warnningHZ As String = "Q"
            '墙无名称,则墙号为Q
            If Not String.IsNullOrEmpty(prename) Then
                NewName = NewName & prename & warnningHZ & "-"
            Else
                NewName = NewName & warnningHZ & "-"
            End If
        Else
            If Not String.IsNullOrEmpty(prename) Then
                NewName = NewName & prename & wallName & "-"
            Else
                NewName = NewName & wallName & "-"
            End If

        End If

        NewName = NewName & Wallwidth.ToString & "mm"

        Return NewName
    End Function

    ''' <summary>
    ''' Derives the new type name from the template type's name. A single 2- or 3-digit number not
    ''' starting with 0 is replaced by the width, so "Wall 200mm" becomes "Wall 240mm". A name with
    ''' no "mm" gets "-240mm" appended. The prename goes in front unless the template name already starts with it.
    ''' </summary>
    Private Function ChangeWallName(width As Integer, WallType As Autodesk.Revit.DB.WallType) As String

        Dim NewName As String = ""
        Dim WallTypeName As String = WallType.Name
        Dim reg = New Regex("[1-9][0-9]{1,2}")
        Dim matchs = reg.Matches(WallTypeName)
        ' When exactly one number appears anywhere in the name, that match is replaced by the
        ' width.
        If matchs.Count = 1 Then
            WallTypeName = reg.Replace(WallTypeName, width)
        Else
            '查找是否包含MM的,包含则替换否则追加
            If WallTypeName.ToLower.Contains("mm") Then
                ' With zero or several numbers, a name containing "mm" is rebuilt in lower case
                ' from its pieces split on the letter m. Numbers are replaced by the width only in
                ' the piece before the first m, and "mm" is re-inserted after every piece except
                ' the last.
                Dim tems = WallTypeName.ToLower.Split("m"c)
                Dim I As Integer = 0
                For Each item In tems
                    If I = 0 Then
                        WallTypeName = reg.Replace(tems.First, width) & "mm"
                    ElseIf I = tems.Count - 1 Then
                        WallTypeName += item
                    Else
                        WallTypeName += (item & "mm")
                    End If
                    I += 1
                Next
            Else
                WallTypeName = WallTypeName & "-" & width & "mm"
            End If
        End If

        ' The prefix check looks at the original type name, so a template whose name already
        ' starts with prename is not prefixed twice.
        If Not String.IsNullOrEmpty(prename) AndAlso Not WallType.Name.StartsWith(prename) Then
            NewName = NewName & prename & WallTypeName
        Else
            NewName += WallTypeName
        End If

        Return NewName
    End Function

    ''' <summary>
    ''' Creates one Revit wall from a previewed CadWall. Without a template type, it builds a name
    ''' with GetWallName and creates a new type from scratch. With a template, it renames via
    ''' ChangeWallName and duplicates the template with a single structural layer of the wall's
    ''' width. The wall runs along the CAD graphic on the current floor level with bottom offset 0,
    ''' its height is the gap to the next level or 3000 mm, and its top is tied to the next level
    ''' when one exists.
    ''' </summary>
    Public Sub DrawWall(pwall As CadWall, type As String, wallType As Autodesk.Revit.DB.WallType)
        '墙类型的命名
        Dim nameKeyValue As String = ""
        If wallType Is Nothing Then
            nameKeyValue = GetWallName(pwall.Name.TextStr, pwall.Width)
        Else
            nameKeyValue = ChangeWallName(pwall.Width, wallType)
        End If

        If wallType Is Nothing Then
            ' Widths are in millimetres and are divided by 304.8 to give Revit's internal feet.
            wallType = RevitLibIxreVik.CreateDetailElement.NewWallType(m_doc, nameKeyValue, pwall.Width / 304.8, False)
        Else
            wallType = NewWallType(nameKeyValue, pwall.Width / 304.8, wallType)
        End If
        ' NewWallType returns Nothing when duplication or layer setup throws, and in that case no
        ' wall is made.
        If wallType Is Nothing Then
            Exit Sub
        End If

        '设置墙的基准标高和底偏移,顶约束
        Dim wallUnBottomOffset As Double = 0
        Dim FloorLevel As Autodesk.Revit.DB.Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim NextFloLevel As Autodesk.Revit.DB.Level = GetNextFloorLevel(m_doc, FloorLevel)

        Dim wallUnHeight As Double
        If FloorLevel Is Nothing Or NextFloLevel Is Nothing Then
            wallUnHeight = 3000 / 304.8
        Else
            wallUnHeight = (NextFloLevel.Elevation - FloorLevel.Elevation)
        End If

        Dim curLine As Autodesk.Revit.DB.Curve = RevitTransCadGraphy.GetCurveLineOrArc_Obj(pwall.Obj, 0)
        ' Wall.Create takes the curve, type id, base level id, height, bottom offset, and the flip
        ' and structural flags. FloorLevel must exist at this point; otherwise reading its Id
        ' throws and the catch in Wchangle skips the wall.
        Dim addWall As Autodesk.Revit.DB.Wall = Autodesk.Revit.DB.Wall.Create(m_doc, curLine, wallType.Id, FloorLevel.Id, wallUnHeight, wallUnBottomOffset, True, True)
        If NextFloLevel IsNot Nothing Then
            ' The parameter "顶部约束" is looked up by name through GetElemParameter and set to the
            ' next level's id.
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(addWall, "顶部约束").Set(NextFloLevel.Id)
        End If

        If Not addWall Is Nothing Then
            ' The structural flag passed to Wall.Create is overridden from the type text: "建筑墙"
            ' gives 0 and "结构墙" gives 1, while any other text keeps the True passed to
            ' Wall.Create.
            If type = "建筑墙" Then
                addWall.Parameter(Autodesk.Revit.DB.BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(0)
            ElseIf type = "结构墙" Then
                addWall.Parameter(Autodesk.Revit.DB.BuiltInParameter.WALL_STRUCTURAL_SIGNIFICANT).Set(1)
            End If
            ' Success is recorded in three places: the shared element list, the instance counter,
            ' and an InspectClass in mReFailList holding the element id and type text.
            succeedElemList.Add(addWall)
            mConponentSucNum += 1
            Dim lInspect As New InspectClass

            lInspect.InsId = addWall.Id
            lInspect.Type = type
            mReFailList.Add(lInspect)
        End If

    End Sub

    ''' <summary>
    ''' Returns a type named TypeName whose compound structure is a single Structure layer of the
    ''' given width in feet. If no type has that name, one is created by duplicating the template;
    ''' an existing type of that name is reused, with only its structure replaced. The structure is
    ''' read from the template rather than from the reused type, and any exception returns Nothing.
    ''' </summary>
    Public Function NewWallType(TypeName As String, width As Double, type As Autodesk.Revit.DB.WallType) As Autodesk.Revit.DB.WallType
        Dim qizIT As WallType = Nothing
        Dim d_walltype = RevitCPUClass.GetWallType()
        Try
            '是否已有该名称的类型
            If Not d_walltype.ContainsKey(TypeName) Then
                qizIT = type.Duplicate(TypeName)
            Else
                qizIT = type '使用默认创建的墙
                qizIT = d_walltype(TypeName)
            End If
            '设置墙的结构
            Dim compStru As CompoundStructure = type.GetCompoundStructure()
            Dim layers = New List(Of CompoundStructureLayer)

            Dim layer As CompoundStructureLayer

            layer = New CompoundStructureLayer()
            layer.Width = width
            layer.Function = MaterialFunctionAssignment.Structure

            layers.Add(layer)
            ' SetLayers installs the one-layer list, so layer 0 is the only layer and is also made
            ' the structural material layer.
            compStru.SetLayers(layers)
            compStru.StructuralMaterialIndex = 0
            qizIT.SetCompoundStructure(compStru)

        Catch ex As Exception
            Return Nothing
        End Try
        Return qizIT
    End Function

    ''' <summary>
    ''' Creates a straight Revit wall from a ComponentLib.Wall. The type comes from GetWallName and
    ''' CreateDetailElement.NewWallType, the end points are converted from millimetres to feet at an
    ''' elevation equal to the computed height, the base is the current floor level and the top is
    ''' tied to the next level. Unlike the CadWall overload, it does not set the structural flag
    ''' from the type text, and it records the field type in mReFailList.
    ''' </summary>
    Public Sub DrawWall(pwall As Wall)
        '墙类型的命名
        Dim nameKeyValue As String = ""
        nameKeyValue = GetWallName(pwall.wallname, pwall.width)

        Dim wallType As Autodesk.Revit.DB.WallType = RevitLibIxreVik.CreateDetailElement.NewWallType(m_doc, nameKeyValue, pwall.width / 304.8, False)
        If wallType Is Nothing Then
            Exit Sub
        End If

        '设置墙的基准标高和底偏移,顶约束
        Dim wallUnBottomOffset As Double = 0
        Dim FloorLevel As Autodesk.Revit.DB.Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim NextFloLevel As Autodesk.Revit.DB.Level = GetNextFloorLevel(m_doc, FloorLevel)

        Dim wallUnHeight As Double
        If FloorLevel Is Nothing Or NextFloLevel Is Nothing Then
            wallUnHeight = 3000 / 304.8
        Else
            wallUnHeight = (NextFloLevel.Elevation - FloorLevel.Elevation)
        End If
        '创建墙体

        Dim curveLists As IList(Of Autodesk.Revit.DB.Curve) = New List(Of Autodesk.Revit.DB.Curve)


        ' 墙体开始终止点
        Dim WallstartP As New Autodesk.Revit.DB.XYZ(pwall.pt0.X / 304.8, (pwall.pt0.Y / 304.8), wallUnHeight)
        Dim WallEndP As New Autodesk.Revit.DB.XYZ(pwall.pt1.X / 304.8, (pwall.pt1.Y / 304.8), wallUnHeight)


        Dim curLine As Line
        Try
            ' Line.CreateBound throws for end points that coincide or lie too close together for
            ' Revit, and such a wall is skipped.
            curLine = Autodesk.Revit.DB.Line.CreateBound(WallstartP, WallEndP)
        Catch ex As Exception
            Exit Sub
        End Try
        Dim addWall As Autodesk.Revit.DB.Wall = Autodesk.Revit.DB.Wall.Create(m_doc, curLine, wallType.Id, FloorLevel.Id, wallUnHeight, wallUnBottomOffset, True, True)
        If NextFloLevel IsNot Nothing Then
            RevitLibIxreVik.RevitVersionClass.GetElemParameter(addWall, "顶部约束").Set(NextFloLevel.Id)
        End If

        If Not addWall Is Nothing Then
            succeedElemList.Add(addWall)
            mConponentSucNum += 1
            Dim lInspect As New InspectClass

            lInspect.InsId = addWall.Id
            lInspect.Type = type
            mReFailList.Add(lInspect)
        End If

    End Sub

    ''' <summary>
    ''' Creates an arc wall. The type comes from GetWallName, the centre and radius are converted to
    ''' feet, and the start and end angles are converted from degrees to radians. Arc.Create takes
    ''' the centre, radius, angles and the X and Y axes of the arc's plane; BasisX and BasisY put
    ''' the arc in a horizontal plane with angles measured counter-clockwise from +X. Example:
    ''' startAng 0 and EndAng 90 give an arc from 0 to π/2. No top constraint is set here.
    ''' </summary>
    Private Sub DrawArcWall(arcWall As WallArc)
        '弧墙体类型的命名
        Dim nameKeyValue As String = ""
        nameKeyValue = GetWallName(arcWall.wallName, arcWall.width)
        Dim wallType As Autodesk.Revit.DB.WallType = RevitLibIxreVik.CreateDetailElement.NewWallType(m_doc, nameKeyValue, arcWall.width / 304.8, False)
        If wallType Is Nothing Then
            Exit Sub
        End If
        '确定基准标高
        Dim wallUnBottomOffset As Double = 0
        Dim FloorLevel As Autodesk.Revit.DB.Level = RevitCPUClass.GetFloorLevel(m_doc, m_doc.ActiveView.GenLevel)
        Dim NextFloLevel As Autodesk.Revit.DB.Level = GetNextFloorLevel(m_doc, FloorLevel)
        Dim wallUnHeight As Double
        If FloorLevel Is Nothing Or NextFloLevel Is Nothing Then
            wallUnHeight = 3000 / 304.8
        Else
            wallUnHeight = (NextFloLevel.Elevation - FloorLevel.Elevation)
        End If

        Dim origin As New XYZ(arcWall.originpt.X / 304.8, arcWall.originpt.Y / 304.8, wallUnHeight)
        Dim radius As Double = arcWall.radius / 304.8
        Dim startAngle As Double = arcWall.startAng / 180 * Math.PI
        Dim endAngle As Double = arcWall.EndAng / 180 * Math.PI
        Dim normal As XYZ = XYZ.BasisX
        Dim cordir As XYZ = XYZ.BasisY
        Dim arc As Arc = Arc.Create(origin, radius, startAngle, endAngle, normal, cordir)
        '创建墙
        Dim addWall As Autodesk.Revit.DB.Wall = Autodesk.Revit.DB.Wall.Create(m_doc, arc, wallType.Id, FloorLevel.Id, wallUnHeight, wallUnBottomOffset, True, True)
        If Not addWall Is Nothing Then
            succeedElemList.Add(addWall)
            mConponentSucNum += 1
            Dim lInspect As New InspectClass

            lInspect.InsId = addWall.Id
            lInspect.Type = type
            mReFailList.Add(lInspect)
        End If
    End Sub

    ''' <summary>
    ''' Returns the level that follows the one with the same Name in GetFloorLeves' list, relying on
    ''' that list being in ascending order. Example: for levels L1, L2, L3, L2 gives L3 and L3 gives
    ''' Nothing, because the loop stops at the second-to-last entry. Nothing is also returned for a
    ''' Nothing level, for a list of fewer than two, and for a name that is not found.
    ''' </summary>
    Public Shared Function GetNextFloorLevel(m_doc As Document, level As Level) As Level
        If level Is Nothing Then
            Return Nothing
        Else
            Dim LevelList As List(Of Level) = RevitCPUClass.GetFloorLeves(m_doc)
            If LevelList.Count < 2 Then Return Nothing
            '确定 LevelList 是升序排列的
            For L_Index As Integer = 0 To LevelList.Count - 2 Step 1
                Dim lvltest As Level = LevelList(L_Index)
                If level.Name = LevelList(L_Index).Name Then
                    Return LevelList(L_Index + 1)
                End If
            Next
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Removes window line items (RebarChange.LineType) whose two end points both lie in the
    ''' bounding box of a wall's full-width rectangle. UnionlineWall1 calls it before merging.
    ''' </summary>
    Private Sub DeleteMcdInWall(walllinecol As Collection, ByRef mcdCol As Collection)
        For i As Integer = 1 To walllinecol.Count
            Dim temp As Wall = walllinecol.Item(i)
            Dim pts(3) As CadLib.PointDouble
            pts(0) = temp.pt0
            pts(1) = temp.pt1
            ' Each side is shifted by half the width; pts(0)-pts(1) and pts(2)-pts(3) are the two
            ' long sides.
            GraphicsMathLib.ComponentMath.MoveByCross(pts(0), pts(1), CInt(temp.width * 0.5))
            pts(2) = temp.pt0
            pts(3) = temp.pt1
            GraphicsMathLib.ComponentMath.MoveByCross(pts(2), pts(3), -CInt(temp.width * 0.5))
            ' The points are taken in the order 0, 1, 3, 2, 0 so that the outline runs around the
            ' rectangle instead of crossing itself.
            Dim linecad As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy({pts(0), pts(1), pts(3), pts(2), pts(0)})
            Dim N As Integer = 1
            While N < mcdCol.Count - 1
                Dim line As RebarChange.LineType = mcdCol.Item(N)
                ' Only the rectangle's bounding box is tested, so for a sloping wall the tested
                ' area is larger than the wall.
                If ComponentLib.CADComponentMath.IsPtOnMbr(linecad.DblMbr, line.Pt1) AndAlso ComponentLib.CADComponentMath.IsPtOnMbr(linecad.DblMbr, line.Pt2) Then
                    mcdCol.Remove(N)
                Else
                    N += 1
                End If
            End While
        Next
    End Sub

    ''' <summary>
    ''' Removes each window group whose bounding-box centre IsVisible accepts against a wall's
    ''' rectangle, and removes the directions entry at the same index so windowsDict stays aligned
    ''' with mcdList. N is not advanced after a removal because the next group shifts into position
    ''' N.
    ''' </summary>
    Private Sub DeleteMcdInWall2(walllinecol As Collection, ByRef mcdList As List(Of CadLib.GraphicsBlock), ByRef windowsDict As List(Of List(Of Double)))
        For i As Integer = 1 To walllinecol.Count
            Dim temp As Wall = walllinecol.Item(i)
            Dim pts(3) As CadLib.PointDouble
            pts(0) = temp.pt0
            pts(1) = temp.pt1
            GraphicsMathLib.ComponentMath.MoveByCross(pts(0), pts(1), CInt(temp.width * 0.5))
            pts(2) = temp.pt0
            pts(3) = temp.pt1
            GraphicsMathLib.ComponentMath.MoveByCross(pts(2), pts(3), -CInt(temp.width * 0.5))
            Dim linecad As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy({pts(0), pts(1), pts(3), pts(2), pts(0)})
            Dim N As Integer = 0
            While N <= mcdList.Count - 1
                Dim mcd As CadLib.GraphicsBlock = mcdList(N)
                Dim mbr As CadLib.MBRDoubleVar = GraphicsMathLib.OverlayClass.GetMbrByAreaObj(mcd)
                Dim comPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(mbr)
                If GraphicsMathLib.LayerObjectClass.IsVisible(linecad, comPt) Then
                    mcdList.RemoveAt(N)
                    windowsDict.RemoveAt(N)
                Else
                    N += 1
                End If
            End While
        Next
    End Sub

    ''' <summary>
    ''' Lengthens each wall across parallel window lines. A window line qualifies when it lies
    ''' within 600 of the wall line and IsBreakLine places its crossing on the segment from pts(1)
    ''' to pts(2); it is then projected onto the wall. If the projection starts within 501 of the
    ''' wall's end, that end moves to the projection's far end, and the same applies at the start.
    ''' The input is drained wall by wall and replaced by the result collection.
    ''' </summary>
    Private Sub UnionlineWall1(ByRef walllinecol As Collection, mcdCol As Collection)
        Dim linecolResult As New Collection
        Dim maxlen As Double = 600
        If walllinecol Is Nothing OrElse walllinecol.Count = 0 Then
            Exit Sub
        End If
        If mcdCol Is Nothing OrElse mcdCol.Count = 0 Then
            Exit Sub
        End If

        DeleteMcdInWall(walllinecol, mcdCol)
        Dim I As Integer = 1
        While I <= walllinecol.Count
            Dim line As Wall = walllinecol.Item(I)
            walllinecol.Remove(I)
            Dim J As Integer = 1
            ComponentLib.OrderClass.PtOrder(line.pt0, line.pt1)
            '缝合墙体
            Dim newLine As New LineShape
            While J <= mcdCol.Count
                '判断是否可以缝合成一个墙体
                Dim lineMCD As RebarChange.LineType = mcdCol.Item(J)
                ComponentLib.OrderClass.PtOrder(lineMCD.Pt1, lineMCD.Pt2)
                If GraphicsMathLib.ComponentMath.IsParallel(line.pt0, line.pt1, lineMCD.Pt1, lineMCD.Pt2) = False Then
                    J += 1
                    Continue While
                End If
                If GraphicsMathLib.ComponentMath.GetPtToLine(line.pt0, line.pt1, lineMCD.Pt1) > maxlen Then
                    J += 1
                    Continue While
                End If
                '可以缝合则求两个交点
                Dim pts(3) As CadLib.PointDouble
                pts(0) = line.pt0
                pts(1) = line.pt1
                GraphicsMathLib.ComponentMath.MoveByCross(pts(0), pts(1), CInt(line.width * 0.8))
                pts(2) = line.pt0
                pts(3) = line.pt1
                GraphicsMathLib.ComponentMath.MoveByCross(pts(2), pts(3), -CInt(line.width * 0.8))
                Dim linecad As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pts)
                Dim wappt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetTowLineIntersecPt(lineMCD.Pt1, lineMCD.Pt2, pts(1), pts(2))
                If GraphicsMathLib.ComponentMath.IsBreakLine(pts(1), pts(2), wappt) = False Then
                    J += 1
                    Continue While
                End If
                Dim Pt1Add As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(lineMCD.Pt1, line.pt0, line.pt1)
                Dim Pt2Add As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(lineMCD.Pt2, line.pt0, line.pt1)
                newLine.Pt1 = Pt1Add
                newLine.pt2 = Pt2Add
                ' Example: a wall ending at x 3000 and a window line projecting to 3200-4100 are
                ' 200 apart, which is below 501. The wall end becomes 4100, the line is used up,
                ' and J restarts at 1 to rescan the remaining lines against the longer wall.
                If GraphicsMathLib.ComponentMath.CalcDistance(line.pt1, newLine.Pt1) < 501 Then
                    line.pt1 = newLine.pt2
                    mcdCol.Remove(J)
                    J = 1
                Else
                    If GraphicsMathLib.ComponentMath.CalcDistance(line.pt0, newLine.pt2) < 501 Then
                        line.pt0 = newLine.Pt1
                        mcdCol.Remove(J)
                        J = 1
                    Else
                        J += 1
                    End If
                End If
            End While
            linecolResult.Add(line)
        End While
        ' walllinecol is ByRef, so the caller's variable now refers to the result collection.
        walllinecol = linecolResult
    End Sub

    ''' <summary>
    ''' Bridges walls across window groups. Groups lying inside a wall are dropped, UnionWall
    ''' matches each remaining group with nearby parallel walls, and the groups it cannot use are
    ''' retried once. Groups still unused are then matched against existing Revit walls of classes
    ''' "砼内墙" and "砼外墙" in the active view whose type's "厚度" value WidthColContains accepts. All
    ''' bridging walls are appended to walllinecol only at the end, so none of them takes part in
    ''' the matching.
    ''' </summary>
    Private Sub UnionlineWall12(ByRef walllinecol As Collection, windowsGroupList As List(Of CadLib.GraphicsBlock), windowsDict As List(Of List(Of Double)))
        If walllinecol Is Nothing OrElse walllinecol.Count = 0 Then Exit Sub
        If windowsGroupList Is Nothing OrElse windowsGroupList.Count = 0 Then Exit Sub
        DeleteMcdInWall2(walllinecol, windowsGroupList, windowsDict)
        Dim MCDWallList As New List(Of Wall)
        Dim UnUsedMcd As New Dictionary(Of CadLib.GraphicsBlock, List(Of Double))

        UnionWall(walllinecol, MCDWallList, UnUsedMcd, windowsGroupList, windowsDict)

        ' The retry takes the unused groups, with their directions, from the dictionary and
        ' replaces UnusedMcd with whatever is still unused afterwards.
        If UnUsedMcd.Count > 0 Then
            UnionWall(walllinecol, MCDWallList, UnUsedMcd, UnUsedMcd.Keys.ToList(), UnUsedMcd.Values.ToList())

        End If

        '将remcd生成墙
        If UnUsedMcd.Count > 0 Then


            Dim WcCg As New Collection
            Dim ltA = RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_doc, "砼内墙", m_doc.ActiveView)
            ltA.AddRange(RevitLibIxreVik.GetRevitElementClass.GetElementByClassName(m_doc, "砼外墙", m_doc.ActiveView))
            ltA = ltA.Where(Function(x) m_doc.GetElement(x.GetTypeId()).GetParameters("厚度").Count > 0).Where(Function(x) WidthColContains(m_doc.GetElement(x.GetTypeId()).GetParameters("厚度")(0).AsDouble())).ToList
            For Each lAElem In ltA
                If TypeOf lAElem Is Autodesk.Revit.DB.Wall Then
                    Dim strA = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, lAElem)
                    Dim WcI As New Wall
                    Dim pt0, pt1 As New CadLib.PointDouble
                    strA.GetBegEndPoint(pt0, pt1)
                    WcI.pt0 = pt0
                    WcI.pt1 = pt1
                    ' The width is the type's "厚度" value rounded by CInt.
                    WcI.width = CInt(m_doc.GetElement(lAElem.GetTypeId()).GetParameters("厚度")(0).AsDouble())
                    WcCg.Add(WcI)
                End If
            Next
            ' Only the bridging walls come back; the Revit walls used for matching are not added
            ' to walllinecol.
            Dim MCDMcdList = UnionlineWall1ByUnusedMcd(WcCg, UnUsedMcd)
            MCDWallList.AddRange(MCDMcdList)
        End If
        '返回walllinecol
        For Each wkluINAW As Wall In MCDWallList
            walllinecol.Add(wkluINAW)
        Next
    End Sub

    ''' <summary>
    ''' Same as UnionlineWall12 but without the fallback to existing Revit walls, so groups still
    ''' unused after the retry produce nothing.
    ''' </summary>
    Private Sub UnionlineWall13(ByRef walllinecol As Collection, windowsGroupList As List(Of CadLib.GraphicsBlock), windowsDict As List(Of List(Of Double)))
        If walllinecol Is Nothing OrElse walllinecol.Count = 0 Then Exit Sub
        If windowsGroupList Is Nothing OrElse windowsGroupList.Count = 0 Then Exit Sub
        DeleteMcdInWall2(walllinecol, windowsGroupList, windowsDict)
        Dim MCDWallList As New List(Of Wall)
        Dim UnUsedMcd As New Dictionary(Of CadLib.GraphicsBlock, List(Of Double))

        UnionWall(walllinecol, MCDWallList, UnUsedMcd, windowsGroupList, windowsDict)

        If UnUsedMcd.Count > 0 Then
            UnionWall(walllinecol, MCDWallList, UnUsedMcd, UnUsedMcd.Keys.ToList(), UnUsedMcd.Values.ToList())

        End If


        '返回walllinecol
        For Each wkluINAW As Wall In MCDWallList
            walllinecol.Add(wkluINAW)
        Next
    End Sub

    ''' <summary>
    ''' Core window-to-wall matching. For each group, a candidate wall must meet three tests: its
    ''' half-width outline overlaps the group's box grown by MaxDistanceBtnWallAndMcd, it lies
    ''' within that distance of the group, and it runs within 1 degree of one of the group's
    ''' directions, either way round. Candidates are clustered by line, each cluster is cut down to
    ''' at most two walls, and AddWallWhenCountTwo or AddWallWhenCountOne adds the bridging wall.
    ''' UnusedMcd is replaced by the groups that had no candidates or whose clusters all failed.
    ''' </summary>
    Private Sub UnionWall(ByRef walllinecol As Collection, ByRef MCDWallList As List(Of Wall), ByRef UnusedMcd As Dictionary(Of CadLib.GraphicsBlock, List(Of Double)), windowsGroupList As List(Of CadLib.GraphicsBlock), windowsDict As List(Of List(Of Double)))
        Dim resultDict As New Dictionary(Of CadLib.GraphicsBlock, List(Of Double))
        '循环将每个窗户块(包含多个窗)生成对应的墙体集合
        For iWin As Integer = windowsGroupList.Count - 1 To 0 Step -1
            Dim winGroup As CadLib.GraphicsBlock = windowsGroupList(iWin)
            ' 根据窗户创建对应墙体,首先窗户外扩,与墙体的交集个数超过10个则跳过,否则生成墙

            Dim jMbr = RebarChange.CADCommGraphyClass.ExtenMBR(GraphicsMathLib.OverlayClass.GetMbrByAreaObj(winGroup, Nothing), MaxDistanceBtnWallAndMcd)

            If jMbr Is Nothing Then
                Continue For
            End If
            Dim wallIndexList As New List(Of Integer)
            Dim windex As Integer = 1
            ' windex is a 1-based Collection position, and that position is what wallIndexList
            ' stores.
            While windex <= walllinecol.Count
                Dim tempWall As Wall = walllinecol.Item(windex)
                ComponentLib.OrderClass.PtOrder(tempWall.pt0, tempWall.pt1)
                Dim wBol As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempWall.pt0, tempWall.pt1), CInt(tempWall.width / 2))
                If GraphicsMathLib.OverlayClass.IsMbrOver(wBol.DblMbr, jMbr) Then
                    If IsNearLine(winGroup, wBol, MaxDistanceBtnWallAndMcd) Then
                        Dim pAng = GraphicsMathLib.ComponentMath.GetLineAngle(tempWall.pt0, tempWall.pt1)

                        '判断角度相等
                        Dim isAngleSame As Boolean = False
                        For Each jlAng As Double In windowsDict(iWin)
                            ' windowsDict holds each direction only once, in the range 0 to 360. A
                            ' direction drawn the other way round is caught by subtracting 180 from the larger angle. For
                            ' example, a wall at 300 matches an opening direction of 120.
                            If Abs(jlAng - pAng) < 1 OrElse Abs(pAng - 180 - jlAng) < 1 OrElse Abs(jlAng - 180 - pAng) < 1 Then
                                isAngleSame = True
                                Exit For
                            End If
                        Next

                        If isAngleSame Then
                            wallIndexList.Add(windex)
                        End If

                        windex += 1
                    Else
                        windex += 1
                    End If


                Else
                    windex += 1
                End If
            End While

            ' With more than 10 candidates the group is skipped and is not put into UnusedMcd
            ' either, so neither the retry nor the Revit-wall fallback sees it.
            If wallIndexList.Count > 10 Then
                Continue For
            End If
            '拿到了窗对应的所有墙体的index,开始划分
            Dim tempIndexList As New List(Of List(Of Integer))
            ' Clustering: the first candidate opens a cluster. Each later candidate joins the
            ' first cluster whose first wall is parallel within 1 degree and whose midpoint lies
            ' within half the larger width of the candidate's line extended 10000 each way;
            ' otherwise it opens a new cluster. Example: widths 200 and 240 allow the midpoint to
            ' be up to 120 off the line.
            For Each wallIndex In wallIndexList
                If tempIndexList.Count = 0 Then
                    Dim firstList As New List(Of Integer)
                    firstList.Add(wallIndex)
                    tempIndexList.Add(firstList)
                Else
                    Dim tempWall As Wall = walllinecol(wallIndex)
                    Dim tempAng = GraphicsMathLib.ComponentMath.GetLineAngle(tempWall.pt0, tempWall.pt1)
                    Dim tempExen0 = GraphicsMathLib.ComponentMath.GetExtendPt(tempWall.pt0, tempWall.pt1, 10000)
                    Dim tempExen1 = GraphicsMathLib.ComponentMath.GetExtendPt(tempWall.pt1, tempWall.pt0, 10000)

                    Dim findNull As Boolean = False
                    For Each listSpe In tempIndexList
                        Dim spWall As Wall = walllinecol(listSpe(0))
                        Dim maxhalfwidth = Max(tempWall.width, spWall.width) / 2
                        Dim spAng = GraphicsMathLib.ComponentMath.GetLineAngle(spWall.pt0, spWall.pt1)
                        '如果角度一致则取spWall的加上 wallIndex
                        If Abs(tempAng - spAng) < 1 OrElse Abs(Max(tempAng, spAng) - 180 - Min(tempAng, spAng)) < 1 Then
                            '获取spWall的中点
                            Dim spMidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(spWall.pt0, spWall.pt1))
                            If GraphicsMathLib.ComponentMath.GetMinPtToLine(spMidPt, tempExen0, tempExen1) <= maxhalfwidth Then
                                findNull = True
                                listSpe.Add(wallIndex)
                                Exit For
                            End If


                        End If

                    Next

                    If findNull = False Then
                        Dim addTempList As New List(Of Integer)
                        addTempList.Add(wallIndex)
                        tempIndexList.Add(addTempList)
                    End If

                End If
            Next

            If wallIndexList.Count = 0 Then
                resultDict.Add(winGroup, windowsDict(iWin))
            Else
                Dim winlistresult As New List(Of Boolean)
                For Each FIL In tempIndexList
                    Dim geted As Boolean = False
                    Dim winCol2 As New List(Of Integer)
                    '求中折线中点
                    Dim globalMidPt As New CadLib.PointDouble((winGroup.DblMbr.XMax + winGroup.DblMbr.XMin) / 2, (winGroup.DblMbr.YMax + winGroup.DblMbr.YMin) / 2)
                    ' The reference point is the centre of the group's bounding box. A cluster of
                    ' more than two keeps the two walls whose midpoints are nearest that centre.
                    ' Example: distances 500, 300 and 800 in that order leave 300 as nearest and
                    ' 500 as second, because each new nearest pushes the old nearest to second
                    ' place.
                    If FIL.Count > 2 Then
                        Dim MinLen0 = Double.MaxValue
                        Dim MinLenIndex0 As Integer = -1
                        Dim MinLen1 = Double.MaxValue
                        Dim MinLenIndex1 As Integer = -1
                        For Each finalIndex In FIL
                            Dim finalwall As Wall = walllinecol(finalIndex)
                            Dim fAMid As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(finalwall.pt0, finalwall.pt1))
                            Dim tempLen = GraphicsMathLib.ComponentMath.CalcLength({globalMidPt, fAMid})
                            If tempLen < MinLen0 Then
                                MinLen1 = MinLen0
                                MinLenIndex1 = MinLenIndex0
                                MinLen0 = tempLen
                                MinLenIndex0 = finalIndex
                                Continue For
                            End If
                            If tempLen < MinLen1 Then
                                MinLen1 = tempLen
                                MinLenIndex1 = finalIndex
                                Continue For
                            End If
                        Next

                        If MinLenIndex0 <> -1 Then
                            winCol2.Add(MinLenIndex0)
                        End If
                        If MinLenIndex1 <> -1 Then
                            winCol2.Add(MinLenIndex1)
                        End If
                    Else
                        winCol2.AddRange(FIL)
                    End If

                    If winCol2.Count = 2 Then
                        ' 如果临近的两个墙之间距离和对应墙的厚度相差不大,则将距离最近点延伸取消
                        Dim wall1 As Wall = walllinecol(winCol2(0))
                        Dim wall2 As Wall = walllinecol(winCol2(1))

                        Dim result1 As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall1.pt0, wall1.pt1), wall1.width)
                        Dim result2 As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall2.pt0, wall2.pt1), wall2.width)
                        ' Two walls whose full-width outline boxes overlap are treated as one.
                        ' Only the wall whose foot point from the centre lies nearer one of its
                        ' own ends is kept. Example: a foot point 50 from wall1's end against 400
                        ' from wall2's end keeps wall1.
                        If GraphicsMathLib.OverlayClass.IsMbrOver(result1.DblMbr, result2.DblMbr) Then
                            Dim np1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(globalMidPt, wall1.pt0, wall1.pt1)
                            Dim np2 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(globalMidPt, wall2.pt0, wall2.pt1)
                            '求与新点连接线较短的点,删除另一条数据 
                            If Min(GraphicsMathLib.ComponentMath.CalcLength({np1, wall1.pt0}), GraphicsMathLib.ComponentMath.CalcLength({np1, wall1.pt1})) < Min(GraphicsMathLib.ComponentMath.CalcLength({np2, wall2.pt0}), GraphicsMathLib.ComponentMath.CalcLength({np2, wall2.pt1})) Then
                                winCol2.RemoveAt(1)
                            Else
                                winCol2.RemoveAt(0)
                            End If
                        End If
                    End If


                    ' Two walls go to AddWallWhenCountTwo, which extends whichever wall's width is
                    ' closer to the group's measured depth; one wall goes to AddWallWhenCountOne.
                    If winCol2.Count = 2 Then
                        geted = AddWallWhenCountTwo(MCDWallList, walllinecol, winCol2, windowsDict, iWin, winGroup)
                    ElseIf winCol2.Count = 1 Then
                        geted = AddWallWhenCountOne(MCDWallList, walllinecol.Item(winCol2(0)), walllinecol, windowsDict, iWin, winGroup)
                    End If
                    winlistresult.Add(geted)
                Next

                ' The group counts as unused only if none of its clusters added a wall.
                If Not winlistresult.Contains(True) Then
                    resultDict.Add(winGroup, windowsDict(iWin))
                End If
            End If


        Next

        ' Assigned through ByRef. The retry in UnionlineWall12 passes lists copied from the old
        ' dictionary, so replacing the dictionary does not affect that loop.
        UnusedMcd = resultDict

    End Sub

    ''' <summary>
    ''' Matches still-unused window groups against a given wall collection (in UnionlineWall12, the
    ''' existing Revit walls) in the same way as UnionWall, and returns only the new bridging walls.
    ''' Here the candidate outline uses the full wall width rather than half, and groups that
    ''' produce nothing are not recorded.
    ''' </summary>
    Public Function UnionlineWall1ByUnusedMcd(walllinecol As Collection, pwindowsDict As Dictionary(Of CadLib.GraphicsBlock, List(Of Double))) As List(Of Wall)

        ' Keys and Values enumerate the dictionary's entries in the same order, so windowsDict(i)
        ' still holds the directions of windowsGroupList(i).
        Dim windowsGroupList As List(Of CadLib.GraphicsBlock) = pwindowsDict.Keys.ToList()
        Dim windowsDict As List(Of List(Of Double)) = pwindowsDict.Values.ToList()

        Dim MCDWallList As New List(Of Wall)
        '循环将每个窗户块(包含多个窗)生成对应的墙体集合
        For iWin As Integer = windowsGroupList.Count - 1 To 0 Step -1
            Dim winGroup As CadLib.GraphicsBlock = windowsGroupList(iWin)
            ' 根据窗户创建对应墙体,首先窗户外扩,与墙体的交集个数超过10个则跳过,否则生成墙
            Dim jMbr = RebarChange.CADCommGraphyClass.ExtenMBR(GraphicsMathLib.OverlayClass.GetMbrByAreaObj(winGroup, Nothing), MaxDistanceBtnWallAndMcd)
            If jMbr Is Nothing Then
                Continue For
            End If
            Dim wallIndexList As New List(Of Integer)
            Dim windex As Integer = 1
            While windex <= walllinecol.Count
                Dim tempWall As Wall = walllinecol.Item(windex)
                ComponentLib.OrderClass.PtOrder(tempWall.pt0, tempWall.pt1)
                Dim wBol As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempWall.pt0, tempWall.pt1), tempWall.width)
                If GraphicsMathLib.OverlayClass.IsMbrOver(wBol.DblMbr, jMbr) Then
                    If IsNearLine(winGroup, wBol, MaxDistanceBtnWallAndMcd) Then
                        Dim pAng = GraphicsMathLib.ComponentMath.GetLineAngle(tempWall.pt0, tempWall.pt1)

                        '判断角度相等
                        Dim isAngleSame As Boolean = False
                        For Each jlAng As Double In windowsDict(iWin)
                            If Abs(jlAng - pAng) < 1 OrElse Abs(pAng - 180 - jlAng) < 1 OrElse Abs(jlAng - 180 - pAng) < 1 Then
                                isAngleSame = True
                                Exit For
                            End If
                        Next

                        If isAngleSame Then
                            wallIndexList.Add(windex)
                        End If

                        windex += 1
                    Else
                        windex += 1
                    End If


                Else
                    windex += 1
                End If
            End While

            If wallIndexList.Count > 10 Then
                Continue For
            End If
            '拿到了窗对应的所有墙体的index,开始划分
            Dim tempIndexList As New List(Of List(Of Integer))
            For Each wallIndex In wallIndexList
                If tempIndexList.Count = 0 Then
                    Dim firstList As New List(Of Integer)
                    firstList.Add(wallIndex)
                    tempIndexList.Add(firstList)
                Else
                    Dim tempWall As Wall = walllinecol(wallIndex)
                    Dim tempAng = GraphicsMathLib.ComponentMath.GetLineAngle(tempWall.pt0, tempWall.pt1)
                    Dim tempExen0 = GraphicsMathLib.ComponentMath.GetExtendPt(tempWall.pt0, tempWall.pt1, 10000)
                    Dim tempExen1 = GraphicsMathLib.ComponentMath.GetExtendPt(tempWall.pt1, tempWall.pt0, 10000)

                    Dim findNull As Boolean = False
                    For Each listSpe In tempIndexList
                        Dim spWall As Wall = walllinecol(listSpe(0))
                        Dim maxhalfwidth = Max(tempWall.width, spWall.width) / 2
                        Dim spAng = GraphicsMathLib.ComponentMath.GetLineAngle(spWall.pt0, spWall.pt1)
                        '如果角度一致则取spWall的加上 wallIndex
                        If Abs(tempAng - spAng) < 1 OrElse Abs(Max(tempAng, spAng) - 180 - Min(tempAng, spAng)) < 1 Then
                            '获取spWall的中点
                            Dim spMidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(spWall.pt0, spWall.pt1))
                            If GraphicsMathLib.ComponentMath.GetMinPtToLine(spMidPt, tempExen0, tempExen1) <= maxhalfwidth Then
                                findNull = True
                                listSpe.Add(wallIndex)
                                Exit For
                            End If

                        End If

                    Next

                    If findNull = False Then
                        Dim addTempList As New List(Of Integer)
                        addTempList.Add(wallIndex)
                        tempIndexList.Add(addTempList)
                    End If

                End If
            Next

            If wallIndexList.Count > 0 Then
                Dim winlistresult As New List(Of Boolean)
                For Each FIL In tempIndexList


                    Dim geted As Boolean = False
                    Dim winCol2 As New List(Of Integer)
                    '求中折线中点
                    Dim globalMidPt As New CadLib.PointDouble((winGroup.DblMbr.XMax + winGroup.DblMbr.XMin) / 2, (winGroup.DblMbr.YMax + winGroup.DblMbr.YMin) / 2)
                    If FIL.Count > 2 Then
                        Dim MinLen0 = Double.MaxValue
                        Dim MinLenIndex0 As Integer = -1
                        Dim MinLen1 = Double.MaxValue
                        Dim MinLenIndex1 As Integer = -1
                        For Each finalIndex In FIL
                            Dim finalwall As Wall = walllinecol(finalIndex)
                            Dim fAMid As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(finalwall.pt0, finalwall.pt1))
                            Dim tempLen = GraphicsMathLib.ComponentMath.CalcLength({globalMidPt, fAMid})
                            If tempLen < MinLen0 Then
                                MinLen1 = MinLen0
                                MinLenIndex1 = MinLenIndex0
                                MinLen0 = tempLen
                                MinLenIndex0 = finalIndex
                                Continue For
                            End If
                            If tempLen < MinLen1 Then
                                MinLen1 = tempLen
                                MinLenIndex1 = finalIndex
                                Continue For
                            End If
                        Next

                        If MinLenIndex0 <> -1 Then
                            winCol2.Add(MinLenIndex0)
                        End If
                        If MinLenIndex1 <> -1 Then
                            winCol2.Add(MinLenIndex1)
                        End If
                    Else
                        winCol2.AddRange(FIL)
                    End If

                    If winCol2.Count = 2 Then
                        ' 如果临近的两个墙之间距离和对应墙的厚度相差不大,则将距离最近点延伸取消
                        Dim wall1 As Wall = walllinecol(winCol2(0))
                        Dim wall2 As Wall = walllinecol(winCol2(1))

                        Dim result1 As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall1.pt0, wall1.pt1), wall1.width)
                        Dim result2 As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(wall2.pt0, wall2.pt1), wall2.width)
                        If GraphicsMathLib.OverlayClass.IsMbrOver(result1.DblMbr, result2.DblMbr) Then
                            Dim np1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(globalMidPt, wall1.pt0, wall1.pt1)
                            Dim np2 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(globalMidPt, wall2.pt0, wall2.pt1)
                            '求与新点连接线较短的点,删除另一条数据 
                            If Min(GraphicsMathLib.ComponentMath.CalcLength({np1, wall1.pt0}), GraphicsMathLib.ComponentMath.CalcLength({np1, wall1.pt1})) < Min(GraphicsMathLib.ComponentMath.CalcLength({np2, wall2.pt0}), GraphicsMathLib.ComponentMath.CalcLength({np2, wall2.pt1})) Then
                                winCol2.RemoveAt(1)
                            Else
                                winCol2.RemoveAt(0)
                            End If
                        End If
                    End If


                    If winCol2.Count = 2 Then
                        geted = AddWallWhenCountTwo(MCDWallList, walllinecol, winCol2, windowsDict, iWin, winGroup)
                    ElseIf winCol2.Count = 1 Then
                        geted = AddWallWhenCountOne(MCDWallList, walllinecol.Item(winCol2(0)), walllinecol, windowsDict, iWin, winGroup)
                    End If
                    winlistresult.Add(geted)
                Next

            End If
        Next
        Return MCDWallList
    End Function

    ''' <summary>
    ''' Builds walls from a window group's own straight pieces. If the group has any arc, nothing is
    ''' done. Otherwise, each polyline at least 300 long that is not fully contained in a wall of
    ''' MCDWallList at index tempMCDcount or later is collected, and GetLinesWall pairs those pieces
    ''' into walls appended to MCDWallList.
    ''' </summary>
    Public Sub DrawWallByMCDLayer(winGroup As CadLib.GraphicsBlock, tempMCDcount As Integer, ByRef MCDWallList As List(Of Wall))


        Dim walllinecol As New Collection '窗边直线集合
        Dim NoUseLines As New List(Of CadLib.GraphicsBlock) '被删去的边集合
        Dim arcswallcol As New Collection '生成的墙集合

        Dim haveArc As Boolean = False
        If TypeOf winGroup Is CadLib.UnionBlock Then
            For Each UnitB As CadLib.GraphicsBlock In CType(winGroup, CadLib.UnionBlock).data
                If TypeOf UnitB Is CadLib.PolyLineBlock Then
                    Dim tempMCDcountj As Integer = tempMCDcount
                    While tempMCDcountj < MCDWallList.Count
                        If GraphicsMathLib.LayerObjectClass.IsFullContain(RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(MCDWallList.Item(tempMCDcountj).pt0, MCDWallList.Item(tempMCDcountj).pt1), MCDWallList.Item(tempMCDcountj).width), UnitB) Then
                            ' Continue For leaves the While loop and moves to the group's next
                            ' piece, skipping a piece that already lies inside one of those walls.
                            Continue For
                        End If
                        tempMCDcountj += 1
                    End While
                    Dim STPoly As New LineShape
                    CType(UnitB, CadLib.PolyLineBlock).GetBegEndPoint(STPoly.Pt1, STPoly.pt2)
                    If ComponentMath.CalcLength({STPoly.Pt1, STPoly.pt2}) < 300 Then
                        Continue For
                    End If
                    walllinecol.Add(STPoly)
                ElseIf TypeOf UnitB Is CadLib.ArcBlock Then
                    haveArc = True
                    Exit For
                End If
            Next
        End If
        If haveArc Then
            Exit Sub
        End If


        ' Argument order matters: GetLinesWall writes walls into its first argument and reads
        ' lines from its second. Here arcswallcol receives the walls and walllinecol supplies the
        ' pieces.
        GetLinesWall(arcswallcol, walllinecol, NoUseLines)

        For Each wallItem As Wall In arcswallcol
            MCDWallList.Add(wallItem)
        Next
    End Sub

    '按窗的各方向角,求距原点最近的偏移点
    Public Function GetNearestPtByArc(windowsAngList As List(Of Double), ppt1 As CadLib.PointDouble, origpt As CadLib.PointDouble, Radius As Double) As CadLib.PointDouble
        Dim LastDis As Double = Double.MaxValue
        Dim LastPt As New CadLib.PointDouble

        For Each csSj As Double In windowsAngList
            Dim pt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ppt1, csSj, Radius)
            Dim tempLen1 = ComponentMath.CalcLength({pt1, origpt})

            If tempLen1 < LastDis Then
                LastDis = tempLen1
                LastPt = pt1
            End If
            Dim pt2 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetExtendPt(ppt1, csSj, -Radius)
            Dim tempLen2 = ComponentMath.CalcLength({pt2, origpt})
            If tempLen2 < LastDis Then
                LastDis = tempLen2
                LastPt = pt2
            End If

        Next

        Return LastPt
    End Function


    ''' <summary>
    ''' Adds a bridging wall when a cluster yields a single wall. For a group with arcs, each arc
    ''' end is joined to the point GetNearestPtByArc finds, using the arc's box centre as origin and
    ''' the end-to-centre distance as radius. If either segment runs parallel to the wall within 1
    ''' degree and its far point lies within (width + 5) / 2 of the wall line, the group's pieces
    ''' along the wall are gathered and a wall is added. Only the first arc that passes is used.
    ''' </summary>
    Public Function AddWallWhenCountOne(ByRef MCDWallList As List(Of Wall), tempwall As Wall, walllinecol As Collection, windowsDict As List(Of List(Of Double)), j As Integer, winGroup As CadLib.GraphicsBlock) As Boolean
        Dim WallAngle As Double = GraphicsMathLib.ComponentMath.GetLineAngle(tempwall.pt0, tempwall.pt1)
        Dim MidPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempwall.pt0, tempwall.pt1))
        Dim arcs As New List(Of CadLib.ArcBlock)
        If TypeOf winGroup Is CadLib.UnionBlock Then
            For Each UnitB As CadLib.GraphicsBlock In CType(winGroup, CadLib.UnionBlock).data
                If TypeOf UnitB Is CadLib.ArcBlock Then

                    arcs.Add(CType(UnitB, CadLib.ArcBlock))

                End If
            Next
        End If

        If arcs.Count > 0 Then
            Dim getIt As Boolean = False
            '遍历此圆的所有线,求圆上的点,

            For Each CirArcBlock In arcs
                Dim pt0 As New CadLib.PointDouble
                Dim pt1 As New CadLib.PointDouble
                CirArcBlock.GetBegEndPoint(pt0, pt1)

                Dim circMPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(CirArcBlock.DblMbr)
                Dim rad = GraphicsMathLib.ComponentMath.CalcLength({pt0, circMPt})
                Dim gpt0 As CadLib.PointDouble = GetNearestPtByArc(windowsDict(j), pt0, circMPt, rad)
                Dim gpt1 As CadLib.PointDouble = GetNearestPtByArc(windowsDict(j), pt1, circMPt, rad)
                Dim gAng0 As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt0, gpt0)

                Dim gAng1 As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, gpt1)
                ' Example: for a 200 wall, the point may lie up to 102.5 off the wall line.
                If (Abs(WallAngle - gAng0) < 1 OrElse Abs(Max(WallAngle, gAng0) - 180 - Min(WallAngle, gAng0)) < 1) AndAlso GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(gpt0, tempwall.pt0, tempwall.pt1), gpt0}) <= (tempwall.width + 5) / 2 Then
                    getIt = True
                    Dim rightLine As CadLib.GraphicsBlock = GetRightLineByBlock(winGroup, tempwall, WallAngle, windowsDict(j))

                    ' GetRightLineByBlock's result is read as a UnionBlock; if it is empty,
                    ' nothing lies along the wall and the method goes on to return False.
                    If CType(rightLine, CadLib.UnionBlock).data.Count > 0 Then
                        Dim ptlist = GetMinPtByBlock(rightLine, tempwall)
                        Return AddRightWall(ptlist, tempwall, walllinecol, MCDWallList)
                    End If

                ElseIf (Abs(WallAngle - gAng1) < 1 OrElse Abs(Max(WallAngle, gAng1) - 180 - Min(WallAngle, gAng1)) < 1) AndAlso GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(gpt1, tempwall.pt0, tempwall.pt1), gpt1}) <= (tempwall.width + 5) / 2 Then
                    getIt = True
                    Dim rightLine As CadLib.GraphicsBlock = GetRightLineByBlock(winGroup, tempwall, WallAngle, windowsDict(j))
                    If CType(rightLine, CadLib.UnionBlock).data.Count > 0 Then
                        Dim ptlist = GetMinPtByBlock(rightLine, tempwall)
                        Return AddRightWall(ptlist, tempwall, walllinecol, MCDWallList)
                    End If

                End If
                If getIt Then
                    Exit For
                End If
            Next


        Else
            ' Without arcs, every straight piece of the group is a candidate for
            ' GetRightLineByBlock.
            Dim rightLine As CadLib.GraphicsBlock = GetRightLineByBlock(winGroup, tempwall, WallAngle, windowsDict(j))
            If CType(rightLine, CadLib.UnionBlock).data.Count > 0 Then
                Dim ptlist = GetMinPtByBlock(rightLine, tempwall)
                Return AddRightWall(ptlist, tempwall, walllinecol, MCDWallList)
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Handles a cluster of two walls. Only if the walls run the same way, within 1 degree in
    ''' either direction, is the group's depth across the wall measured with GetWidthByBlock; the
    ''' wall whose thickness is closer to it is then extended with AddRightWall. Example: walls of
    ''' 200 and 240 with a measured depth of 190 differ by 10 and 50, so the 200 wall is used. A tie
    ''' goes to the second wall.
    ''' </summary>
    Public Function AddWallWhenCountTwo(ByRef MCDWallList As List(Of Wall), ByRef walllinecol As Collection, interGrapList As List(Of Integer), windowsDict As List(Of List(Of Double)), j As Integer, winGroup_ As CadLib.GraphicsBlock) As Boolean
        '窗对应了两个平行墙体,则取宽度最接近的

        Dim wall0 As Wall = walllinecol(interGrapList(0))
        Dim wall1 As Wall = walllinecol(interGrapList(1))
        Dim wall0Ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(wall0.pt0, wall0.pt1)
        Dim wall1Ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(wall1.pt0, wall1.pt1)

        Dim geted As Boolean = False
        If Abs(wall0Ang - wall1Ang) < 1 OrElse Abs(Max(wall0Ang, wall1Ang) - 180 - Min(wall0Ang, wall1Ang)) < 1 Then
            Dim dwidth = GetWidthByBlock(winGroup_, wall0)
            If Abs(wall0.width - dwidth) < Abs(wall1.width - dwidth) Then
                Dim ptlist = GetMinPtByBlock(winGroup_, wall0)
                geted = AddRightWall(ptlist, wall0, walllinecol, MCDWallList)
            Else
                Dim ptlist = GetMinPtByBlock(winGroup_, wall1)
                geted = AddRightWall(ptlist, wall1, walllinecol, MCDWallList)
            End If
        End If

        Return geted
    End Function
    ''' <summary>
    ''' Projects the group's points onto the wall's line. The wall is extended 100000 both ways, and
    ''' a perpendicular reaching 100000 each way is drawn through each arc end and each polyline
    ''' vertex; every crossing is returned. A group that is neither a UnionBlock nor a polyline
    ''' contributes its own crossings with the wall line instead.
    ''' </summary>
    Public Function GetMinPtByBlock(winGroup_ As CadLib.GraphicsBlock, wall1 As Wall) As List(Of CadLib.PointDouble)

        Dim ggl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(wall1.pt0, wall1.pt1, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(wall1.pt1, wall1.pt0, 100000))
        Dim ptList As New List(Of CadLib.PointDouble)
        Dim angle0 = GraphicsMathLib.ComponentMath.GetLineAngle(wall1.pt0, wall1.pt1)
        Dim angle1 = angle0 - 90
        Dim angle2 = angle0 + 90
        ' Perpendicular angles are kept within 0 to 360: for a wall at 30 degrees, 30 - 90 = -60
        ' becomes 300, and the other perpendicular is 120.
        If angle1 < 0 Then
            angle1 = 360 + angle1
        End If
        If angle2 > 360 Then
            angle2 -= 360
        End If
        If TypeOf winGroup_ Is CadLib.UnionBlock Then
            For Each aBlock As CadLib.GraphicsBlock In CType(winGroup_, CadLib.UnionBlock).data

                If TypeOf aBlock Is CadLib.ArcBlock Then

                    Dim pt0 As New CadLib.PointDouble
                    Dim pt1 As New CadLib.PointDouble
                    CType(aBlock, CadLib.ArcBlock).GetBegEndPoint(pt0, pt1)
                    Dim sgg0 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(pt0, angle1, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(pt0, angle2, 100000))
                    If GraphicsMathLib.LayerObjectClass.IsIntersection(ggl, sgg0) Then
                        Dim ipt = GraphicsMathLib.LayerObjectClass.GetTowGraphyPt(ggl, sgg0)
                        ptList.Add(ipt)
                    End If

                    Dim sgg1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(pt1, angle1, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(pt1, angle2, 100000))

                    If GraphicsMathLib.LayerObjectClass.IsIntersection(ggl, sgg1) Then
                        Dim ipt = GraphicsMathLib.LayerObjectClass.GetTowGraphyPt(ggl, sgg1)
                        ptList.Add(ipt)
                    End If
                ElseIf TypeOf aBlock Is CadLib.PolyLineBlock Then

                    For Each apt In CType(aBlock, CadLib.PolyLineBlock).ps
                        Dim sgg0 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(apt, angle1, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(apt, angle2, 100000))
                        If GraphicsMathLib.LayerObjectClass.IsIntersection(ggl, sgg0) Then
                            Dim ipt = GraphicsMathLib.LayerObjectClass.GetTowGraphyPt(ggl, sgg0)
                            ptList.Add(ipt)
                        End If
                    Next

                End If
            Next
        ElseIf TypeOf winGroup_ Is CadLib.PolyLineBlock Then

            For Each apt In CType(winGroup_, CadLib.PolyLineBlock).ps
                Dim sgg0 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(apt, angle1, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(apt, angle2, 100000))
                If GraphicsMathLib.LayerObjectClass.IsIntersection(ggl, sgg0) Then
                    Dim ipt = GraphicsMathLib.LayerObjectClass.GetTowGraphyPt(ggl, sgg0)
                    ptList.Add(ipt)
                End If
            Next

        Else
            If GraphicsMathLib.LayerObjectClass.IsIntersection(ggl, winGroup_) Then
                Dim ipt = GraphicsMathLib.LayerObjectClass.GetTowGraphyPt(ggl, winGroup_)
                ptList.Add(ipt)
            End If


        End If

        Return ptList
    End Function

    ''' <summary>
    ''' Collects the group pieces that continue the wall. These are polylines parallel to the wall
    ''' within 1 degree whose begin point lies within the wall's full width of its line. For arcs,
    ''' they are the segments from an arc end to its GetNearestPtByArc point that pass the same test
    ''' as in AddWallWhenCountOne. Pieces nearer the wall's pt0 are kept apart from those nearer
    ''' pt1, each set is chained outwards by FindAllLine, and all chains are returned as one
    ''' combined graphic.
    ''' </summary>
    Public Function GetRightLineByBlock(winGroup As CadLib.GraphicsBlock, tempwall As Wall, WallAngle As Double, windowsDict As List(Of Double)) As CadLib.GraphicsBlock
        Dim RightLineList As New List(Of CadLib.PolyLineBlock)
        Dim wrongLineList As New List(Of CadLib.PolyLineBlock)
        If TypeOf winGroup Is CadLib.UnionBlock Then
            For Each UnitB As CadLib.GraphicsBlock In CType(winGroup, CadLib.UnionBlock).data
                If TypeOf UnitB Is CadLib.PolyLineBlock Then
                    Dim templine = CType(UnitB, CadLib.PolyLineBlock)
                    Dim pt0 As New CadLib.PointDouble
                    Dim pt1 As New CadLib.PointDouble
                    templine.GetBegEndPoint(pt0, pt1)
                    Dim AngTem As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt0, pt1)
                    If Abs(WallAngle - AngTem) < 1 OrElse Abs(Max(WallAngle, AngTem) - 180 - Min(WallAngle, AngTem)) < 1 Then
                        If GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(pt0, tempwall.pt0, tempwall.pt1), pt0}) <= tempwall.width Then
                            Dim AMidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, pt1))
                            If GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt0, AMidPt}) < GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt1, AMidPt}) Then
                                RightLineList.Add(templine)
                            Else
                                wrongLineList.Add(templine)
                            End If
                        End If
                    End If
                ElseIf TypeOf UnitB Is CadLib.ArcBlock Then


                    Dim templine = CType(UnitB, CadLib.ArcBlock)
                    Dim pt0 As New CadLib.PointDouble
                    Dim pt1 As New CadLib.PointDouble
                    templine.GetBegEndPoint(pt0, pt1)

                    Dim circMPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(CType(UnitB, CadLib.ArcBlock).DblMbr)
                    Dim rad = GraphicsMathLib.ComponentMath.CalcLength({pt0, circMPt})
                    Dim gpt0 As CadLib.PointDouble = GetNearestPtByArc(windowsDict, pt0, circMPt, rad)
                    Dim gpt1 As CadLib.PointDouble = GetNearestPtByArc(windowsDict, pt1, circMPt, rad)
                    Dim gAng0 As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt0, gpt0)

                    Dim gAng1 As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, gpt1)
                    If (Abs(WallAngle - gAng0) < 1 OrElse Abs(Max(WallAngle, gAng0) - 180 - Min(WallAngle, gAng0)) < 1) AndAlso GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(gpt0, tempwall.pt0, tempwall.pt1), gpt0}) <= (tempwall.width + 5) / 2 Then
                        Dim AMidPt = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt0, gpt0)
                        Dim MidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(AMidPt)
                        If GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt0, MidPt}) < GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt1, MidPt}) Then
                            RightLineList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy({pt0, gpt0}))
                        Else
                            wrongLineList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy({pt0, gpt0}))
                        End If
                    ElseIf (Abs(WallAngle - gAng1) < 1 OrElse Abs(Max(WallAngle, gAng1) - 180 - Min(WallAngle, gAng1)) < 1) AndAlso GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(gpt1, tempwall.pt0, tempwall.pt1), gpt1}) <= (tempwall.width + 5) / 2 Then
                        Dim AMidPt = GraphicsMathLib.LayerObjectClass.ConstructGraphy(pt1, gpt1)
                        Dim MidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(AMidPt)
                        If GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt0, MidPt}) < GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt1, MidPt}) Then
                            RightLineList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy({pt1, gpt1}))
                        Else
                            wrongLineList.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy({pt1, gpt1}))
                        End If
                    End If

                End If
            Next

        End If
        Dim result As New List(Of CadLib.GraphicsBlock)
        ' Each call chains outwards from the whole wall, so the pt0-side and pt1-side pieces form
        ' separate chains added to the same result list.
        FindAllLine(RightLineList, tempwall.pt0, tempwall.pt1, result)
        FindAllLine(wrongLineList, tempwall.pt0, tempwall.pt1, result)
        Dim Blocklist() As CadLib.GraphicsBlock = Nothing
        For Each BlockObj In result
            ' The array grows by one slot per piece through ReDim Preserve; an empty result leaves
            ' it as Nothing.
            If Blocklist Is Nothing Then
                ReDim Blocklist(0)
            Else
                ReDim Preserve Blocklist(Blocklist.Length)
            End If
            Blocklist(Blocklist.Length - 1) = BlockObj
        Next

        Return GraphicsMathLib.LayerObjectClass.ConstructGraphy(Blocklist)

    End Function

    ''' <summary>
    ''' Chains pieces outwards from a segment. Every remaining piece with an end projecting no more
    ''' than MaxDistanceBtnWallAndMcd beyond the segment's ends is removed from LineList. The piece
    ''' reaching farthest from the segment's midpoint is appended to RightLineList, and the search
    ''' repeats from that piece. Each call removes at least one piece or stops, so the recursion
    ''' ends. Example: for a segment 0-2000 along x with a limit of 100, a piece projecting to
    ''' 2050-2900 is 50 beyond the end and qualifies, reaching 1900 from the midpoint at 1000.
    ''' </summary>
    Public Sub FindAllLine(LineList As List(Of CadLib.PolyLineBlock), wallpt0 As CadLib.PointDouble, wallpt1 As CadLib.PointDouble, ByRef RightLineList As List(Of CadLib.GraphicsBlock))
        Dim MidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(wallpt0, wallpt1))
        Dim wLen = GraphicsMathLib.ComponentMath.CalcLength({wallpt0, wallpt1})
        Dim maxLen As Double = Double.MinValue
        Dim maxBlock As CadLib.GraphicsBlock = Nothing
        If LineList.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 0
        While i < LineList.Count
            Dim templine = LineList(i)
            Dim pt0 As New CadLib.PointDouble
            Dim pt1 As New CadLib.PointDouble
            templine.GetBegEndPoint(pt0, pt1)
            Dim AngTem As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt0, pt1)
            If GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(pt0, wallpt0, wallpt1), MidPt}) - wLen / 2 <= MaxDistanceBtnWallAndMcd OrElse GraphicsMathLib.ComponentMath.CalcLength({GraphicsMathLib.ComponentMath.NormalLineInterSect(pt1, wallpt0, wallpt1), MidPt}) - wLen / 2 <= MaxDistanceBtnWallAndMcd Then
                Dim maxTemLen As Double = Math.Max(GraphicsMathLib.ComponentMath.CalcLength({pt0, MidPt}), GraphicsMathLib.ComponentMath.CalcLength({MidPt, pt1}))
                If maxTemLen > maxLen Then
                    maxBlock = templine
                    maxLen = maxTemLen
                End If
                LineList.RemoveAt(i)
            Else
                i += 1
            End If
        End While

        If maxBlock Is Nothing Then
            Exit Sub
        End If
        RightLineList.Add(maxBlock)
        Dim maxPt0 As New CadLib.PointDouble
        Dim maxPt1 As New CadLib.PointDouble
        maxBlock.GetBegEndPoint(maxPt0, maxPt1)
        FindAllLine(LineList, maxPt0, maxPt1, RightLineList)

    End Sub

    ''' <summary>
    ''' Measures how deep the group is across the wall. A line along the wall direction is drawn
    ''' through every arc end and every polyline vertex, and the largest perpendicular distance
    ''' between any two of these lines is returned. Example: vertices lying 0 and 190 off a common
    ''' line along the wall give 190. A group that is not a UnionBlock gives 0.
    ''' </summary>
    Public Function GetWidthByBlock(winGroup_ As CadLib.GraphicsBlock, wall1 As Wall) As Double

        Dim ggl = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(wall1.pt0, wall1.pt1, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(wall1.pt1, wall1.pt0, 100000))
        Dim ptList As New List(Of CadLib.GraphicsBlock)
        Dim angle0 = GraphicsMathLib.ComponentMath.GetLineAngle(wall1.pt0, wall1.pt1)
        Dim angle3 = angle0 - 180
        If angle3 < 0 Then
            angle3 = 360 + angle3
        End If
        If TypeOf winGroup_ Is CadLib.UnionBlock Then
            For Each aBlock As CadLib.GraphicsBlock In CType(winGroup_, CadLib.UnionBlock).data

                If TypeOf aBlock Is CadLib.ArcBlock Then

                    Dim pt0 As New CadLib.PointDouble
                    Dim pt1 As New CadLib.PointDouble
                    CType(aBlock, CadLib.ArcBlock).GetBegEndPoint(pt0, pt1)
                    Dim sgg0 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(pt0, angle0, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(pt0, angle3, 100000))
                    ptList.Add(sgg0)
                    Dim sgg1 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(pt1, angle0, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(pt1, angle3, 100000))
                    ptList.Add(sgg1)
                ElseIf TypeOf aBlock Is CadLib.PolyLineBlock Then
                    For Each apt In CType(aBlock, CadLib.PolyLineBlock).ps
                        Dim sgg0 = GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(apt, angle0, 100000), GraphicsMathLib.ComponentMath.GetExtendPt(apt, angle3, 100000))
                        ptList.Add(sgg0)
                    Next
                End If
            Next
        End If

        Dim maxWidth As Double = 0
        For PxI As Integer = 0 To ptList.Count - 1
            ' Each line reaches 100000 both ways from its point, so its midpoint is that point,
            ' and the distance to another line is the perpendicular offset between the two.
            Dim midPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(ptList(PxI))
            For PxJ As Integer = PxI + 1 To ptList.Count - 1
                Dim pt0 As New CadLib.PointDouble
                Dim pt1 As New CadLib.PointDouble
                ptList(PxJ).GetBegEndPoint(pt0, pt1)
                Dim tempWidth = GraphicsMathLib.ComponentMath.GetMinPtToLine(midPt, pt0, pt1)
                If tempWidth > maxWidth Then
                    maxWidth = tempWidth
                End If
            Next
        Next
        Return maxWidth
    End Function

    ''' <summary>
    ''' Returns True as soon as any piece of the group lies within len of any piece of the wall
    ''' outline, measured with CalcTwoCurveNearestDistance. Both arguments are cast to UnionBlock.
    ''' </summary>
    Public Function IsNearLine(winGroup As CadLib.GraphicsBlock, wall1 As CadLib.GraphicsBlock, len As Double) As Boolean
        For Each line1 As CadLib.GraphicsBlock In CType(winGroup, CadLib.UnionBlock).data
            For Each line2 As CadLib.GraphicsBlock In CType(wall1, CadLib.UnionBlock).data
                If GraphicsMathLib.ComponentMath.CalcTwoCurveNearestDistance(line1, line2) <= len Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Adds a wall that carries tempwall across the group. maxPt is the projected point farthest
    ''' from the wall's midpoint, and oppoPt is the point farthest from maxPt. If oppoPt-to-maxPt is
    ''' longer than both wall ends' distances to maxPt, the new wall runs from oppoPt to maxPt;
    ''' otherwise it runs from the wall end nearer maxPt to maxPt. Example: wall (0,0)-(2000,0) with
    ''' points at x 2100 and 3000 gives maxPt 3000; 900 is not longer than 1000, so the new wall is
    ''' (2000,0)-(3000,0), which GetCLinesWall later merges with the original.
    ''' </summary>
    Public Function AddRightWall(Ptlist As List(Of CadLib.PointDouble), tempwall As Wall, wallcol As Collection, ByRef MCDWallList As List(Of Wall)) As Boolean
        Dim MidPt = GraphicsMathLib.ComponentMath.GetLineArcMiddlePoint(GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempwall.pt0, tempwall.pt1))
        Dim maxLen As Double = Double.MinValue
        Dim maxPt As New CadLib.PointDouble
        Dim tempWall2 As New Wall
        For Each temppt In Ptlist
            Dim maxTemLen As Double = GraphicsMathLib.ComponentMath.CalcLength({temppt, MidPt})
            If maxTemLen > maxLen Then
                maxLen = maxTemLen
                maxPt = temppt
            End If
        Next


        maxLen = Double.MinValue
        Dim oppoPt As New CadLib.PointDouble
        For Each temppt In Ptlist
            Dim maxTemLen As Double = GraphicsMathLib.ComponentMath.CalcLength({temppt, maxPt})
            If maxTemLen > maxLen Then
                maxLen = maxTemLen
                oppoPt = temppt
            End If
        Next

        ' The id continues after the walls already counted in wallcol and MCDWallList.
        tempWall2.id = wallcol.Count + MCDWallList.Count + 1
        tempWall2.width = tempwall.width
        If GraphicsMathLib.ComponentMath.CalcLength({oppoPt, maxPt}) > GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt1, maxPt}) AndAlso GraphicsMathLib.ComponentMath.CalcLength({oppoPt, maxPt}) > GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt0, maxPt}) Then
            tempWall2.pt0 = oppoPt
            tempWall2.pt1 = maxPt
        Else
            If GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt0, maxPt}) > GraphicsMathLib.ComponentMath.CalcLength({tempwall.pt1, maxPt}) Then
                tempWall2.pt0 = tempwall.pt1
                tempWall2.pt1 = maxPt
            Else
                tempWall2.pt0 = tempwall.pt0
                tempWall2.pt1 = maxPt
            End If

        End If

        '检查长度，过小跳过，防止平行重合墙产生两根
        Dim wallLen = GraphicsMathLib.ComponentMath.CalcLength({tempWall2.pt0, tempWall2.pt1})
        If wallLen < 5 Then
            Return False
        End If

        MCDWallList.Add(tempWall2)
        Return True
    End Function

    ''' <summary>
    ''' Pairs raw lines into two-line groups and turns those into walls. The first round takes lines
    ''' from the front of lines, picks a parallel overlapping partner at an accepted spacing,
    ''' absorbs further overlapping pieces on either side, trims the longer partner to the shorter
    ''' one and stores the pair. Lines left unpaired go back into lines for a second, simpler round.
    ''' Groups of two then become walls through GetLinesWall, single lines become NoUseLines, and
    ''' NoUseLines are finally merged where they overlap or meet collinearly.
    ''' </summary>
    Private Sub GetLinesWall1(ByRef walllinecol As Collection, ByRef NoUseLines As List(Of CadLib.GraphicsBlock))

        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim tempwallline As LineShape
        Dim tempPoly As New Collection
        Dim outputcol As New Collection
        Dim templinescol As New List(Of LineShape)
        If lines Is Nothing Then Exit Sub
        Dim Count = lines.Count
        ' i stays 0 because each pass removes the front line; Count is refreshed because
        ' GetNewLine can append tails to lines.
        While i < Count
            Dim line As LineShape = lines(i)
            tempPoly = New Collection
            lines.RemoveAt(i)
            Count = lines.Count
            tempwallline = New LineShape
            '先取平行分线间距与墙厚接近的
            Dim Nearindex As Integer = -1
            Dim nearindexDi As New Dictionary(Of Integer, List(Of Integer))
            j = 0
            While j < Count
                Dim linej As LineShape = lines(j)
                If ComponentLib.CADComponentMath.LineProjectionline(line.Pt1, line.pt2, linej.Pt1, linej.pt2, 1) = True Then
                    Dim ljf As Double = ComponentMath.GetSectToSectMinLen(line.Pt1, line.pt2, linej.Pt1, linej.pt2)
                    Dim tempwall1 As Double = 0
                    ' The spacing is matched to an accepted thickness; this overload returns the
                    ' first matching width in widthcol, which becomes the grouping key below.
                    If Not WidthColContains(ljf, tempwall1) Then
                        j += 1
                        Continue While
                    End If
                    If tempwall1 = 0 Then
                    Else
                        If nearindexDi.ContainsKey(CInt(tempwall1)) Then
                            nearindexDi(CInt(tempwall1)).Add(j)
                        Else
                            nearindexDi.Add(CInt(tempwall1), {j}.ToList())
                        End If
                    End If

                End If
                j += 1
            End While

            If nearindexDi.Count > 0 Then
                Dim SortList = nearindexDi
                ' The smallest matching width wins, and among its candidates the line whose length
                ' is closest to this line's is chosen. Example: with widths 200 and 240, a 3000
                ' line with partners at spacing 240 (length 3000) and spacing 200 (length 1500)
                ' pairs with the 200 one, even though the other matches its length.
                Dim key = SortList.Min(Function(x) x.Key)
                Dim Tlist = nearindexDi(key)
                Nearindex = Tlist.OrderBy(Function(x) Math.Abs(ComponentMath.CalcDistance(lines(x).Pt1, lines(x).pt2) - ComponentMath.CalcDistance(line.Pt1, line.pt2))).FirstOrDefault()
                tempwallline = lines(Nearindex)
            End If

            If Nearindex <> -1 Then
                lines.RemoveAt(Nearindex)
                Count = lines.Count
                Dim i1 As Integer = 0

                While i1 < Count

                    Dim nLine As LineShape = lines(i1)
                    ' Pieces that IsLineOnLineNonlength reports as lying on this line or on its
                    ' partner are absorbed. The longer one survives as the side, the shorter goes
                    ' to templinescol, and the scan restarts from 0 because the indexes shift.
                    If ComponentLib.CADComponentMath.IsLineOnLineNonlength(nLine.Pt1, nLine.pt2, line.Pt1, line.pt2) = True Then

                        Dim templinelen = ComponentMath.CalcDistance(nLine.Pt1, nLine.pt2)
                        Dim lenfirst = ComponentMath.CalcDistance(line.Pt1, line.pt2)
                        If templinelen >= lenfirst Then
                            templinescol.Add(line)
                            line = nLine
                            lines.RemoveAt(i1)
                        Else
                            templinescol.Add(nLine)
                            lines.RemoveAt(i1)
                        End If

                        i1 = 0
                        Count = lines.Count
                    Else
                        If ComponentLib.CADComponentMath.IsLineOnLineNonlength(nLine.Pt1, nLine.pt2, tempwallline.Pt1, tempwallline.pt2) = True Then
                            Dim templinelen = ComponentMath.CalcDistance(nLine.Pt1, nLine.pt2)
                            Dim lenfirst = ComponentMath.CalcDistance(tempwallline.Pt1, tempwallline.pt2)
                            If templinelen >= lenfirst Then
                                templinescol.Add(tempwallline)
                                tempwallline = nLine
                                lines.RemoveAt(i1)
                            Else
                                templinescol.Add(nLine)
                                lines.RemoveAt(i1)
                            End If

                            i1 = 0
                            Count = lines.Count
                        Else


                            Count = lines.Count
                            i1 += 1
                        End If
                    End If
                End While

                '选取截图线
                Dim Bianzhang As Boolean = False
                Dim blockfir As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(line.Pt1, line.pt2)
                Dim blocksec As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempwallline.Pt1, tempwallline.pt2)
                ' The longer side is trimmed by GetNewLine to the part lying under the shorter
                ' one, which may return trimmed-off tails to lines; GetMaxLenLine then stretches
                ' line over the extent of both sides.
                If blockfir.CalcLen() < blocksec.CalcLen() Then
                    tempwallline = GetNewLine(line, tempwallline, Bianzhang)
                ElseIf blockfir.CalcLen() > blocksec.CalcLen Then
                    line = GetNewLine(tempwallline, line, Bianzhang)
                End If
                GetMaxLenLine(line, tempwallline)
                tempPoly.Add(tempwallline)
                tempPoly.Add(line)
            End If
            ' A line without a partner waits in templinescol and re-enters lines for the second
            ' round.
            If tempPoly.Count = 0 Then
                templinescol.Add(line)
            End If

            If tempPoly.Count > 0 Then
                outputcol.Add(tempPoly)
            End If
            Count = lines.Count
        End While
        ' Every line set aside above, including absorbed pieces, is returned to lines.
        For Each oneline In templinescol
            lines.Add(oneline)
        Next

        i = 0
        j = 0
        Count = lines.Count
        While i < Count
            Dim line As LineShape = lines(i)
            tempPoly = New Collection
            lines.RemoveAt(i)
            Count = lines.Count
            tempwallline = New LineShape
            '先取平行分线间距与墙厚接近的
            Dim Nearindex As Integer = -1
            ' Second round: the partner is the matching line at the smallest spacing, with no
            ' length preference and no absorption.
            Dim Nearwidth As Double = Double.MaxValue
            j = 0
            While j < Count
                Dim linej As LineShape = lines(j)
                If ComponentLib.CADComponentMath.LineProjectionline(line.Pt1, line.pt2, linej.Pt1, linej.pt2, 1) = True Then
                    Dim ljf As Double = ComponentMath.GetSectToSectMinLen(line.Pt1, line.pt2, linej.Pt1, linej.pt2)
                    If Not WidthColContains(ljf) Then
                        j += 1
                        Continue While
                    End If
                    If ljf < Nearwidth Then
                        Nearwidth = ljf
                        Nearindex = j
                        tempwallline = linej
                    End If

                End If
                j += 1
            End While

            If Nearindex <> -1 Then
                lines.RemoveAt(Nearindex)

                Dim Bianzhang As Boolean = False
                Dim blockfir As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(line.Pt1, line.pt2)
                Dim blocksec As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(tempwallline.Pt1, tempwallline.pt2)
                If blockfir.CalcLen() < blocksec.CalcLen() Then
                    tempwallline = GetNewLine(line, tempwallline, Bianzhang)
                ElseIf blockfir.CalcLen() > blocksec.CalcLen Then
                    line = GetNewLine(tempwallline, line, Bianzhang)
                End If
                GetMaxLenLine(line, tempwallline)
                tempPoly.Add(tempwallline)
                tempPoly.Add(line)
            End If
            ' Unpaired lines become one-line groups so that the loop below reports them as
            ' NoUseLines.
            If tempPoly.Count = 0 Then
                tempPoly.Add(line)
            End If

            outputcol.Add(tempPoly)

            Count = lines.Count
        End While
        Dim outNewCount = outputcol.Count
        '将outputcol中只有一根线的作为无用线,多于一根的生成墙
        For i = 1 To outNewCount
            tempPoly = outputcol(i)
            If tempPoly.Count = 1 Then
                Dim tGB As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(DirectCast(tempPoly(1), LineShape).Pt1, DirectCast(tempPoly(1), LineShape).pt2)
                NoUseLines.Add(tGB)
            ElseIf tempPoly.Count > 1 Then
                GetLinesWall(walllinecol, tempPoly, NoUseLines)
            End If
        Next

        '合并NoUseLines中重叠或共线相交的线
        i = 0
        ' Repeats until nothing changes. A line contained in another (IsLineOnLine, tolerance 2)
        ' is dropped, and two collinear lines that intersect become one line between their
        ' outermost points. Each change shortens the list and restarts i at 0, so the loop ends.
        While i <= NoUseLines.Count - 1
            Dim nline As CadLib.GraphicsBlock = NoUseLines(i)
            Dim ngpt0 As New CadLib.PointDouble
            Dim ngpt1 As New CadLib.PointDouble
            nline.GetBegEndPoint(ngpt0, ngpt1)
            Dim isfind As Boolean = False
            For Ni As Integer = i + 1 To NoUseLines.Count - 1
                Dim nIline As CadLib.GraphicsBlock = NoUseLines(Ni)
                Dim nIlinegpt0 As New CadLib.PointDouble
                Dim nIlinegpt1 As New CadLib.PointDouble
                nIline.GetBegEndPoint(nIlinegpt0, nIlinegpt1)
                If ComponentLib.CADComponentMath.IsLineOnLine(ngpt0, ngpt1, nIlinegpt0, nIlinegpt1, 2) Then
                    NoUseLines.RemoveAt(Ni)
                    isfind = True
                    Exit For
                End If
                If ComponentLib.CADComponentMath.IsLineOnLine(nIlinegpt0, nIlinegpt1, ngpt0, ngpt1, 2) Then
                    NoUseLines.RemoveAt(i)
                    isfind = True
                    Exit For
                End If
                '共线且相交则合并为一根线
                If ComponentLib.CADComponentMath.IsOnTheSameLine(ngpt0, ngpt1, nIlinegpt0, nIlinegpt1, 1, 3) AndAlso GraphicsMathLib.LayerObjectClass.IsIntersection(nline, nIline) Then
                    Dim AryPt() As CadLib.PointDouble = {ngpt0, ngpt1, nIlinegpt0, nIlinegpt1}
                    ComponentLib.OrderClass.PtOrder(AryPt, 2)
                    Dim ngb1 As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(AryPt(0), AryPt(3))
                    NoUseLines.RemoveAt(Ni)
                    ' Ni is greater than i, so removing Ni first keeps i pointing at the same
                    ' line.
                    NoUseLines.RemoveAt(i)
                    NoUseLines.Add(ngb1)
                    isfind = True
                    Exit For
                End If
            Next
            If isfind Then
                i = 0
            Else
                i += 1
            End If

        End While
    End Sub


    ''' <summary>
    ''' Returns True when some width in widthcol is within PrecisionOfWallThick of Len. The items
    ''' are strings converted to numbers for the subtraction. Example: widths 200 and 240 with a
    ''' precision of 10 accept 205 and reject 220.
    ''' </summary>
    Public Function WidthColContains(Len As Double) As Boolean
        For Each w As String In widthcol
            If Abs(w - Len) <= PrecisionOfWallThick Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Works as above and also returns the first matching width, or 0 when none matches. The order
    ''' of widthcol decides: with a precision of 30, 220 matches both 200 and 240 and returns 200 if
    ''' 200 comes first.
    ''' </summary>
    Public Function WidthColContains(Len As Double, ByRef pwidth As Double) As Boolean
        For Each w As String In widthcol
            If Abs(w - Len) <= PrecisionOfWallThick Then
                pwidth = w
                Return True
            End If
        Next
        pwidth = 0
        Return False
    End Function


    ''' <summary>
    ''' Drops leftover edges that belong to a final wall and reports the rest. Each wall's outline
    ''' is its centre line extended 10 at each end, with sides half its width plus 10 out. An edge
    ''' parallel to an outline side whose two ends both project onto that side is removed; for a
    ''' side parallel to the wall, the edge's first end must also be within 20 of that side. The
    ''' remaining edges are grouped by UnionGraphicsGroup, and each group is reported as NonLineErr.
    ''' </summary>
    Public Sub DelUnusedLine(ByRef NoUseLines As List(Of CadLib.GraphicsBlock), walllinecol As List(Of Wall))
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim finalNoUse As New List(Of CadLib.GraphicsBlock)
        While i <= NoUseLines.Count - 1
            Dim ObjA As CadLib.GraphicsBlock = NoUseLines.Item(i)
            Dim Gpt0 As New CadLib.PointDouble
            Dim Gpt1 As New CadLib.PointDouble
            ObjA.GetBegEndPoint(Gpt0, Gpt1)
            For Each WallI As Wall In walllinecol
                Dim LineBlock As CadLib.GraphicsBlock = RebarChange.CADCommGraphyClass.GetAreaObj(GraphicsMathLib.LayerObjectClass.ConstructGraphy(GraphicsMathLib.ComponentMath.GetExtendPt(WallI.pt0, WallI.pt1, 10), GraphicsMathLib.ComponentMath.GetExtendPt(WallI.pt1, WallI.pt0, 10)), CInt(WallI.width / 2 + 10))
                If GraphicsMathLib.OverlayClass.IsMbrOver(ObjA.DblMbr, LineBlock.DblMbr) Then
                    ' The outline is read as a UnionBlock made of separate sides.
                    For Each LineBA As CadLib.GraphicsBlock In CType(LineBlock, CadLib.UnionBlock).data
                        Dim gpt2 As New CadLib.PointDouble
                        Dim gpt3 As New CadLib.PointDouble
                        LineBA.GetBegEndPoint(gpt2, gpt3)
                        If GraphicsMathLib.ComponentMath.IsParallel(Gpt0, Gpt1, gpt2, gpt3) Then
                            Dim rcPt0 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(Gpt0, gpt2, gpt3)
                            Dim rcPt1 As CadLib.PointDouble = GraphicsMathLib.ComponentMath.NormalLineInterSect(Gpt1, gpt2, gpt3)
                            If GraphicsMathLib.ComponentMath.IsParallel(WallI.pt0, WallI.pt1, gpt2, gpt3) Then
                                ' Example: for a 200 wall along y 0, the long outline sides lie at
                                ' y 110 and -110. An edge along y 100 within the wall's length
                                ' projects onto the y 110 side from 10 away, within 20, and is
                                ' dropped.
                                If GraphicsMathLib.ComponentMath.IsOnSect(rcPt0, gpt2, gpt3) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(rcPt1, gpt2, gpt3) AndAlso GraphicsMathLib.ComponentMath.CalcDistance(rcPt0, Gpt0) <= 20 Then
                                    '将NoUseLines中相应的元素删除
                                    NoUseLines.RemoveAt(i)
                                    ' GoTo NexLine skips i += 1 because RemoveAt shifts the next
                                    ' edge into position i.
                                    GoTo NexLine
                                End If
                            Else
                                If GraphicsMathLib.ComponentMath.IsOnSect(rcPt0, gpt2, gpt3) AndAlso GraphicsMathLib.ComponentMath.IsOnSect(rcPt1, gpt2, gpt3) Then
                                    '将NoUseLines中相应的元素删除
                                    NoUseLines.RemoveAt(i)
                                    GoTo NexLine
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            i += 1
NexLine:
        End While

        '将NoUseLines中边合并之后存于 finalNoUse中
        PublicMethod.UnionGraphicsGroup(NoUseLines, finalNoUse)
        For i = 0 To finalNoUse.Count - 1
            Dim tinspect = New InspectClass
            tinspect.NoUseObj = finalNoUse(i)
            tinspect.ErrList.Add(IssueEnum.NonLineErr)
            mReFailList.Add(tinspect)
        Next
    End Sub

    ''' <summary>
    ''' Compares two lines for containment: returns 0 when IsLineOnLineNonlength does not place le2
    ''' on le1, 1 when it does and le2 is at least as long, and 2 when le2 is shorter.
    ''' </summary>
    Private Function CompareLine(le1 As LineShape, le2 As LineShape) As Integer
        '检测le2线是否与le1线重叠
        If ComponentLib.CADComponentMath.IsLineOnLineNonlength(le2.Pt1, le2.pt2, le1.Pt1, le1.pt2) = True Then
            Dim Tlen = ComponentMath.CalcDistance(le2.Pt1, le2.pt2)
            Dim Tlen1 = ComponentMath.CalcDistance(le1.Pt1, le1.pt2)
            If Tlen >= Tlen1 Then
                Return 1  '被包含线是le1
            Else
                Return 2
            End If
        Else
            Return 0
        End If
    End Function
    '生成一根新的线段
    Private Function GetNewLine(ByRef le0 As LineShape, ByRef le1 As LineShape, ByRef isProject As Boolean) As LineShape
        Dim Np1 As CadLib.PointDouble = ComponentMath.NormalLineInterSect(le0.Pt1, le1.Pt1, le1.pt2)
        Dim Np2 As CadLib.PointDouble = ComponentMath.NormalLineInterSect(le0.pt2, le1.Pt1, le1.pt2)
        ComponentLib.OrderClass.PtOrder(Np1, Np2)
        ComponentLib.OrderClass.PtOrder(le0.Pt1, le0.pt2)
        ComponentLib.OrderClass.PtOrder(le1.Pt1, le1.pt2)
        Dim G As LineShape = Nothing
        Dim Len1 = ComponentMath.CalcDistance(le1.Pt1, Np1)
        Dim Len2 = ComponentMath.CalcDistance(le1.pt2, Np2)
        Dim gB As Boolean = False
        Dim gA As Boolean = False
        If ComponentMath.IsOnSect(Np1, le1.Pt1, le1.pt2) AndAlso Len1 > 100 Then

            '确认下面的直线是否已经有了
            If GetPallAndProject(le1.Pt1, Np1) = True Then
                Dim nnLine As LineShape = Nothing
                nnLine.Pt1 = Np1
                nnLine.pt2 = le1.Pt1
                nnLine.Angle = ComponentMath.GetLineAngle(Np1, le1.Pt1)
                lines.Add(nnLine)
                gB = True
            End If
        End If

        If ComponentMath.IsOnSect(Np2, le1.Pt1, le1.pt2) AndAlso Len2 > 100 Then

            If GetPallAndProject(le1.pt2, Np2) = True Then
                Dim nnLine As LineShape = Nothing
                nnLine.Pt1 = Np2
                nnLine.pt2 = le1.pt2
                nnLine.Angle = ComponentMath.GetLineAngle(Np2, le1.pt2)
                lines.Add(nnLine)
                gA = True
            End If

        End If
        If gB AndAlso gA Then
            G.Pt1 = Np1
            G.pt2 = Np2
            G.Angle = ComponentMath.GetLineAngle(Np1, Np2)

        Else
            If gB Then
                G.Pt1 = Np1
                G.pt2 = le1.pt2
                G.Angle = ComponentMath.GetLineAngle(Np1, le1.pt2)
            Else
                If gA Then
                    G.Pt1 = Np2
                    G.pt2 = le1.Pt1
                    G.Angle = ComponentMath.GetLineAngle(Np2, le1.Pt1)
                Else
                    G = le1
                End If
            End If

        End If


        ' IIf(gB, gB, gA) is True when either tail was cut.
        isProject = IIf(gB, gB, gA)
        Return G
    End Function


    ''' <summary>
    ''' Tells whether the segment pt1-pt2 has a partner in lines: a line parallel within 1.0, at a
    ''' spacing WidthColContains accepts, whose projections overlap the segment by more than 10.
    ''' Example: a segment projecting to 0-1000 on a partner spanning 500-3000 overlaps it by 500,
    ''' so the result is True.
    ''' </summary>
    Private Function GetPallAndProject(pt1 As CadLib.PointDouble, pt2 As CadLib.PointDouble) As Boolean
        Dim i As Integer = 0

        While i < lines.Count
            Dim wl As LineShape = lines(i)
            If ComponentLib.CADComponentMath.IsParallel(pt1, pt2, wl.Pt1, wl.pt2, 1.0) = False Then
                i += 1
                Continue While
            End If
            Dim tloLen = ComponentMath.GetSectToSectMinLen(pt1, pt2, wl.Pt1, wl.pt2)
            If WidthColContains(tloLen) = False Then
                i += 1
                Continue While
            End If
            Dim Pt3 As CadLib.PointDouble = ComponentMath.NormalLineInterSect(pt1, wl.Pt1, wl.pt2)
            Dim Pt4 As CadLib.PointDouble = ComponentMath.NormalLineInterSect(pt2, wl.Pt1, wl.pt2)
            Dim Pt5 As CadLib.PointDouble = ComponentMath.NormalLineInterSect(wl.Pt1, pt1, pt2)
            Dim Pt6 As CadLib.PointDouble = ComponentMath.NormalLineInterSect(wl.pt2, pt1, pt2)


            If Not (((ComponentMath.IsOnSect(Pt3, wl.Pt1, wl.pt2) = False) AndAlso (ComponentMath.IsOnSect(Pt4, wl.Pt1, wl.pt2) = False)) AndAlso (ComponentMath.IsOnSect(Pt6, pt1, pt2) = False)) OrElse (ComponentMath.IsOnSect(Pt5, pt1, pt2)) Then
                Dim ListPt As New List(Of CadLib.PointDouble)
                ListPt.Add(Pt3)
                ListPt.Add(Pt4)
                ListPt.Add(wl.Pt1)
                ListPt.Add(wl.pt2)
                ' The overlap is the distance between the two middle points left after the
                ' farthest pair is removed from the two projected ends and the partner's two ends.
                Dim Clen2 = FourPtExcludingFarthestTwoPtThenGetDistance(ListPt)
                If Clen2 <= 10 Then
                    i += 1
                    Continue While
                End If
                Return True
            End If
            i += 1
        End While
        Return False
    End Function

    ''' <summary>
    ''' Finds the two points farthest apart, removes them from PtList and returns the distance
    ''' between the other two. Example: points at x 0, 1000, 500 and 3000 lose 0 and 3000, leaving a
    ''' distance of 500. PtList is modified in place.
    ''' </summary>
    Private Function FourPtExcludingFarthestTwoPtThenGetDistance(PtList As List(Of CadLib.PointDouble)) As Double
        Dim resultLen As Double
        Dim tLen As Double = Double.MinValue
        Dim IDlist As New List(Of Integer)
        For Pt1Index As Integer = 0 To PtList.Count - 1
            Dim Pt1 As CadLib.PointDouble = PtList(Pt1Index)
            For Pt2Index As Integer = Pt1Index To PtList.Count - 1
                If Pt1Index = Pt2Index Then
                    Continue For
                End If
                Dim Pt2 As CadLib.PointDouble = PtList(Pt2Index)
                Dim getlen = ComponentMath.CalcDistance(Pt1, Pt2)
                If getlen > tLen Then
                    tLen = getlen
                    IDlist = New List(Of Integer) From {Pt1Index, Pt2Index}
                End If
            Next
        Next
        ' The higher index is removed first so the lower one does not shift.
        For Each index In IDlist.OrderByDescending(Function(x) x).ToList()
            PtList.RemoveAt(index)
        Next
        resultLen = ComponentMath.CalcDistance(PtList(0), PtList(1))
        Return resultLen
    End Function

    ''' <summary>
    ''' Pairs the lines in lecol into walls of accepted thickness and writes their centre lines to
    ''' walllinecol; lines left single go to NoUseLines. The first pass looks for the best later
    ''' partner that CalcProjectTwoLine accepts. It may also break an existing pair when this line
    ''' fits one of that pair's lines at a smaller spacing with a clearly better length match. The
    ''' second pass pairs the remaining lines by spacing alone. Each pair is then extended with
    ''' collinear pieces from lines by GetOtherLine before its centre line is computed.
    ''' </summary>
    Private Sub GetLinesWall(ByRef walllinecol As Collection, lecol As Collection, NoUseLines As List(Of CadLib.GraphicsBlock))
        Dim PlineWidth As Integer
        Dim i As Integer = 1
        Dim woIndex As Integer
        Dim tempPoly As New Collection
        Dim tempWl As wallLine
        ' i is not advanced after a pairing because lecol shrinks; the loop stops before the last
        ' line, which has no later partner to look at.
        While i <= lecol.Count - 1
            Dim line As LineShape = lecol.Item(i)
            '先取平行分线间距与墙厚接近的
            Dim Nearindex As Integer = -1
            Dim NearWidth As Integer = Integer.MaxValue
            Dim NearLen As Double = Double.MaxValue
            Dim nearindexj As Integer = i + 1
            While nearindexj <= lecol.Count
                Dim linej As LineShape = lecol.Item(nearindexj)
                If ComponentLib.CADComponentMath.CalcProjectTwoLine(line.Pt1, line.pt2, linej.Pt1, linej.pt2, 0.4, 2) = True Then
                    ' The spacing is the distance from this line to the candidate's first point,
                    ' rounded to an integer.
                    Dim CanLen As Integer = CInt(ComponentMath.GetPtToLine(line.Pt1, line.pt2, linej.Pt1))
                    Dim CCLen As Double = Abs(ComponentMath.CalcDistance(line.Pt1, line.pt2) - ComponentMath.CalcDistance(linej.Pt1, linej.pt2))
                    Dim Widthi As Integer = widthcol.Count
                    For W_i As Integer = 1 To Widthi
                        If Abs(CanLen - CInt(widthcol.Item(W_i))) > PrecisionOfWallThick Then
                            Continue For
                        Else
                            ' Length differences within 5 of the best so far count as a tie, which
                            ' the smaller width wins. Example for a 3000 line: a 240 partner 2990
                            ' long (difference 10) is taken first; a 200 partner 2995 long
                            ' (difference 5) then ties with it and wins on width.
                            If Abs(NearLen - CCLen) <= 5 Then
                                If NearWidth > CInt(widthcol.Item(W_i)) Then
                                    NearWidth = CInt(widthcol.Item(W_i))
                                    Nearindex = nearindexj
                                    NearLen = CCLen
                                End If
                            Else
                                If CCLen < NearLen Then
                                    NearWidth = CInt(widthcol.Item(W_i))
                                    Nearindex = nearindexj
                                    NearLen = CCLen
                                End If
                            End If
                            Exit For
                        End If
                    Next
                End If
                nearindexj += 1
            End While

            Dim PlineNear As Integer = -1
            Dim NearIndex2 As Integer = -1
            Dim NearLen2 As Double = Double.MaxValue
            woIndex = 1
            Dim tCount = tempPoly.Count
            While woIndex <= tCount
                tempWl = tempPoly.Item(woIndex)
                Dim jA = tempWl.linecol.Count
                For oj As Integer = 1 To jA
                    Dim lineA As LineShape = tempWl.linecol.Item(oj)
                    If ComponentLib.CADComponentMath.CalcProjectTwoLine(line.Pt1, line.pt2, lineA.Pt1, lineA.pt2, 0.4, 2) = True Then
                        Dim CanLen2 As Integer = CInt(ComponentMath.GetPtToLine(line.Pt1, line.pt2, lineA.Pt1))
                        Dim CCLen2 As Double = Abs(ComponentMath.CalcDistance(line.Pt1, line.pt2) - ComponentMath.CalcDistance(lineA.Pt1, lineA.pt2))


                        ' A line that is already paired is only taken over if this line's length
                        ' difference is at least 5 better than the pair's recorded one.
                        If ((tempWl.len - CCLen2) < 5) Then
                            Continue For
                        End If

                        Dim Widthi As Integer = widthcol.Count
                        For W_i As Integer = 1 To Widthi
                            If Abs(CanLen2 - CInt(widthcol.Item(W_i))) > PrecisionOfWallThick Then
                                Continue For
                            Else
                                ' In addition, the new spacing must be smaller than the existing
                                ' pair's width.
                                If NearWidth > CanLen2 AndAlso CanLen2 < tempWl.width Then
                                    If Abs(CCLen2 - NearLen2) <= 5 Then
                                        PlineWidth = CInt(widthcol.Item(W_i))
                                        PlineNear = woIndex
                                        NearIndex2 = oj
                                        NearLen2 = CCLen2
                                    ElseIf NearLen2 > CCLen2 Then
                                        PlineWidth = CInt(widthcol.Item(W_i))
                                        PlineNear = woIndex
                                        NearIndex2 = oj
                                        NearLen2 = CCLen2
                                    End If
                                ElseIf CCLen2 < NearLen AndAlso CanLen2 < tempWl.width Then
                                    PlineWidth = CInt(widthcol.Item(W_i))
                                    PlineNear = woIndex
                                    NearIndex2 = oj
                                    NearLen2 = CCLen2
                                End If

                                Exit For
                            End If
                        Next

                    End If
                Next
                woIndex += 1
            End While


            ' Re-pairing: the new pair is this line plus the taken-over line. The old pair's other
            ' line goes back to the end of lecol, the old pair is removed and the new pair is
            ' appended.
            If PlineNear <> -1 Then
                tempWl = New wallLine
                tempWl.linecol = New Collection
                tempWl.width = PlineWidth
                tempWl.len = NearLen2
                tempWl.linecol.Add(line)
                lecol.Remove(i)
                tempWl.linecol.Add(CType(tempPoly.Item(PlineNear), wallLine).linecol.Item(NearIndex2))
                Dim iTPl As Integer = CType(tempPoly.Item(PlineNear), wallLine).linecol.Count
                For plj As Integer = 1 To iTPl
                    If Not plj = NearIndex2 Then
                        lecol.Add(CType(tempPoly.Item(PlineNear), wallLine).linecol.Item(plj))
                    End If
                Next

                tempPoly.Remove(PlineNear)
                tempPoly.Add(tempWl)
            ElseIf Nearindex <> -1 Then

                tempWl = New wallLine
                tempWl.linecol = New Collection
                tempWl.linecol.Add(line)
                tempWl.linecol.Add(lecol.Item(Nearindex))
                tempWl.width = NearWidth
                tempWl.len = NearLen

                tempPoly.Add(tempWl)
                ' Nearindex is always greater than i because the search starts at i + 1, so
                ' removing it first leaves position i unchanged.
                lecol.Remove(Nearindex)
                lecol.Remove(i)   'Nearindex>i时,少删除一根用i就可以

            Else

                i += 1
            End If
        End While
        '再筛选单独的一根线且处于中线的
        i = 1
        ' Second pass: each remaining line pairs with the first later line whose spacing matches a
        ' width, with no overlap test.
        While i <= lecol.Count - 1
            Dim line As LineShape = lecol(i)
            Dim findAndAdd As Boolean = False
            Dim ij As Integer = i + 1
            While ij <= lecol.Count
                Dim linej As LineShape = lecol(ij)
                Dim jlen As Integer = CInt(ComponentMath.GetPtToLine(line.Pt1, line.pt2, linej.Pt1))
                For jw As Integer = 1 To widthcol.Count
                    If Abs(jlen - CInt(widthcol.Item(jw))) <= PrecisionOfWallThick Then
                        findAndAdd = True
                        '将i和向后搜索到的线加入到tempPoly中,删除lecol中的该线
                        tempWl = New wallLine
                        tempWl.linecol = New Collection
                        tempWl.linecol.Add(line)
                        tempWl.linecol.Add(lecol.Item(ij))
                        tempWl.width = CInt(widthcol.Item(jw))
                        tempPoly.Add(tempWl)
                        lecol.Remove(ij)
                        lecol.Remove(i)
                        ' Exit While ends the search; i is kept so that the line that moved into
                        ' position i is tried next.
                        Exit While
                    End If
                Next
                ij += 1
            End While
            If Not findAndAdd Then
                i += 1
            End If
        End While

        Dim PlineCount = tempPoly.Count
        i = 1
        While i <= PlineCount
            tempWl = tempPoly(i)
            ' Extends both sides with collinear pieces still in lines before the centre line is
            ' taken.
            GetOtherLine(tempWl)
            Dim line1 As LineShape = tempWl.linecol(1)
            Dim line2 As LineShape = tempWl.linecol(2)
            Dim addW As New Wall
            Dim wpts() As CadLib.PointDouble = {line1.Pt1, line1.pt2, line2.Pt1, line2.pt2}
            Dim iLen As Integer = CInt(ComponentMath.GetPtToLine(line1.Pt1, line1.pt2, line2.Pt1))
            ' Each line is shifted by half the spacing, with the fourth argument giving the side,
            ' so both lines land on the centre line; the ordered four points then give the centre
            ' line's ends. Example: sides at y 0 and y 200 give a centre line at y 100 that covers
            ' both.
            ComponentMath.MoveByCross(wpts(0), wpts(1), CInt(iLen / 2), wpts(2))
            ComponentMath.MoveByCross(wpts(2), wpts(3), CInt(iLen / 2), wpts(0))
            ComponentLib.OrderClass.PtOrder(wpts, 5)
            ' ids restart at 1 on every call, so walls from different groups can share an id.
            addW.id = i
            addW.pt0 = wpts(0)
            addW.pt1 = wpts(3)
            addW.width = tempWl.width
            walllinecol.Add(addW)
            i += 1
        End While
        Dim lecolCount = lecol.Count
        i = 1
        While i <= lecolCount
            Dim CpointD As CadLib.PointDouble = CType(lecol(i), LineShape).Pt1
            Dim IGD As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(CpointD, CType(lecol(i), LineShape).pt2)
            NoUseLines.Add(IGD)
            i += 1
        End While

    End Sub

    ''' <summary>
    ''' Stretches le0 along its own line over the extent of both lines: le1 is moved across onto
    ''' le0's line, and the outermost of the four points become le0's ends. Example: le0 0-3000 on y
    ''' 0 and le1 500-3500 on y 200 give le0 0-3500 on y 0.
    ''' </summary>
    Private Sub GetMaxLenLine(ByRef le0 As LineShape, le1 As LineShape)
        Dim Pts(3) As CadLib.PointDouble
        Pts(0) = le0.Pt1
        Pts(1) = le0.pt2
        Pts(2) = le1.Pt1
        Pts(3) = le1.pt2
        Dim Dlen = ComponentMath.GetPtToLine(Pts(0), Pts(1), Pts(2))
        ComponentMath.MoveByCross(Pts(2), Pts(3), CInt(Dlen), Pts(0))
        ComponentLib.OrderClass.PtOrder(Pts, 5)
        Dim Nline As LineShape = Nothing

        le0.Pt1 = Pts(0)
        le0.pt2 = Pts(3)
    End Sub

    ''' <summary>
    ''' Grows a pair's two sides with pieces from lines. A piece that overlaps one side and lies on
    ''' the other side's line is merged into that other side, which becomes the span of the
    ''' outermost points, and the piece is removed from lines. The scan restarts after each merge
    ''' and stops when a full scan finds nothing; the sides are then written back into linecol.
    ''' Example: sides 0-3000 on y 0 and y 200 with a piece 2500-4000 on y 0 make the y 0 side
    ''' 0-4000.
    ''' </summary>
    Private Sub GetOtherLine(ByRef wl As wallLine)
        If lines Is Nothing OrElse lines.Count = 0 Then
            Exit Sub
        End If
        Dim l1 As LineShape = wl.linecol.Item(1)
        Dim l2 As LineShape = wl.linecol.Item(2)
        Dim i As Integer = 1
        Dim isFind As Boolean = False
        Dim allpts(3) As CadLib.PointDouble
        Dim tempLine As LineShape
        While True
            isFind = False
            i = 0
            While i < lines.Count
                tempLine = lines(i)
                If ComponentLib.CADComponentMath.LineProjectionline(l1.Pt1, l1.pt2, tempLine.Pt1, tempLine.pt2, 1.0) = True Then
                    If ComponentLib.CADComponentMath.IsOnTheSameLine(l2.Pt1, l2.pt2, tempLine.Pt1, tempLine.pt2, 1.0, 3) = True Then
                        allpts(0) = l2.Pt1
                        allpts(1) = l2.pt2
                        allpts(2) = tempLine.Pt1
                        allpts(3) = tempLine.pt2
                        ComponentLib.OrderClass.PtOrder(allpts, 5)
                        l2.Pt1 = allpts(0)
                        l2.pt2 = allpts(3)
                        lines.RemoveAt(i)
                        isFind = True
                        Exit While

                    End If
                End If
                If ComponentLib.CADComponentMath.LineProjectionline(l2.Pt1, l2.pt2, tempLine.Pt1, tempLine.pt2, 1.0) = True Then
                    If ComponentLib.CADComponentMath.IsOnTheSameLine(l1.Pt1, l1.pt2, tempLine.Pt1, tempLine.pt2, 1.0, 3) = True Then
                        allpts(0) = l1.Pt1
                        allpts(1) = l1.pt2
                        allpts(2) = tempLine.Pt1
                        allpts(3) = tempLine.pt2
                        ComponentLib.OrderClass.PtOrder(allpts, 5)
                        l1.Pt1 = allpts(0)
                        l1.pt2 = allpts(3)
                        lines.RemoveAt(i)
                        isFind = True
                        Exit While
                    End If
                End If
                i += 1
            End While
            If Not isFind Then
                wl.linecol.Clear()
                wl.linecol.Add(l1)
                wl.linecol.Add(l2)
                Exit Sub
            End If
        End While
    End Sub

    ''' <summary>
    ''' Pairs arcs into arc walls. Two arcs with the same centre, overlapping angle ranges and a
    ''' rounded radius difference matching a width within PrecisionOfWallThick make a WallArc with
    ''' the mean radius and the combined angle range, and both arcs are removed. Arcs left over are
    ''' reported as NonLineErr. Example: radii 2900 and 3100 about one centre give width 200 and
    ''' radius 3000.
    ''' </summary>
    Private Sub GetArcsWall(ByRef wallArccol As Collection)

        If arcs Is Nothing OrElse arcs.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 1
        Dim j As Integer = 1
        Dim tempArc3 As ArcShape
        Dim tempWidth As Integer
        Dim isDo As Boolean = False
        ' i is not advanced after a match because position i now holds the next arc.
        While i <= arcs.Count - 1
            Dim arc1 As ArcShape = arcs.Item(i)
            isDo = False
            j = i + 1
            While j <= arcs.Count
                Dim arc2 As ArcShape = arcs.Item(j)
                If ArcProjectionArc(arc1, arc2, tempArc3) = True Then
                    tempWidth = CInt(Abs(arc1.Radius - arc2.Radius))
                    Dim iW As Integer = widthcol.Count
                    Dim ii As Integer
                    Dim widthTem As WallArc
                    For ii = 1 To iW
                        If Abs(tempWidth - CInt(widthcol.Item(ii))) <= PrecisionOfWallThick Then
                            widthTem = Nothing
                            tempWidth = CInt(widthcol.Item(ii))
                            widthTem.width = tempWidth
                            widthTem.originpt = tempArc3.OriginPt
                            widthTem.radius = tempArc3.Radius
                            widthTem.startAng = tempArc3.StartAngle
                            widthTem.EndAng = tempArc3.EndAngle
                            wallArccol.Add(widthTem)
                            ' j is removed before i because j > i, so i still points at the right
                            ' position.
                            arcs.Remove(j)
                            arcs.Remove(i)
                            isDo = True
                            Exit For
                        End If
                    Next
                End If
                If isDo = True Then
                    Exit While
                End If
                j += 1
            End While
            If isDo Then
            Else
                i += 1
            End If
        End While


        For Each probj As ArcShape In arcs
            Dim treeArc As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(probj.OriginPt, probj.Radius, probj.StartAngle, probj.EndAngle)
            Dim result As InspectClass = New InspectClass
            result.NoUseObj = treeArc
            result.ErrList.Add(IssueEnum.NonLineErr)
            mReFailList.Add(result)
        Next

    End Sub

    ''' <summary>
    ''' Returns the number of walls this instance has created through DrawWall and DrawArcWall.
    ''' </summary>
    Public Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    ''' <summary>
    ''' Requires identical centres, then compares only the angle ranges, passing arc0's centre and
    ''' radius for both arcs to IsArcAtArc. The result has the mean radius and the angles from
    ''' GetMaxARC.
    ''' </summary>
    Private Function ArcProjectionArc(arc0 As ArcShape, arc1 As ArcShape, ByRef arc2 As ArcShape) As Boolean
        If ComponentMath.IsSamePoint(arc0.OriginPt, arc1.OriginPt) = False Then
            Return False
        End If
        If ComponentMath.IsArcAtArc(arc0.OriginPt, arc0.Radius, arc0.StartAngle, arc0.EndAngle, arc0.OriginPt, arc0.Radius, arc1.StartAngle, arc1.EndAngle) = False Then
            Return False
        End If
        arc2 = Nothing
        arc2.OriginPt = arc0.OriginPt
        arc2.Radius = (arc0.Radius + arc1.Radius) / 2
        GetMaxARC(arc0.StartAngle, arc0.EndAngle, arc1.StartAngle, arc1.EndAngle, arc2.StartAngle, arc2.EndAngle)
        Return True
    End Function

    ''' <summary>
    ''' Combines two angle ranges in degrees, each running counter-clockwise from start to end. The
    ''' start chosen is the one lying farther back from endAng0, and the end is the one lying
    ''' farther on from that start, so overlapping ranges give their union. Spans are reduced Mod
    ''' 360 and raised by 360 when negative, because VB's Mod keeps the sign of the dividend.
    ''' Example: 30-120 and 10-100 give 10-120; 300-30 and 320-60 give 300 and 60.
    ''' </summary>
    Private Sub GetMaxARC(startAng0 As Double, endAng0 As Double, startAng1 As Double, endAng1 As Double, ByRef MaxStart As Double, ByRef MaxEnd As Double)

        Dim angLen As Double = endAng0 - startAng0
        '先获得起点的最大,小弧的起点为最大起点
        Dim angLen1 As Double = endAng0 - startAng1
        angLen = angLen Mod 360
        angLen1 = angLen1 Mod 360
        If angLen < 0 Then
            angLen += 360
        End If
        If angLen1 < 0 Then
            angLen1 += 360
        End If
        If angLen < angLen1 Then
            MaxStart = startAng1
        Else
            MaxStart = startAng0
        End If
        angLen = endAng0 - MaxStart
        angLen1 = endAng1 - MaxStart
        angLen = angLen Mod 360
        angLen1 = angLen1 Mod 360
        If angLen < 0 Then
            angLen += 360
        End If
        If angLen1 < 0 Then
            angLen1 += 360
        End If
        If angLen < angLen1 Then
            MaxEnd = endAng1
        Else
            MaxEnd = endAng0
        End If

        ' An end below the start is raised by 360 so the range always increases; for example, 300
        ' and 60 become 300-420.
        If MaxEnd < MaxStart Then
            MaxEnd = MaxEnd + 360
        End If

    End Sub

End Class
