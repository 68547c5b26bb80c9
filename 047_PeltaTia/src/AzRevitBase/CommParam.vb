Namespace Global.AzRevitBase.ModelComparison.CalculateModel
    ''' <summary>
    ''' Shared texts of the calculation models (namespace as RealityCalculateModel imports it). The
    ''' first commit lacks the class; written from its caller.
    ''' </summary>
    Public NotInheritable Class CommParam
        ''' <summary>shown where a model has no speciality or type name</summary>
        Public Const NoneText As String = "无"
    End Class
End Namespace
