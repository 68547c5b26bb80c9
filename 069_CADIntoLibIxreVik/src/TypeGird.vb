' Looks up Revit grid types by name and builds four named grid types whose two plan-view
' bubble-end parameters are switched on or off. NewGirdType returns a matching type or duplicates
' the first collected grid type under the new name, so it can change the document, while
' NewGirdInstance only looks up. InitGrid calls NewGirdType once per name, so it needs an open
' transaction, and running it again reuses the existing types rather than duplicating them.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Public Class TypeGird
    ''' <summary>
    '''  获取建筑样板中【轴网】名称名字的New出来的对象
    ''' </summary>
    Public Shared Function NewGirdType(ByVal m_doc As Document, ByVal typeName As String) As GridType
        ' Only GridType elements in the grid category are collected; an empty result leaves no
        ' type to copy from, so Nothing is returned.
        Dim lstGirdType = New FilteredElementCollector(m_doc).OfClass(GetType(GridType)).OfCategory(BuiltInCategory.OST_Grids).ToElements
        If lstGirdType.Count = 0 Then
            Return Nothing
        End If
        Dim oldStairsType = TryCast(lstGirdType(0), GridType)
        For Each oneType In lstGirdType
            If oneType.Name = typeName Then
                Return oneType
            End If
        Next
        ' When no name matches, the first collected type is the template and the copy starts with
        ' its parameter values, e.g. asking for "All" in a document holding one grid type yields a
        ' copy of that type named "All".
        Return TryCast(oldStairsType.Duplicate(typeName), GridType)
    End Function
    ''' <summary>
    '''  获取建筑样板中【轴网】名称名字的原始对象  不执行复制操作
    ''' </summary>
    Public Shared Function NewGirdInstance(ByVal m_doc As Document, ByVal typeName As String) As GridType
        Dim lstGirdType = New FilteredElementCollector(m_doc).OfClass(GetType(GridType)).OfCategory(BuiltInCategory.OST_Grids).ToElements
        If lstGirdType.Count = 0 Then
            Return Nothing
        End If
        Dim oldStairsType = TryCast(lstGirdType(0), GridType)

        For Each oneType In lstGirdType
            If oneType.Name = typeName Then
                Return oneType
            End If
        Next
        ' Unlike NewGirdType, a missing name gives Nothing rather than a new type.
        Return Nothing
    End Function
    ''' <summary>
    ''' 创建四种轴网类型
    ''' </summary>
    Public Shared Sub InitGrid(ByVal gDoc As Document)
        ' Each string is both the Select Case key and the created type name, so the two must stay
        ' identical.
        Dim leftHand = {"All", "None", "TopNone", "BottomNone"}
        Dim Lp1 = "平面视图轴号端点 1 (默认)"
        Dim Lp2 = "平面视图轴号端点 2 (默认)"

        '1类型名称=GridType.Name     共有四类
        '第1行代表了多有的轴网标头都显示在轴网的两侧
        '第2行代表了多有的轴网标头都隐藏在轴网的两侧
        '第3行代表了多有的轴网标头都隐藏在轴网的顶部，底部显示
        '第4行代表了多有的轴网标头都隐藏在轴网的底部，顶部显示

        Dim keyValueStringObj As New Dictionary(Of String, Object)
        keyValueStringObj.Add(Lp1, 1)
        keyValueStringObj.Add(Lp2, 0)


        For Each oneStr In leftHand
            Dim oneGird As GridType = Nothing

            Select Case oneStr
                Case "All"
                    oneGird = TypeGird.NewGirdType(gDoc, "All")
                    ' Lp1 and Lp2 name the two bubble-end parameters, where 1 shows an end and 0
                    ' hides it, giving All = 1/1, None = 0/0, TopNone = 0/1 and BottomNone = 1/0.
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp1).Set(1)
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp2).Set(1)
                Case "None"
                    oneGird = TypeGird.NewGirdType(gDoc, "None")
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp1).Set(0)
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp2).Set(0)
                Case "TopNone"
                    oneGird = TypeGird.NewGirdType(gDoc, "TopNone")
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp1).Set(0)
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp2).Set(1)
                Case "BottomNone"
                    oneGird = TypeGird.NewGirdType(gDoc, "BottomNone")
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp1).Set(1)
                    RevitLibIxreVik.RevitVersionClass.GetElemParameter(oneGird, Lp2).Set(0)
            End Select

            If oneGird Is Nothing Then
                Exit For
            End If



        Next
    End Sub


End Class
