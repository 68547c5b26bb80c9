' Applies a value edited in a property grid to Revit elements inside an external event, where the
' Revit API allows transactions. The caller fills listEle, key, newvalue and IsUpdataParameter,
' then raises the event. Execute updates each element in its own transaction and reports the
' collected failures in one dialog.
Imports Autodesk.Revit.UI

Imports Autodesk.Revit.DB

Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.ApplicationServices

Public Class UpdateRebarData
    Implements IExternalEventHandler


    ''' <summary>
    ''' Selects the mode: when True and newvalue is numeric, the parameter named in key is written;
    ''' otherwise the element's marker and rebar-id parameters are set.
    ''' </summary>
    Public IsUpdataParameter As Boolean = False
    Public insEle As Element = Nothing '修改的构件
    Public newvalue As String = ""
    Public key As String = ""
    Public listEle As List(Of Element)
    Public e As DevExpress.XtraVerticalGrid.Events.CellValueChangedEventArgs
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        If listEle IsNot Nothing Then
            Dim errMsg As String = ""
            For Each ele As Element In listEle
                If ele Is Nothing Then
                    Continue For
                End If
                ' One transaction per element, so a failure rolls back only that element and the
                ' loop continues.
                Dim t1 As Transaction = New Transaction(RebarFunc.PubModule.m_doc, "更新直筋")
                Try
                    t1.Start()
                    If IsUpdataParameter AndAlso IsNumeric(newvalue) Then
                        For Each p As Parameter In ele.Parameters
                            ' Matches the first parameter whose name occurs within key.
                            If key.Contains(p.Definition.Name) Then
                                If key = "钢筋间距" Then
                                    ' Spacing is set as a display string, which leaves unit
                                    ' parsing to Revit.
                                    p.SetValueString(newvalue.ToString)
                                Else
                                    ' Other numeric values are taken as millimetres and divided by
                                    ' 304.8 to give feet, Revit's internal length unit; e.g. 300
                                    ' becomes about 0.984.
                                    p.Set(newvalue / 304.8)
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        RevitLib.RevitDBOClass.SetPropertyValue(ele, "标记", "参数赋值", RebarFunc.PubModule.m_doc)
                        RevitLib.RevitDBOClass.SetPropertyValue(ele, "钢筋ID", newvalue, RebarFunc.PubModule.m_doc)
                    End If
                    t1.Commit()
                Catch ex As Exception
                    t1.RollBack()
                    errMsg &= ele.Id.ToString() & ": " & ex.Message & vbCrLf
                End Try
            Next
            If errMsg <> "" Then TaskDialog.Show("更新直筋", errMsg)
        End If
    End Sub
    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "创建直筋"
    End Function

End Class
