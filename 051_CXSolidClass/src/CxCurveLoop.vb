''' <summary>
''' 曲线串: curves joined end to start. It works on the list it was made from, so curves added or
''' removed through either show in both.
''' </summary>
Public Class CxCurveLoop
	Private ReadOnly _curves As List(Of CxCurve)

	Private Sub New(curves As List(Of CxCurve))
		_curves = curves
	End Sub

	Public Shared Function CreateByListCurve(listCurve As List(Of CxCurve)) As CxCurveLoop
		Return New CxCurveLoop(listCurve)
	End Function

	''' <summary>起点 of the first curve</summary>
	Public ReadOnly Property Starxyz As CxXYZ
		Get
			Return _curves(0).Starxyz
		End Get
	End Property

	''' <summary>终点 of the last curve</summary>
	Public ReadOnly Property Endxyz As CxXYZ
		Get
			Return _curves(_curves.Count - 1).Endxyz
		End Get
	End Property

	''' <summary>在末尾添加</summary>
	Public Sub Append(curve As CxCurve)
		_curves.Add(curve)
	End Sub

	''' <summary>在开头添加</summary>
	Public Sub AppendStart(curve As CxCurve)
		_curves.Insert(0, curve)
	End Sub

	Public Function ToLoopList() As List(Of CxCurve)
		Return _curves
	End Function
End Class
