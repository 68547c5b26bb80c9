' Sets up a diagonal-tick linear dimension type, rewrites references into a host-prefixed stable
' form, finds open forms by name, and turns rebar standard records and per-bar data into table
' rows and weights. DimensionTypeSet looks up existing types by name and hands them to
' CreateDimen, which duplicates and configures a type only when none was found. Each of the two
' runs its own transaction, and CreateDimen's is committed before DimensionTypeSet starts its own.
' LoadPrjStellProportionInit groups rebar standard records by classification into DataTables and
' nested Collections. Two ISelectionFilter classes admit or exclude elements by category id, and
' RebarDataClass's full constructor rounds a bar's length from shared settings and derives single
' and total weights.
Imports System.Data.OleDb
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.DB
Imports System.Runtime.InteropServices
Imports Autodesk.Revit.DB.Structure

Imports Autodesk.Revit.Attributes


Imports System.ComponentModel

Partial Public Class PublicClass

    '得到标注的类型
    Public Shared Function DimensionTypeSet(ByVal doc As Document) As DimensionType
        Dim DimensionTypeEle As DimensionType = Nothing
        ' Only DimensionType elements are searched for the dimension style, while the tick mark
        ' type is searched among all ElementTypes, because tick marks are not dimension types.
        Dim DimensionTypeList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(DimensionType)).ToElements()
        Dim dimensionEleList As List(Of Element) = (New FilteredElementCollector(doc)).OfClass(GetType(ElementType)).ToElements()
        Dim newEle As ElementType = Nothing

        ' There is no Exit For here or in the loop below, so if several types share the name, the
        ' last one in collector order is kept.
        For Each ole As Element In DimensionTypeList
            If ole.Name = "对角线_1.4mm_RomanD" Then
                DimensionTypeEle = ole
            End If
        Next


        For Each ole As ElementType In dimensionEleList
            If ole.Name = "对角线 1.4mm" Then
                newEle = ole
            End If
        Next

        ' DimensionTypeEle is passed ByRef, so a type that CreateDimen duplicates comes back here.
        ' An existing type is passed through unchanged, and only the four values below are
        ' reapplied to it.
        CreateDimen(DimensionTypeEle, DimensionTypeList, newEle, "对角线_1.4mm_RomanD", "对角线 1.4mm", 1.4)


        ' SetValueString parses each string in the document's display units. The values here
        ' override some of those CreateDimen wrote: extension 2 instead of 1, and font RomanD
        ' instead of RomanS. The (0) index throws if the type has no parameter with that exact
        ' name.
        Using t As New Transaction(doc)
            t.Start("设置标注字体大小")
            DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("6")
            DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("2")
            DimensionTypeEle.GetParameters("文字字体")(0).Set("RomanD")
            DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("3")
            t.Commit()
        End Using

        Return DimensionTypeEle
    End Function

    Public Shared Sub CreateDimen(ByRef DimensionTypeEle As DimensionType, DimensionTypeList As List(Of Element), newEle As ElementType, dimenName As String, eletypeName As String, eletypeLen As Double)
        ' The transaction and the element lookups use FuncIxreVik.PubModule.doc, not a document
        ' argument, so that shared document must own the types in the list. The transaction is
        ' committed even when nothing was changed.
        Dim t As New Transaction(FuncIxreVik.PubModule.doc, "dimension")
        t.Start()
        Dim fo As FormatOptions


        ' The type is created and configured only when no type was found by name and at least one
        ' candidate exists. Otherwise the method just opens and commits an empty transaction.
        If DimensionTypeEle Is Nothing AndAlso DimensionTypeList.Count > 0 Then
            For Each ele As Element In DimensionTypeList
                ' The preferred source is a type with this exact name whose family name contains
                ' the given text. Duplicate creates the copy under dimenName.
                If ele.Name = "箭头 - 2.5mm Arial" AndAlso CType(ele, DimensionType).FamilyName.Contains("线性") Then
                    DimensionTypeEle = CType(ele, DimensionType).Duplicate(dimenName)
                    Exit For
                End If
            Next

            ' Fallback: the first type in the list whose family name equals the given string is
            ' duplicated instead.
            If DimensionTypeEle Is Nothing Then
                For i As Integer = 0 To DimensionTypeList.Count - 1
                    If CType(DimensionTypeList(i), DimensionType).FamilyName = "线性尺寸标注样式" Then
                        If CType(DimensionTypeList(i), DimensionType).GetParameters("记号") IsNot Nothing Then
                            DimensionTypeEle = CType(DimensionTypeList(i), DimensionType).Duplicate(dimenName)
                            Exit For
                        End If
                    End If
                Next

            End If


            Try
                ' Only the first parameter matching either tick name is updated, because of the
                ' Exit For. Its current value is an ElementId that points to the tick mark type.
                For Each ole As Parameter In DimensionTypeEle.Parameters
                    If ole.Definition.Name = "记号" OrElse ole.Definition.Name = "中心线记号" Then
                        Dim olecType As ElementType = FuncIxreVik.PubModule.doc.GetElement(ole.AsElementId)
                        Dim newele1 As ElementType = Nothing
                        ' When no tick type of eletypeName exists yet, the current tick type is
                        ' copied under that name. An existing one is reused and resized in place.
                        If newEle Is Nothing Then
                            newele1 = olecType.Duplicate(eletypeName)
                        Else
                            newele1 = newEle
                        End If

                        For Each pa As Parameter In newele1.Parameters
                            If pa.Definition.Name = "记号尺寸" Then
                                ' Revit stores lengths internally in feet, so the millimetre size
                                ' is divided by 304.8. For example, 1.4 / 304.8 ≈ 0.004593 ft.
                                pa.Set(eletypeLen / 304.8) '单位为毫米
                                Exit For
                            End If
                        Next

                        ole.Set(newele1.Id)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                MsgBox(ex.Message.ToString)
            End Try

            DimensionTypeEle.GetParameters("记号线宽")(0).[Set](1)  ' -标注记号线
            DimensionTypeEle.GetParameters("尺寸界线控制点")(0).[Set](1)  '线上相交
            DimensionTypeEle.GetParameters("尺寸界线长度")(0).SetValueString("6")
            DimensionTypeEle.GetParameters("尺寸界线延伸")(0).SetValueString("1")
            DimensionTypeEle.GetParameters("尺寸标注线延长")(0).SetValueString("1")
            DimensionTypeEle.GetParameters("文字偏移")(0).SetValueString("1")
            DimensionTypeEle.GetParameters("文字字体")(0).[Set]("RomanS")
            DimensionTypeEle.GetParameters("文字背景")(0).[Set](1) '不透明
            DimensionTypeEle.GetParameters("粗体")(0).[Set](1)

            ' Colour is stored as an integer with red, green and blue packed together, so 0 means
            ' all three channels are zero (black).
            DimensionTypeEle.GetParameters("颜色")(0).[Set](0)
            DimensionTypeEle.GetParameters("文字大小")(0).SetValueString("3")

            ' Either of the two width-factor parameter names is accepted, and the first one
            ' present is set. If neither exists, the width factor is left unchanged.
            If DimensionTypeEle.LookupParameter("宽度系数") Is Nothing = False Then
                DimensionTypeEle.GetParameters("宽度系数")(0).SetValueString("0.7")
            ElseIf DimensionTypeEle.LookupParameter("宽度因子") Is Nothing = False Then
                DimensionTypeEle.GetParameters("宽度因子")(0).SetValueString("0.7")
            End If

            ' The format options are read, changed, passed to
            ' RevitLib.RevitVersionClass.SetFormatOptions, and only then written back, so every
            ' change happens before SetAlternateUnitsFormatOptions.
            fo = DimensionTypeEle.GetAlternateUnitsFormatOptions()

            fo.Accuracy = 1.0

            RevitLib.RevitVersionClass.SetFormatOptions(fo)

            DimensionTypeEle.SetAlternateUnitsFormatOptions(fo)

        End If
        t.Commit()

    End Sub

    ''' <summary>
    ''' 将图元引用转化为HostID加StadleID的方式
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="ele"></param>
    ''' <param name="ref"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToStableReference(ByVal doc As Document, ByVal ele As Element, ByVal ref As Reference) As Reference
        ' The stable string is the element's UniqueId, then ":0:INSTANCE:", then the reference's
        ' own stable form. Parsing that string yields a reference expressed through the given
        ' instance, for example for geometry inside a family instance.
        Dim prefix As String = ele.UniqueId & ":0:" & "INSTANCE" & ":"
        Return Reference.ParseFromStableRepresentation(doc, prefix & ref.ConvertToStableRepresentation(doc))

    End Function

    ''' <summary>
    ''' 将图元引用转化为HostID加StadleID的方式
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="eleId"></param>
    ''' <param name="ref"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ToStableReference(ByVal doc As Document, ByVal eleId As ElementId, ByVal ref As Reference) As Reference
        ' Same as the overload above, but the element is first fetched by id. An id that resolves
        ' to Nothing fails at the UniqueId access.
        Dim prefix As String = doc.GetElement(eleId).UniqueId & ":0:" & "INSTANCE" & ":"
        Return Reference.ParseFromStableRepresentation(doc, prefix & ref.ConvertToStableRepresentation(doc))

    End Function

    ''' <summary>
    ''' 判断窗体是否已经打开
    ''' </summary>
    ''' <param name="ofrm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsFromOpen(ByVal ofrm As System.Windows.Forms.Form) As Boolean
        Dim isFlag As Boolean = False
        ' Forms are matched by Name, not by instance, so any open form with the same Name counts.
        ' A match is made TopMost, and False is returned when none is open.
        For Each sfrm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
            If sfrm.Name = ofrm.Name Then
                sfrm.TopMost = True

                isFlag = True
                Exit For
            End If
        Next
        Return isFlag
    End Function

    Private Shared Sub setData(row As DataRow, ByRef dt As DataTable, ByRef col As Collection, xmlCol As Collection)

        Try

            ' Rows whose name is not a key of xmlCol are skipped. For the rest, xmlCol's value for
            ' that name fills column 3.
            If xmlCol.Contains(CStr(row("name"))) = False Then
                Exit Sub
            Else


                ' dt must have at least four positional columns plus one named "classify", or the
                ' assignments throw.
                Dim newRow As DataRow = dt.NewRow()

                newRow.Item(0) = CStr(row("name"))
                newRow.Item(1) = CStr(row("value"))
                newRow.Item(2) = CStr(row("id"))
                newRow.Item("classify") = CStr(row("classify"))
                If xmlCol.Contains(CStr(row("name"))) Then
                    newRow.Item(3) = xmlCol(CStr(row("name"))).ToString
                End If
                dt.Rows.Add(newRow)

                ' col keeps the value of the first row seen for each name. Later rows with the
                ' same name are still added to dt but do not update col.
                If col.Contains(CStr(row("name"))) = False Then
                    col.Add(CStr(row("value")), CStr(row("name")))
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' 提取钢筋标准
    ''' </summary>
    ''' <param name="reCol"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LoadPrjStellProportionInit(ByRef reCol As Collection, ByRef DataTableDic As Dictionary(Of String, DataTable)) As Boolean
        ' Each record becomes a row in the DataTable for its classification, and its NewValue is
        ' also stored in reCol under classify, then under Name. The method always returns True.
        Dim gjbzDatas = RebarEngine.RebarDbUtility.GetGjbzDataArray
        DataTableDic = New Dictionary(Of String, DataTable)
        Dim XmlRebarColObj = RebarEngine.XmlRebarData.GetXmlGjProportionCol()

        gjbzDatas.Save()
        Dim temcol As New Dictionary(Of String, Dictionary(Of String, String))
        reCol = New Collection
        For i As Integer = 0 To gjbzDatas.Count - 1
            Dim classify As String = gjbzDatas.Item(i).ClassiFy.ToString
            ' A table with columns zj, bz, id, defalutValue and classify is created the first time
            ' a classification appears.
            If DataTableDic.ContainsKey(classify) = False Then
                Dim tempTable As New DataTable
                tempTable.Columns.Add("zj", GetType(String))
                tempTable.Columns.Add("bz", GetType(String))
                tempTable.Columns.Add("id", GetType(String))
                tempTable.Columns.Add("defalutValue", GetType(String))
                tempTable.Columns.Add("classify", GetType(String))
                DataTableDic.Add(classify, tempTable)
            End If

            Dim newRow As DataRow = DataTableDic(classify).NewRow
            newRow.Item("zj") = gjbzDatas.Item(i).Name
            newRow.Item("bz") = gjbzDatas.Item(i).NewValue
            newRow.Item("id") = gjbzDatas.Item(i).Id
            newRow.Item("defalutValue") = gjbzDatas.Item(i).DefultValue
            newRow.Item("classify") = classify
            DataTableDic(classify).Rows.Add(newRow)


            ' Collections hold references, so tempcol is already updated in place. The Remove and
            ' Add only move that classification to the end of reCol's order. Two records with the
            ' same Name in one classification make Add throw.
            If reCol.Contains(classify) Then
                Dim tempcol As Collection = reCol(classify)
                tempcol.Add(gjbzDatas.Item(i).NewValue, gjbzDatas.Item(i).Name)
                reCol.Remove(classify)
                reCol.Add(tempcol, classify)
            Else
                Dim tempcol As New Collection
                tempcol.Add(gjbzDatas.Item(i).NewValue, gjbzDatas.Item(i).Name)
                reCol.Add(tempcol, classify)
            End If
        Next
        Return True
    End Function


