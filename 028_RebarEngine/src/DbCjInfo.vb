' Section record built on DbToolRebar, holding two linexh/dfb pairs, a position ratio, isShow and
' isjj flags and a protective-line flag. All of these are read-only and set once by the
' constructor through their backing fields.
Imports PubModule
Imports CXSolidClass
Imports CadLib
''' <summary>
''' 截面信息
''' </summary>
Public Class DbCjInfo
  Inherits DbToolRebar
  Public Readonly Property linexh As String
  Public Readonly Property dfb As Double
  Public Readonly Property isjj As Integer = 0
  ''' <summary>
  ''' 结构线
  ''' </summary>

  Public Readonly Property linexh1 As String
  Public Readonly Property dfb1 As Double
  ''' <summary>
  ''' 位置
  ''' </summary>
  Public Readonly Property ratio As Double
  ''' <summary>
  ''' 是否显示
  ''' </summary>

  Public Readonly Property isShow As Integer = 1
  ''' <summary>
  ''' pxid and oPt stay publicly writable, and the constructor does not set them.
  ''' </summary>
  Public pxid As Integer

  Public oPt As New PointDouble

  Public Sub New(ByVal id As Integer, ByVal linexh As String, ByVal dfb As Double, ByVal linexh1 As String, ByVal dfb1 As Double, ByVal ratio As Double, ByVal isShow As Integer, ByVal isjj As Integer, ByVal IsOnProtectiveLine As Boolean)
    Me.id = id

    Me._linexh = linexh
    Me._dfb = dfb

    Me._linexh1 = linexh1
    Me._dfb1 = dfb1

    Me._ratio = ratio
    Me._isShow = isShow
    Me._isjj = isjj
    Me._IsOnProtectiveLine = IsOnProtectiveLine
  End Sub

  Public Readonly Property IsOnProtectiveLine As Boolean

End Class
