' The project's own resources (Resources.resx) are not in the tree. The two texts that the code reads are the file
' names, under the add-in's folder, of the project database template and of the AZ configuration (root element
' AZConfig); neither file is in the tree.
Namespace My.Resources
    Friend Module Resources
        ''' <summary>工程数据库模板(新工程的数据库由它复制)</summary>
        Friend ReadOnly Property ResourceDBFileName() As String
            Get
                Return "Data\Default\MainDB.sdf"
            End Get
        End Property

        ''' <summary>AZ配置文件(加密的XML)</summary>
        Friend ReadOnly Property XmlConfigName() As String
            Get
                Return "PropertyConfig\AZConfig.xml"
            End Get
        End Property
    End Module
End Namespace