End Class
''' <summary>
''' 只能选择某种类型的图元
''' </summary>
''' <remarks></remarks>
Public Class SelectEleType
    Implements ISelectionFilter
    Public CategoryIdList As List(Of Integer)

    Public Sub New()
        CategoryIdList = New List(Of Integer)
    End Sub

    ''' <summary>
    ''' An element passes if its category id is in CategoryIdList. Elements without a category
    ''' always pass, so with an empty list only category-less elements can be picked. Every
    ''' reference is allowed.
    ''' </summary>
    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem.Category Is Nothing Then
            Return True
        End If
        If CategoryIdList.Contains(elem.Category.Id.IntegerValue) Then
            Return True
        Else
            Return False
        End If


    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

''' <summary>
''' 不能选择某种类型的图元
''' </summary>
''' <remarks></remarks>
Public Class notSelectEleType
    Implements ISelectionFilter
    Public CategoryIdList As List(Of Integer)

    Public Sub New()
        CategoryIdList = New List(Of Integer)
    End Sub

    Public Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        ' This is the inverse of SelectEleType: listed categories are rejected and everything else
        ' passes, including elements without a category. An empty list allows every element.
        If elem.Category IsNot Nothing AndAlso CategoryIdList.Contains(elem.Category.Id.IntegerValue) Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class

''' <summary>
''' All three collections are created inline, so a new instance never holds Nothing in these fields.
''' </summary>
Public Class ThreeDViewData
    Public newhostAndElem1 As New Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))
    Public bhList As New List(Of Dictionary(Of String, List(Of ElementId)))
    Public coll As New List(Of Element)
