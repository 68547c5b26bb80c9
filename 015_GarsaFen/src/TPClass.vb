' Lets the user pick ceiling elements and groups them by name. PickTPs keeps only Floor elements
' whose 构件类型 value is 天棚, and its list is the input ExtractTPName expects, which returns a
' Collection of Collections keyed by name.
Imports System.Windows.Forms.ImageList
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.UI.Selection
Imports ComponentFunctionLib
Imports RevitDBGJ = RevitLibIxreVik.RevitDBOClass
''' <summary>
''' 天棚查找
''' </summary>
''' <remarks></remarks>
Public Class TPClass
    Public Function PickTPs(ByVal doc As Autodesk.Revit.DB.Document, ByVal uiApp As Autodesk.Revit.UI.UIApplication) As List(Of Autodesk.Revit.DB.Element)
        Dim listTP As New List(Of Autodesk.Revit.DB.Element)()
        Dim refs As New List(Of Reference)
        Try
            ' Cancelling the pick throws, and the catch turns that into an empty list for the
            ' caller.
            refs = uiApp.ActiveUIDocument.Selection.PickObjects(ObjectType.Element, New FloorSelectFilter(), "选择天棚")
        Catch ex As Exception
            Return listTP
        End Try
        Dim e As Element = Nothing
        Dim type As String = String.Empty
        For Each r As Reference In refs
            e = doc.GetElement(r.ElementId)
            ' Missing or non-floor elements fall into the empty branch and are skipped.
            If e Is Nothing OrElse TypeOf (e) Is Floor = False Then

            Else
                type = RevitDBGJ.GetProperValue(e, doc, "构件类型")
                If type Is Nothing OrElse type <> "天棚" Then Continue For
                listTP.Add(e)
            End If
        Next
        Return listTP
    End Function
    ''' <summary>
    ''' 把天棚按照名称进行分类，然后存放到两级的collection中
    ''' </summary>
    ''' <param name="listTP"></param>
    ''' <returns></returns>
    Public Function ExtractTPName(listTP As List(Of Element)) As Collection
        Dim c As New Collection
        If listTP Is Nothing OrElse listTP.Count = 0 Then Return c
        Dim name As String = String.Empty
        Dim collItem As Collection = Nothing
        For Each e As Element In listTP
            name = e.Parameter(RevitDBGJ.FromChineseToBuiltInParam("天棚.名称")).AsValueString
            ' In VB a Nothing string also equals String.Empty, so elements whose name has no value
            ' string are skipped too.
            If name = String.Empty Then
                Continue For
            Else
                ' Example: names A, B, A give two entries in first-seen order, c("A") with two
                ' elements and c("B") with one; VB Collection keys are case-insensitive.
                If c.Contains(name) Then
                    collItem = c(name)
                Else
                    collItem = New Collection
                    c.Add(collItem, name)
                End If
                collItem.Add(e)
            End If
        Next
        Return c
    End Function
End Class
