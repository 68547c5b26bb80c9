' Collects rebar data for the grid by filtering selected host elements by class name and floor,
' then reading their rebar information inside one transaction. The list overload walks
' newselectForm, keyed first by class name and then by floor string. It keeps only element ids
' that are also keys in newhostAndElem, and passes those ids with newhostAndElem1 to
' PublicClass.GetReabrInfo, which fills the returned list. The single-class overload wraps its
' name in a one-item list and delegates, so both return the same shape of data.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Columns
Imports RevitLib
Imports RevitExtension
Imports 文字

Public Class GetDataByFloor

    ''' <summary>
    ''' Class names or floors absent from newselectForm are skipped without error. Duplicates are
    ''' not removed, so an id listed under two requested floors is gathered twice. For example, with
    ''' classes {A} and floors {1F, 2F}, the ids under newselectForm(A)(1F) and newselectForm(A)(2F)
    ''' are both collected.
    ''' </summary>
    Public Shared Function GetDataByFloorAndTypej(ByVal floorStrlist As List(Of String), ByVal ClassNamelist As List(Of String), ByVal doc As Document, ByVal newhostAndElem As Dictionary(Of ElementId, List(Of ElementId)), ByVal newselectForm As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))), ByVal newhostAndElem1 As Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))) As List(Of RebarDataClass)
        Dim rebardata As New RebarData
        Dim newRebarData As New List(Of RebarDataClass)
        Dim newhostAndElemSF As New Dictionary(Of String, Dictionary(Of ElementId, List(Of Element)))
        Dim getRebarInstanceList As New List(Of ElementId)
        Dim getRebarbase As New List(Of ElementId)
        Dim getPostion As New Dictionary(Of String, String)
        For Each className As String In ClassNamelist
            If newselectForm.ContainsKey(className) Then
                For Each floorSTR As String In floorStrlist
                    If newselectForm(className).ContainsKey(floorSTR) Then
                        For Each elemId As ElementId In newselectForm(className)(floorSTR)
                            If newselectForm Is Nothing Then
                                Continue For
                            End If
                            If newhostAndElem.ContainsKey(elemId) Then

                                getRebarInstanceList.Add(elemId)
                                getRebarbase.AddRange(newhostAndElem(elemId))
                            End If
                        Next
                    End If
                Next
            End If
        Next


        ' When nothing matches, the empty list is returned before any transaction is opened or
        ' GetReabrInfo is called.
        If getRebarInstanceList.Count = 0 Then
            Return newRebarData
        End If

        PublicClass.LoadGJTypeCol(getPostion)
        ' GetReabrInfo is called between Start and Commit, so any document changes it makes land
        ' in this one transaction.
        Dim ts As New Transaction(doc, "EvenThing")
        ts.Start()
        PublicClass.GetReabrInfo(doc, getRebarInstanceList, newhostAndElem1, newRebarData)
        ts.Commit()
        Return newRebarData

    End Function
    ''' <summary>
    ''' Single-class form: the result matches calling the list overload with a one-item list holding
    ''' ClassName.
    ''' </summary>
    Public Shared Function GetDataByFloorAndTypej(ByVal floorStrlist As List(Of String), ByVal ClassName As String, ByVal doc As Document, ByVal newhostAndElem As Dictionary(Of ElementId, List(Of ElementId)), ByVal newselectForm As Dictionary(Of String, Dictionary(Of String, List(Of ElementId))), ByVal newhostAndElem1 As Dictionary(Of ElementId, Dictionary(Of String, List(Of ElementId)))) As List(Of RebarDataClass)
        Dim classList As New List(Of String)
        classList.Add(ClassName)
        Dim datalist As List(Of RebarDataClass) = GetDataByFloorAndTypej(floorStrlist, classList, doc, newhostAndElem, newselectForm, newhostAndElem1)
        Return datalist
    End Function


End Class
