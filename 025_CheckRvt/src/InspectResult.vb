''' <summary>
''' The check-result window whose rows the locating handler's 校核 (CenterElemClass.AdjustElems) reads: GridView1's
''' data rows, each with the check item (检查项) and the id of the element found (族类型id). Written from that caller;
''' the grid shows the table that the window is given.
''' </summary>
Public Class InspectResult
End Class
