' Runs inside Revit's external event to add or remove one kind of staircase annotation in the
' active view, using the form state held in dataClass. The caller sets excute to choose the kind
' and IsOrNot to choose add or remove, then raises the event, and Execute branches on excute. Each
' new batch of element ids is stored in dataClass.EleDic under its TagType key. Later removal
' reads those ids back, either one kind at a time through DelEle or all kinds at once in case 7.
' Cases 7 and 8 detach the form's ViewActivated handler, and case 7 also deletes everything
' tracked and closes the form.
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports PlaneDrawLib.CreateStairsFrm
Imports FuncIxreVik.PubModule

Public Class LogoEventHandlerStairsTag
    Implements IExternalEventHandler
    ''' <summary>
    ''' Shared form state: supplies EleDic, the staircases in sc, the grids, the dimension type, and
    ''' the check boxes that are cleared when a batch creates nothing.
    ''' </summary>
    Public dataClass As StairsTag = Nothing
    Public uidoc As UIDocument = Nothing
    ''' <summary>
    ''' Chooses the Execute branch; case n handles TagType member n, so values 0 to 8 follow the
    ''' enum order and any other value does nothing.
    ''' </summary>
    Public excute As Integer = 0
    ''' <summary>
    ''' True adds annotations of the chosen kind and False removes them; cases 7 and 8 do not read
    ''' it.
    ''' </summary>
    Public IsOrNot As Boolean
    ''' <summary>
    ''' Members are used as Integer keys of EleDic, so their order must stay in step with the excute
    ''' cases and with the Integer that DelEle receives.
    ''' </summary>
    Public Enum TagType
        梯梁定位
        梯段水平
        梯段垂直
        高程点
        梯板厚
        层间平台厚
        轴网
        删除
        确定
    End Enum
    ''' <summary>
    ''' 竖直方向移动距离
    ''' </summary>
    ''' <remarks></remarks>
    Public VerticalTagMoveLen As Double = 2.2965879265091864
    ''' <summary>
    ''' 水平方向移动距离
    ''' </summary>
    ''' <remarks></remarks>
    Public HorizontalTagMoveLen As Double = 1.6404199475065617
    ''' <summary>
    ''' 梯梁标注
    ''' </summary>
    ''' <remarks></remarks>
    Public StairsBeamTagMoveLen As Double = 1.4763779527559056

    ''' <summary>
    ''' Revit calls this when the event is raised, so API calls here run in a valid context; a new
    ''' Transaction is created on every call.
    ''' </summary>
    Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim doc As Document = app.ActiveUIDocument.Document
        ' Created unstarted: case 7 and DelEle start it and then commit or roll it back, and the
        ' draw helpers that take it receive it in that state.
        Dim ts As New Transaction(doc, "eventhing")

        Select Case excute
            Case 0 '梯梁定位标注
                If IsOrNot Then
                    ' An existing key means this kind is already drawn, so a repeated add does
                    ' nothing instead of duplicating annotations.
                    If dataClass.EleDic.ContainsKey(TagType.梯梁定位) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        ' The list is registered before drawing, so ids that the helper appends
                        ' are tracked even if it throws part way through.
                        dataClass.EleDic.Add(TagType.梯梁定位, TagList)
                        Try
                            PlaneDrawLib.CreateStairsFrm.DrawStairsBeamTag(doc, doc.ActiveView.CropBox.Transform, dataClass.listGrids, doc.ActiveView, ts, dataClass.DimensionTypeGrid, Me.StairsBeamTagMoveLen, TagList)
                        Catch ex As Exception
                            ' A failure is only reported; the key stays, so any ids appended
                            ' before the error can still be removed by DelEle.
                            MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                        End Try

                        ' When nothing was created, the check box is cleared to match; the empty
                        ' entry stays in EleDic until DelEle removes it, and until then further
                        ' adds of this kind return early.
                        If dataClass.EleDic.ContainsKey(TagType.梯梁定位) AndAlso dataClass.EleDic(TagType.梯梁定位).Count = 0 Then
                            dataClass.ceTLDW.Checked = False
                        End If
                    End If
                Else
                    ' Remove path: deletes this kind's tracked ids and drops its key, so the kind
                    ' can be drawn again later.
                    DelEle(TagType.梯梁定位, ts)
                End If
            Case 1 '梯段水平标注
                If IsOrNot Then
                    If dataClass.EleDic.ContainsKey(TagType.梯段水平) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        dataClass.EleDic.Add(TagType.梯段水平, TagList)
                        ' Each staircase gets its own Try, so a failure shows a message and the
                        ' loop continues with the next staircase.
                        For Each sts As Staircases In dataClass.sc
                            Try
                                PlaneDrawLib.CreateStairsFrm.DrawHorizontalTag(doc, doc.ActiveView.CropBox.Transform, sts, dataClass.listGrids, doc.ActiveView, dataClass.DimensionTypeGrid, Me.HorizontalTagMoveLen, TagList)
                            Catch ex As Exception
                                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                            End Try
                        Next


                        If dataClass.EleDic.ContainsKey(TagType.梯段水平) AndAlso dataClass.EleDic(TagType.梯段水平).Count = 0 Then
                            dataClass.ceTDSP.Checked = False
                        End If
                    End If
                Else
                    DelEle(TagType.梯段水平, ts)
                End If
            Case 2 '梯段垂直标注
                If IsOrNot Then
                    If dataClass.EleDic.ContainsKey(TagType.梯段垂直) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        dataClass.EleDic.Add(TagType.梯段垂直, TagList)
                        For Each sts As Staircases In dataClass.sc
                            Try
                                ' The offset is passed as is, so 2.2966 stays 2.2966.
                                PlaneDrawLib.CreateStairsFrm.DrawVerticalTag(doc, doc.ActiveView.CropBox.Transform, sts, doc.ActiveView.BoundingBox(doc.ActiveView).Max, doc.ActiveView.BoundingBox(doc.ActiveView).Min, doc.ActiveView, ts, dataClass.DimensionTypeGrid, Me.VerticalTagMoveLen, TagList)
                            Catch ex As Exception
                                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                            End Try
                        Next

                        If dataClass.EleDic.ContainsKey(TagType.梯段垂直) AndAlso dataClass.EleDic(TagType.梯段垂直).Count = 0 Then
                            dataClass.ceTDCZ.Checked = False
                        End If
                    End If
                Else
                    DelEle(TagType.梯段垂直, ts)
                End If
            Case 3 '高程点
                If IsOrNot Then
                    If dataClass.EleDic.ContainsKey(TagType.高程点) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        dataClass.EleDic.Add(TagType.高程点, TagList)
                        For Each sts As Staircases In dataClass.sc
                            Try
                                PlaneDrawLib.CreateStairsFrm.DrawSpotElevation(doc, doc.ActiveView.CropBox.Transform, sts, doc.ActiveView, ts, dataClass.DimensionTypeGrid, TagList)
                            Catch ex As Exception
                                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                            End Try
                        Next

                        If dataClass.EleDic.ContainsKey(TagType.高程点) AndAlso dataClass.EleDic(TagType.高程点).Count = 0 Then
                            dataClass.ceGCD.Checked = False
                        End If
                    End If
                Else
                    DelEle(TagType.高程点, ts)
                End If
            Case 4 '梯板厚
                If IsOrNot Then
                    If dataClass.EleDic.ContainsKey(TagType.梯板厚) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        dataClass.EleDic.Add(TagType.梯板厚, TagList)
                        ' DrawRunTag fills this across all staircases; TrimStart strips the
                        ' leading separator when it is shown, so "、12、34" is displayed as "12、34".
                        Dim NotInView As String = ""
                        For Each sts As Staircases In dataClass.sc
                            Try
                                PlaneDrawLib.CreateStairsFrm.DrawRunTag(doc, sts.Runs, doc.ActiveView, dataClass.DimensionTypeGrid, ts, TagList, NotInView)
                            Catch ex As Exception
                                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                            End Try
                        Next

                        ' One combined message is shown after the loop rather than one per
                        ' staircase.
                        If NotInView <> "" Then
                            MsgBox("视图中包含未与视图平行的梯板（Id：" & NotInView.TrimStart("、"c) & ")，这些梯板无法标注。", vbInformation, "提示")
                        End If

                        If dataClass.EleDic.ContainsKey(TagType.梯板厚) AndAlso dataClass.EleDic(TagType.梯板厚).Count = 0 Then
                            dataClass.ceTBH.Checked = False
                        End If
                    End If
                Else
                    DelEle(TagType.梯板厚, ts)
                End If
            Case 5 '层间平台厚
                If IsOrNot Then
                    If dataClass.EleDic.ContainsKey(TagType.层间平台厚) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        dataClass.EleDic.Add(TagType.层间平台厚, TagList)
                        For Each sts As Staircases In dataClass.sc
                            Try
                                PlaneDrawLib.CreateStairsFrm.DrawLandingTag(doc, sts.Landings, uidoc.ActiveView, dataClass.DimensionTypeGrid, ts, TagList)
                            Catch ex As Exception
                                MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                            End Try
                        Next

                        If dataClass.EleDic.ContainsKey(TagType.层间平台厚) AndAlso dataClass.EleDic(TagType.层间平台厚).Count = 0 Then
                            dataClass.ceJCPT.Checked = False
                        End If
                    End If
                Else
                    DelEle(TagType.层间平台厚, ts)
                End If

            Case 6 '轴网
                If IsOrNot Then
                    If dataClass.EleDic.ContainsKey(TagType.轴网) Then
                        Return
                    Else
                        Dim TagList As New List(Of ElementId)
                        dataClass.EleDic.Add(TagType.轴网, TagList)
                        Try
                            ' The grid dimensions span the active view's crop box corners and are
                            ' placed using the crop box transform.
                            PlaneDrawLib.CreateStairsFrm.DrawGridTag(doc, dataClass.listGrids, uidoc.ActiveView.CropBox.Min, uidoc.ActiveView.CropBox.Max, uidoc.ActiveView, ts, dataClass.DimensionTypeGrid, uidoc.ActiveView.CropBox.Transform, TagList)
                        Catch ex As Exception
                            MsgBox(ex.Message & ex.StackTrace, vbInformation, "提示")
                        End Try

                        If dataClass.EleDic.ContainsKey(TagType.轴网) AndAlso dataClass.EleDic(TagType.轴网).Count = 0 Then
                            dataClass.ceZW.Checked = False
                        End If
                    End If
                Else
                    DelEle(TagType.轴网, ts)
                End If
            Case 7 '删除
                Try
                    ' One transaction deletes every tracked annotation of every kind.
                    ts.Start("楼梯剖面标注取消")
                    For Each ids As List(Of ElementId) In dataClass.EleDic.Values
                        For Each id As ElementId In ids
                            ' 描述 is read before the delete while the element still exists; any
                            ' value other than empty, 分 or 总 is split on underscores into extra
                            ' ids, so "101_102" also deletes elements 101 and 102.
                            Dim value As String = RevitLibIxreVik.RevitDBOClass.GetPropertyValue(doc.GetElement(id), "描述", doc)
                            Try
                                ' Each delete has its own Try, so an id that is already gone does
                                ' not stop the loop or the transaction.
                                doc.Delete(id)
                            Catch ex As Exception

                            End Try

                            If value <> "" AndAlso value <> "分" AndAlso value <> "总" Then
                                Dim groupIds() As String = value.Split("_"c)
                                For Each groupId As String In groupIds
                                    Try
                                        ' CInt throws on a non-numeric part; the surrounding Try
                                        ' swallows that error and skips only that part.
                                        doc.Delete(New ElementId(CInt(groupId)))
                                    Catch ex As Exception

                                    End Try
                                Next
                            End If
                        Next
                    Next
                    ts.Commit()
                Catch ex As Exception
                    ' An error outside the inner Try blocks undoes every deletion made in this
                    ' pass.
                    ts.RollBack()
                End Try
                ' Runs whether the transaction committed or rolled back, and the form is closed
                ' afterwards.
                RemoveHandler uidoc.Application.ViewActivated, AddressOf dataClass.ViewActived
                dataClass.Close()
            Case 8 '确定
                ' Confirm keeps every annotation and only stops reacting to view changes.
                RemoveHandler uidoc.Application.ViewActivated, AddressOf dataClass.ViewActived
        End Select
    End Sub
    ''' <summary>
    ''' 删除摸个Tag
    ''' </summary>
    ''' <param name="ind"></param>
    ''' <param name="ts"></param>
    Public Sub DelEle(ind As Integer, ts As Transaction)
        ' ind is a TagType value and a missing key is ignored; each id is deleted separately with
        ' failures skipped, and the key is removed even after a rollback, so those ids are no
        ' longer tracked.
        If dataClass.EleDic.ContainsKey(ind) Then
            Try
                ts.Start("梯板厚标注取消")
                For Each x As ElementId In dataClass.EleDic.Item(ind)
                    Try
                        doc.Delete(x)
                    Catch ex As Exception

                    End Try
                Next
                ts.Commit()
            Catch ex As Exception
                ts.RollBack()
            End Try
            dataClass.EleDic.Remove(ind)
        End If
    End Sub
    ''' <summary>
    ''' Name Revit reports for this handler.
    ''' </summary>
    Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class
