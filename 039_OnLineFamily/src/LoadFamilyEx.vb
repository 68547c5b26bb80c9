' Revit external event handler: callers set familyName and funName, and Execute then runs on
' Revit's API context. "LoadFamily" finds the named family in the document or loads it from an
' OnLineFamily folder beside the add-in assembly. "Set" does the same, then picks the family's
' first type and asks Revit to let the user place it. Each call uses one transaction, rolled back
' if an error escapes while it is open.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
''' <summary>
''' 打开软件加载族文件，并插入到文档中
''' </summary>
''' <remarks></remarks>
Public Class LoadFamilyEx
    Implements IExternalEventHandler
    Public familyName As String = ""
    Public funName As String = ""
    Dim doc As Document
    Dim uiapp As UIApplication
    '用于插入到模型中的族文件
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        doc = app.ActiveUIDocument.Document
        uiapp = app
        Using tran As Transaction = New Transaction(doc, "LoadFamily")
            Dim ele As Element
            ' An empty familyName skips all work, and any other funName value does nothing.
            If familyName <> "" Then
                Try
                    Select Case funName
                        Case "LoadFamily"
                            tran.Start()
                            GetFamily()
                            tran.Commit()
                        Case "Set"
                            tran.Start()
                            ele = GetElemType()
                            tran.Commit()
                            ' Placement is requested after the commit so the type already exists
                            ' in the document; a failure here, including a Nothing ele when no
                            ' type was found, shows a message instead.
                            Try
                                uiapp.ActiveUIDocument.PostRequestForElementTypePlacement(ele)
                            Catch ex As Exception
                                MsgBox("此族参数不单一,不支持布置！", , "提示")
                            End Try
                    End Select
                Catch ex As Exception
                    ' The error may come before Start or after Commit, so rollback is tried only
                    ' while the transaction is still open.
                    If tran.HasStarted() AndAlso Not tran.HasEnded() Then
                        tran.RollBack()
                    End If
                    TaskDialog.Show("提示", ex.Message)
                End Try
            End If
        End Using
    End Sub
    Private Function GetElemType() As Element
        Dim mEle As Element = Nothing
        Dim fml As Family = GetFamily()
        If fml Is Nothing Then
            Return Nothing
        End If
        Dim list As List(Of Element) = GetFamilySymbols(fml)
        If list IsNot Nothing AndAlso list.Count <> 0 Then
            mEle = list(0)
        End If
        Return mEle
    End Function

    Function GetFamilySymbols(fm As Family) As List(Of Element)

        Dim l_es As New List(Of Element)
        For Each i As ElementId In fm.GetFamilySymbolIds
            Dim ele As Element = fm.Document.GetElement(i)
            l_es.Add(ele)
        Next
        Return l_es

    End Function
    Private Function GetFamily() As Family
        Dim retFamily As Family = Nothing
        Dim fmCollector As New FilteredElementCollector(doc)
        fmCollector.OfClass(GetType(Family))
        Dim fis As IList(Of Element) = fmCollector.ToElements()
        If fis IsNot Nothing AndAlso fis.Count <> 0 Then
            For Each dfm As Family In fis
                If dfm.Name = familyName Then
                    retFamily = dfm
                    Exit For
                End If
            Next
        End If
        ' The path is <assembly folder>\OnLineFamily\<familyName>.rfa, and Dir finds no match when
        ' that file is absent.
        If retFamily Is Nothing Then '如果检索到 直接返回  没有检索到 进行载入
            Dim fmName As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location) & "\OnLineFamily\" & familyName & ".rfa"
            If Dir(fmName) = "" Then
                TaskDialog.Show("提示", "模型中没有该族:" & familyName & ".rfa")
                Return Nothing
            Else
                ' LoadFamily fills retFamily through its ByRef argument, so callers see failure as
                ' retFamily staying Nothing.
                doc.LoadFamily(fmName, retFamily)
            End If
        End If
        Return retFamily
    End Function

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "LoadFamily"
    End Function
End Class
