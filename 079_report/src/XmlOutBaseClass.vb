' Base for classes that turn row lists into XML nodes. AddNodes is an overridable hook with an
' empty body here, GetFloorStr maps floor -100 to 基础, and GetFloors counts the floors a row spans.
Imports System.Xml

Public Class XmlOutBaseClass


    Public list As New ArrayList

    Sub init(ByVal list As ArrayList)
        Me.list = list
    End Sub

    '生成一组xml节点，存入xmlelem,记录在分部指标下
    '分部清单转换到分部措施，分部清单定额转换到分部措施定额，excel工作簿中不同分部的数据，写到工作簿不同的工作表
    '不同分部的工作表，写到不同分部指标节点
    '用行数据生成一组xml节点
    Overridable Sub AddNodes(ByVal list As ArrayList, _
                            ByVal classtype As String, ByRef xmlelem As XmlElement)

    End Sub
    Function GetFloorStr(ByVal str As String) As String
        Dim temp As String

        If str = "-100" Then
            temp = "基础"
        Else
            temp = str

        End If
        Return temp
    End Function

    Function GetFloorStr(ByVal str As Integer) As String
        Dim temp As String

        If str = "-100" Then
            temp = "基础"
        Else
            temp = str

        End If
        Return temp
    End Function
    ''' <summary>
    ''' Equal ends count as one floor. Otherwise, for example, floors 2 to 5 give |5 − 2 + 1| = 4,
    ''' and a -100 end measures from Func.PaperClass.GetMinLay() instead.
    ''' </summary>
    Protected Function GetFloors(floorFrom As Integer, floorto As Integer) As Integer


        If floorFrom <> floorto Then
            If floorFrom = -100 Or floorto = -100 Then
                Return Math.Abs(floorto - Func.PaperClass.GetMinLay() + 2)
            Else
                Return Math.Abs(floorto - floorFrom + 1)
            End If

        Else
            Return 1
        End If


    End Function
End Class
