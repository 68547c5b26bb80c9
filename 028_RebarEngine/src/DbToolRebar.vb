''' <summary>
''' Base record with id, pid and a CxToolRebar created on construction.
''' </summary>
Public Class DbToolRebar
  Public DbGjxx As CxTool.CxToolRebar
  Public Property id As Integer
  Public Property pid As Integer
  Public Sub New()
    DbGjxx = New CxTool.CxToolRebar
  End Sub
End Class
