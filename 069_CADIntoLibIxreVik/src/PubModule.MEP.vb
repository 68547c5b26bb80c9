' The handlers that 069's MEP conversions (PipePreviewFrm, VerticalPipePreviewFrm, CableTrayChangeForm) reach as
' PubModule.m_RevitHandler / PubModule.m_Handler: they are 024's (FuncIxreVik.PubModule), the ones every other form raises.
Partial Module PubModule
    Public ReadOnly Property m_RevitHandler As FuncIxreVik.ComRevitEventHandler
        Get
            Return FuncIxreVik.PubModule.m_RevitHandler
        End Get
    End Property

    Public ReadOnly Property m_Handler As FuncIxreVik.CADConvertEventHandler
        Get
            Return FuncIxreVik.PubModule.m_Handler
        End Get
    End Property
End Module