End Class

''' <summary>
''' 所有钢筋数据
''' </summary>
''' <remarks></remarks>
Public Class RebarDataClass

    Private _mainSort As String
    Private _hostID As String
    Private _RebarId As String
    Private _RebarType As String
    Private _RebarBmp As System.Drawing.Bitmap

    Private _Rebarlength As Double
    Private _number As Double
    Private _TotalLength As Double
    Private _RebarStyle As String
    Private _host As String
    Private _tagName As String
    Public RebarHostIdList As New List(Of ElementId)
    Public TableId As String = ""

    Public Property TagName() As String
        Get
            Return Me._tagName
        End Get
        Set(ByVal value As String)
            Me._tagName = value
        End Set
    End Property


#Region ""
    ''' <summary>构件类别</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Ztlb() As String
        Get
            Return _mainSort
        End Get
        Set(ByVal value As String)
            _mainSort = value
        End Set
    End Property

    ''' <summary>构件编号</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GJBH() As String
        Get
            Return _hostID
        End Get
        Set(ByVal value As String)
            _hostID = value
        End Set
    End Property

    ''' <summary>
    ''' 钢筋标注
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _imgTag As String
    Public Property ImgTag() As String
        Get
            Return Me._imgTag
        End Get
        Set(ByVal value As String)
            Me._imgTag = value
        End Set
    End Property

    ''' <summary>钢筋ID</summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property REbarID() As String
        Get
            Return _RebarId
        End Get
        Set(ByVal value As String)
            _RebarId = value
        End Set
    End Property

    ''' <summary>
    ''' 钢筋类型
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Property RebarType() As String
        Get
            Return _RebarType
        End Get
        Set(ByVal value As String)
            _RebarType = value
        End Set
    End Property

    ''' <summary>
    ''' 钢筋形状图
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Property RebarBmp() As System.Drawing.Bitmap
        Get
            Return _RebarBmp
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            _RebarBmp = value
        End Set
    End Property

    ''' <summary>
    ''' 钢筋长度
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RebarLen() As Double
        Get
            Return _Rebarlength
        End Get
        Set(ByVal value As Double)
            _Rebarlength = value
        End Set
    End Property

    ''' <summary>
    ''' 钢筋个数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NumberL() As Double
        Get
            Return _number
        End Get
        Set(ByVal value As Double)
            _number = value
        End Set
    End Property

    Public Property TotalLen() As Double
        Get
            Return _TotalLength
        End Get
        Set(ByVal value As Double)
            _TotalLength = value
        End Set
    End Property

    Public Property RebarStyle() As String
        Get
            Return _RebarStyle
        End Get
        Set(ByVal value As String)
            _RebarStyle = value
        End Set
    End Property


    Public Property Host() As String
        Get
            Return _host
        End Get
        Set(ByVal value As String)
            _host = value
        End Set
    End Property
#End Region


    Private _dgzl As Double
    '单根重量
    Property Dgzl() As Double
        Get
            Return Me._dgzl
        End Get
        Set(ByVal value As Double)
            Me._dgzl = value
        End Set
    End Property

    Private _hjzl As Double
    '合计重量
    Property Hjzl() As Double
        Get
            Return Me._hjzl
        End Get
        Set(ByVal value As Double)
            Me._hjzl = value
        End Set
    End Property

    ''' <summary>
    ''' 钢筋值
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    '钢筋直径值
    Private _zj As String
    Public Property Zj() As String
        Get
            Return Me._zj
        End Get
        Set(ByVal value As String)
            Me._zj = value
        End Set
    End Property

    '钢筋值
    Private _lb As String
    Public Property Lb() As String
        Get
            Return Me._lb
        End Get
        Set(ByVal value As String)
            Me._lb = value
        End Set
    End Property
    Private _index As Integer
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the unrounded length that was passed in. _Rebarlength holds the value after
    ''' GetLengthValue applies the rounding settings.
    ''' </summary>
    Private OriginalLengh As Double


    Private _thNumber As String = ""


    ''' <summary>
    ''' 钢筋标记
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ThNumber() As String
        Get
            Return _thNumber
        End Get
        Set(ByVal value As String)
            _thNumber = value
        End Set
    End Property

    ''' <summary>
    ''' 备注
    ''' </summary>
    ''' <remarks></remarks>
    Private _remark As String = ""
    Public Property Remark() As String
        Get
            Return _remark
        End Get
        Set(ByVal value As String)
            _remark = value
        End Set
    End Property

    ''' <summary>
    ''' This default 50×20 bitmap keeps Tx from being Nothing when the parameterless constructor is
    ''' used. The full constructor replaces it with a 300×60 drawing.
    ''' </summary>
    Private _tx As New System.Drawing.Bitmap(50, 20)

    ''' <summary>
    ''' These ComponentModel attributes set the caption and visibility that property grids and bound
    ''' grids show for this property.
    ''' </summary>
    <DisplayName("图形")>
    <Browsable(True)>
    Public Property Tx() As System.Drawing.Bitmap
        Get
            Return _tx
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            _tx = value
        End Set
    End Property

    Public RebarIdList As New List(Of ElementId)

    Private _AssemblyName As String
    Public Property AssemblyName() As String
        Get
            Return Me._AssemblyName
        End Get
        Set(ByVal value As String)
            Me._AssemblyName = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ImgTag As String, doc As Document, mainSort As String, hostName As String, REbarID As String, rebartype As String, RebarBmp As System.Drawing.Bitmap, Rebarlength As Double, number As String, TotalLength As String, RebarStyle As String, Host As String, gjType As Dictionary(Of String, String), index As Integer, tagName As String, dataobj As RebarData, tableId As Integer, thNumber As String, remark As String)
        Dim rebarIds As List(Of ElementId) = dataobj.RebarIdList
        '打印信息赋值
        Dim bmp As New System.Drawing.Bitmap(300, 60)

        ' These defaults apply unless PublicClass.RebarTableStteingDic supplies the xlqz, xlLengdw
        ' or lengchange keys. The same three values drive both the drawn image and the length
        ' rounding.
        Dim searchStr As String = "四舍五入"
        Dim searchLeng As String = "50毫米"
        Dim searchLengDw As String = "毫米单位"
        If PublicClass.RebarTableStteingDic.ContainsKey("xlqz") Then
            searchStr = PublicClass.RebarTableStteingDic("xlqz")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("xlLengdw") Then
            searchLeng = PublicClass.RebarTableStteingDic("xlLengdw")
        End If
        If PublicClass.RebarTableStteingDic.ContainsKey("lengchange") Then
            searchLengDw = PublicClass.RebarTableStteingDic("lengchange")
        End If
        ImgPublicClass.DrawBitMapValuetran(thNumber, CStr(tableId), bmp, searchStr, searchLeng, searchLengDw)
        Tx = bmp
        Me.ImgTag = ImgTag
        Me.TableId = CStr(tableId)
        _remark = remark
        _thNumber = thNumber
        Me.TagName = tagName
        _mainSort = mainSort
        _hostID = hostName
        _RebarId = REbarID
        ' A numeric Host is treated as an element id. The name of that element's assembly is
        ' stored, and for an element outside any assembly the lookup returns Nothing, so
        ' AssemblyName stays unset.
        If Host IsNot Nothing AndAlso Host <> "" AndAlso IsNumeric(Host) Then
            Dim ele As Element = doc.GetElement(doc.GetElement(New ElementId(CInt(Host))).AssemblyInstanceId)
            If ele IsNot Nothing Then
                _AssemblyName = ele.Name
            End If
        End If

        _RebarBmp = RebarBmp
        RebarIdList = rebarIds
        Me.OriginalLengh = Rebarlength
        _Rebarlength = PublicClass.GetLengthValue(OriginalLengh, searchStr, searchLeng, searchLengDw)
        ' number and TotalLength arrive as strings. CDbl throws if either is not numeric.
        _number = CDbl(number)
        _TotalLength = CDbl(TotalLength)
        _RebarStyle = RebarStyle
        Me.Host = Host

        _index = index
        ' rebartype is split on spaces: the first token becomes the diameter _zj, and the second
        ' token is mapped through gjType to _lb. For example, "20 X" with gjType("X") = "C" gives
        ' RebarType "C20". An unmapped second token leaves _lb Nothing, so RebarType is just "20".
        Dim rebarList As List(Of String) = rebartype.Split(" "c).ToList
        If rebarList.Count >= 2 Then
            Me._zj = rebarList(0)
            If gjType.ContainsKey(rebarList(1)) Then
                Me._lb = gjType(rebarList(1))
            End If
            _RebarType = Me._lb & Me._zj
        Else
            Me._zj = dataobj.zj
            Me._lb = "C"
            _RebarType = Me._lb & Me._zj
        End If

        '直径
        Dim ratio As Double = 0.0
        Dim pro As New RebarEngine.CustomPrjParamBase
        ' An empty ratio string gives a weight of 0 instead of a conversion error.
        Dim ratioStr As String = pro.GetGJBZValueByZJ(Me._zj, Me._lb)
        If ratioStr = "" Then
            ratio = 0.0
        Else
            ratio = CDbl(ratioStr)
        End If
        ' The divisor follows the length unit: 100 for the centimetre setting, 1000 otherwise. For
        ' example, ratio 2.47 with 6000 (mm) gives 2.47 × 6000 / 1000 = 14.82, and 600 (cm) gives
        ' the same 14.82. The result is rounded to two decimals.
        If searchLengDw = "厘米单位" Then
            Me._dgzl = Math.Round(ratio * _Rebarlength / 100, 2)
        Else
            Me._dgzl = Math.Round(ratio * _Rebarlength / 1000, 2)
        End If


        ' The total is not rounded again. For example, 10 bars × 14.82 gives 148.2.
        Me._hjzl = _number * Me._dgzl

    End Sub


End Class

#Region "自定义类型转换"

#End Region
