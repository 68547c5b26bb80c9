' Runs from a button press. Only on a plan view with CheckEdit1 ticked does it gather the
' document's grids and look up a dimension type and an element type by exact name. It then passes
' both to DrawNameLogoClass inside a committed transaction. Next it collects the active view's
' dimensions and the elements found under two class names. Everything is stored on a shared
' handler, and the shared ExternalEvent is raised so the handler's work runs later in Revit's
' event processing.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports RevitLibIxreVik

Public Class DecentrationTag
    Public doc As Document
    Public Shared m_Handler As DecentTagventHandler
    Public Shared m_ExEvent As ExternalEvent
    ''' <summary>
    ''' The handler and external event are made on the first run and shared by later runs, each of which makes a new form. The collected data is handed to the
    ''' handler, which runs when Revit processes the raised event.
    ''' </summary>
    Public Sub SimpleButton1_Click()
        If m_ExEvent Is Nothing Then
            m_Handler = New DecentTagventHandler
            m_ExEvent = ExternalEvent.Create(m_Handler)
        End If
        ' TryCast yields Nothing for any view that is not a ViewPlan, so only plan views go
        ' further.
        If TryCast(doc.ActiveView, ViewPlan) Is Nothing Then
            MsgBox("当前视图无法生成标注，请先切换到平面视图", MsgBoxStyle.Information, "提示")
        Else
            If CheckEdit1.Checked Then
                ' Grids are collected from the whole document, not just the active view.
                Dim listGrids As List(Of ElementId) = New FilteredElementCollector(doc).
                    OfCategory(BuiltInCategory.OST_Grids).
                    OfClass(GetType(Grid)).Select(Function(x) x.Id).ToList()

                Dim listDimen As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(Autodesk.Revit.DB.DimensionType)).ToElements

                Dim DimensionTypeEle As Autodesk.Revit.DB.DimensionType = Nothing
                ' The first type whose name matches exactly wins. If none matches,
                ' DimensionTypeEle stays Nothing and is still passed on.
                For Each ele In listDimen
                    If ele.Name = "柱偏心距" Then
                        DimensionTypeEle = ele
                        Exit For
                    End If
                Next

                Dim ListElementType As List(Of Element) = New FilteredElementCollector(doc).OfClass(GetType(ElementType)).ToElements

                Dim ElementTypeTagNoEle As ElementType = Nothing
                For Each ele As ElementType In ListElementType
                    If ele.Name = "对角线 2mm" Then
                        ElementTypeTagNoEle = ele
                        Exit For
                    End If
                Next

                ' The model change inside SetDimensionTypeEle needs an open transaction. It is
                ' committed before the view's dimensions are gathered.
                Dim trls As New Transaction(doc, "DimensionTag")
                trls.Start()
                DrawNameLogoClass.SetDimensionTypeEle(DimensionTypeEle, listDimen, ElementTypeTagNoEle, doc)
                trls.Commit()

                ' Unlike the grids, dimensions are limited to those in the active view.
                Dim listDimen1 As List(Of ElementId) = New FilteredElementCollector(doc, doc.ActiveView.Id).
                    OfCategory(BuiltInCategory.OST_Dimensions).Select(Function(x) x.Id).ToList()

                Dim listPole As New List(Of Element)
                Dim comlist As New List(Of String) From {"框架柱", "墙柱"}
                listPole.AddRange(GetNeed(comlist, doc))
                ' Each run overwrites the shared handler's fields, so they must all be set before
                ' Raise queues the handler.
                m_Handler.listDimen = listDimen1
                m_Handler.DimensionTypeEle = DimensionTypeEle
                m_Handler.listPole = listPole
                m_Handler.doc = doc
                m_Handler.listGrids = listGrids
                m_ExEvent.Raise()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Concatenates the lookups for each name in comlist order without removing repeats. An empty
    ''' comlist returns an empty list.
    ''' </summary>
    Public Shared Function GetNeed(comlist As List(Of String), doc As Document)
        Dim polelist As New List(Of Element)

        For Each str As String In comlist
            Dim ele = GetRevitElementClass.GetElementByClassName(doc, str, doc.ActiveView).ToList()
            polelist.AddRange(ele)

        Next

        Return polelist

    End Function

End Class
