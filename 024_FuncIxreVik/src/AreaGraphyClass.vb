' Reads the length-driven dimensions of a family type from its family document and lets the user
' edit them through text boxes on a panel. GetDimension opens the family for editing, groups each
' dimension's reference-plane positions and axes under the name of the matching length parameter,
' and closes the family without saving. The text-box overload of DrawGraphy hands that grouping,
' the panel and the boxes to DrawBitmap.DrawBmp, wires handlers onto the boxes, and keeps the
' symbol, grouping, text-box ids and panel in fields. When a box loses focus, TextLeave reads
' those fields inside a transaction and writes the summed box values back to the type's
' parameters, so the fields must be set before any box can be left.
Imports Autodesk.Revit.DB
Imports RevitLibIxreVik.RevitVersionClass
Imports Autodesk.Revit
Imports Autodesk.Revit.DB.Mechanical
Imports RevitLibIxreVik
Imports RevitCXConversionLib.Conversion3D_2D
Imports CadLib
Imports GraphicsMathLib


Public Class AreaGraphyClass
    Private textValue As String = ""
    Public graphy As CadLib.GraphicsBlock
    ''' <summary>
    ''' Keyed by length parameter name; each item is a List(Of Dimen) built by GetDimension, which
    ''' updateAreaValue casts back, so the ElementId lists from GetDimensionData cannot be stored
    ''' here.
    ''' </summary>
    Public Dimension As Collection
    ''' <summary>
    ''' Keyed by parameter name; each item is a Collection of integers, each the Name of a text box
    ''' in pnlShow whose number counts toward that parameter.
    ''' </summary>
    Public dimesionTextId As New Collection
    Public AreaDic As XYZ
    Public ele As Element
    Private bmp As Bitmap
    Private pnlShow As Panel

    ''' <summary>
    ''' Set only by the text-box overload of DrawGraphy and read by TextLeave as the element whose
    ''' parameters get written; a call with an element that is not a symbol keeps the previous
    ''' value.
    ''' </summary>
    Private symbol As FamilySymbol = Nothing

    ''' <summary>
    ''' EditFamily gives a separate family document whose Dimension elements are scanned; it is
    ''' closed with False so nothing is saved back. Only dimensions whose style name equals the name
    ''' of a length-typed parameter of the symbol are kept, and the first dimension seen for each
    ''' name wins because later ones hit the Contains check.
    ''' </summary>
    Private Function GetDimension(ByVal doc As Document, ByVal type As FamilySymbol) As Collection
        Dim tptFamily As Family = type.Family
        Dim tptDoc As Document
        tptDoc = doc.EditFamily(tptFamily)

        Dim lenParamName As New List(Of String)
        For Each pm As Parameter In type.Parameters
            ' These names are the match list for the style names below; a type with no length
            ' parameters yields an empty collection.
            If IsDefinitionUnitType("UT_Length", pm) Then
                lenParamName.Add(pm.Definition.Name)
            End If
        Next
        Dim dimensionCollection As New Collection
        Dim dims As IList(Of Element) = New FilteredElementCollector(tptDoc).OfClass(GetType(Dimension)).ToElements

        For Each dim1 As Dimension In dims
            Dim pm As Parameter
            ' A dimension without a style id parameter, or whose id resolves to no element, is
            ' skipped.
            pm = dim1.Parameter(BuiltInParameter.DIM_STYLE_ID_PARAM)
            If pm Is Nothing Then
                Continue For
            Else
                Dim tptEle As Element = tptDoc.GetElement(pm.AsElementId)
                If tptEle Is Nothing Then
                    Continue For
                End If
                Dim styleName As String = tptEle.Name
                If dimensionCollection.Contains(styleName) Then
                    Continue For
                End If
                If lenParamName.Contains(styleName) Then
                    '判断是x标注还是y标注 x轴双向标注 y轴双向标注 z轴不是双向标注
                    '截面尺寸
                    Dim tptList As New List(Of Dimen)
                    ' Each reference-plane reference gives one Dimen; other references add
                    ' nothing, so the list can be shorter than the reference count or empty.
                    For Each ref In dim1.References
                        Dim tptPoint As XYZ
                        Dim tptDirc As XYZ
                        Dim tptEleRef As Element = tptDoc.GetElement(ref.ElementId)
                        If TypeOf tptEleRef Is ReferencePlane Then
                            Dim refPlane As ReferencePlane = tptEleRef
                            tptPoint = refPlane.BubbleEnd
                            tptDirc = GetPlane(refPlane).Normal
                            '截面尺寸 tptdirc.x  =1 对应的z=0,y = 0  ;
                            '截面尺寸 tptdirc.y  =-1或1 对应的x=0,z = 0;
                            '截面尺寸 tptdirc.z  =-1或1 对应的x=0,y = 0;
                        Else
                            Continue For
                        End If
                        Dim tptDimen As New Dimen
                        ' The three checks run in order and later ones overwrite earlier ones, so
                        ' an oblique normal such as (0.6, 0, 0.8) ends with Dirc 3, while an
                        ' axis-aligned normal sets exactly one.
                        If Math.Abs(tptDirc.X) > 1.0E-07 Then
                            tptDimen.plan = tptPoint
                            tptDimen.Dirc = 1 'x轴方向
                            tptDimen.name = styleName
                        End If
                        If Math.Abs(tptDirc.Y) > 1.0E-07 Then
                            tptDimen.plan = tptPoint
                            tptDimen.Dirc = 2 'y轴方向
                            tptDimen.name = styleName
                        End If
                        If Math.Abs(tptDirc.Z) > 1.0E-07 Then
                            tptDimen.plan = tptPoint
                            tptDimen.Dirc = 3 'z轴方向
                            tptDimen.name = styleName
                        End If
                        tptList.Add(tptDimen)
                    Next
                    ' The style name is the key, which is what the Contains check above tests.
                    dimensionCollection.Add(tptList, styleName)
                End If
            End If
        Next
        tptDoc.Close(False)
        Return dimensionCollection
    End Function

    ''' <summary>
    ''' 包含镜像的标注类型
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="type"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDimensionData(ByVal doc As Document, ByVal type As FamilySymbol) As Collection
        ' Same filtering as GetDimension, but each list holds the ElementId of every reference of
        ' the dimension, reference plane or not, so the list matches the references one to one.
        Dim tptFamily As Family = type.Family
        Dim tptDoc As Document
        tptDoc = doc.EditFamily(tptFamily)

        Dim lenParamName As New List(Of String)
        For Each pm As Parameter In type.Parameters
            If IsDefinitionUnitType("UT_Length", pm) Then
                lenParamName.Add(pm.Definition.Name)
            End If
        Next
        Dim dimensionCollection As New Collection
        Dim dims As IList(Of Element) = New FilteredElementCollector(tptDoc).OfClass(GetType(Dimension)).ToElements

        For Each dim1 As Dimension In dims
            Dim pm As Parameter
            pm = dim1.Parameter(BuiltInParameter.DIM_STYLE_ID_PARAM)
            If pm Is Nothing Then
                Continue For
            Else
                Dim tptEle As Element = tptDoc.GetElement(pm.AsElementId)
                If tptEle Is Nothing Then
                    Continue For
                End If
                Dim styleName As String = tptEle.Name
                If dimensionCollection.Contains(styleName) Then
                    Continue For
                End If
                If lenParamName.Contains(styleName) Then
                    '判断是x标注还是y标注 x轴双向标注 y轴双向标注 z轴不是双向标注
                    '截面尺寸
                    Dim tptList As New List(Of Autodesk.Revit.DB.ElementId)
                    For Each ref In dim1.References
                        '返回风道的id和名字，以便于在拖动时修改风道
                        tptList.Add(ref.ElementId)
                        Dim tptPoint As XYZ
                        Dim tptDirc As XYZ
                        Dim tptEleRef As Element = tptDoc.GetElement(ref.ElementId)
                        If Not TypeOf tptEleRef Is ReferencePlane Then Continue For
                        Dim refPlane As ReferencePlane = tptEleRef
                        tptPoint = refPlane.BubbleEnd
                        tptDirc = GetPlane(refPlane).Normal
                        '截面尺寸 tptdirc.x  =1 对应的z=0,y = 0  ;
                        '截面尺寸 tptdirc.y  =-1或1 对应的x=0,z = 0;
                        '截面尺寸 tptdirc.z  =-1或1 对应的x=0,y = 0;

                        If Math.Abs(tptDirc.X) > 1.0E-07 Then

                        End If
                    Next
                    dimensionCollection.Add(tptList, styleName)
                End If
            End If
        Next
        tptDoc.Close(False)
        Return dimensionCollection
    End Function

    ''' <summary>
    ''' Modal path: builds the grouping and graphics for the symbol, shows AreaDlg, and copies its
    ''' text ids, grouping and panel into the ByRef arguments only when the dialog returns OK; a
    ''' cancel leaves them untouched and returns False.
    ''' </summary>
    Public Function DrawGraphy(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal ele As Element, ByRef dimesionTextId As Collection, ByRef Dimension As Collection, ByRef pnlshow As Panel) As Boolean
        Dim tptcolumn As FamilySymbol = Nothing
        If TypeOf ele Is FamilySymbol Then
            tptcolumn = ele
        End If

        Dim ColumnDirec As XYZ = New XYZ

        Dim Columndimesion As Collection = GetDimension(doc, tptcolumn)
        Dim columngraphy As GraphicsBlock = GetColumnData(doc, app, tptcolumn, ColumnDirec)
        ' A missing graphics block ends the call with False before any dialog is created.
        If columngraphy Is Nothing Then Return False
        Dim tptdlg As New AreaDlg
        tptdlg.ele = tptcolumn
        tptdlg.graphy = columngraphy
        tptdlg.Dimension = Columndimesion
        tptdlg.AreaDic = ColumnDirec

        If tptdlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            dimesionTextId = tptdlg.dimesionTextId
            Dimension = tptdlg.Dimension
            pnlshow = tptdlg.pnlShow
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Panel path: no dialog is shown; DrawBitmap works on the caller's panel and boxes, and the
    ''' results are then kept in this object's fields for the text-box handlers.
    ''' </summary>
    Public Function DrawGraphy(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal ele As Element, ByRef dimesionTextId As Collection, ByRef Dimension As Collection, ByRef pnlshow As Panel, ByRef txtboxs() As TextBox) As Boolean

        If TypeOf ele Is FamilySymbol Then symbol = CType(ele, FamilySymbol)
        Dim ColumnDirec As XYZ = New XYZ

        Dim Columndimesion As Collection = GetDimension(doc, symbol)
        Dim columngraphy As GraphicsBlock = GetColumnData(doc, app, symbol, ColumnDirec)
        If columngraphy Is Nothing Then Return False
        Dim tptdlg As New DrawBitmap
        tptdlg.ele = ele
        tptdlg.graphy = columngraphy
        tptdlg.Dimension = Columndimesion
        tptdlg.AreaDic = ColumnDirec
        tptdlg.DrawBmp(pnlshow, Dimension, dimesionTextId, txtboxs)
        ' Handlers are added after DrawBmp so they attach to the boxes it was given; each call
        ' adds another set, so calling twice with the same boxes makes each handler run twice per
        ' event.
        AddTextBoxEvent(txtboxs)
        ' These three fields plus symbol are what TextLeave passes to updateAreaValue, so they
        ' have to be set before the user leaves any box.
        Me.Dimension = tptdlg.Dimension
        Me.dimesionTextId = tptdlg.dimesionTextId
        Me.pnlShow = pnlshow
        Return True
    End Function
    Private Sub AddTextBoxEvent(textboxs() As TextBox)
        If textboxs Is Nothing Then Return
        For i As Integer = 0 To textboxs.Length - 1
            Dim tptTextBox As TextBox = textboxs(i)
            AddHandler tptTextBox.KeyDown, AddressOf TextKeyDown
            AddHandler tptTextBox.Leave, AddressOf TextLeave
            AddHandler tptTextBox.Enter, AddressOf TextEnter
            AddHandler tptTextBox.Click, AddressOf TextClick
            AddHandler tptTextBox.TextChanged, AddressOf TextChange
        Next
    End Sub


    ''' <summary>
    ''' Click and Enter do the same work: remember the current text, switch to the editing colours
    ''' and select all text so typing replaces it.
    ''' </summary>
    Public Sub TextClick(sender As Object, e As EventArgs)
        textValue = CType(sender, TextBox).Text
        CType(sender, TextBox).BackColor = System.Drawing.Color.White
        CType(sender, TextBox).ForeColor = System.Drawing.Color.Black
        CType(sender, TextBox).Select(0, CType(sender, TextBox).Text.Length)
    End Sub
    Public Sub TextEnter(sender As Object, e As EventArgs)
        textValue = CType(sender, TextBox).Text
        CType(sender, TextBox).BackColor = System.Drawing.Color.White
        CType(sender, TextBox).ForeColor = System.Drawing.Color.Black
        CType(sender, TextBox).Select(0, CType(sender, TextBox).Text.Length)
    End Sub
    ''' <summary>
    ''' Leaving restores the display colours and sets the width to six pixels per character, e.g.
    ''' "120" gives 18 by 14. Parameter.Set needs an open transaction on the document that owns
    ''' symbol, which is why the write is wrapped here.
    ''' </summary>
    Public Sub TextLeave(sender As Object, e As EventArgs)

        CType(sender, TextBox).BackColor = System.Drawing.Color.Black
        CType(sender, TextBox).ForeColor = System.Drawing.Color.FromArgb(65280)
        CType(sender, TextBox).Size = New System.Drawing.Size(CType(sender, TextBox).Text.Length * 6, 14)

        Using trans As New Transaction(PubModule.doc, "截面尺寸")
            trans.Start()
            updateAreaValue(symbol, dimesionTextId, Dimension, pnlShow)
            trans.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Enter or Tab moves focus by using the box's Name as a control index: in a panel of four
    ''' controls a box named "2" selects Controls(2), and a box named "4" or higher wraps to
    ''' Controls(0). The Name must parse as an integer; when the panel holds only this box, the
    ''' panel gets the focus instead.
    ''' </summary>
    Public Sub TextKeyDown(sender As Object, e As KeyEventArgs)
        '改变enter键为tab
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Tab Then
            Dim tptTotal As Integer = CType(sender, TextBox).Parent.Controls.Count
            If tptTotal = 1 Then
                CType(CType(sender, TextBox).Parent, Panel).Focus()
                Exit Sub
            End If
            Dim tptID As Integer = CType(CType(sender, TextBox).Name, Integer)
            If tptID < tptTotal Then
                CType(sender, TextBox).Parent.Controls(tptID).Select()
            Else
                CType(sender, TextBox).Parent.Controls(0).Select()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes room for one character more than the text, so "120" is 24 pixels wide while typing
    ''' against 18 after leaving.
    ''' </summary>
    Public Sub TextChange(sender As Object, e As EventArgs)
        CType(sender, TextBox).Size = New System.Drawing.Size((CType(sender, TextBox).Text.Length + 1) * 6, 14)
    End Sub

    ''' <summary>
    ''' Each grouping entry is named by its first Dimen; the ids listed for that name are looked up
    ''' as text box names in the panel, their values summed, and the total written to the parameter
    ''' of the same name.
    ''' </summary>
    Private Sub updateAreaValue(ele As Element, dimesionTextId As Collection, Dimension As Collection, pnlshow As Panel)
        If dimesionTextId Is Nothing Then Return
        If Dimension Is Nothing Then Return
        For i As Integer = 1 To Dimension.Count
            Dim tptList As List(Of Dimen) = Dimension(i)
            ' An empty list carries no name and is skipped.
            If tptList.Count = 0 Then Continue For
            Dim tpt As Dimen = tptList(0)
            If dimesionTextId.Contains(tpt.name) Then
                Dim tptcollection As Collection = dimesionTextId(tpt.name)
                If tptcollection Is Nothing Then Continue For
                Dim total As Double = 0
                For j As Integer = 1 To tptcollection.Count
                    Dim id As Integer = CType(tptcollection(j), Integer)
                    Dim tptTextBox As TextBox = pnlshow.Controls(id.ToString)
                    Dim tptValueStr As String = tptTextBox.Text
                    Dim tptValue As Double
                    ' Return, not Continue: entries before the bad box stay written and are
                    ' committed by TextLeave, while entries after it are not touched. CInt rounds
                    ' halves to even, so 12.5 adds 12 and 13.5 adds 14.
                    If Not Double.TryParse(tptValueStr, tptValue) Then Return
                    ' A box without a number leaves the values unwritten; CInt rounds a decimal
                    ' to a whole number.
                    total += CInt(tptValue)
                Next
                Dim tptParam As Parameter = GetElemParameter(ele, tpt.name)
                ' Box values are taken as millimetres and divided by 304.8 into the feet Revit
                ' stores, e.g. boxes 300 and 200 give 500 / 304.8 ≈ 1.640; Abs keeps a negative
                ' sum positive.
                tptParam.Set(Math.Abs(total / 304.8))
            Else
            End If
        Next
    End Sub

    Private Function GetColumnData(ByVal doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByVal columntype As FamilySymbol, ByRef AreaDirc As XYZ) As GraphicsBlock
        Dim blkGraphy As GraphicsBlock
        Return blkGraphy
    End Function

End Class
