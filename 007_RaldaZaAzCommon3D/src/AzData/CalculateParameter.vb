' Holds a set of parameter objects for one ProjectDocument, each loaded from an XML node and kept
' in a private field behind a read-only property, plus one editable duct insulation thickness.
' InitByXmlDocument finds each parameter's node through GetParamNode, which falls back from a
' quota-specific path to a province path and then to the 通用 section, and passes the node to a
' shared Read* function. Every Read* function takes the node's format letter from GetFormatType,
' creates the matching class, lets it load itself with ReadXmlNode, and returns Nothing when the
' node or the letter is missing. ReadFromXml reloads the same fields from Parameter children
' picked by DataName, and WriteToXml writes each non-Nothing parameter back under a new
' CalculateParameter element. Both loading paths set the completion flag, but only
' InitByXmlDocument raises Initialized.
Imports System.Xml
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzCommon3D.AzData.CalcParameter

Namespace AzData
    ''' <summary>
    ''' The XmlRoot name only affects XmlSerializer; the hand-written WriteToXml below names its
    ''' element CalculateParameter, and ReadFromXml reads whatever element it is given.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("ProjectConfig")>
    Public Class CalculateParameter

        ''' <summary>
        ''' 参数初始化完成后触发的回调函数
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Friend Event Initialized(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' 参数是否初始化完成
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property InitializeComplete() As Boolean
            Get
                ' Becomes True once InitByXmlDocument finishes all three init routines or
                ' ReadFromXml finishes its reads; no code here sets it back to False, and a reader
                ' that throws partway leaves it unchanged.
                Return _initializeComplete
            End Get
        End Property

        ''' <summary>
        ''' 参数初始化完成标识
        ''' </summary>
        Private _initializeComplete As Boolean = False

        ''' <summary>
        ''' 工程文档管理器
        ''' </summary>
        Private ReadOnly _projDocManager As ProjectDocument

        ''' <summary>
        ''' 工程文档
        ''' </summary>
        Public ReadOnly Property ProjDocManager() As ProjectDocument
            Get
                ' Fixed at construction and never Nothing, because New rejects a missing document;
                ' InitByXmlDocument reads its BillQuotaManager.QuotaTag, GetParamNode its Province
                ' and InitPlumbingParamByXml its Pattern.
                Return _projDocManager
            End Get
        End Property

        ''' <summary>
        ''' 配管管径
        ''' </summary>
        Private _pipeDiameter As AzCommon3D.AzData.CalcParameter.PipeDiameterModelA

        ''' <summary>
        ''' 配管管径
        ''' </summary>
        Public ReadOnly Property PipeDiameter() As AzCommon3D.AzData.CalcParameter.PipeDiameterModelA
            Get
                ' Like the other parameter properties, this is Nothing until a loading path
                ' assigns it, and stays Nothing afterwards if no node was found or the node's
                ' format letter was not one its reader accepts, so callers must check before use.
                Return _pipeDiameter
            End Get
        End Property

        ''' <summary>
        ''' 配管支架
        ''' </summary>
        Private _pipeHanger As IConvertParam

        ''' <summary>
        ''' 配管支架
        ''' </summary>
        Public ReadOnly Property PipeHanger() As IConvertParam
            Get
                ' Exposed only as IConvertParam, so callers cannot tell which of the three classes
                ' ReadPipeHanger created for format letter B, C or D.
                Return _pipeHanger
            End Get
        End Property

        ''' <summary>
        ''' 配管刷漆
        ''' </summary>
        Private _pipePaint As IConvertParam

        ''' <summary>
        ''' 配管刷漆
        ''' </summary>
        Public ReadOnly Property PipePaint() As IConvertParam
            Get
                Return _pipePaint
            End Get
        End Property

        ''' <summary>
        ''' 桥架支架
        ''' </summary>
        Private _cableTrayHanger As IConvertParam

        ''' <summary>
        ''' 桥架支架
        ''' </summary>
        Public ReadOnly Property CableTrayHanger() As IConvertParam
            Get
                Return _cableTrayHanger
            End Get
        End Property

        ''' <summary>
        ''' 金属软管长度类别
        ''' </summary>
        Private _mftLengthRange As MFTLengthRangeManagerA

        ''' <summary>
        ''' 金属软管长度类别
        ''' </summary>
        Public ReadOnly Property MFTLengthRange() As MFTLengthRangeManagerA
            Get
                Return _mftLengthRange
            End Get
        End Property

        ''' <summary>
        ''' 管道管径
        ''' </summary>
        Private _conduitDiameter As ICalcParam

        ''' <summary>
        ''' 管道管径
        ''' </summary>
        Public ReadOnly Property ConduitDiameter() As ICalcParam
            Get
                ' Typed as ICalcParam rather than IConvertParam; ReadConduitDiameter fills it with
                ' one of two manager classes for format A or B, and WriteToXml writes it with the
                ' same two-argument WriteXmlNode call that the IConvertParam members use.
                Return _conduitDiameter
            End Get
        End Property

        ''' <summary>
        ''' 喷淋管径
        ''' </summary>
        Private _sprayConduitDiameter As SprayConduitDiameterModelA

        ''' <summary>
        ''' 喷淋管径
        ''' </summary>
        Public ReadOnly Property SprayConduitDiameter() As SprayConduitDiameterModelA
            Get
                Return _sprayConduitDiameter
            End Get
        End Property

        ''' <summary>
        ''' 管道保温
        ''' </summary>
        Private _conduitInsulate As IConvertParam

        ''' <summary>
        ''' 管道保温
        ''' </summary>
        Public ReadOnly Property ConduitInsulate() As IConvertParam
            Get
                Return _conduitInsulate
            End Get
        End Property
        ''' <summary>
        ''' 管道刷漆
        ''' </summary>
        Private _conduitPaint As IConvertParam

        ''' <summary>
        ''' 管道刷漆
        ''' </summary>
        Public ReadOnly Property ConduitPaint() As IConvertParam
            Get
                Return _conduitPaint
            End Get
        End Property

        ''' <summary>
        ''' 管道保护层
        ''' </summary>
        Private _conduitProtectiveLayer As IConvertParam

        ''' <summary>
        ''' 管道保护壳
        ''' </summary>
        Public ReadOnly Property ConduitProtectiveLayer() As IConvertParam
            Get
                Return _conduitProtectiveLayer
            End Get
        End Property

        ''' <summary>
        ''' 管道连接
        ''' </summary>
        Private _conduitConnect As AzData.CalcParameter.ConduitConnectModelA

        ''' <summary>
        ''' 管道连接
        ''' </summary>
        Public ReadOnly Property ConduitConnect() As AzData.CalcParameter.ConduitConnectModelA
            Get
                Return _conduitConnect
            End Get
        End Property

        ''' <summary>
        ''' 管道支架
        ''' </summary>
        Private _conduitHanger As IConvertParam

        ''' <summary>
        ''' 管道支架
        ''' </summary>
        Public ReadOnly Property ConduitHanger() As IConvertParam
            Get
                Return _conduitHanger
            End Get
        End Property

        ''' <summary>
        ''' 管道保温厚度
        ''' </summary>
        Private _conduitInsulateThickness As ConduitInsulateThicknessModelA

        ''' <summary>
        ''' 管道保温厚度
        ''' </summary>
        Public ReadOnly Property ConduitInsulateThickness() As ConduitInsulateThicknessModelA
            Get
                Return _conduitInsulateThickness
            End Get
        End Property

        ''' <summary>
        ''' Filled from the 冷媒管径 node by ReadAirPipeCaliber on both loading paths, and written back
        ''' by WriteToXml through the one-argument WriteXmlNode.
        ''' </summary>
        Private _airConditionPipe As AirConditionPipeModelA

        ''' <summary>
        ''' 冷媒管径(铜管)
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property AirConditionPipe As AirConditionPipeModelA
            Get
                Return _airConditionPipe
            End Get
        End Property


        ''' <summary>
        ''' 风管保温
        ''' </summary>
        Private _airDuctInsulate As IConvertParam

        ''' <summary>
        ''' 风管保温
        ''' </summary>
        Public ReadOnly Property AirDuctInsulate() As IConvertParam
            Get
                Return _airDuctInsulate
            End Get
        End Property

        ''' <summary>
        ''' 风管保温厚度
        ''' </summary>
        Private _airDuctInsulateThickness As Double = 20

        ''' <summary>
        ''' 风管保温厚度，默认值为20(mm)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property AirDuctInsulateThickness() As Double
            Get
                ' Starts at 20, and ReadFromXml also falls back to 20 when the stored attribute
                ' cannot be parsed.
                Return _airDuctInsulateThickness
            End Get
            Set(ByVal value As Double)
                ' Rounding happens before the range check, so the value kept is rounded to four
                ' decimals: 20.123456 becomes 20.1235. A tiny negative such as -0.00001 rounds to
                ' zero and is accepted instead of rejected.
                value = Math.Round(value, 4)
                If value < 0 Then
                    ' The throw happens before the field is assigned, so a rejected value leaves
                    ' the previous thickness in place.
                    Throw New Exception("风管保温厚度值不能小于0！")
                End If
                Me._airDuctInsulateThickness = value
            End Set
        End Property

        ''' <summary>
        ''' 风管支架
        ''' </summary>
        Private _airDuctHanger As IConvertParam

        ''' <summary>
        ''' 风管支架
        ''' </summary>
        Public ReadOnly Property AirDuctHanger() As IConvertParam
            Get
                Return _airDuctHanger
            End Get
        End Property

        ''' <summary>
        ''' 风管支架刷漆
        ''' </summary>
        Private _airDuctHangerPaint As IConvertParam

        ''' <summary>
        ''' 风管支架刷漆
        ''' </summary>
        Public ReadOnly Property AirDuctHangerPaint() As IConvertParam
            Get
                Return _airDuctHangerPaint
            End Get
        End Property

        ''' <summary>
        ''' 风管刷漆
        ''' </summary>
        Private _airDuctPaint As IConvertParam

        ''' <summary>
        ''' 风管刷漆
        ''' </summary>
        Public ReadOnly Property AirDuctPaint() As IConvertParam
            Get
                Return _airDuctPaint
            End Get
        End Property


        ''' <summary>
        ''' 风管保护层
        ''' </summary>
        Private _airDuctProtectiveLayer As IConvertParam

        ''' <summary>
        ''' 风管保护层
        ''' </summary>
        Public ReadOnly Property AirDuctProtectiveLayer() As IConvertParam
            Get
                Return Me._airDuctProtectiveLayer
            End Get
        End Property


        ''' <summary>
        ''' 风管厚度
        ''' </summary>
        Private _airDuctThickness As AirDuctThicknessModelA

        ''' <summary>
        ''' 风管厚度
        ''' </summary>
        Public ReadOnly Property AirDuctThickness() As AirDuctThicknessModelA
            Get
                Return _airDuctThickness
            End Get
        End Property


        ''' <summary>
        ''' 风管阀门扣减
        ''' </summary>
        Private _airDuctValveDeduct As IConvertParam

        ''' <summary>
        ''' 风管阀门扣减
        ''' </summary>
        Public ReadOnly Property AirDuctValveDeduct() As IConvertParam
            Get
                Return _airDuctValveDeduct
            End Get
        End Property

        ''' <summary>
        ''' Friend, so only this assembly creates instances; every parameter object starts as
        ''' Nothing and the thickness at 20 until InitByXmlDocument or ReadFromXml runs.
        ''' </summary>
        Friend Sub New(ByVal projectDocument As ProjectDocument)
            If projectDocument Is Nothing Then
                ' Checked here because the init code later uses the document for its quota tag,
                ' province and pattern without checking it again.
                Throw New Exception("构造函数所需的参数""projectDocument""不能为Nothing(C#为null)")
            End If
            Me._projDocManager = projectDocument
        End Sub

        ''' <summary>
        ''' 初始化参数，默认值放到XML文件中，方便日后扩展
        ''' </summary>
        ''' <returns></returns>
        Friend Function InitByXmlDocument(ByVal xmlProjConfigDoc As XmlDocument, ByVal ventialteAcceptCode As VentilationAccept) As Boolean
            ' Read once and shared by all three init routines, so every GetParamNode lookup in one
            ' initialisation uses the same tag; it must not be Nothing, because GetParamNode reads
            ' its Length.
            Dim quotaTag = Me._projDocManager.BillQuotaManager.QuotaTag
            ' The three routines assign separate fields, so their order does not change the
            ' result; an exception from any reader propagates out and skips the flag and the
            ' event, while fields already assigned keep their new values.
            Call InitElectricParamByXml(xmlProjConfigDoc, quotaTag)
            Call InitPlumbingParamByXml(xmlProjConfigDoc, quotaTag)
            Call InitHvacParamByXml(xmlProjConfigDoc, quotaTag, ventialteAcceptCode)
            ' The flag is set before the event so handlers already see InitializeComplete as True;
            ' individual parameters may still be Nothing here, since readers return Nothing for
            ' missing nodes without failing.
            Me._initializeComplete = True
            RaiseEvent Initialized(Me, New EventArgs)
            ' Always True when it returns; failures surface only as exceptions.
            Return True
        End Function

        ''' <summary>
        ''' 从XmlNode读取参数
        ''' </summary>
        ''' <param name="nodeData">保存有参数的节点</param>
        ''' <remarks></remarks>
        Friend Sub ReadFromXml(ByVal nodeData As XmlElement)
            ' Writes the field directly, bypassing the property's rounding and negative check, so
            ' a stored negative or long-decimal value is taken as it is. TryParse sets the field
            ' to 0 on failure, and the next line replaces that with 20. Parsing uses the current
            ' culture, which matches the ToString call in WriteToXml only when both run under the
            ' same culture.
            If Not Double.TryParse(nodeData.GetAttribute("AirDuctInsulateThickness"), Me._airDuctInsulateThickness) Then
                Me._airDuctInsulateThickness = 20
            End If

            ' Each block below replaces a field only when a Parameter child with that DataName
            ' exists, so parameters absent from the saved element keep the value they had, for
            ' example defaults from an earlier InitByXmlDocument call. The XPath selects only
            ' elements, so the CType cast cannot fail.
            Dim nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='配管管径']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                ' A node that is present but has an unrecognised format letter still overwrites
                ' the field, setting it to Nothing.
                Me._pipeDiameter = ReadPipeDiameter(nodeDataTemp)
            End If

            ' The lookup is by DataName, not by position, so it does not matter that WriteToXml
            ' writes the children in a different order from this read order.
            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='配管刷漆']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._pipePaint = ReadPipetPaint(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='金属软管长度类别']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._mftLengthRange = ReadMFTLengthRange(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='配管支架']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._pipeHanger = ReadPipeHanger(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='桥架支架']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._cableTrayHanger = ReadCableTrayHanger(nodeDataTemp)
            End If

            ' No AzFm pattern check applies here, unlike InitPlumbingParamByXml; the saved node is
            ' used whatever the document's pattern.
            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道管径']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitDiameter = ReadConduitDiameter(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道支架']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitHanger = ReadConduitHanger(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道保温']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitInsulate = ReadConduitInsulate(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道刷漆']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitPaint = ReadConduitPaint(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道连接']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitConnect = ReadConduitConnect(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道保温厚度']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitInsulateThickness = ReadConduitInsualteThickness(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='管道保护层']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._conduitProtectiveLayer = ReadConduitProtectiveLayer(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='喷淋管径']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._sprayConduitDiameter = ReadSprayDiameterl(nodeDataTemp)
            End If

            ' The ventilation code that selects the 风管厚度 node during InitByXmlDocument plays no
            ' part here; the saved node is read as it is.
            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管厚度']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctThickness = ReadAirDuctThickness(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管保温']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctInsulate = ReadAirDuctInsualte(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管支架']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctHanger = ReadAirDuctHanger(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管支架刷漆']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctHangerPaint = ReadAirDuctHangerPaint(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管刷漆']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctPaint = ReadAirDuctPaint(nodeDataTemp)
            End If


            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管阀门扣减']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctValveDeduct = ReadAirDuctValvDeduct(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='风管保护层']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airDuctProtectiveLayer = ReadAirDuctProtectiveLayer(nodeDataTemp)
            End If

            nodeDataTemp = CType(nodeData.SelectSingleNode("./Parameter[@DataName='冷媒管径']"), XmlElement)
            If nodeDataTemp IsNot Nothing Then
                Me._airConditionPipe = ReadAirPipeCaliber(nodeDataTemp)
            End If

            ' Sets the flag without raising Initialized, so listeners to that event are notified
            ' only by InitByXmlDocument. A reader that throws stops the remaining blocks and
            ' leaves the flag unchanged.
            Me._initializeComplete = True
        End Sub

        ''' <summary>
        ''' 保存参数到Xml文件
        ''' </summary>
        Friend Sub WriteToXml(ByVal nodeParent As XmlElement)
            ' The element is created from the parent's document but appended only at the end, so
            ' if any WriteXmlNode call throws, nodeParent gets no partial CalculateParameter
            ' child.
            Dim nodeSelf = nodeParent.OwnerDocument.CreateElement("CalculateParameter")
            ' The thickness is written every time, even at its default of 20, whereas parameter
            ' objects that are Nothing are skipped and so come back as missing nodes, which
            ' ReadFromXml treats as keep-current.
            nodeSelf.SetAttribute("AirDuctInsulateThickness", Me.AirDuctInsulateThickness.ToString())
            If Me.CableTrayHanger IsNot Nothing Then
                ' The interface-typed members are written with the explicit element name
                ' Parameter, the child name ReadFromXml selects; the ModelA-typed members below
                ' use a one-argument overload instead.
                Me.CableTrayHanger.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.MFTLengthRange IsNot Nothing Then
                Me.MFTLengthRange.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.PipeDiameter IsNot Nothing Then
                Me.PipeDiameter.WriteXmlNode(nodeSelf)
            End If
            If Me.PipeHanger IsNot Nothing Then
                Me.PipeHanger.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.PipePaint IsNot Nothing Then
                Me.PipePaint.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.ConduitConnect IsNot Nothing Then
                Me.ConduitConnect.WriteXmlNode(nodeSelf)
            End If
            If Me.ConduitDiameter IsNot Nothing Then
                Me.ConduitDiameter.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.ConduitHanger IsNot Nothing Then
                Me.ConduitHanger.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.ConduitInsulate IsNot Nothing Then
                Me.ConduitInsulate.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.ConduitInsulateThickness IsNot Nothing Then
                Me.ConduitInsulateThickness.WriteXmlNode(nodeSelf)
            End If
            If Me.ConduitPaint IsNot Nothing Then
                Me.ConduitPaint.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.ConduitProtectiveLayer IsNot Nothing Then
                Me.ConduitProtectiveLayer.WriteXmlNode(nodeSelf, "Parameter")
            End If
            If Me.SprayConduitDiameter IsNot Nothing Then
                Me.SprayConduitDiameter.WriteXmlNode(nodeSelf)
            End If

            If Me.AirConditionPipe IsNot Nothing Then
                Me.AirConditionPipe.WriteXmlNode(nodeSelf)
            End If

            If Me.AirDuctHanger IsNot Nothing Then
                Me.AirDuctHanger.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.AirDuctHangerPaint IsNot Nothing Then
                Me.AirDuctHangerPaint.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.AirDuctPaint IsNot Nothing Then
                Me.AirDuctPaint.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.AirDuctInsulate IsNot Nothing Then
                Me.AirDuctInsulate.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.AirDuctProtectiveLayer IsNot Nothing Then
                Me.AirDuctProtectiveLayer.WriteXmlNode(nodeSelf, "Parameter")
            End If

            If Me.AirDuctThickness IsNot Nothing Then
                Me.AirDuctThickness.WriteXmlNode(nodeSelf)
            End If

            If Me.AirDuctValveDeduct IsNot Nothing Then
                Me.AirDuctValveDeduct.WriteXmlNode(nodeSelf, "Parameter")
            End If

            ' Attaching only after all children are written keeps the parent untouched until the
            ' element is complete.
            nodeParent.AppendChild(nodeSelf)
        End Sub


        ''' <summary>
        ''' 初始化电气专业参数
        ''' </summary>
        ''' <param name="xmlProjConfigDoc"></param>
        ''' <param name="quotaTag"></param>
        ''' <remarks></remarks>
        Private Sub InitElectricParamByXml(ByVal xmlProjConfigDoc As XmlDocument, ByVal quotaTag As String)
            ' Each lookup uses the quota, then province, then 通用 fallback of GetParamNode; a
            ' Nothing node makes the reader return Nothing, so a parameter missing at every level
            ' becomes Nothing instead of failing.
            Dim nodeParam = GetParamNode(xmlProjConfigDoc, "桥架支架", quotaTag)
            Me._cableTrayHanger = ReadCableTrayHanger(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "配管管径", quotaTag)
            Me._pipeDiameter = ReadPipeDiameter(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "配管支架", quotaTag)
            Me._pipeHanger = ReadPipeHanger(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "配管刷漆", quotaTag)
            Me._pipePaint = ReadPipetPaint(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "金属软管长度类别", quotaTag)
            Me._mftLengthRange = ReadMFTLengthRange(nodeParam)
        End Sub

        ''' <summary>
        ''' 初始化给排水专业参数
        ''' </summary>
        ''' <param name="xmlProjConfigDoc"></param>
        ''' <param name="quotaTag"></param>
        ''' <remarks></remarks>
        Private Sub InitPlumbingParamByXml(ByVal xmlProjConfigDoc As XmlDocument, ByVal quotaTag As String)
            Dim nodeParam = GetParamNode(xmlProjConfigDoc, "管道连接", quotaTag)
            Me._conduitConnect = ReadConduitConnect(nodeParam)

            ' The variable holds the document's pattern, not a diameter. For AzFm documents the
            ' 管道管径 node comes only from the 通用 entry whose Pattern attribute is AzFm, skipping the
            ' province and quota levels entirely.
            Dim conduitDiameter = Me._projDocManager.Pattern
            If conduitDiameter = ProjectDocumentPattern.AzFm Then
                ' If no such node exists, the cast yields Nothing and ReadConduitDiameter returns
                ' Nothing, so the conduit diameter stays empty for that document.
                nodeParam = CType(xmlProjConfigDoc.SelectSingleNode("/计算参数/通用/管道管径[@Pattern='AzFm']"), XmlElement)
            Else
                nodeParam = GetParamNode(xmlProjConfigDoc, "管道管径", quotaTag)
            End If
            Me._conduitDiameter = ReadConduitDiameter(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "管道支架", quotaTag)
            Me._conduitHanger = ReadConduitHanger(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "管道保温", quotaTag)
            Me._conduitInsulate = ReadConduitInsulate(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "管道保温厚度", quotaTag)
            Me._conduitInsulateThickness = ReadConduitInsualteThickness(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "管道刷漆", quotaTag)
            Me._conduitPaint = ReadConduitPaint(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "管道保护层", quotaTag)
            Me._conduitProtectiveLayer = ReadConduitProtectiveLayer(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "喷淋管径", quotaTag)
            Me._sprayConduitDiameter = ReadSprayDiameterl(nodeParam)
        End Sub

        ''' <summary>
        ''' Loads the 风管 and 冷媒管径 parameters; only 风管厚度 is looked up without GetParamNode, because
        ''' it is chosen by the ventilation acceptance code instead of by province and quota.
        ''' </summary>
        Private Sub InitHvacParamByXml(ByVal xmlProjConfigDoc As XmlDocument, ByVal quotaTag As String, ByVal ventialteAcceptCode As VentilationAccept)
            Dim nodeParam = GetParamNode(xmlProjConfigDoc, "风管支架", quotaTag)
            Me._airDuctHanger = ReadAirDuctHanger(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "风管支架刷漆", quotaTag)
            Me._airDuctHangerPaint = ReadAirDuctHangerPaint(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "风管保温", quotaTag)
            Me._airDuctInsulate = ReadAirDuctInsualte(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "风管刷漆", quotaTag)
            Me._airDuctPaint = ReadAirDuctPaint(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "风管保护层", quotaTag)
            Me._airDuctProtectiveLayer = ReadAirDuctProtectiveLayer(nodeParam)

            ' The enum member's name becomes the last XPath step, so for a member named X the node
            ' read is /计算参数/通用/风管厚度/X; an enum name with no matching child leaves the duct
            ' thickness Nothing.
            nodeParam = CType(xmlProjConfigDoc.SelectSingleNode("/计算参数/通用/风管厚度/" & ventialteAcceptCode.ToString()), XmlElement)
            Me._airDuctThickness = ReadAirDuctThickness(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "风管阀门扣减", quotaTag)
            Me._airDuctValveDeduct = ReadAirDuctValvDeduct(nodeParam)

            nodeParam = GetParamNode(xmlProjConfigDoc, "冷媒管径", quotaTag)
            Me._airConditionPipe = ReadAirPipeCaliber(nodeParam)
        End Sub

        ''' <summary>
        ''' 获取XmlElement节点
        ''' </summary>
        ''' <param name="xmlCalcParameter">XmlNode文档</param>
        ''' <param name="paramNodeName">XmlNode子节点的查询路径</param>
        ''' <param name="quotaCode">定额编号</param>
        ''' <returns>XmlElement节点</returns>
        Private Function GetParamNode(ByVal xmlCalcParameter As XmlDocument,
                                            ByVal paramNodeName As String,
                                            ByVal quotaCode As String,
                                            Optional ByVal speciality As AzBase3D.AzSpecialityCategory = 0) As XmlElement
            ' Starts from the document's province name so that, without a quota tag, lookups go
            ' straight to the province and 通用 levels.
            Dim nodeParam As XmlNode = Nothing
            Dim provinceName = Me._projDocManager.Province.ToString
            ' With a quota tag, the province is taken from the tag instead of the document:
            ' parentheses are removed and the last four characters dropped. For example a tag
            ' Xy(1234) becomes Xy1234, giving province Xy and quota step Xy1234. A stripped tag
            ' shorter than four characters gives Mid a negative length and makes it throw.
            If quotaCode.Length > 0 Then
                quotaCode = quotaCode.Replace("(", "").Replace(")", "")
                provinceName = Mid(quotaCode, 1, quotaCode.Length - 4)
            End If
            ' Both branches try the most specific path first and fall back: province plus
            ' parameter plus quota code, then province plus parameter, then the 通用 section. The
            ' second branch adds the speciality name as the last step of each path.
            If speciality = AzBase3D.AzSpecialityCategory.未定义 Then
                ' The quota-specific path is tried only when a quota tag was given.
                If quotaCode.Length > 0 Then
                    nodeParam = xmlCalcParameter.SelectSingleNode("/计算参数/" & provinceName & "/" & paramNodeName & "/" & quotaCode)
                End If

                If nodeParam Is Nothing Then
                    nodeParam = xmlCalcParameter.SelectSingleNode("/计算参数/" & provinceName & "/" & paramNodeName)
                End If
                If nodeParam Is Nothing Then
                    nodeParam = xmlCalcParameter.SelectSingleNode("/计算参数/通用/" & paramNodeName)
                End If
            Else
                If quotaCode.Length > 0 Then
                    nodeParam = xmlCalcParameter.SelectSingleNode("/计算参数/" & provinceName & "/" & paramNodeName & "/" & quotaCode & "/" & speciality.ToString)
                End If
                If nodeParam Is Nothing Then
                    nodeParam = xmlCalcParameter.SelectSingleNode("/计算参数/" & provinceName & "/" & paramNodeName & "/" & speciality.ToString)
                End If
                If nodeParam Is Nothing Then
                    nodeParam = xmlCalcParameter.SelectSingleNode("/计算参数/通用/" & paramNodeName & "/" & speciality.ToString)
                End If
            End If

            ' Nothing when no level matched; each Read* function then returns Nothing for that
            ' parameter.
            Return CType(nodeParam, XmlElement)
        End Function

        ''' <summary>
        ''' 读取桥架支架
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存桥架支架</param>
        ''' <returns>桥架支架</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadCableTrayHanger(ByVal nodeData As XmlElement) As IConvertParam
            ' Each Read* function follows the same steps: a Nothing node gives Nothing, the letter
            ' from GetFormatType picks the class, an unknown letter gives Nothing without reading,
            ' and the new instance loads itself from the node. Here B and C select two different
            ' manager classes.
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New CableTrayHangerManagerB
                Case "C"
                    retManager = New CableTrayHangerManagerC
                Case Else
                    Return Nothing
            End Select
            ' An exception from ReadXmlNode is not caught here and propagates to the calling init
            ' routine, unlike readers such as ReadPipetPaint that catch it.
            retManager.ReadXmlNode(nodeData)
            ' On this path the result is never Nothing.
            Return retManager
        End Function

        ''' <summary>
        ''' 读取配管管径
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存配管管径</param>
        ''' <returns>配管管径</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadPipeDiameter(ByVal nodeData As XmlElement) As AzCommon3D.AzData.CalcParameter.PipeDiameterModelA
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As AzCommon3D.AzData.CalcParameter.PipeDiameterModelA = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                ' Only format A is accepted; any other letter, or none, leaves 配管管径 as Nothing.
                Case "A"
                    retManager = New AzCommon3D.AzData.CalcParameter.PipeDiameterModelA
                Case Else
                    Return Nothing
            End Select
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function


        ''' <summary>
        ''' 读取配管支架
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存配管支架</param>
        ''' <returns>配管支架</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadPipeHanger(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New PipeHangerManagerB
                Case "C"
                    retManager = New PipeHangerManagerC
                Case "D"
                    ' Format D has no class of its own; a ConvertFormula is built with the
                    ' parameter name and the letter, and then loads its content from the node like
                    ' the other cases.
                    retManager = New ConvertFormula("配管支架", "D")
                Case Else
                    Return Nothing
            End Select

            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function

        ''' <summary>
        ''' 读取配管刷漆
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存配管刷漆</param>
        ''' <returns>配管刷漆</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadPipetPaint(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New ConvertFormula("配管刷漆", "B")
                Case Else
                    Return Nothing
            End Select
            ' Any exception from ReadXmlNode is caught and discarded, and the instance is still
            ' returned, so the caller receives an object in whatever state it reached instead of
            ' Nothing or an error.
            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try
            Return retManager
        End Function

        ''' <summary>
        ''' 读取金属软管长度类别
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存金属软管长度类别</param>
        ''' <returns>金属软管长度类别</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadMFTLengthRange(ByVal nodeData As XmlElement) As MFTLengthRangeManagerA
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As MFTLengthRangeManagerA = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New MFTLengthRangeManagerA
                Case Else
                    Return Nothing
            End Select

            ' Same discard-on-error rule as ReadPipetPaint: a failed read still yields a
            ' non-Nothing manager.
            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try
            Return retManager
        End Function


        ''' <summary>
        ''' 读取管道连接
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道连接</param>
        ''' <returns>管道连接</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitConnect(ByVal nodeData As XmlElement) As AzData.CalcParameter.ConduitConnectModelA
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As AzData.CalcParameter.ConduitConnectModelA = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New AzData.CalcParameter.ConduitConnectModelA
                Case Else
                    Return Nothing
            End Select

            ' Not wrapped in Try, so a malformed 管道连接 node stops the whole loading path.
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function

        ''' <summary>
        ''' 读取管道管径
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道管径</param>
        ''' <returns>管道管径</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitDiameter(ByVal nodeData As XmlElement) As ICalcParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As ICalcParam = Nothing
            ' Also used for the AzFm-specific node chosen in InitPlumbingParamByXml, so that node
            ' must carry format A or B as well.
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New ConduitDiameterManagerA
                Case "B"
                    retManager = New ConduitDiameterManagerB
                Case Else
                    Return Nothing
            End Select
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function

        ''' <summary>
        ''' 读取管道支架
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道支架</param>
        ''' <returns>管道支架</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitHanger(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            ' Four letters, B through E, each map to their own manager class; A is not accepted
            ' here.
            Select Case formatType
                Case "B"
                    retManager = New ConduitHangerManagerB
                Case "C"
                    retManager = New ConduitHangerManagerC
                Case "D"
                    retManager = New ConduitHangerManagerD
                Case "E"
                    retManager = New ConduitHangerManagerE
                Case Else
                    Return Nothing
            End Select

            retManager.ReadXmlNode(nodeData)

            Return retManager
        End Function

        ''' <summary>
        ''' 读取管道保温
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道保温</param>
        ''' <returns>管道保温</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitInsulate(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                ' Format A builds a ConvertFormula named for this parameter, while B uses a
                ' dedicated class; both load through the same error-discarding ReadXmlNode call
                ' below.
                Case "A"
                    retManager = New ConvertFormula("管道保温", "A")
                Case "B"
                    retManager = New ConduitInsulationManagerB
                Case Else
                    Return Nothing
            End Select
            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try

            Return retManager
        End Function

        ''' <summary>
        ''' 读取管道保温厚度
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道保温厚度</param>
        ''' <returns>管道保温厚度</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitInsualteThickness(ByVal nodeData As XmlElement) As AzData.CalcParameter.ConduitInsulateThicknessModelA
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As AzData.CalcParameter.ConduitInsulateThicknessModelA = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New AzData.CalcParameter.ConduitInsulateThicknessModelA
                Case Else
                    Return Nothing
            End Select
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function


        ''' <summary>
        ''' 读取管道刷漆
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道刷漆</param>
        ''' <returns>管道刷漆</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitPaint(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                ' Same split as ReadConduitInsulate: A gives a ConvertFormula, B a dedicated
                ' manager class, and read errors are discarded.
                Case "A"
                    retManager = New ConvertFormula("管道刷漆", "A")
                Case "B"
                    retManager = New ConduitPaintManagerB
                Case Else
                    Return Nothing
            End Select

            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try

            Return retManager
        End Function

        ''' <summary>
        ''' 读取管道保护层
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存管道保护壳</param>
        ''' <returns>管道保护壳</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadConduitProtectiveLayer(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    ' Only A is accepted, and it is built as a ConvertFormula named 管道保护层.
                    retManager = New ConvertFormula("管道保护层", "A")
                Case Else
                    Return Nothing
            End Select

            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try

            Return retManager
        End Function


        ''' <summary>
        ''' 喷淋管径
        ''' </summary>
        ''' <param name="nodeData">Xml节点</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadSprayDiameterl(ByVal nodeData As XmlElement) As SprayConduitDiameterModelA
            ' Errors from ReadXmlNode propagate here, as in every reader in this class that
            ' returns a ModelA type.
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As SprayConduitDiameterModelA = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New SprayConduitDiameterModelA
                Case Else
                    Return Nothing
            End Select
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function

        ''' <summary>
        ''' 读取风管支架
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存风管支架</param>
        ''' <returns>风管支架</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctHanger(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New AirDuctHangerManagerB
                Case "C"
                    retManager = New AirDuctHangerManagerC
                Case Else
                    Return Nothing
            End Select

            ' Caught and discarded, so a bad 风管支架 node still produces a hanger object.
            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try

            Return retManager
        End Function

        ''' <summary>
        ''' 读取风管支架刷漆
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存风管支架刷漆</param>
        ''' <returns>风管支架刷漆</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctHangerPaint(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New AirDuctHangerPaintManagerB
                Case Else
                    Return Nothing
            End Select

            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try

            Return retManager
        End Function

        ''' <summary>
        ''' 读取风管保温
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存风管保温</param>
        ''' <returns>风管保温</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctInsualte(ByVal nodeData As XmlElement) As IConvertParam
            ' Only A is accepted here, whereas the 风管 hanger, paint and protective-layer readers
            ' take B.
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New AirDuctInsulateManagerA
                Case Else
                    Return Nothing
            End Select

            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try

            Return retManager
        End Function

        ''' <summary>
        ''' 读取风管刷漆
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存风管刷漆</param>
        ''' <returns>风管刷漆</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctPaint(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    ' Only B is accepted, and it becomes a ConvertFormula named 风管刷漆.
                    retManager = New ConvertFormula("风管刷漆", "B")
                Case Else
                    Return Nothing
            End Select

            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try
            Return retManager
        End Function

        ''' <summary>
        ''' 读取风管保护层
        ''' </summary>
        ''' <param name="nodeData">风管保护层</param>
        ''' <returns>风管保护层</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctProtectiveLayer(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New AirDuctProtectiveLayerManagerB
                Case Else
                    Return Nothing
            End Select

            Try
                retManager.ReadXmlNode(nodeData)
            Catch ex As Exception

            End Try
            Return retManager
        End Function


        ''' <summary>
        ''' 读取风管厚度
        ''' </summary>
        ''' <param name="nodeData">Xml节点</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctThickness(ByVal nodeData As XmlElement) As AirDuctThicknessModelA
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As AirDuctThicknessModelA = Nothing
            Dim formatType = GetFormatType(nodeData)
            ' During InitByXmlDocument the node comes from the per-ventilation-code path rather
            ' than from GetParamNode, so the format letter must sit on that per-code node.
            Select Case formatType
                Case "A"
                    retManager = New AirDuctThicknessModelA
                Case Else
                    Return Nothing
            End Select
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function

        ''' <summary>
        ''' 读取风管阀门扣减
        ''' </summary>
        ''' <param name="nodeData">Xml节点，保存风管阀门扣减</param>
        ''' <returns>风管阀门扣减</returns>
        ''' <remarks></remarks>
        Friend Shared Function ReadAirDuctValvDeduct(ByVal nodeData As XmlElement) As IConvertParam
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As IConvertParam = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "B"
                    retManager = New AirDuctValveDeductManagerB
                Case Else
                    Return Nothing
            End Select

            ' Not wrapped in Try, unlike the 风管 hanger, paint, insulation and protective-layer
            ' readers, so a malformed valve-deduct node stops loading.
            retManager.ReadXmlNode(nodeData)

            Return retManager
        End Function

        ''' <summary>
        ''' 读取冷媒管径
        ''' </summary>
        ''' <param name="nodeData">冷媒管节点</param>
        ''' <returns>冷媒管径</returns>
        Friend Shared Function ReadAirPipeCaliber(ByVal nodeData As XmlElement) As AirConditionPipeModelA
            If nodeData Is Nothing Then Return Nothing
            Dim retManager As AirConditionPipeModelA = Nothing
            Dim formatType = GetFormatType(nodeData)
            Select Case formatType
                Case "A"
                    retManager = New AirConditionPipeModelA
                Case Else
                    Return Nothing
            End Select
            ' Errors propagate, as in every reader that returns a ModelA type.
            retManager.ReadXmlNode(nodeData)
            Return retManager
        End Function

        Private Shared Function GetFormatType(ByVal nodeXml As XmlElement) As String
            ' GetAttribute returns an empty string for a missing attribute, so the second name
            ' 参数类型 is tried whenever FormatType is absent or empty.
            Dim formatType = nodeXml.GetAttribute("FormatType")
            If String.IsNullOrEmpty(formatType) Then
                formatType = nodeXml.GetAttribute("参数类型")
            End If
            ' If neither attribute is set, the result matches no Case in any reader, so that
            ' reader returns Nothing.
            Return formatType
        End Function
    End Class

End Namespace
