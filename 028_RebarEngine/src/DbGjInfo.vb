' Boundary record built on DbToolRebar. cjxh, begincjxh and endCjxh hold comma-separated integer
' lists, which the Get methods split on commas and convert through
' ReinEndHookClass.StringArrToInteger. The curve lists and obj are public fields that the
' constructor leaves unset.
Imports PubModule
Imports CXSolidClass
Imports CadLib

''' <summary>
''' 边界信息
''' </summary>
Public Class DbGjInfo
  Inherits DbToolRebar
  ''' <summary>
  ''' 排序
  ''' </summary>
  Public pxid As Integer
  ''' <summary>
  ''' 钢筋的结构线
  ''' </summary>
  Public cjxh As String
  Public begincjxh As String
  Public endCjxh As String
  Public IsOnProtectiveLine As Boolean
  Public obj As GraphicsBlock


  ''定位信息结合
  Public listCurve As List(Of GraphicsBlock)
  Public listCurve_S As List(Of GraphicsBlock)  ''根据起点边界构成的曲线组
  Public listCurve_E As List(Of GraphicsBlock)  ''根据终点边界构成的曲线组
  Public Sub New(ByVal id As Integer, ByVal cjxh As String, ByVal beginCjxh As String, ByVal endCjxh As String)
    Me.id = id
    Me.cjxh = cjxh
    Me.begincjxh = beginCjxh
    Me.endCjxh = endCjxh
    Me.IsOnProtectiveLine = IsOnProtectiveLine
  End Sub

  ''' <summary>
  ''' 钢筋的在内部的一个条码
  ''' </summary>
  ''' <returns></returns>
  Public Function GetCjxhs() As Integer()
    ' A null cjxh makes Split throw NullReferenceException, and the other two getters behave the
    ' same for their strings.
    Return ReinEndHookClass.StringArrToInteger(Me.cjxh.Split(New Char() {","c}))
  End Function

  Public Function GetbeginCjxhs() As Integer()
    Return ReinEndHookClass.StringArrToInteger(Me.begincjxh.Split(New Char() {","c}))
  End Function

  Public Function GetendCjxhs() As Integer()
    Return ReinEndHookClass.StringArrToInteger(Me.endCjxh.Split(New Char() {","c}))
  End Function

  Public Function GetStartPt() As PointDouble
    Dim startPt As PointDouble = Nothing
    Return startPt
  End Function
End Class
