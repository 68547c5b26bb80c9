' Builds Revit elements and geometry: text note types and text notes, element types duplicated
' under free names, families reloaded from .rfa files stored beside the assembly, extruded solids
' made from elements, circles, curves and curve arrays, and structural columns between levels. The
' type helpers key existing types by name in a VB Collection, try numbered names until one is
' unused, and then call Duplicate on a seed type. The solid builders assemble a CurveLoop,
' sometimes repair it with CheckCurveloop, and extrude it along a direction for a height.
' CheckTypeCount and reLoadFamily open their own transactions, so they must run with no
' transaction open. The other methods that Duplicate, Delete or place elements need the caller to
' have a transaction running.
Imports System.Reflection
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Structure
Imports RevitLibIxreVik
Imports FuncIxreVik
Imports GraphicsMathLib
Imports Graphics2DLib
Imports RevitGeometryLib
Imports CadLib

Partial Public Class GeometryClass
    ''创建文字类型

    Public Shared Function NewTextNoteType(ByVal doc As Document, ByVal typeName As String, Optional ByVal textColor As Integer = -1, Optional ByVal isItalic As Integer = 0, Optional bAddSuffix As Boolean = True, Optional ByVal size As Double = 0.004938) As TextNoteType
        ' Existing text types are keyed by name. When names repeat, only the first one collected
        ' is kept, because Contains is checked before Add.
        Dim typeColl As Collection = New Collection()
        Dim collector As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(GetType(TextNoteType))

        For Each txtype As TextNoteType In collector.ToElements()

            If Not typeColl.Contains(txtype.Name) Then
                typeColl.Add(txtype, txtype.Name)
            End If
        Next

        Dim entity As ExtensibleStorage.Entity = Nothing

        Dim txtType As TextNoteType = Nothing
        If bAddSuffix Then
            ' With no seed passed, ElementTypeDuplicate copies typeColl(1) under the first free
            ' name of the form typeName plus a counter starting at 1. For example, it tries
            ' "Note1", then "Note2", and so on.
            ElementTypeDuplicate(typeColl, Nothing, txtType, typeName, 1, "")
        Else

            ' When no suffix is wanted and the name already exists, the existing type is returned
            ' as it is. The font, size and colour settings below are then not applied to it.
            If typeColl.Contains(typeName) Then
                txtType = typeColl(typeName)
                Return txtType
            End If
            Dim tempTxtType As TextNoteType

            ' The type named 明细表默认 is preferred as the seed. Otherwise the first collected type is
            ' used. This requires the document to hold at least one TextNoteType.
            If typeColl.Contains("明细表默认") Then
                tempTxtType = typeColl("明细表默认")
            Else
                tempTxtType = typeColl(1)
            End If
            txtType = tempTxtType.Duplicate(typeName)
        End If

        ' txtType can still be Nothing here if ElementTypeDuplicate's Duplicate threw and only
        ' showed its dialog. In that case no parameters are set.
        If Not txtType Is Nothing Then
            txtType.Parameter(BuiltInParameter.TEXT_SIZE).[Set](size)
            txtType.Parameter(BuiltInParameter.TEXT_FONT).[Set]("宋体")
            txtType.Parameter(BuiltInParameter.TEXT_WIDTH_SCALAR).[Set](1)
            ' A textColor of -1 means keep the seed's colour. Any other value is written directly
            ' into LINE_COLOR as an integer.
            If textColor <> -1 Then
                txtType.Parameter(BuiltInParameter.LINE_COLOR).[Set](textColor)
            End If
            txtType.Parameter(BuiltInParameter.TEXT_STYLE_ITALIC).[Set](isItalic)
            txtType.Parameter(BuiltInParameter.LEADER_OFFSET_SHEET).[Set](0)
        End If

        ' If RevitDBOClass finds a property entity on the type, its property is cleared, so the
        ' returned type carries none.
        entity = RevitDBOClass.GetPropertyEntity(txtType)

        If entity IsNot Nothing Then
            RevitDBOClass.ClearProperty(txtType)
        End If
        Return txtType
    End Function


    ''' <summary>
    ''' 新建类型
    ''' </summary>
    ''' <param name="typeColl"></param>
    ''' <param name="duplicateType">复制的类型</param>
    ''' <param name="newType"></param>
    ''' <param name="name"></param>
    ''' <param name="num"></param>
    ''' <param name="dimension"></param>
    Public Shared Sub ElementTypeDuplicate(ByVal typeColl As Collection, ByVal duplicateType As ElementType, ByRef newType As ElementType, ByVal name As String, Optional ByVal num As Integer = 0, Optional ByVal dimension As String = "")
        ' With num = 0, the first candidate is the bare name. Otherwise name, num and dimension
        ' are concatenated. For example, "Beam", 2, "x300" gives "Beam2x300".
        Dim typeName As String = name
        If Not num = 0 Then
            typeName = name & num & dimension
        End If

        Dim dupType As ElementType = typeColl(1)
        Dim tag As Boolean = True

        ' A taken name triggers recursion with num + 1. The innermost call performs the Duplicate
        ' and writes newType through the ByRef chain. tag stays False, so outer calls do not
        ' duplicate again.
        If typeColl.Contains(typeName) Then
            tag = False
            num = num + 1
            ElementTypeDuplicate(typeColl, duplicateType, newType, name, num, dimension)
        End If

        If tag Then
            ' With no seed given, the first type in the collection is copied.
            If duplicateType Is Nothing Then
                duplicateType = dupType
            End If
            ' A failed Duplicate only shows a dialog. In that case newType keeps whatever value it
            ' had before the call.
            Try
                newType = duplicateType.Duplicate(typeName)
            Catch ex As Exception
                TaskDialog.Show("提示", "类型创建失败，有重名！")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 新建类型
    ''' </summary>
    ''' <param name="typeColl"></param>
    ''' <param name="duplicateType"></param>
    ''' <param name="newType"></param>
    ''' <param name="name"></param>
    ''' <param name="num"></param>
    ''' <param name="dimension"></param>
    Public Shared Sub ElementTypeCopy(ByVal typeColl As Collection, ByVal duplicateType As ElementType, ByRef newType As ElementType, ByVal name As String, Optional ByVal num As Integer = 0, Optional ByVal dimension As String = "")
        ' Same probing as ElementTypeDuplicate, but the candidates are name, name-1, name-2 and so
        ' on when starting from num = 0. The dimension argument is passed along but never forms
        ' part of the name.
        Dim typeName As String = name
        If Not num = 0 Then
            typeName = name & "-" & num
        End If

        Dim dupType As ElementType = typeColl(1)
        Dim tag As Boolean = True

        ' typeColl is never updated with new types, so the probing only avoids names that were
        ' present when the collection was built.
        If typeColl.Contains(typeName) Then
            tag = False
            num = num + 1
            ElementTypeCopy(typeColl, duplicateType, newType, name, num, dimension)
        End If

        If tag Then
            If duplicateType Is Nothing Then
                duplicateType = dupType
            End If
            Try
                newType = duplicateType.Duplicate(typeName)
            Catch ex As Exception
                TaskDialog.Show("提示", "类型创建失败，有重名！")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 新建类型,若类型已经存在完全一样，则返回已有的类型
    ''' </summary>
    Public Shared Function ElementTypeDuplicate(ByVal doc As Document, ByVal type As ElementType, ByVal newName As String, Optional ByVal bShowTask As Boolean = True) As ElementType
        Dim bCover As TaskDialogResult = TaskDialogResult.No
        ' Only types of the same .NET class and the same category as the seed are checked for a
        ' clashing name.
        For Each item As Element In New FilteredElementCollector(doc).OfClass(type.[GetType]()).OfCategoryId(type.Category.Id).ToElements()
            '相同的类型名
            If newName = item.Name Then
                ' When prompting, "No" returns the existing type. "Yes" deletes it, and the loop
                ' then falls through to Duplicate under the freed name. Without prompting, the
                ' existing type is always returned.
                If bShowTask Then
                    bCover = TaskDialog.Show("提示", "类型已存在！ 是否覆盖。", TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No)
                    If bCover = TaskDialogResult.No Then
                        Return item
                    End If
                    If bCover = TaskDialogResult.Yes Then
                        doc.Delete(item.Id)
                    End If
                Else
                    Return item
                End If
            End If
        Next
        Dim duptype As ElementType = type.Duplicate(newName)
        Return duptype
    End Function


    ''检查族数量
    Public Shared Sub CheckTypeCount(ByVal doc As Document, ByVal typeName As String)
        ' GetFamily runs inside its own short transaction that is committed before the reload
        ' decision.
        Dim tran2 As New Transaction(doc, "CREAC")
        tran2.Start()
        Dim family As Family = GetFamily(doc, typeName)
        tran2.Commit()
        ' A family that is missing, or that has no symbols, is reloaded from disk.
        If family Is Nothing Then
            reLoadFamily(doc, typeName, family)
        Else
            Dim fms = RevitVersionClass.GetFamilySymbols(family)
            '若没有族类型，需重新载入族
            If fms.Count() = 0 Then
                reLoadFamily(doc, typeName, family)
            End If
        End If
    End Sub

    Public Shared Sub reLoadFamily(ByVal doc As Document, ByVal typeName As String, ByVal family As Family)

        ' The file path is the assembly folder, then RFA, then the Revit version number, then
        ' typeName.rfa. Each Revit version therefore needs its own copy of the family file.
        Dim strPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + "\RFA\" & doc.Application.VersionNumber & "\" & typeName & ".rfa"

        ' Dir returns an empty string when the file does not exist. In that case the user is told,
        ' and the document is left untouched.
        If Dir(strPath) = "" Then
            MsgBox("缺少" & typeName & ".rfa 文件", , "提示：")
        Else
            Dim tran2 As New Transaction(doc, "LoadFamily")
            tran2.Start()
            ' The old family is deleted before loading so that LoadFamily brings in a fresh
            ' definition. The family argument is ByVal, so the loaded family is not handed back to
            ' the caller.
            If family IsNot Nothing Then
                doc.Delete(family.Id)
            End If
            doc.LoadFamily(strPath, family)
            tran2.Commit()
        End If
    End Sub

    Public Shared Function NewTextNote(ByVal doc As Document, ByVal view As View, ByVal textT As TextNoteType, ByVal origin As XYZ, ByVal angle As Double, ByVal length As Double, ByVal textAlign As TextAlignFlags, ByVal strText As String) As TextNote
        Dim basex As XYZ = XYZ.BasisX
        Dim basey As XYZ = XYZ.BasisY
        ' The text's direction and up vectors are the world X and Y axes passed through
        ' MeMatrix.MatrixRotationOnZ with the given angle.
        basex = MeMatrix.MatrixRotationOnZ(basex, angle)
        basey = MeMatrix.MatrixRotationOnZ(basey, angle)
        Dim note As TextNote = Nothing
        ' Any creation failure is swallowed, and Nothing is returned. Callers must therefore check
        ' the result.
        Try
            note = RevitVersionClass.NewTextNote(doc, view, textT, origin, basex, basey, length, textAlign, strText)
        Catch ex As Exception

        End Try

        Return note
    End Function

    Public Shared Function NewTextNote(ByVal doc As Document, ByVal view As View, ByVal textT As TextNoteType, ByVal origin As XYZ, ByVal base As XYZ, ByVal up As XYZ, ByVal length As Double, ByVal textAlign As TextAlignFlags, ByVal strText As String) As TextNote
        Dim note As TextNote = Nothing
        ' This overload takes ready-made direction and up vectors. As in the other overload,
        ' errors turn into a Nothing result.
        Try

            note = RevitVersionClass.NewTextNote(doc, view, textT, origin, base, up, length, textAlign, strText)

        Catch ex As Exception

        End Try

        Return note
    End Function

    Public Shared Function CreateSolidFormElem(ByVal doc As Document, ByVal elem As Element, ByRef h As Double, ByVal UpOrDown As Integer, ByVal dir As XYZ) As Solid
        ' UpOrDown is passed on to GetPmEdgeArrFromInstance to choose which edge set of the
        ' element forms the profile. The edges become one CurveLoop that is extruded by h along
        ' dir.
        Dim edgeArr As EdgeArray = GetPmEdgeArrFromInstance(doc, doc.Application, elem, UpOrDown)
        Dim curveArr As CurveArray = EdgeArrToCurveArrEx(edgeArr)
        Dim curveLoop As CurveLoop = New CurveLoop()

        For Each curve As Curve In curveArr
            curveLoop.Append(curve)
        Next
        ' CheckCurveloop replaces any curve whose end does not exactly meet the next curve's
        ' start. This closes small gaps before CreateExtrusionGeometry requires a closed loop.
        CheckCurveloop(curveLoop)
        Dim curveLoops As List(Of CurveLoop) = New List(Of CurveLoop)()
        curveLoops.Add(curveLoop)
        Dim solidNew As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, dir, h)
        Return solidNew
    End Function

    Public Shared Function CreateSolidFormPt(ByVal doc As Document, ByVal InPT As XYZ, ByVal r As Double, ByVal h As Double, ByVal dir As XYZ) As Solid
        Dim curveArr As CurveArray = New CurveArray()
        ' A full circle is built from two half arcs, 0 to π and π to 2π, in the XY plane. For
        ' example, r = 1 at the origin gives arcs from (1,0) to (-1,0) and back, a closed loop
        ' that can be extruded.
        Dim newCurve1 As Curve = Arc.Create(InPT, r, 0, Math.PI, XYZ.BasisX, XYZ.BasisY)
        Dim newCurve2 As Curve = Arc.Create(InPT, r, Math.PI, Math.PI * 2, XYZ.BasisX, XYZ.BasisY)
        curveArr.Append(newCurve1)
        curveArr.Append(newCurve2)
        Dim curveLoop As CurveLoop = New CurveLoop()

        For Each curve As Curve In curveArr
            curveLoop.Append(curve)
        Next

        Dim curveLoops As List(Of CurveLoop) = New List(Of CurveLoop)()
        curveLoops.Add(curveLoop)
        Dim solidnew As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, dir, h)
        Return solidnew
    End Function

    Public Shared Function CreateSolidFormCurve(ByVal doc As Document, ByVal InCurve As Curve, ByVal k As Double, ByVal h As Double, ByVal dir As XYZ) As Solid
        Dim curveArr As CurveArray = New CurveArray()
        ' normalDir is the chord direction turned by π/2 through MeMatrix and then normalized. It
        ' is used to offset the curve by k/2 on both sides.
        Dim normalDir As XYZ = InCurve.GetEndPoint(1) - InCurve.GetEndPoint(0)
        normalDir = MeMatrix.MatrixRotationOnZ(normalDir, Math.PI / 2)
        normalDir = normalDir.Normalize()

        If TypeOf InCurve Is Line Then
            ' For a line from (0,0) to (10,0), with k = 2 and normal (0,1), the sides run
            ' (0,1)→(10,1) and (10,-1)→(0,-1). The ends (10,1)→(10,-1) and (0,-1)→(0,1) close the
            ' rectangle.
            Dim pMove As XYZ = normalDir * (k / 2)
            Dim newC1 As Curve = CreateLine(InCurve.GetEndPoint(0) + pMove, InCurve.GetEndPoint(1) + pMove)
            Dim newC2 As Curve = CreateLine(InCurve.GetEndPoint(1) - pMove, InCurve.GetEndPoint(0) - pMove)
            Dim newC3 As Curve = CreateLine(newC1.GetEndPoint(1), newC2.GetEndPoint(0))
            Dim newC4 As Curve = CreateLine(newC2.GetEndPoint(1), newC1.GetEndPoint(0))
            ' The curves are appended in the order C1, C3, C2, C4 so that each one starts where
            ' the previous one ends. CreateLine returns Nothing for near-zero lengths, which is
            ' why each curve is checked before it is added.
            If newC1 IsNot Nothing Then
                curveArr.Append(newC1)
            End If
            If newC3 IsNot Nothing Then
                curveArr.Append(newC3)
            End If
            If newC2 IsNot Nothing Then
                curveArr.Append(newC2)
            End If
            If newC4 IsNot Nothing Then
                curveArr.Append(newC4)
            End If
        ElseIf TypeOf InCurve Is Arc Then
            Dim InC As Arc = InCurve
            ' The inner arc keeps the source's parameter range at radius R - k/2, so k must be
            ' smaller than 2R.
            Dim newC1 As Curve = Arc.Create(InC.Center, InC.Radius - k / 2, InC.GetEndParameter(0), InC.GetEndParameter(1), InC.XDirection, InC.YDirection)
            ' Negating XDirection and mapping each parameter s to π - s puts the outer arc at the
            ' same angles but traversed backwards. For example, with R = 5, a span of 0 to 90° and
            ' k = 2, the outer arc runs from (0,6) to (6,0), while the inner arc runs from (4,0)
            ' to (0,4).
            Dim newC2 As Curve = Arc.Create(InC.Center, InC.Radius + k / 2, Math.PI - InC.GetEndParameter(1), Math.PI - InC.GetEndParameter(0), -InC.XDirection, InC.YDirection)
            Dim newC3 As Curve = CreateLine(newC1.GetEndPoint(1), newC2.GetEndPoint(0))
            Dim newC4 As Curve = CreateLine(newC2.GetEndPoint(1), newC1.GetEndPoint(0))
            If newC1 IsNot Nothing Then
                curveArr.Append(newC1)
            End If
            If newC3 IsNot Nothing Then
                curveArr.Append(newC3)
            End If
            If newC2 IsNot Nothing Then
                curveArr.Append(newC2)
            End If
            If newC4 IsNot Nothing Then
                curveArr.Append(newC4)
            End If
        Else
            ' Only lines and arcs are supported. Any other curve type yields Nothing.
            Return Nothing
        End If

        Dim curveLoop As CurveLoop = New CurveLoop()

        For Each curve As Curve In curveArr
            curveLoop.Append(curve)
        Next

        Dim curveLoops As List(Of CurveLoop) = New List(Of CurveLoop)()
        curveLoops.Add(curveLoop)
        Dim solidnew As Solid = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, dir, h)
        Return solidnew
    End Function

    Public Shared Function CreateSolidFormCurveArr(ByVal doc As Document, ByVal InCurveArr As CurveArray, ByVal h As Double, ByVal dir As XYZ) As Solid
        Dim curveLoop As CurveLoop = New CurveLoop()
        ' The array is converted through EdgeArrToCurveArrEx before its curves are appended.
        Dim newCurveArr = EdgeArrToCurveArrEx(InCurveArr)

        ' If Append throws partway through, the loop keeps the curves added so far. CheckCurveloop
        ' then works on that partial loop.
        Try

            For Each curve As Curve In newCurveArr
                curveLoop.Append(curve)
            Next

        Catch ex As Exception

        End Try

        CheckCurveloop(curveLoop)
        Dim curveLoops As List(Of CurveLoop) = New List(Of CurveLoop)()
        curveLoops.Add(curveLoop)
        Dim solidnew As Solid

        ' A failed extrusion returns Nothing instead of throwing.
        Try
            solidnew = GeometryCreationUtilities.CreateExtrusionGeometry(curveLoops, dir, h)
        Catch ex As Exception
            Return Nothing
        End Try


        Return solidnew
    End Function

    ''' <summary>
    ''' Each curve's end is compared with the next curve's start, wrapping from the last curve back
    ''' to the first. Only X and Y are compared, and they must be exactly equal, so Z is ignored and
    ''' any tiny difference triggers a rebuild. The rebuilt loop replaces the caller's loop through
    ''' ByRef.
    ''' </summary>
    Public Shared Sub CheckCurveloop(ByRef cl As CurveLoop)
        Dim newc As CurveLoop = New CurveLoop()

        For i As Integer = 0 To cl.Count() - 1
            Dim c0 As Curve = cl(i)
            Dim c1 As Curve = Nothing

            If i = cl.Count() - 1 Then
                c1 = cl(0)
            Else
                c1 = cl(i + 1)
            End If

            Dim pt0 As XYZ = c0.GetEndPoint(1)
            Dim pt1 As XYZ = c1.GetEndPoint(0)

            If Not pt0.X = pt1.X OrElse Not pt0.Y = pt1.Y Then

                ' A mismatched curve is rebuilt from its own start to the next curve's original
                ' start. An arc keeps its parameter midpoint as the point it passes through. For
                ' example, a line from (0,0) to (1,0) followed by a curve starting at (1,0.001)
                ' becomes a line from (0,0) to (1,0.001).
                If c0.IsCyclic Then
                    Dim newArc As Arc = Arc.Create(c0.GetEndPoint(0), pt1, c0.Evaluate(0.5, True))
                    newc.Append(newArc)
                Else
                    Dim newLine As Line = Line.CreateBound(c0.GetEndPoint(0), pt1)
                    newc.Append(newLine)
                End If
            Else
                newc.Append(c0)
            End If
        Next

        cl = newc
    End Sub

    Public Shared Sub CheckCurveArray(ByRef cl As CurveArray)
        Dim newc As CurveArray = New CurveArray()
        ' lastFlag marks that the previous curve's end did not meet this curve's start. This curve
        ' is then reversed before it is stored.
        Dim lastFlag = False

        For i As Integer = 0 To cl.Size - 1
            Dim c0 As Curve = cl(i)
            Dim c1 As Curve = Nothing

            If lastFlag Then

                '如果是圆弧
                If c0.IsCyclic Then
                    ' The reversal swaps the end points. For an arc, its parameter midpoint is
                    ' kept so it still follows the same path.
                    Dim newArc As Arc = Arc.Create(c0.GetEndPoint(1), c0.GetEndPoint(0), c0.Evaluate(0.5, True))
                    c0 = newArc
                Else
                    Dim newLine As Line = Line.CreateBound(c0.GetEndPoint(1), c0.GetEndPoint(0))
                    c0 = newLine
                End If

                lastFlag = False
            End If

            ' The last curve is compared with the original first curve, even when that first curve
            ' will not be changed.
            If i = cl.Size - 1 Then
                c1 = cl(0)
            Else
                c1 = cl(i + 1)
            End If

            Dim pt0 As XYZ = c0.GetEndPoint(1)
            Dim pt1 As XYZ = c1.GetEndPoint(0)

            ' Both branches append c0 unchanged. A gap only sets the flag that reverses the
            ' following curve.
            If Not pt0.X = pt1.X OrElse Not pt0.Y = pt1.Y Then
                lastFlag = True
                newc.Append(c0)
            Else
                newc.Append(c0)
            End If
        Next

        cl = newc
    End Sub

    Public Shared Function CreateLine(ByVal pt0 As XYZ, ByVal pt1 As XYZ) As Line
        ' Segments shorter than GeometryMath.Precision2 give Nothing instead of calling
        ' Line.CreateBound, so callers must handle a Nothing result.
        If pt0.DistanceTo(pt1) < GeometryMath.Precision2 Then
            Return Nothing
        End If

        Return Line.CreateBound(pt0, pt1)
    End Function

    Public Shared Function CreateArc(ByVal center As XYZ, ByVal Radius As Double, ByVal pt0 As XYZ, ByVal pt1 As XYZ, Optional ByVal type As Integer = 1) As Arc
        ' The arc passes through the chord midpoint pushed out to Radius from center. type 1 keeps
        ' the midpoint's side, and -1 takes the opposite side. For example, with center at the
        ' origin, R = 1, pt0 = (1,0) and pt1 = (0,1), type 1 passes through (0.707,0.707), giving
        ' the quarter arc, while type -1 passes through (-0.707,-0.707), giving the three-quarter
        ' arc.
        Dim ptmid = (pt0 + pt1) / 2
        Dim normalDir As XYZ = (ptmid - center).Normalize() * type
        ptmid = center + normalDir * Radius

        Try
            Return Arc.Create(pt0, pt1, ptmid)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function CreateArc(ByVal center As XYZ, ByVal pt0 As XYZ, ByVal pt1 As XYZ) As Arc
        Dim newArc As Arc = Nothing
        Try
            ' The center argument is passed to Arc.Create as the point the arc passes through, not
            ' as the arc's centre. Any failure returns Nothing.
            newArc = Arc.Create(pt0, pt1, center)
        Catch ex As Exception
            Return Nothing
        End Try
        Return newArc
    End Function


    Public Shared Function NewColumn(ByVal doc As Document, ByVal columnType As FamilySymbol, ByVal origin As XYZ, ByVal angle As Double, ByVal level1 As Level, ByVal level2 As Level, Optional ByVal offset1 As Double = 0, Optional ByVal offset2 As Double = 0, Optional ByVal bInspectIntersect As Boolean = False) As ElementId
        If level1 Is Nothing Then
            Return Nothing
        End If

        If columnType Is Nothing Then
            Return Nothing
        End If

        Dim nDoc As Autodesk.Revit.Creation.Document = doc.Create
        Dim instance As FamilyInstance = Nothing

        If columnType IsNot Nothing Then
            ' A family symbol must be activated before an instance of it is placed.
            If columnType.IsActive = False Then
                columnType.Activate()
            End If

            instance = nDoc.NewFamilyInstance(origin, columnType, level1, StructuralType.Column)
        End If

        If instance Is Nothing Then
            Return Nothing
        End If

        Dim offset As Double = 0

        ' With no top level, or with the top level the same as the base level, the top is measured
        ' from the base level. Otherwise offset is the column height between the two offset
        ' levels.
        If level2 Is Nothing OrElse level1.Id.IntegerValue = level2.Id.IntegerValue Then
            offset = offset2
            level2 = level1
        Else
            offset = level2.Elevation + offset2 - (level1.Elevation + offset1)
        End If

        Dim LevelP As Parameter = instance.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM)
        Dim LevelP2 As Parameter = instance.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM)
        Dim up As Parameter = instance.Parameter(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM)
        Dim downP As Parameter = instance.Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM)
        If LevelP IsNot Nothing Then
            LevelP.[Set](level1.Id)
        End If

        If up IsNot Nothing Then
            up.[Set](offset1)
        End If

        ' On a single level, the top offset is offset2 + offset1. For example, base offset 1 and
        ' offset2 3 give a top offset of 4 above the level. With two levels, the top offset is
        ' simply offset2 from level2.
        If level1.Id.ToString() = level2.Id.ToString() Then
            If downP IsNot Nothing Then
                downP.[Set](offset + offset1)
            End If
        Else
            If downP IsNot Nothing Then
                downP.[Set](offset2)
            End If
        End If

        If LevelP2 IsNot Nothing Then
            LevelP2.[Set](level2.Id)
        End If

        ' A nonzero angle rotates the column about a vertical axis through the origin's XY
        ' position. The axis runs from z = 0 to z = 10 so that CreateLine gets a segment long
        ' enough to be valid.
        If Not angle.Equals(0) Then
            Dim pt2 As XYZ = New XYZ(origin.X, origin.Y, 0)
            Dim pt3 As XYZ = New XYZ(origin.X, origin.Y, 10)
            Dim axisLine As Line = CreateLine(pt2, pt3)
            ElementTransformUtils.RotateElement(doc, instance.Id, axisLine, angle)
        End If

        ' When the check is requested, the new column is deleted and Nothing is returned if
        ' RevitClass.GetElementByInteserct reports any structural column touching it.
        If bInspectIntersect Then
            Dim clashColl As IList(Of Element) = Nothing
            RevitClass.GetElementByInteserct(doc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralColumns, instance, clashColl)

            If clashColl IsNot Nothing AndAlso clashColl.Count > 0 Then
                doc.Delete(instance.Id)
                Return Nothing
            End If
        End If
        Return instance.Id
    End Function

End Class
