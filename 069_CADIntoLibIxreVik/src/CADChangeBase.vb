' Abstract base that collects drawing elements from named layer groups, hands each one to a
' subclass hook, and then lets the subclass run its own conversion step. Each layer name in ZFCol,
' ZLCol or GJCol is looked up in AllLayerCol, and each stored item is turned into a graphics
' object by GetGraphyByGJElem. That object is routed to AnalyseZF, AnalyseZL or AnalyseGJ. The
' public entry points call InitClassDate, then an analysis pass, then Changle or PickPointChange.
' Init must be called before any entry point. Shared regexes and helpers classify label text and
' match family symbol names.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports RebarChange
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions

Public MustInherit Class CADChangeBase
    Protected GJTypeDic As Dictionary(Of String, String) = Nothing

    ''' <summary>
    ''' Unanchored match of digits, one listed letter, then digits, so "2C12" and "X2C12Y" both
    ''' match.
    ''' </summary>
    Public Shared regularVGJ As Regex = New Regex("\d{1,}(A|B|C|E|U|M|K|T|R)\d{1,}")
    ''' <summary>
    ''' One listed letter, digits, "@" and digits, with an optional "/digits" part, as in "C8@100"
    ''' or "C8@100/200".
    ''' </summary>
    Public Shared regularHGJ As Regex = New Regex("(A|B|C|E|U|M|K|T|R)\d{1,}(@\d*/(\d)*|@\d*)")
    Public Shared regularSize As New Regex("\d+(x|X|×)\d+") '判断尺寸的表达式
    ''' <summary>
    ''' G or N, an optional whitespace character, then the same shape as regularVGJ, as in "G4C12"
    ''' or "N 2C14".
    ''' </summary>
    Public Shared regularYaoJin As New Regex("(G|N)\s?\d{1,}(A|B|C|E|U|M|K|T|R)\d{1,}")

    Protected mConponentSucNum As Integer
    Public wcValue As Double = 0.0

    Protected ZFCol As Collection 'DetailLine
    Protected ZLCol As Collection 'DetailLine
    Protected GJCol As Collection 'DetailLine
    Protected AllLayerCol As Collection

    Protected form As Windows.Forms.Form

    Public pickBoxMbr As MBRDoubleVar

    Protected MustOverride Sub Changle()

    ''' <summary>
    ''' This overload also stores the form and clears any pick box left by an earlier run. The
    ''' four-collection overload leaves both untouched.
    ''' </summary>
    Public Sub Init(ZFCol As Collection, ZLCol As Collection, GJCol As Collection, AllLayerCol As Collection, form As Windows.Forms.Form)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.GJCol = GJCol
        Me.AllLayerCol = AllLayerCol
        Me.form = form
        pickBoxMbr = Nothing
    End Sub

    Public Sub Init(ZFCol As Collection, ZLCol As Collection, GJCol As Collection, AllLayerCol As Collection)
        Me.ZFCol = ZFCol
        Me.ZLCol = ZLCol
        Me.GJCol = GJCol
        Me.AllLayerCol = AllLayerCol
    End Sub

    ''' <summary>
    ''' The order matters: the dictionary is built first, the hooks fill subclass state, and Changle
    ''' then consumes it.
    ''' </summary>
    Public Function ChangleZD() As Integer
        InitClassDate()
        AnalyseZD()
        Changle()

        Return GetComponentNum()
    End Function

    Public Function PickBoxChange(pickBox As PickedBox) As Integer
        InitClassDate()
        AnalysePickBox(pickBox)
        Changle()
        Return GetComponentNum()
    End Function

    ''' <summary>
    ''' Unlike PickBoxChange, every element on the listed layers is analysed, not only those near
    ''' the point. Then PickPointChange is used in place of Changle, and its result is returned
    ''' directly.
    ''' </summary>
    Public Function PointChange(pickBox As XYZ) As Integer
        InitClassDate()
        AnalyseZD()
        Return PickPointChange(pickBox)
    End Function

    Protected MustOverride Function PickPointChange(pickPoint As XYZ) As Integer

    ''' <summary>
    ''' A new dictionary is built on each run because Dictionary.Add throws on a key that is already
    ''' present. Reusing the old one would fail on the second call.
    ''' </summary>
    Public Sub InitClassDate()
        GJTypeDic = New Dictionary(Of String, String)

        GJTypeDic.Add("%%130", "A")
        GJTypeDic.Add("%%131", "B")
        GJTypeDic.Add("%%132", "C")
        GJTypeDic.Add("%%133", "E")
    End Sub

    ''' <summary>
    ''' AllLayerCol must be non-null whenever any of the three name lists is set. Collections are
    ''' 1-based, hence the loops from 1 to Count. Layer names that are missing, or whose entry is
    ''' Nothing or empty, are skipped silently.
    ''' </summary>
    Public Sub AnalyseZD()
        If ZFCol IsNot Nothing Then
            For i As Integer = 1 To ZFCol.Count
                Dim key As String = ZFCol(i)
                If AllLayerCol.Contains(key) Then
                    Dim tmpColT As Collection = AllLayerCol(key)
                    If tmpColT Is Nothing Then Continue For
                    If tmpColT.Count = 0 Then Continue For
                    For j As Integer = 1 To tmpColT.Count
                        Dim element As Object = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(tmpColT(j))
                        If element Is Nothing Then Continue For
                        AnalyseZF(element)
                    Next
                End If
            Next
        End If

        If ZLCol IsNot Nothing Then
            For i As Integer = 1 To ZLCol.Count
                Dim key As String = ZLCol(i)
                If AllLayerCol.Contains(key) Then
                    Dim tmpColT As Collection = AllLayerCol(key)
                    If tmpColT Is Nothing Then Continue For
                    If tmpColT.Count = 0 Then Continue For
                    For j As Integer = 1 To tmpColT.Count
                        Dim element As Object = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(tmpColT(j))
                        If element Is Nothing Then Continue For
                        AnalyseZL(element)
                    Next
                End If
            Next
        End If

        If GJCol IsNot Nothing Then
            For i As Integer = 1 To GJCol.Count
                Dim key As String = GJCol(i)
                If AllLayerCol.Contains(key) Then
                    Dim tmpColT As Collection = AllLayerCol(key)
                    If tmpColT Is Nothing Then Continue For
                    If tmpColT.Count = 0 Then Continue For
                    For j As Integer = 1 To tmpColT.Count
                        Dim element As Object = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(tmpColT(j))
                        If element Is Nothing Then Continue For
                        AnalyseGJ(element)
                    Next
                End If
            Next
        End If
    End Sub

    Protected MustOverride Sub AnalyseZF(obj As Object)

    Protected MustOverride Sub AnalyseZL(obj As Object)

    Protected MustOverride Sub AnalyseGJ(obj As Object)

    ''' <summary>
    ''' The picked box is turned into a diagonal line from Min to Max. The DblMbr of that line is
    ''' used as the selection region and is stored in the field so subclass code can read it.
    ''' </summary>
    Protected Sub AnalysePickBox(pickBox As PickedBox)
        Dim boxLine As Line = Line.CreateBound(pickBox.Min, pickBox.Max)
        Dim linemModel As GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(boxLine)
        Dim pickBoxMbr As MBRDoubleVar = linemModel.DblMbr
        Me.pickBoxMbr = pickBoxMbr

        If ZFCol IsNot Nothing Then
        For i As Integer = 1 To ZFCol.Count
            Dim key As String = ZFCol(i)
            If AllLayerCol.Contains(key) Then
                Dim tmpColT As Collection = AllLayerCol(key)
                If tmpColT Is Nothing Then Continue For
                If tmpColT.Count = 0 Then Continue For
                For j As Integer = 1 To tmpColT.Count
                    Dim element As GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(tmpColT(j))
                    If element Is Nothing Then Continue For
                    ' Only elements whose DblMbr passes IsMbrOver against the pick region reach
                    ' the hook. Elements wholly outside the region are ignored.
                    If GraphicsMathLib.OverlayClass.IsMbrOver(pickBoxMbr, element.DblMbr) Then
                        AnalyseZF(element)
                    End If
                Next
            End If
        Next
        End If

        If ZLCol IsNot Nothing Then
        For i As Integer = 1 To ZLCol.Count
            Dim key As String = ZLCol(i)
            If AllLayerCol.Contains(key) Then
                Dim tmpColT As Collection = AllLayerCol(key)
                If tmpColT Is Nothing Then Continue For
                If tmpColT.Count = 0 Then Continue For
                For j As Integer = 1 To tmpColT.Count
                    Dim element As GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(tmpColT(j))
                    If element Is Nothing Then Continue For
                    If GraphicsMathLib.OverlayClass.IsMbrOver(pickBoxMbr, element.DblMbr) Then
                        AnalyseZL(element)
                    End If
                Next
            End If
        Next
        End If

        ' A null GJCol ends the method here. The two earlier groups have already been processed by
        ' this point.
        If GJCol Is Nothing Then Return
        For i As Integer = 1 To GJCol.Count
            Dim key As String = GJCol(i)
            If AllLayerCol.Contains(key) Then
                Dim tmpColT As Collection = AllLayerCol(key)
                If tmpColT Is Nothing OrElse tmpColT.Count = 0 Then Continue For
                For j As Integer = 1 To tmpColT.Count
                    Dim elementT As GraphicsBlock = FuncIxreVik.CADConvertClass.GetGraphyByGJElem(tmpColT(j))
                    If elementT Is Nothing Then Continue For
                    If GraphicsMathLib.OverlayClass.IsMbrOver(pickBoxMbr, elementT.DblMbr) Then
                        AnalyseGJ(elementT)
                    End If
                Next
            End If
        Next
    End Sub

    Protected Function IsVerticalGJ(name As String) As Boolean
        If Not regularVGJ.IsMatch(name) Then
            Return False
        Else
            Return True
        End If
    End Function

    Protected Function IsHorizontalGJ(name As String) As Boolean
        If Not regularHGJ.IsMatch(name) Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Function GetComponentNum() As Integer
        Return mConponentSucNum
    End Function

    ''' <summary>
    ''' The size and path locals are not used. Only the RegexFM.Replaced call acts on the text.
    ''' </summary>
    Protected Overridable Sub CreatTextBlock(ByRef textobj As TextObjectBlock)
        Dim size As New SizeF
        Dim path As New GraphicsPath()
        RegexFM.Replaced(textobj.TextStr)
    End Sub

    Public Shared Sub Replaced(ByRef text As TextObjectBlock)
        RegexFM.Replaced(text)
    End Sub

    ''' <summary>
    ''' Reorders listT in place along the direction from pt1 to pt2. Each text position is passed
    ''' through NormalLineInterSect with the two points, and the text rides in Tag so it can be
    ''' recovered after PtOrder sorts the points.
    ''' </summary>
    Protected Sub OrderText(listT As List(Of TextObjectBlock), pt1 As PointDouble, pt2 As PointDouble)
        If listT.Count = 1 Then Return
        Dim pointT(listT.Count - 1) As PointType
        For i As Integer = 0 To listT.Count - 1
            Dim textT As TextObjectBlock = listT(i)
            Dim pt As PointDouble = New PointDouble(textT.X, textT.Y)
            pt = GraphicsMathLib.ComponentMath.NormalLineInterSect(pt, pt1, pt2)
            Dim ptT As PointType = New PointType
            ptT.X = pt.X
            ptT.Y = pt.Y
            ptT.Tag = textT
            pointT(i) = ptT
        Next

        Call ComponentLib.OrderClass.PtOrder(pointT)
        listT.Clear()
        Dim ang As Double = GraphicsMathLib.ComponentMath.GetLineAngle(pt1, pt2)
        ' For near-vertical directions, the sorted order is reversed. Within 2 degrees of 90 or
        ' 270 counts as near-vertical. Example: an angle of 89 gives |89-90| = 1 < 2, so the order
        ' is reversed, while 45 keeps the sorted order.
        If Math.Abs(ang - 90) < 2.0 OrElse Math.Abs(ang - 270) < 2.0 Then
            For i As Integer = pointT.Length - 1 To 0 Step -1
                listT.Add(pointT(i).Tag)
            Next
        Else
            For Each p As PointType In pointT
                listT.Add(p.Tag)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the ids of symbols whose uppercased name contains name as a whole token, optionally
    ''' filtered by size. The name parameter is ByRef but is not modified.
    ''' </summary>
    Protected Function GetContainsFamilySymbolIds(mTypeCol As Collection, ByRef name As String, size As String) As List(Of Integer)
        Dim tmpName As String = name.ToUpper()
        Dim regularNumberLetter As Regex = New Regex("[A-Za-z0-9]")
        Dim resIds As New List(Of Integer)
        For Each symbolT As Autodesk.Revit.DB.FamilySymbol In mTypeCol
            Dim tmpName2 As String = symbolT.Name.ToUpper()
            ' Only the first size-like match is kept. Its separator is normalised to lowercase
            ' "x", so the size argument must also use "x". Example: "KL1 300X600" yields
            ' "300x600", which passes when size is "300x600".
            Dim tmpSize As String = regularSize.Match(tmpName2).Value
            tmpSize = tmpSize.Replace("X", "x")
            tmpSize = tmpSize.Replace("*", "x")
            tmpSize = tmpSize.Replace("×", "x")

            If tmpName2.Contains(tmpName) Then
                ' The size filter rejects a symbol only when both sizes are present and differ. A
                ' symbol name without a size is kept.
                If Not String.IsNullOrEmpty(size) AndAlso Not String.IsNullOrEmpty(tmpSize) AndAlso Not tmpSize.Contains(size) Then
                    Continue For
                End If
                ' Only the first occurrence of the name is tested. Example with name "KL1": "KL10"
                ' is rejected because "0" follows, "AKL1" is rejected because "A" precedes, and
                ' "KL1 300X600" is accepted.
                Dim nameIndex As Integer = tmpName2.IndexOf(tmpName)
                Dim lastIndex As Integer = nameIndex + tmpName.Length
                If nameIndex > 0 AndAlso regularNumberLetter.IsMatch(tmpName2(nameIndex - 1).ToString()) Then
                    Continue For
                End If
                ' A match that ends the symbol name has no following character to check, so it is
                ' accepted directly.
                If tmpName2.Length = lastIndex Then
                    resIds.Add(symbolT.Id.IntegerValue)
                Else
                    Dim lastChar As String = tmpName2(lastIndex)
                    If regularNumberLetter.IsMatch(lastChar) Then
                        Continue For
                    End If
                    resIds.Add(symbolT.Id.IntegerValue)
                End If
            End If
        Next

        Return resIds
    End Function

End Class
