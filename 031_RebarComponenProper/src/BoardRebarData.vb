' Lets a property grid edit one rebar family symbol, mElem. Each property setter checks and
' normalizes the typed text, stores it in its p* field, and then queues the matching DoFunc*
' callback through RevitLib.RevitCommandManager.SendCommand. Each callback opens a transaction,
' writes the stored field into mElem's parameters, and commits in Finally. Callbacks read only the
' p* fields and never the setter argument, so a field must be assigned before its command is sent.
' A rejected input shows a MsgBox and returns without changing the field or sending a command.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports System.ComponentModel
Imports Autodesk.Revit.DB.Structure
Imports RevitLib.RevitDBOClass
Imports RegexLib
Imports RebarFunc.PubModule
Imports FuncIxreVik.PubModule
Imports NetExtension


Public Class BoardRebarData
    ''' <summary>
    ''' The symbol being edited. Every setter and callback reads it. DoFuncSide converts it to
    ''' FamilySymbol, and the name check compares its Id against other symbols.
    ''' </summary>
    Public mElem As Element = Nothing
    ''' <summary>
    ''' Backing values shown by the grid. A setter assigns its field only after validation passes,
    ''' and the queued callback reads the field later.
    ''' </summary>
    Public pName As String = "", pValue As String = "", pType As String = ""
    Public pSide As String = "", pUp As String = "", pDown As String = "", pLength As String = "", pMD As String = ""

    ''' <summary>
    ''' Upper-cases ASCII a–z by subtracting 32 from the character code, so "c12@150" becomes
    ''' "C12@150". All other characters pass through unchanged, and empty input returns "".
    ''' </summary>
    Public Shared Function ConvertValue(value As String, IsFSJ As Boolean) As String
        If value = "" Then Return ""
        Dim ret As String = ""
        For i As Integer = 0 To value.Length - 1
            Dim s As String = value.ElementAt(i)
            If Asc(s) >= 97 AndAlso Asc(s) <= 122 Then
                s = Chr(Asc(s) - 32)
            End If
            ' Runs after the case step. Only the full-width capital Ｌ is turned into "L", and only
            ' when IsFSJ is False, so the FSJ class keeps it as typed.
            If Not IsFSJ AndAlso s = "Ｌ" Then s = "L"
            ret += s
        Next
        Return ret
    End Function

    <DisplayName("名称编号")>
    Public Property mName As String
        Get
            Return pName
        End Get
        Set(value As String)
            ' An empty name is rejected before any lookup, so pName keeps its old value.
            If value = "" Then
                MsgBox("钢筋的名称编号不能为空！", , "提示")
                Return
            End If
            ' Gathers every FamilySymbol in the stiffener or generic-model category; these are the
            ' candidates for a name clash.
            Dim curFamDefault0 As New ElementCategoryFilter(BuiltInCategory.OST_StructuralStiffener)
            Dim curFamDefault As New ElementCategoryFilter(BuiltInCategory.OST_GenericModel)
            Dim orFil As New LogicalOrFilter(curFamDefault0, curFamDefault)
            Dim familySymbolList As List(Of Element) = New FilteredElementCollector(m_doc).OfClass(GetType(FamilySymbol)).WherePasses(orFil).ToElements()

            ' Only symbols whose "钢筋类型" equals mElem's own value are compared. The same name under
            ' a different rebar type is therefore allowed.
            Dim curRebarType As String = GetPropertyValue(mElem, "钢筋类型", m_doc)
            For Each s In familySymbolList
                Dim t = GetPropertyValue(s, "钢筋类型", m_doc)
                If t = curRebarType Then
                    ' Skips mElem itself, so re-entering the current name, or changing only its
                    ' case, is not reported as a duplicate.
                    If s.Id.IntegerValue = mElem.Id.IntegerValue Then
                        Continue For
                    End If
                    ' The comparison ignores case: a new name "ab1" clashes with an existing
                    ' "AB1".
                    If UCase(value) = UCase(s.Name) Then
                        MsgBox("该钢筋类型已有同名钢筋族，请换个名称吧！", , "提示")
                        Return
                    End If
                End If
            Next
            pName = value

            ' Queues DoFuncName, which reads pName, so pName has to be assigned on the line above
            ' first.
            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncName)
        End Set
    End Property

    Public Sub DoFuncName(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)
        Dim m_Transaction As New Transaction(m_doc, "修改名称编号")

        Try
            NewCustomRebarClass.TransactionStart(m_Transaction)
            ' Renames the symbol and writes the "名称编号" parameter so the two stay equal. The loop
            ' does not exit early, so every parameter with that name gets the value.
            mElem.Name = pName
            For Each p As Parameter In mElem.Parameters
                If p.Definition.Name = "名称编号" Then
                    p.Set(pName)
                End If
            Next
        Catch ex As Exception
        Finally
            ' Commit sits in Finally and Catch swallows errors, so any writes made before an
            ' exception are still committed.
            NewCustomRebarClass.TransactionCommit(m_Transaction)
        End Try
    End Sub

    <DisplayName("钢筋型号")>
    Public Overloads Property mValue As String
        Get
            Return pValue
        End Get
        Set(value As String)
            If value = "" Then
                MsgBox("钢筋的钢筋型号不能为空！", , "提示")
                Return
            End If
            ' FSJ values are converted with IsFSJ True, so a full-width Ｌ stays as typed. All
            ' other classes turn it into "L".
            If NewCustomRebarClass.m_classId = NewCustomRebarClass.fsjClassid Then
                value = ConvertValue(value, True)
            Else
                value = ConvertValue(value, False)
            End If

            Dim errMsg As String = ""
            ' The pattern depends on the class id. For example, mdj accepts "12@150", lj accepts
            ' "12@200-L150/20", fsj accepts "3-R1-C12", and the fallback accepts "12-150-20". When
            ' Verify fails, the errMsg it fills in is shown.
            If NewCustomRebarClass.m_classId = NewCustomRebarClass.mdjClassid Then
                ' The "." in this pattern allows one optional character of any kind between the
                ' two digit groups.
                If Not RegexClass.Verify("^[0-9]{1,2}@[0-9]{2,4}.{0,1}[0-9]{0,3}$", value.ToUpper(), errMsg) And value <> "" Then
                    MsgBox(errMsg, , "提示")
                    Return
                End If
            ElseIf NewCustomRebarClass.m_classId = NewCustomRebarClass.ljClassid Then
                If Not RegexClass.Verify("^[1-9]{1}[0-9]@[0-9]{2,4}-L[1-9]{1}[0-9]{2,3}/[0-9]{2,3}$", value.ToUpper(), errMsg) And value <> "" Then
                    MsgBox(errMsg, , "提示")
                    Return
                End If
            ElseIf NewCustomRebarClass.m_classId = NewCustomRebarClass.fsjClassid Then
                If Not RegexClass.Verify("^([1-9][0-9]|[1-9]){1}-[RHB]{1}[0-9]{1}-[A-Z]{1,}[0-9]{2,}$", value.ToUpper(), errMsg) And value <> "" Then
                    MsgBox(errMsg, , "提示")
                    Return
                End If
            Else
                If Not RegexClass.Verify("^([1-9]{1}[0-9]{1,3}-){2}[0-9]{2,3}$", value.ToUpper(), errMsg) And value <> "" Then
                    MsgBox(errMsg, , "提示")
                    Return
                End If
            End If

            pValue = value

            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncValue)
        End Set
    End Property

    Public Sub DoFuncValue(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)
        Dim m_Transaction As New Transaction(m_doc, "修改名称编号")

        Try
            NewCustomRebarClass.TransactionStart(m_Transaction)
            ' Writes the value to "钢筋型号" through SetPropertyValue, then also copies it into the
            ' "名称" parameter below.
            SetPropertyValue(mElem, "钢筋型号", pValue, m_doc)

            For Each p As Autodesk.Revit.DB.Parameter In mElem.Parameters
                If p.Definition.Name = "名称" Then
                    p.Set(pValue)
                    ' For non-FSJ classes the loop stops at the first "名称". For FSJ it continues,
                    ' and the block below runs for every parameter.
                    If NewCustomRebarClass.m_classId <> NewCustomRebarClass.fsjClassid Then Exit For
                End If
                If NewCustomRebarClass.m_classId = NewCustomRebarClass.fsjClassid Then
                    Dim GSQX = GetPropertyValue(mElem, "钢筋型号", m_doc)
                    GSQX.Split()
                    ' The spec is the last "-" segment: "3-R1-C12" gives "C12". If there is no
                    ' "-", Split returns the whole string as its only element, so temp is never
                    ' empty.
                    Dim temp() As String = GSQX.Split("-")
                    Dim cur As String = temp.ElementAt(temp.Count - 1)

                    SetPropertyValue(mElem, "钢筋规格", cur, m_doc)
                End If
            Next

        Catch ex As Exception
        Finally
            NewCustomRebarClass.TransactionCommit(m_Transaction)
        End Try

    End Sub


    ''' <summary>
    ''' Read-only in the grid. pType is filled only from outside this class.
    ''' </summary>
    <DisplayName("钢筋类型")>
    Public ReadOnly Property mType As String
        Get
            Return pType
        End Get
    End Property


    <DisplayName("标注起始位置")>
    Public Property mSide As String
        Get
            Return pSide
        End Get
        Set(value As String)
            ' No validation here: any text, including "", is stored and sent.
            pSide = value
            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncSide)
        End Set
    End Property

    Public Sub DoFuncSide(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)

        Dim m_Transaction As New Transaction(m_doc, "修改名称编号")

        Try
            NewCustomRebarClass.TransactionStart(m_Transaction)

            SetPropertyValue(mElem, "标注起始面", pSide, m_doc)

            ' Scans all parameters for "钢筋类型". The last match wins, and rclasstype stays "" if
            ' there is none.
            Dim rclasstype As String = ""
            For Each p As Parameter In mElem.Parameters
                If p.Definition.Name = "钢筋类型" Then
                    rclasstype = p.AsString
                End If
            Next

            ' The outer loop variable is not used. Each pass only branches on rclasstype, which is
            ' the same for every pass.
            For Each p As Parameter In mElem.Parameters

                If rclasstype <> "柱筋" AndAlso rclasstype <> "墙筋" Then

                    ' For these four types, "标注起始面" is a family-type parameter, and one of its
                    ' allowed elements is chosen by name. If the allowed names were "上" and "下", a
                    ' pSide of "上部" would pick the first. Index 1 is read only when the first name
                    ' is not contained in pSide.
                    If rclasstype = "梁筋" OrElse rclasstype = "修井" OrElse rclasstype = "基坑" OrElse rclasstype = "线槽" Then
                        Dim fSymbol As FamilySymbol = mElem
                        For Each p1 As Parameter In fSymbol.Parameters
                            If p1.Definition.Name = "标注起始面" Then
                                Dim paramList As List(Of ElementId) = fSymbol.Family.GetFamilyTypeParameterValues(p1.Id).ToList()
                                If pSide.Contains(m_doc.GetElement(paramList(0)).Name) Then
                                    p1.Set(paramList(0))
                                ElseIf pSide.Contains(m_doc.GetElement(paramList(1)).Name) Then
                                    p1.Set(paramList(1))
                                End If
                            End If
                        Next
                        ' Leaves the outer loop after the first pass for these four types. Any
                        ' other type outside column and wall gets only the SetPropertyValue write
                        ' above.
                        Exit For
                    End If

                Else
                    ' For column and wall rebar, the parameter holds an integer code: 端头 0, 尾部 1,
                    ' 始端 2, 末端 3. Any other pSide leaves it unchanged. Exit For ends only the
                    ' inner loop, so each outer pass writes the same code again.
                    Dim fSymbol As FamilySymbol = mElem
                    For Each s As Parameter In fSymbol.Parameters
                        If s.Definition.Name = "标注起始面" Then
                            Select Case pSide
                                Case "尾部"
                                    '设置尾部
                                    s.Set(1)
                                    Exit For
                                Case "端头"
                                    s.Set(0)
                                    Exit For
                                Case "始端"
                                    '设置始端
                                    s.Set(2)
                                    Exit For
                                Case "末端"
                                    s.Set(3)
                                    Exit For
                            End Select
                        End If
                    Next
                End If

            Next

        Catch ex As Exception
        Finally
            NewCustomRebarClass.TransactionCommit(m_Transaction)
        End Try
    End Sub

    <DisplayName("上部受力筋")>
    Public Overloads Property mUp As String
        Get
            Return pUp
        End Get
        Set(value As String)
            If value = "" Then
                MsgBox("钢筋的钢筋型号不能为空！", , "提示")
                Return
            End If
            ' Upper-case conversion uses IsFSJ False, so a full-width Ｌ becomes "L" whatever the
            ' class id.
            value = ConvertValue(value, False)
            Dim errMsg As String = ""
            ' Verify receives the text "上部受力筋" as its first argument rather than an inline
            ' pattern, so what it accepts is decided inside RegexClass.
            If Not RegexClass.Verify("上部受力筋", value.ToUpper(), errMsg) And value <> "" Then
                MsgBox(errMsg, , "提示")
                Return
            End If


            pUp = value

            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncUp)
        End Set
    End Property

    Public Sub DoFuncUp(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)
        Dim m_Transaction As New Transaction(m_doc, "修改名称编号")
        Try
            NewCustomRebarClass.TransactionStart(m_Transaction)
            ' Writes through SetPropertyValue and then sets the first parameter with the same name
            ' directly.
            SetPropertyValue(mElem, "上部受力筋", pUp, m_doc)
            For Each p As Parameter In mElem.Parameters
                If p.Definition.Name = "上部受力筋" Then
                    p.Set(pUp)
                    Exit For
                End If
            Next

        Catch ex As Exception
        Finally
            NewCustomRebarClass.TransactionCommit(m_Transaction)
        End Try
    End Sub

    <DisplayName("下部受力筋")>
    Public Overloads Property mDown As String
        Get
            Return pDown
        End Get
        Set(value As String)
            If value = "" Then
                MsgBox("钢筋的钢筋型号不能为空！", , "提示")
                Return
            End If
            value = ConvertValue(value, False)

            Dim errMsg As String = ""
            ' Verify gets the same first argument as in mUp, so top and bottom bars accept the
            ' same forms.
            If Not RegexClass.Verify("上部受力筋", value.ToUpper(), errMsg) And value <> "" Then
                MsgBox(errMsg, , "提示")
                Return
            End If

            pDown = value

            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncDown)
        End Set
    End Property

    Public Sub DoFuncDown(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)

        Dim m_Transaction As New Transaction(m_doc, "修改名称编号")
        Try
            NewCustomRebarClass.TransactionStart(m_Transaction)
            ' Same double write as DoFuncUp, but to "下部受力筋".
            SetPropertyValue(mElem, "下部受力筋", pDown, m_doc)

            For Each p As Parameter In mElem.Parameters
                If p.Definition.Name = "下部受力筋" Then
                    p.Set(pDown)
                    Exit For
                End If
            Next

        Catch ex As Exception
        Finally
            NewCustomRebarClass.TransactionCommit(m_Transaction)
        End Try
    End Sub


    <DisplayName("板带宽度")>
    Public Overloads Property mLength As String
        Get
            Return pLength
        End Get
        Set(value As String)
            If value = "" Then
                MsgBox("钢筋的钢筋型号不能为空！", , "提示")
                Return
            End If
            value = ConvertValue(value, False)
            Dim errMsg As String = ""
            ' The pattern has no ^ or $ anchors. A value such as "12@150/8@200" fits, and the
            ' pattern may also be found inside longer text.
            If Not RegexClass.Verify("[0-9]{0,3}@[0-9]{2,3}/[0-9]{0,2}@[0-9]{2,3}", value.ToUpper(), errMsg) And value <> "" Then
                MsgBox(errMsg, , "提示")
                Return
            End If

            pLength = value

            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncLength)
        End Set
    End Property

    Public Sub DoFuncLength(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)
        Dim m_Transaction As New Transaction(m_doc, "修改名称编号")
        Try
            NewCustomRebarClass.TransactionStart(m_Transaction)
            ' Stores the raw text under "板带宽度". The "宽度" parameter below is set through
            ' SetValueString, which parses the text as a formatted value with units instead of
            ' storing it as a string.
            SetPropertyValue(mElem, "板带宽度", pLength, m_doc)

            For Each p As Parameter In mElem.Parameters
                If p.Definition.Name = "宽度" Then
                    p.SetValueString(pLength)
                    Exit For
                End If
            Next

        Catch ex As Exception
        Finally
            NewCustomRebarClass.TransactionCommit(m_Transaction)
        End Try
    End Sub


    <DisplayName("选择")>
    Public Property mMD As String
        Get
            Return pMD
        End Get
        Set(value As String)
            ' Only pMD is stored. DoFuncMD ignores it and applies the handler's dic, so setting
            ' this property triggers a bulk write.
            pMD = value
            RevitLib.RevitCommandManager.SendCommand(AddressOf DoFuncMD)
        End Set
    End Property

    Public Sub DoFuncMD(app As Autodesk.Revit.UI.UIApplication, ParamArray args() As Object)
        Dim t As New Transaction(doc, "修改参数")
        Try
            NewCustomRebarClass.TransactionStart(t)
            ' Each dic entry first goes through SetPropertyValue. A few keys then get an extra
            ' direct parameter write with their own conversion.
            For Each kv In NewCustomRebarClass.m_Handler.dic
                SetPropertyValue(mElem, kv.Key, kv.Value, m_doc)

                If kv.Key = "钢筋型号" Then
                    For Each p As Parameter In mElem.Parameters
                        If p.Definition.Name = "名称" Then
                            p.Set(kv.Value)
                            Exit For
                        End If
                    Next
                End If
                If kv.Key = "柱筋个数" Then
                    For Each p As Parameter In mElem.Parameters
                        If p.Definition.Name = "柱筋个数" Then
                            ' Converted to Integer before setting, so "4" becomes 4. Text that
                            ' does not convert raises an error, and nothing here catches it.
                            Dim num As Integer = kv.Value
                            p.Set(num)
                            Exit For
                        End If
                    Next
                End If
                If kv.Key = "墙筋个数" Then
                    For Each p As Parameter In mElem.Parameters
                        If p.Definition.Name = "墙筋个数" Then
                            ' Passed as is, with no Integer conversion, unlike "柱筋个数" and "钢筋间距".
                            p.Set(kv.Value)
                            Exit For
                        End If
                    Next
                End If
                If kv.Key = "钢筋间距" Then
                    For Each p As Parameter In mElem.Parameters
                        If p.Definition.Name = "钢筋间距" Then
                            Dim num As Integer = kv.Value
                            p.Set(num)
                            Exit For
                        End If
                    Next
                End If
                If kv.Key = "网片" Then
                    For Each p As Parameter In mElem.Parameters
                        If p.Definition.Name = "网片" Then
                            ' The "网片" type is changed only when the current display text does not
                            ' already contain the value. The first allowed element whose name
                            ' contains the value is then chosen.
                            If Not p.AsValueString().Contains(kv.Value) Then
                                Dim nList = (TryCast(mElem, FamilySymbol)).Family.GetFamilyTypeParameterValues(p.Id).ToList
                                For Each s In nList
                                    Dim el = doc.GetElement(s)
                                    If el.Name.Contains(kv.Value) Then
                                        p.Set(s)
                                        Exit For
                                    End If
                                Next
                            End If
                            Exit For
                        End If
                    Next
                End If


            Next
            ' Refreshes the grid row for the current board rebar data before the commit in
            ' Finally. With no Catch in this method, an error propagates to the caller after the
            ' commit.
            NewCustomRebarClass.m_Handler.m_Form.RefreshGrid(NewCustomRebarClass.currBoardRebarData.mElem.Id.IntegerValue)
        Finally
            NewCustomRebarClass.TransactionCommit(t)
        End Try
    End Sub


End Class
