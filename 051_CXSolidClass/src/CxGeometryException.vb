''' <summary>
''' 几何计算异常: a shape that the geometry classes cannot build.
''' </summary>
Public Class CxGeometryException
	Inherits Exception

	Public Sub New(message As String)
		MyBase.New(message)
	End Sub
End Class
