Imports RaldaZa.Az3D.Base.Model

''' <summary>
''' 公式计算model
''' </summary>
''' <remarks></remarks>
Public Class NewRealityCalculateModel

    ''' <summary>
    ''' 公式计算model
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CptCalcSingle As Cpt_CalcSingle

    ''' <summary>
    ''' 单位
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Unit As String = ""

    ''' <summary>
    ''' 属性哈希code，用于判断是否属于相同构件表生成的构件
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ProertyHashCode As Integer = -1

    ''' <summary>
    ''' 属性字典
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PropertyDic As New Dictionary(Of String, String)

End Class
