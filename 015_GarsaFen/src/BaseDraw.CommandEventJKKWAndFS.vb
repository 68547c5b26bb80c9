' Two Revit external event handlers run work when Revit calls Execute for a raised ExternalEvent.
' CommandEventJKKW keeps the element ids passed to its constructor and calls its own
' NewLinesEnded, while CommandEventFS calls BaseDraw's NewLinesEnded.
Imports System.Windows.Forms
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BaseControl
Imports GarsaFen.新建文件夹3
Imports DevExpress.Pdf.Native
Imports DevExpress.XtraVerticalGrid
Imports ProjectXmlAndImge
Imports RevitLibIxreVik
Imports サイ

''' <summary>
''' A new instance starts with bHave False and an empty CurveArrArray.
''' </summary>
Public Class IsHsCurveArrArray
    Public bHave As Boolean = False
    Public curveArrArr As New CurveArrArray
End Class

Public Class CommandEventJKKW
    Implements IExternalEventHandler
    Private m_LineIds As List(Of ElementId)

    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        NewLinesEnded()
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "PostDetailLine"
    End Function
    Public Sub New(LineIds As List(Of ElementId))
        m_LineIds = LineIds
    End Sub
    Public Sub NewLinesEnded()

    End Sub
End Class
Public Class CommandEventFS
    Implements IExternalEventHandler
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        ' This call runs inside Revit's API context, where the document may be modified.
        BaseDraw.NewLinesEnded()
    End Sub

    Public Function GetName() As String Implements IExternalEventHandler.GetName
        Return "PostDetailLine"
    End Function

End Class
