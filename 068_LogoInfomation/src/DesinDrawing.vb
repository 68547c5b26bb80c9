' Turns Revit views into sheets. The event handler is given view ids and a title block name before
' its external event is raised. It then calls CreateDraw once per view inside Revit's API context
' and opens the first sheet returned. The three-argument CreateDraw reuses a sheet that already
' shows the view, or else builds a sheet with the chosen title block and lays views out in two
' columns. The two-argument overload reads the title block name from a settings type and places
' all views side by side on one sheet named DrawingPic.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.DB.Structure.StructuralType
Imports Autodesk.Revit.Exceptions
Imports Autodesk.Revit.UI
Imports RevitLib

Public Class DesinDrawingEventHandler
    Implements IExternalEventHandler

    ''' <summary>
    ''' Execute reads both this list and tkValue, so both must be filled before the external event
    ''' is raised.
    ''' </summary>
    Public viewList As New List(Of ElementId) '视口列表
    Public tkValue As String = ""
    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements IExternalEventHandler.Execute

        '创建图纸
        Dim view As ViewSheet = Nothing
        ' Each view is passed in its own one-item list, so each view gets its own sheet. The local
        ' list also keeps CreateDraw's removals out of viewList.
        For Each item As ElementId In viewList
            Dim itemList As New List(Of ElementId)
            itemList.Add(item)
            Dim views As ViewSheet = DesinDrawing.CreateDraw(app.ActiveUIDocument.Document, itemList, tkValue) '创建视图
            If view Is Nothing Then

                view = views '选择打开第一个视图
            End If


        Next
        ' Only the first returned sheet is activated; the later sheets are created but not opened.
        app.ActiveUIDocument.ActiveView = view

        MsgBox("生成图纸成功", , "提示")
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function

