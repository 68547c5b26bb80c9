Namespace AzData
    '# Physical UserData
    Friend Class PhysicalUserData

        ''' <summary>
        ''' 属性：倍数。
        ''' </summary>
        ''' <returns></returns>
        Public Property Multiple As Byte
        ''' <summary>
        ''' 属性：备用。
        ''' </summary>
        ''' <returns></returns>
        Public Property Reserve As Double
        ''' <summary>
        ''' 属性：系数。
        ''' </summary>
        ''' <returns></returns>
        Public Property Factor As Double
        ''' <summary>
        ''' 属性：单位，例如：kg。
        ''' </summary>
        ''' <returns></returns>
        Public Property Unit As String
        ''' <summary>
        ''' 属性：备注。
        ''' </summary>
        ''' <returns></returns>
        Public Property Remark As String

        ''' <summary>
        ''' Stores each argument unchanged with no range or null check, so Unit and Remark may be
        ''' Nothing. Multiple is limited to 0–255 only by its Byte type.
        ''' </summary>
        Friend Sub New(multiple As Byte, reserve As Double, factor As Double, unit As String, remark As String)
            Me.Multiple = multiple
            Me.Reserve = reserve
            Me.Factor = factor
            Me.Unit = unit
            Me.Remark = remark
        End Sub

    End Class
End Namespace
