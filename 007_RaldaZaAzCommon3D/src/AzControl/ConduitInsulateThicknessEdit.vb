Imports RaldaZa.AzBase3D
Imports RaldaZa.AzCommon3D.AzData.CalcParameter

Namespace AzControl
    ''' <summary>
    ''' 管道保温厚度编辑器：左侧为管道系统，右侧为所选系统的保温厚度行。The tree and grid are used directly by the
    ''' parameter editors that host it (PlumbingParameterEdit, HvacParameterEdit), which add and delete rows.
    ''' (The first commit lacks this control; written from those editors, in the manner of ConduitConnectTypeEdit.)
    ''' </summary>
    Public Class ConduitInsulateThicknessEdit
        Private _pipeInsulateThickness As ConduitInsulateThicknessModelA
        Private _specialType As AzSpecialityCategory

        ''' <summary>
        ''' 被编辑的管道保温厚度参数(直接编辑，不复制)
        ''' </summary>
        Public Property PipeInsulateThickness As ConduitInsulateThicknessModelA
            Get
                Return _pipeInsulateThickness
            End Get
            Set(value As ConduitInsulateThicknessModelA)
                _pipeInsulateThickness = value
                LoadSystemNodes()
            End Set
        End Property

        ''' <summary>
        ''' 所属专业：水暖工程列出水暖系统，通风空调列出空调水系统
        ''' </summary>
        Public Property SpecialType As AzSpecialityCategory
            Get
                Return _specialType
            End Get
            Set(value As AzSpecialityCategory)
                _specialType = value
                LoadSystemNodes()
            End Set
        End Property

        ''' <summary>
        ''' Node texts are AzSystemType names: the hosts parse them back with Enum.Parse.
        ''' </summary>
        Private Sub LoadSystemNodes()
            tvwConduitInsulateThickness.Nodes.Clear()
            gcConduitInsulateThickness.DataSource = Nothing
            If _pipeInsulateThickness Is Nothing Then Return
            Dim systemNames As New List(Of String) From {AzSystemType.未定义.ToString}
            If _specialType = AzSpecialityCategory.水暖工程 Then
                systemNames.AddRange([Enum].GetNames(GetType(PlumbingSystem)))
            ElseIf _specialType = AzSpecialityCategory.通风空调 Then
                For Each sysType In ComponentMethod.GetSystemTypes(AzSpecialityType.空调水)
                    systemNames.Add(sysType.ToString)
                Next
            End If
            ' Systems already in the parameter are listed even when the speciality does not name them.
            For Each sysData As ConduitInsulateSystemA In _pipeInsulateThickness.Items
                If Not systemNames.Contains(sysData.SystemType.ToString) Then systemNames.Add(sysData.SystemType.ToString)
            Next
            For Each systemName In systemNames
                tvwConduitInsulateThickness.Nodes.Add(systemName)
            Next
            tvwConduitInsulateThickness.SelectedNode = tvwConduitInsulateThickness.Nodes(0)
        End Sub

        Private Sub tvwConduitInsulateThickness_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvwConduitInsulateThickness.AfterSelect
            gcConduitInsulateThickness.DataSource = Nothing
            If _pipeInsulateThickness Is Nothing OrElse e.Node Is Nothing Then Return
            Dim systemType As AzSystemType
            If Not [Enum].TryParse(e.Node.Text, systemType) Then Return
            Dim sysData = _pipeInsulateThickness.GetSystemData(systemType)
            If sysData IsNot Nothing Then gcConduitInsulateThickness.DataSource = sysData.InsulateThicknessItem
        End Sub
    End Class
End Namespace