End Class
Public Class DesinDrawing
    ''' <summary>
    ''' Ids of views already placed on any sheet are removed from viewList in place. If none remain,
    ''' the sheet holding them is returned instead of a new one.
    ''' </summary>
    Public Shared Function CreateDraw(doc As Document, viewList As List(Of ElementId), tkValue As String) As ViewSheet

        Dim tf As New Transaction(doc, "Eventhingto")
        Dim fs1 As FamilySymbol = Nothing
        tf.Start()
        ' These four GetFamily calls run in their own transaction, which is committed before the
        ' title block types are collected below.
        RevitLib.CreateDetailElement.GetFamily(doc, "A0 公制")
        RevitLib.CreateDetailElement.GetFamily(doc, "A1 公制")
        RevitLib.CreateDetailElement.GetFamily(doc, "A2 公制")
        RevitLib.CreateDetailElement.GetFamily(doc, "A3 公制")
        tf.Commit()

        Dim titleIns As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements

        ' The match on tkValue is exact. Without a match, the first title block type is used; with
        ' no title block types at all, fs1 stays Nothing and the sheet gets no title block.
        For Each nfd As Element In titleIns
            If nfd.Name = tkValue Then
                fs1 = nfd
                Exit For
            End If

        Next
        If fs1 Is Nothing Then
            If titleIns.Count > 0 Then
                fs1 = titleIns(0)
            End If


        End If
        Dim viewShea As ViewSheet = Nothing
        '判断已创建的图纸里是否有目标视图


        Dim sheetList As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ViewSheet)).ToElements
        For Each e As Element In sheetList
            Dim viewSheet As ViewSheet = TryCast(e, ViewSheet)
            ' The loop runs backwards so that RemoveAt does not shift indexes still to be checked.
            ' If views sit on several sheets, viewShea ends as the last matching sheet in
            ' collector order.
            For i = viewList.Count - 1 To 0 Step -1
                If viewSheet.GetAllPlacedViews.Contains(viewList(i)) Then
                    viewShea = viewSheet

                    viewList.RemoveAt(i)
                End If

            Next

        Next
        ' A partly placed list still gets a new sheet, but only for the views that are left.
        If viewList.Count = 0 Then
            Return viewShea
        End If
        Dim sh As New List(Of FamilyInstance)

        Dim ty As ElementId = Nothing '图纸视口类型
        Dim idd As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements

        ' Looks for the viewport type 无标题 in family 视口. If it is absent, ty stays Nothing and
        ' viewports keep their default type.
        For Each d As Element In idd
            Dim elemenTy As ElementType = TryCast(d, ElementType)
            If elemenTy.Name = "无标题" Then
                If elemenTy.FamilyName = "视口" Then
                    ty = d.Id
                    Exit For
                End If

            End If
        Next


        '创建新的图纸以及标题栏
        Try
            '*********************************事务组1
            tf.Start()
            ' The sheet is created without a title block, which is added afterwards as an instance
            ' at (4,0,0). The sheet is named after the first remaining view.
            viewShea = ViewSheet.Create(doc, ElementId.InvalidElementId)

            viewShea.Name = doc.GetElement(viewList.Item(0)).Name
            '创建标题栏
            Dim p As New XYZ(4, 0, 0)
            If Not fs1 Is Nothing Then
                sh.Add(doc.Create.NewFamilyInstance(p, fs1, viewShea))
            End If
            tf.Commit()

        Catch ex As Exception
            ' A failure here rolls back and rethrows, so no sheet is returned.
            tf.RollBack()
            Throw
        End Try


        Try
            '循环创建视口
            '*******************************事务组2
            tf.Start()

            Dim i As Integer = 0

            Dim xy As New XYZ(0, 0, 0)
            For a = 0 To viewList.Count - 1

                If viewList.Count <= a Then
                    Exit For
                End If

                ' Positions are fractions of the title block's bounding box. With a box from (0,0)
                ' to (10,5), even a gives x = 1 and odd a gives x = (1 + 10) * 0.4 = 4.4. Row i
                ' gives y = 5 - (1 + 2i), so 4, then 2. Without a title block, xy stays at the
                ' origin.
                If sh.Count <> 0 Then
                    Dim mat As BoundingBoxXYZ = sh(0).BoundingBox(viewShea)
                    '第一列

                    If (a Mod 2 = 0) Then

                        xy = New XYZ(mat.Min.X + (mat.Max.X - mat.Min.X) * 0.1, mat.Max.Y - ((mat.Max.Y - mat.Min.Y) * 0.2 + i * 0.4 * (mat.Max.Y - mat.Min.Y)), 0)

                    Else

                        '第二列

                        xy = New XYZ(mat.Min.X + (((mat.Max.X - mat.Min.X) * 0.1) + (mat.Max.X - mat.Min.X)) * 0.4, mat.Max.Y - ((mat.Max.Y - mat.Min.Y) * 0.2 + i * 0.4 * (mat.Max.Y - mat.Min.Y)), 0)

                    End If
                End If
                ' Views that cannot be placed are skipped, but they still advance the column and
                ' row count.
                If Viewport.CanAddViewToSheet(doc, viewShea.Id, viewList(a)) Then

                    Dim view As Viewport = Autodesk.Revit.DB.Viewport.Create(doc, viewShea.Id, viewList(a), xy)
                    If Not ty Is Nothing Then

                        view.ChangeTypeId(ty)
                    End If
                End If
                If a Mod 2 = 1 Then '每一列为2张图
                    i += 1
                End If
            Next

            tf.Commit()
        Catch ex As Exception
            ' Unlike the first transaction, failures here are swallowed, and the sheet is returned
            ' with its title block but without viewports.
            tf.RollBack()
        End Try

        Return viewShea
    End Function
    ''' <summary>
    ''' Loads no families and does not check for views already on sheets. The title block name comes
    ''' from 图纸框大小 on the first 出图设置 type, and is A0 when that type is missing or the value is
    ''' empty.
    ''' </summary>
    Public Shared Function CreateDraw(doc As Document, viewList As List(Of ElementId)) As ViewSheet
        '获取图纸名称
        Dim tkvalue As String = "A0"
        Dim df As List(Of Element) = RevitLib.GetRevitElementClass.GetElementType(doc, "出图设置")
        If df.Count > 0 Then
            tkvalue = RevitLib.RevitDBOClass.GetPropertyValue(df(0), "图纸框大小", doc)
        End If
        If tkvalue = "" Then
            tkvalue = "A0"
        End If
        Dim tf As New Transaction(doc, "Eventhingto")
        Dim fs1 As FamilySymbol = Nothing

        Dim titleIns As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(FamilySymbol)).OfCategory(BuiltInCategory.OST_TitleBlocks).ToElements

        For Each nfd As Element In titleIns
            If nfd.Name = tkvalue Then
                fs1 = nfd
                Exit For
            End If

        Next
        If fs1 Is Nothing Then
            If titleIns.Count > 0 Then
                fs1 = titleIns(0)
            End If


        End If
        Dim viewShea As ViewSheet = Nothing

        '创建新的图纸以及标题栏
        Try

            tf.Start()
            viewShea = ViewSheet.Create(doc, ElementId.InvalidElementId)
            '创建标题栏
            If viewList.Count > 1 Then
                ' Places one title block fewer than there are views, at x = 4, 8, and so on. A
                ' single view gets no title block.
                For i = 0 To viewList.Count - 2
                    Dim p As New XYZ(4 * (i + 1), 0, 0)
                    If Not fs1 Is Nothing Then
                        doc.Create.NewFamilyInstance(p, fs1, viewShea)
                    End If

                Next
            End If

            viewShea.Name = "DrawingPic"
            '循环创建视口
            '创建视口

            '获取图纸上放置视图的中心点
            Dim viewSheetNewId As ElementId = viewShea.Id

            ' The base point is half the outline's height and half its width after a fixed margin
            ' is subtracted. Each viewport below is then shifted right by a fixed step times its
            ' index.
            Dim uv As New UV((viewShea.Outline.Max.U - 0.41010498687664043 - viewShea.Outline.Min.U) / 2, (viewShea.Outline.Max.V - viewShea.Outline.Min.V) / 2)
            For a = 0 To viewList.Count - 1

                Dim x As Viewport = Autodesk.Revit.DB.Viewport.Create(doc, viewSheetNewId, viewList(a), New XYZ(uv.U + 4.002624671916011 * a, uv.V, 0)) '修改2017

                ' The type scan is repeated for every viewport. If no 无标题 type exists in family
                ' 视口, the viewport keeps its default type.
                Dim idd As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements

                For Each d As Element In idd
                    Dim elemenTy As ElementType = TryCast(d, ElementType)
                    If elemenTy.Name = "无标题" Then
                        If elemenTy.FamilyName = "视口" Then
                            x.ChangeTypeId(d.Id)
                            Exit For
                        End If


                    End If
                Next
            Next
            tf.Commit()
        Catch ex As Exception
            ' Any failure undoes the sheet, title blocks and viewports together and rethrows.
            tf.RollBack()
            Throw
        End Try

        Return viewShea

    End Function
End Class
