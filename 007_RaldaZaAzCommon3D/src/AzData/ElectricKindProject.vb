' Holds the electrical kind project's own overrides for five calculation parameters. Each is
' exposed through a read-only property that falls back to the owning project document's
' CalculateParameter while the local field is Nothing. Overrides are filled either by reading XML
' or by copying. Copying takes values from the project-level parameters or from another kind
' project of the same speciality, and both routes go through CopyCalcParam, which builds separate
' instances. Only the overrides that are set are written back to XML, so unset parameters are not
' persisted and keep following the project document.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData


Namespace AzData
Public Class ElectricKindProject
    Inherits KindProjectBase

    Private _pipeHanger As IConvertParam


    Private _pipePaint As IConvertParam

    Private _cableTrayHanger As IConvertParam

    Private _pipeDiameter As CalcParameter.PipeDiameterModelA

    Private _mftLengthRange As AzBase3D.CalcParameter.MFTLengthRangeManagerA

    ''' <summary>
    ''' Same pattern as the four properties below: a Nothing field means "use the project-wide
    ''' value", so clearing the field makes this kind project follow the document again.
    ''' </summary>
    Public ReadOnly Property CableTrayHanger As IConvertParam
        Get
            If _cableTrayHanger Is Nothing Then
                Return Me.SingleProject.ProjectDocument.CalculateParameter.CableTrayHanger
            Else
                Return _cableTrayHanger
            End If
        End Get
    End Property

    Public ReadOnly Property PipeDiameter As CalcParameter.PipeDiameterModelA
        Get
            If _pipeDiameter Is Nothing Then
                Return Me.SingleProject.ProjectDocument.CalculateParameter.PipeDiameter
            Else
                Return _pipeDiameter
            End If
        End Get
    End Property

    Public ReadOnly Property PipeHanger As IConvertParam
        Get
            If _pipeHanger Is Nothing Then
                Return Me.SingleProject.ProjectDocument.CalculateParameter.PipeHanger
            Else
                Return _pipeHanger
            End If
        End Get
    End Property

    Public ReadOnly Property PipePaint As IConvertParam
        Get
            If _pipePaint Is Nothing Then
                Return Me.SingleProject.ProjectDocument.CalculateParameter.PipePaint
            Else
                Return _pipePaint
            End If
        End Get
    End Property

    Public ReadOnly Property MFTLengthRange As AzBase3D.CalcParameter.MFTLengthRangeManagerA
        Get
            If _mftLengthRange Is Nothing Then
                Return Me.SingleProject.ProjectDocument.CalculateParameter.MFTLengthRange
            Else
                Return _mftLengthRange
            End If
        End Get
    End Property


    ''' <summary>
    ''' Turns the project-level parameters into local overrides; from then on, later changes to the
    ''' document's parameters no longer reach the copied items here.
    ''' </summary>
    Public Overrides Sub CopyCalculateParameter(calcParamManager As CalculateParameter)
        Me.CopyCalcParam(
            calcParamManager.CableTrayHanger, calcParamManager.MFTLengthRange, calcParamManager.PipeHanger, calcParamManager.PipePaint, calcParamManager.PipeDiameter)
    End Sub


    Public Overrides Sub CopyCalculateParameter(kindProject As KindProjectBase)
        ' The equality check and then the speciality-category check both throw before any field is
        ' changed.
        If kindProject.Equals(Me) = True Then Throw New Exception("参数""kindProject""与当前分项工程对象为同一内存对象。")
        If kindProject.SpecialityCategory <> Me.SpecialityCategory Then Throw New Exception("参数""kindProject""的专业类别与当前分项工程专业类别不一致，进行跨分项工程计算参数复制时必须保证两者的专业类别一致。")
        ' The source's public getters are read, so a parameter the source never overrode arrives
        ' as its project-document fallback and becomes an explicit local value here.
        Dim elecKindProject As ElectricKindProject = kindProject

        Me.CopyCalcParam(
            elecKindProject.CableTrayHanger, elecKindProject.MFTLengthRange, elecKindProject.PipeHanger, elecKindProject.PipePaint, elecKindProject.PipeDiameter)
    End Sub

    ''' <summary>
    ''' With paramItem Nothing all five parameters are read; otherwise only the listed types are
    ''' read and the rest keep their current values. Each selected one looks for a child Parameter
    ''' element with the matching DataName. SelectSingleNode returns Nothing when no such element
    ''' exists, and that is passed to the reader as is, with the field replaced by whatever the
    ''' reader returns.
    ''' </summary>
    Friend Overrides Sub ReadCalcParamFromXml(nodeData As Xml.XmlElement, Optional paramItem As HashSet(Of AzBase3D.CalculateParameterType) = Nothing)
        '读取桥架支架参数
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.桥架支架) = True Then
            Dim nodeCableTrayHanger As Xml.XmlNode = nodeData.SelectSingleNode("./Parameter[@DataName='桥架支架']")
            Me._cableTrayHanger = CalculateParameter.ReadCableTrayHanger(nodeCableTrayHanger)
        End If

        '读取金属软管长度类别
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.金属软管长度类别) = True Then
            Dim nodeMTFLengthRange As Xml.XmlNode = nodeData.SelectSingleNode("./Parameter[@DataName='金属软管长度类别']")
            Me._mftLengthRange = CalculateParameter.ReadMFTLengthRange(nodeMTFLengthRange)
        End If

        '读取配管管径参数
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.配管管径) = True Then
            Dim nodePipeDiameter As Xml.XmlNode = nodeData.SelectSingleNode("./Parameter[@DataName='配管管径']")
            Me._pipeDiameter = CalculateParameter.ReadPipeDiameter(nodePipeDiameter)
        End If

        'Piping hanger config parameters
        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.配管支架) = True Then
            Dim nodePipeHanger As Xml.XmlNode = nodeData.SelectSingleNode("./Parameter[@DataName='配管支架']")
            Me._pipeHanger = CalculateParameter.ReadPipeHanger(nodePipeHanger)
        End If

        If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.配管刷漆) = True Then
            Dim nodePipePaint As Xml.XmlNode = nodeData.SelectSingleNode("./Parameter[@DataName='配管刷漆']")
            Me._pipePaint = CalculateParameter.ReadPipetPaint(nodePipePaint)
        End If
    End Sub

    ''' <summary>
    ''' Only non-Nothing fields are written, so fallback values from the project document never
    ''' reach this XML. The CalculateParameter element is appended even when it ends up empty.
    ''' </summary>
    Friend Overrides Function WriteCalcParamToXml(nodeParent As Xml.XmlElement) As Xml.XmlElement
        Dim nodeCalcParam As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("CalculateParameter")

        If Me._cableTrayHanger IsNot Nothing Then
            Me._cableTrayHanger.WriteXmlNode(nodeCalcParam, "Parameter")
        End If

        If Me._mftLengthRange IsNot Nothing Then
            Me._mftLengthRange.WriteXmlNode(nodeCalcParam, "Parameter")
        End If

        If Me._pipeDiameter IsNot Nothing Then
            ' Pipe diameter is written without the "Parameter" element-name argument used by the
            ' other four calls.
            Me._pipeDiameter.WriteXmlNode(nodeCalcParam)
        End If

        If Me._pipeHanger IsNot Nothing Then
            Me._pipeHanger.WriteXmlNode(nodeCalcParam, "Parameter")
        End If

        If Me._pipePaint IsNot Nothing Then
            Me._pipePaint.WriteXmlNode(nodeCalcParam, "Parameter")
        End If
        nodeParent.AppendChild(nodeCalcParam)
        ' The parent node is returned, not the new CalculateParameter element.
        Return nodeParent
    End Function

    Protected Friend Sub New(singleProjData As SingleProject, kindProjId As Byte)
        ' Both constructors fix the speciality category to 电气工程, which the cross-project copy
        ' compares against.
        MyBase.New(singleProjData, kindProjId, AzSpecialityCategory.电气工程)
    End Sub

    Protected Sub New(singleProjData As SingleProject, kindProjId As Byte, systemManager As AzSystemManager)
        MyBase.New(singleProjData, kindProjId, AzSpecialityCategory.电气工程, systemManager)
    End Sub

    '拷贝分项工程的计算参数
    Private Sub CopyCalcParam(cableTrayHanger As IConvertParam,
    mftLengthRange As AzBase3D.CalcParameter.MFTLengthRangeManagerA,
    pipeHanger As IConvertParam,
    pipePaint As IConvertParam,
    pipeDiameter As CalcParameter.PipeDiameterModelA)
        ' A Nothing source leaves cable tray hanger, MFT length range and pipe diameter unchanged,
        ' whereas further down it clears pipe hanger and pipe paint. FormatType picks the manager
        ' class. For example, a source with FormatType "C" gets a new CableTrayHangerManagerC,
        ' which then CopyFrom the source. Any format other than "B" or "C" sets the field to
        ' Nothing.
        If cableTrayHanger Is Nothing = False Then
            Dim formatType As String = cableTrayHanger.FormatType
            Select Case formatType
                Case "B"
                    Me._cableTrayHanger = New AzBase3D.CalcParameter.CableTrayHangerManagerB()
                Case "C"
                    Me._cableTrayHanger = New AzBase3D.CalcParameter.CableTrayHangerManagerC()
                Case Else
                    Me._cableTrayHanger = Nothing
            End Select
            If Me._cableTrayHanger IsNot Nothing Then Me._cableTrayHanger.CopyFrom(cableTrayHanger)
        End If

        If mftLengthRange IsNot Nothing Then
            Dim formatType As String = mftLengthRange.FormatType
            ' Only format "A" constructs a new MFTLengthRangeManagerA; there is no Case Else in
            ' this Select.
            Select Case formatType
                Case "A"
                    Me._mftLengthRange = New AzBase3D.CalcParameter.MFTLengthRangeManagerA()
            End Select
            If Me._mftLengthRange IsNot Nothing Then Me._mftLengthRange.CopyFrom(mftLengthRange)
        End If


        If pipeDiameter Is Nothing = False Then
            Dim formatType As String = pipeDiameter.FormatType
            Select Case formatType
                Case "A"
                    Me._pipeDiameter = New CalcParameter.PipeDiameterModelA()
                Case Else
                    Me._pipeDiameter = Nothing
            End Select
            If Me._pipeDiameter IsNot Nothing Then
                ' Here the copy runs from the source into the new instance via CopyTo, the reverse
                ' direction of the CopyFrom calls above.
                pipeDiameter.CopyTo(Me._pipeDiameter)
            End If
        End If

        'Piping hanger config parameters
        If pipeHanger Is Nothing = True Then
            Me._pipeHanger = Nothing
        Else
            ' Pipe hanger and pipe paint are DeepClone'd whatever their FormatType, so no format
            ' selection applies to them.
            Me._pipeHanger = pipeHanger.DeepClone()
        End If

        If pipePaint Is Nothing = True Then
            Me._pipePaint = Nothing
        Else
            Me._pipePaint = pipePaint.DeepClone()
        End If
    End Sub


End Class
End Namespace
