' Holds one plumbing/electrical section's own copies of the pipe calculation parameters, and falls
' back to the project document's shared parameters for any it does not hold. Each private field is
' either Nothing, meaning the section inherits that parameter, or an object the section owns. The
' fields are filled by ReadCalcParamFromXml or by either CopyCalculateParameter overload, which
' both pass through CopyCalcParam to rebuild each field as a new object of the matching format.
' WriteCalcParamToXml writes back only the fields that are set, so inherited values are not stored
' with the section. The diameter helpers read whichever diameter parameter the property resolves
' to, and choose their behaviour by whether it is a manager A or a manager B.
Imports RaldaZa.AzBase3D
Imports RaldaZa.AzBase3D.AzData
Imports RaldaZa.AzBase3D.CalcParameter
Imports RaldaZa.AzBase3D.BaseData
Imports RaldaZa.NetExtension
Imports RaldaZa.AzCommon3D.AzData.CalcParameter

Namespace AzData
    ''' <summary>
    ''' 水暖电分项工程。
    ''' </summary>
    ''' <remarks></remarks>
    Public Class PlumbingKindProject
        Inherits KindProjectBase

        ''' <summary>
        ''' Section-level overrides. Nothing means the matching public property returns the
        ''' project-wide value instead. Only CopyCalcParam and ReadCalcParamFromXml assign these
        ''' fields.
        ''' </summary>
        Private _conduitHanger As IConvertParam
        Private _conduitConnect As CalcParameter.ConduitConnectModelA
        Private _conduitDiameter As ICalcParam
        Private _sprayConduitDiameter As SprayConduitDiameterModelA
        Private _conduitInsulate As IConvertParam
        Private _conduitPaint As IConvertParam
        Private _conduitProtectiveLayer As IConvertParam
        Private _conduitInsulateThickness As CalcParameter.ConduitInsulateThicknessModelA

        ''' <summary>
        ''' 属性：管道连接。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitConnect As CalcParameter.ConduitConnectModelA
            Get
                ' The section's own value wins when present. Otherwise the value comes from
                ' SingleProject.ProjectDocument.CalculateParameter, so a change there shows up in
                ' every section that has not overridden it. The other parameter properties below
                ' follow the same pattern.
                Return If(Me._conduitConnect Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitConnect, Me._conduitConnect)
            End Get
        End Property

        ''' <summary>
        ''' 属性：管径。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitDiameter As ICalcParam
            Get
                Return If(Me._conduitDiameter Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitDiameter, Me._conduitDiameter)
            End Get
        End Property

        ''' <summary>
        ''' 属性：管道支架。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitHanger As IConvertParam
            Get
                Return If(Me._conduitHanger Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitHanger, Me._conduitHanger)
            End Get
        End Property

        ''' <summary>
        ''' 属性：保温。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitInsulate As IConvertParam
            Get
                Return If(Me._conduitInsulate Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitInsulate, Me._conduitInsulate)
            End Get
        End Property

        ''' <summary>
        ''' 属性：管道保温厚度。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitInsulateThickness As CalcParameter.ConduitInsulateThicknessModelA
            Get
                Return If(Me._conduitInsulateThickness Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitInsulateThickness, Me._conduitInsulateThickness)
            End Get
        End Property

        ''' <summary>
        ''' 属性：刷漆。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitPaint As IConvertParam
            Get
                Return If(Me._conduitPaint Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitPaint, Me._conduitPaint)
            End Get
        End Property

        ''' <summary>
        ''' 属性：保护层。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ConduitProtectiveLayer As IConvertParam
            Get
                Return If(Me._conduitProtectiveLayer Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.ConduitProtectiveLayer, Me._conduitProtectiveLayer)
            End Get
        End Property


        ''' <summary>
        ''' 属性：喷淋管径。
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property SprayConduitDiameter As CalcParameter.SprayConduitDiameterModelA
            Get
                ' ReadCalcParamFromXml and WriteCalcParamToXml handle this field only for the 水暖工程
                ' category. For other categories it is set only through CopyCalculateParameter.
                Return If(Me._sprayConduitDiameter Is Nothing, Me.SingleProject.ProjectDocument.CalculateParameter.SprayConduitDiameter, Me._sprayConduitDiameter)
            End Get
        End Property


        ''' <summary>
        ''' Takes the values straight from the project-wide manager. Each field gets a newly created
        ''' object filled from the manager's one, not the manager's own instance. A parameter the
        ''' manager has as Nothing clears this section's field, so the property falls back to the
        ''' manager again.
        ''' </summary>
        Public Overrides Sub CopyCalculateParameter(calcParamManager As CalculateParameter)
            Me.CopyCalcParam(calcParamManager.ConduitConnect, calcParamManager.ConduitDiameter, calcParamManager.ConduitHanger, calcParamManager.ConduitInsulateThickness, calcParamManager.ConduitPaint, calcParamManager.ConduitProtectiveLayer, calcParamManager.ConduitInsulate, calcParamManager.SprayConduitDiameter)
        End Sub

        ''' <summary>
        ''' Copies another section's effective parameters into this one, after guarding against a
        ''' self-copy and a category mismatch.
        ''' </summary>
        Public Overrides Sub CopyCalculateParameter(kindProject As KindProjectBase)
            If kindProject.Equals(Me) Then
                Throw New Exception("参数""kindProject""与当前分项工程对象为同一内存对象。")
            End If

            ' Parameters are only copied between sections of the same speciality category; other
            ' categories would hold parameter sets that do not correspond.
            If kindProject.SpecialityCategory <> Me.SpecialityCategory Then
                Throw New Exception("参数""kindProject""的专业类别与当前分项工程专业类别不一致，进行跨分项工程计算参数复制时必须保证两者的专业类别一致。")
            End If

            ' kindProject must be a PlumbingKindProject, or the implicit conversion throws. The
            ' source is read through its public properties, so settings it inherits from the
            ' project default are copied as this section's own. The protective layer is copied
            ' the same way.
            Dim src As PlumbingKindProject = kindProject
            Me.CopyCalcParam(src.ConduitConnect, src.ConduitDiameter, src.ConduitHanger, src.ConduitInsulateThickness, src.ConduitPaint, src.ConduitProtectiveLayer, src.ConduitInsulate, src.SprayConduitDiameter)
        End Sub

        ''' <summary>
        ''' 获取管道管径。
        ''' </summary>
        ''' <param name="material">材质.</param>
        ''' <param name="diameter"></param>
        ''' <param name="isNominalDiameter">标示diameter是否为公称直径.</param>
        ''' <returns>管道管径.</returns>
        Public Function GetPipeDiameter(material As String, diameter As Double, isNominalDiameter As Boolean) As Double
            ' The result depends on the resolved ConduitDiameter. Manager B looks the value up per
            ' material. Manager A ignores material and only converts the given diameter, choosing
            ' nominal or outside lookup by isNominalDiameter.
            If TypeOf Me.ConduitDiameter Is ConduitDiameterManagerB Then
                Dim pipeDiamManager As ConduitDiameterManagerB = Me.ConduitDiameter
                Return pipeDiamManager.GetDiameter(material, diameter, isNominalDiameter)

            ElseIf TypeOf Me.ConduitDiameter Is ConduitDiameterManagerA Then
                Dim pipeDiamManager As ConduitDiameterManagerA = Me.ConduitDiameter
                If isNominalDiameter Then
                    Return pipeDiamManager.GetNominalDiameter(diameter)
                Else
                    Return pipeDiamManager.GetOutsideDiameter(diameter)
                End If

            Else
                ' Also reached when ConduitDiameter is Nothing, because TypeOf on Nothing is
                ' False. 0.0 is the only "not found" signal this method gives.
                Return 0.0
            End If
        End Function

        ''' <summary>
        ''' 根据材料类型获取对应的管径。
        ''' </summary>
        ''' <param name="material">材料类型.</param>
        ''' <returns>管径数组.</returns>
        Public Function GetPipeDiametersByMaterial(material As String) As ConduitDiameterData()
            ' Manager B returns only the entries of the named material. Manager A has no
            ' per-material split, so it returns every entry whatever material is passed.
            If TypeOf Me.ConduitDiameter Is ConduitDiameterManagerB Then
                Dim diametersMat As ConduitMaterialDataB = CType(Me.ConduitDiameter, ConduitDiameterManagerB).GetMaterial(material, True)
                If diametersMat IsNot Nothing Then
                    Return diametersMat.Item.ToArray()
                Else
                    ' A bound of -1 creates a zero-length array, so callers get an empty array and
                    ' never Nothing.
                    Return New ConduitDiameterData(-1) {}
                End If

            ElseIf TypeOf Me.ConduitDiameter Is ConduitDiameterManagerA Then
                Return CType(Me.ConduitDiameter, ConduitDiameterManagerA).Item.ToArray()

            Else
                Return New ConduitDiameterData(-1) {}
            End If
        End Function

        ''' <summary>
        ''' 获取管径映射关系（唯一）。
        ''' </summary>
        ''' <param name="material">材料类型.</param>
        ''' <param name="isNominalDiameter">Key是否为公称直径，如果为False则为外径.</param>
        ''' <returns>管径映射.</returns>
        ''' <remarks>
        ''' </remarks>
        Public Function GetPipeDiameterMapping(material As String, isNominalDiameter As Boolean) As Dictionary(Of Double, Double)
            ' 根据材料类型获取所有管径，
            ' 如果材料为"塑料管"类型，则diameters包含“给水、排水、软聚氯乙烯(PVC-U)”三种。
            Dim diameters As IEnumerable(Of ConduitDiameterData) = Nothing
            ' Uses the same dispatch as GetPipeDiametersByMaterial. diameters stays Nothing when
            ' manager B does not know the material, or when the parameter is neither manager type.
            If TypeOf Me.ConduitDiameter Is ConduitDiameterManagerB Then
                Dim material2 As ConduitMaterialDataB = CType(Me.ConduitDiameter, ConduitDiameterManagerB).GetMaterial(material, True)
                If material2 IsNot Nothing Then
                    diameters = material2.Item
                End If

            ElseIf TypeOf Me.ConduitDiameter Is ConduitDiameterManagerA Then
                diameters = CType(Me.ConduitDiameter, ConduitDiameterManagerA).Item
            End If

            '##==== 获取管径映射关系（唯一） ====

            Dim diaMap As New Dictionary(Of Double, Double)

            ' An unknown material or parameter type yields an empty dictionary, not Nothing.
            If diameters Is Nothing Then
                Return diaMap
            End If

            ' 结果如下：
            ' 公称直径：15 -- 外径：21.3
            ' 公称直径：20 -- 外径：26.9

            If isNominalDiameter Then
                ' The first entry for a key wins and later duplicates are skipped. For entries
                ' (15, 21.3), (15, 22), (20, 26.9), the nominal map is {15: 21.3, 20: 26.9}.
                For Each dia In diameters
                    If diaMap.ContainsKey(dia.NominalDiameter) Then Continue For

                    diaMap.Add(dia.NominalDiameter, dia.OutsideDiameter)
                Next

            Else
                ' With the same entries, the outside-diameter map is {21.3: 15, 22: 15, 26.9: 20}.
                ' Keys are Doubles compared exactly, so lookups must use the same outside-diameter
                ' values as the table.
                For Each dia In diameters
                    If diaMap.ContainsKey(dia.OutsideDiameter) Then Continue For

                    diaMap.Add(dia.OutsideDiameter, dia.NominalDiameter)
                Next
            End If

            Return diaMap
        End Function


#Region "==== 读写XML方法 ===="

        ''' <summary>
        ''' Creates a section with an explicit category. All fields start as Nothing, so every
        ''' parameter inherits from the project until it is read or copied.
        ''' </summary>
        Friend Sub New(singleProjData As SingleProject, kindProjId As Byte, specialityCategory As RaldaZa.AzBase3D.AzSpecialityCategory)
            MyBase.New(singleProjData, kindProjId, specialityCategory)
        End Sub

        Friend Sub New(singleProjData As SingleProject, kindProjId As Byte, specialityCategory As RaldaZa.AzBase3D.AzSpecialityCategory, systemManager As AzSystemManager)
            MyBase.New(singleProjData, kindProjId, specialityCategory, systemManager)
        End Sub

        ''' <summary>
        ''' With paramItem Nothing, every parameter is read. Otherwise only the listed types are
        ''' read, and unlisted fields keep their current values. A selected parameter is overwritten
        ''' with whatever its reader returns for the node, even when the XPath finds no match.
        ''' </summary>
        Friend Overrides Sub ReadCalcParamFromXml(nodeData As Xml.XmlElement, Optional paramItem As HashSet(Of CalculateParameterType) = Nothing)
            Dim node As Xml.XmlNode

            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道连接) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='管道连接']")
                Me._conduitConnect = CalculateParameter.ReadConduitConnect(node)
            End If

            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道管径) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='管道管径']")
                Me._conduitDiameter = CalculateParameter.ReadConduitDiameter(node)
            End If

            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道支架) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='管道支架']")
                Me._conduitHanger = CalculateParameter.ReadConduitHanger(node)
            End If

            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道保温) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='管道保温']")
                Me._conduitInsulate = CalculateParameter.ReadConduitInsulate(node)
            End If

            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道刷漆) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='管道刷漆']")
                Me._conduitPaint = CalculateParameter.ReadConduitPaint(node)
            End If

            ' The protective layer is the exception: it is read only when its node exists, so a
            ' missing node leaves the current field unchanged rather than passing Nothing to the
            ' reader.
            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道保护层) Then
                Dim nodeElement As Xml.XmlElement = nodeData.SelectSingleNode("./Parameter[@DataName='管道保护层']")
                If nodeElement IsNot Nothing Then Me._conduitProtectiveLayer = CalculateParameter.ReadConduitProtectiveLayer(nodeElement)
            End If

            If paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.管道保温厚度) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='管道保温厚度']")
                Me._conduitInsulateThickness = CalculateParameter.ReadConduitInsualteThickness(node)
            End If

            ' The spray diameter is read only for the 水暖工程 category, matching the condition used
            ' when writing.
            If Me.SpecialityCategory = AzBase3D.AzSpecialityCategory.水暖工程 AndAlso (paramItem Is Nothing OrElse paramItem.Contains(CalculateParameterType.喷淋管径)) Then
                node = nodeData.SelectSingleNode("./Parameter[@DataName='喷淋管径']")
                _sprayConduitDiameter = CalculateParameter.ReadSprayDiameterl(node)
            End If
        End Sub

        ''' <summary>
        ''' Builds a CalculateParameter element, appends it to nodeParent and returns it. The
        ''' element is appended even when every field is Nothing, in which case it has no children.
        ''' </summary>
        Friend Overrides Function WriteCalcParamToXml(nodeParent As Xml.XmlElement) As Xml.XmlElement
            Dim xmlNode As Xml.XmlElement = nodeParent.OwnerDocument.CreateElement("CalculateParameter")
            If Me._conduitConnect IsNot Nothing Then Me._conduitConnect.WriteXmlNode(xmlNode)
            ' Fields typed as interfaces are written through ICalcXml with an explicit element
            ' name. The model-typed fields call their own WriteXmlNode.
            If Me._conduitDiameter IsNot Nothing Then DirectCast(Me._conduitDiameter, BaseData.ICalcXml).WriteXmlNode(xmlNode, "Parameter")
            If Me._conduitHanger IsNot Nothing Then DirectCast(Me._conduitHanger, BaseData.ICalcXml).WriteXmlNode(xmlNode, "Parameter")
            If Me._conduitInsulate IsNot Nothing Then DirectCast(Me._conduitInsulate, BaseData.ICalcXml).WriteXmlNode(xmlNode, "Parameter")
            If Me._conduitPaint IsNot Nothing Then DirectCast(Me._conduitPaint, BaseData.ICalcXml).WriteXmlNode(xmlNode, "Parameter")
            If Me._conduitProtectiveLayer IsNot Nothing Then DirectCast(Me._conduitProtectiveLayer, BaseData.ICalcXml).WriteXmlNode(xmlNode, "Parameter")
            If Me._conduitInsulateThickness IsNot Nothing Then Me._conduitInsulateThickness.WriteXmlNode(xmlNode)
            ' The spray diameter is written only for 水暖工程, so a value copied into another
            ' category's section is not saved.
            If Me.SpecialityCategory = AzBase3D.AzSpecialityCategory.水暖工程 AndAlso Me._sprayConduitDiameter IsNot Nothing Then
                Me._sprayConduitDiameter.WriteXmlNode(xmlNode)
            End If

            nodeParent.AppendChild(xmlNode)
            Return xmlNode
        End Function

#End Region


#Region "==== 子类专用接口 ===="

        ''' <summary>
        ''' The constructor of SingleProj for a sub class.
        ''' </summary>
        ''' <param name="singleProjData">The SingleProj object.</param>
        ''' <param name="kindProjId">分项工程ID。</param>
        Protected Friend Sub New(singleProjData As SingleProject, kindProjId As Byte)
            ' The constructor for subclasses fixes the category to 水暖工程 instead of taking it as an
            ' argument.
            MyBase.New(singleProjData, kindProjId, AzBase3D.AzSpecialityCategory.水暖工程)
        End Sub

        ''' <summary>
        ''' The constructor of SingleProj for a sub class.
        ''' </summary>
        ''' <param name="singleProjData">The SingleProj object.</param>
        ''' <param name="kindProjId">分项工程ID。</param>
        Protected Sub New(singleProjData As SingleProject, kindProjId As Byte, systemManager As AzSystemManager)
            ' Same as the constructor above, but also passes a system manager to the base class.
            MyBase.New(singleProjData, kindProjId, AzBase3D.AzSpecialityCategory.水暖工程, systemManager)
        End Sub

#End Region


#Region "=====   PRIVATE   ===="

        ''' <summary>
        ''' For each parameter, the field is first cleared. If the source is not Nothing, a new
        ''' object is chosen by the source's FormatType and the source's contents are copied into
        ''' it. A format with no matching case leaves the field Nothing, so the property inherits
        ''' the project value.
        ''' </summary>
        Private Sub CopyCalcParam(conduitConnect As CalcParameter.ConduitConnectModelA,
                                  conduitDiameter As ICalcParam,
                                  conduitHanger As IConvertParam,
                                  conduitInsulateThickness As CalcParameter.ConduitInsulateThicknessModelA,
                                  conduitPaintFormula As IConvertParam,
                                  conduitProtectiveLayer As IConvertParam,
                                  conduitInsulateFormula As IConvertParam,
                                  sprayConduitDiameter As CalcParameter.SprayConduitDiameterModelA)

            '## === 管道连接 ===

            Me._conduitConnect = Nothing
            If conduitConnect IsNot Nothing Then
                ' The connection parameter is built only when the source's FormatType is "A".
                If conduitConnect.FormatType = "A" Then
                    Me._conduitConnect = New CalcParameter.ConduitConnectModelA()
                End If

                conduitConnect.CopyTo(Me._conduitConnect)
            End If

            '## === 管径 ===

            Me._conduitDiameter = Nothing
            If conduitDiameter IsNot Nothing Then
                ' The diameter copy's class is chosen by format: "A" gives ConduitDiameterManagerA
                ' and "B" gives ConduitDiameterManagerB. GetPipeDiameter and the other helpers
                ' depend on this class.
                If conduitDiameter.FormatType = "A" Then
                    Me._conduitDiameter = New ConduitDiameterManagerA()
                ElseIf conduitDiameter.FormatType = "B" Then
                    Me._conduitDiameter = New ConduitDiameterManagerB()
                End If

                Me._conduitDiameter.CopyFrom(conduitDiameter)
            End If

            '## === 管道支架 ===

            Me._conduitHanger = Nothing
            If conduitHanger IsNot Nothing Then
                ' Only hanger formats B to E have cases. A hanger source in any other format is
                ' not copied, and the property falls back to the project value.
                Select Case DirectCast(conduitHanger, ICalcParam).FormatType
                    Case "B" : Me._conduitHanger = New ConduitHangerManagerB()
                    Case "C" : Me._conduitHanger = New ConduitHangerManagerC()
                    Case "D" : Me._conduitHanger = New ConduitHangerManagerD()
                    Case "E" : Me._conduitHanger = New ConduitHangerManagerE()
                End Select

                If Me._conduitHanger IsNot Nothing Then DirectCast(Me._conduitHanger, ICalcParam).CopyFrom(DirectCast(conduitHanger, ICalcParam))
            End If

            '## === 管道保温  ===
            '## 目前 “管道保温”只使用 A B 两种格式，C格式的“管道保温”已经完全废弃。
            '## 当转换机过时发现有 C 格式时，不加载到转换机中。

            Me._conduitInsulate = Nothing
            If conduitInsulateFormula IsNot Nothing Then
                Select Case DirectCast(conduitInsulateFormula, ICalcParam).FormatType
                    Case "A"
                        ' A format-A insulation is rebuilt as a ConvertFormula with the source's
                        ' DataName and FormatType, and then filled by CopyFrom.
                        Me._conduitInsulate = New ConvertFormula(DirectCast(conduitInsulateFormula, ICalcParam).DataName, DirectCast(conduitInsulateFormula, ICalcParam).FormatType)
                    Case "B"
                        Me._conduitInsulate = New ConduitInsulationManagerB()
                End Select

                If Me._conduitInsulate IsNot Nothing Then DirectCast(Me._conduitInsulate, ICalcParam).CopyFrom(DirectCast(conduitInsulateFormula, ICalcParam))
            End If

            '## === 管道保温厚度 ===

            Me._conduitInsulateThickness = Nothing
            If conduitInsulateThickness IsNot Nothing Then
                ' The thickness copy is always built as ConduitInsulateThicknessModelA, without
                ' checking the source's format.
                Me._conduitInsulateThickness = New CalcParameter.ConduitInsulateThicknessModelA()
                conduitInsulateThickness.CopyTo(Me._conduitInsulateThickness)
            End If

            '## === 管道刷漆 ===
            '## 目前 “管道刷漆”只使用 A B 两种格式，C格式的“管道刷漆”已经完全废弃。
            '## 当转换机过时发现有 C 格式时，不加载到转换机中。

            Me._conduitPaint = Nothing
            If conduitPaintFormula IsNot Nothing Then
                Select Case DirectCast(conduitPaintFormula, ICalcParam).FormatType
                    Case "A"
                        ' Paint copies follow the same A/B format choice as insulation.
                        Me._conduitPaint = New ConvertFormula(DirectCast(conduitPaintFormula, ICalcParam).DataName, DirectCast(conduitPaintFormula, ICalcParam).FormatType)
                    Case "B"
                        Me._conduitPaint = New ConduitPaintManagerB()
                End Select

                If Me._conduitPaint IsNot Nothing Then DirectCast(Me._conduitPaint, ICalcParam).CopyFrom(DirectCast(conduitPaintFormula, ICalcParam))
            End If

            '## === 管道保护层 ===

            Me._conduitProtectiveLayer = Nothing
            If conduitProtectiveLayer IsNot Nothing Then
                Select Case DirectCast(conduitProtectiveLayer, ICalcParam).FormatType
                    ' Only format "A" has a case for the protective layer. Any other format leaves
                    ' the field Nothing after the reset above.
                    Case "A" : Me._conduitProtectiveLayer = New ConvertFormula(DirectCast(conduitProtectiveLayer, ICalcParam).DataName, DirectCast(conduitProtectiveLayer, ICalcParam).FormatType)
                End Select

                If Me._conduitProtectiveLayer IsNot Nothing Then DirectCast(Me._conduitProtectiveLayer, ICalcParam).CopyFrom(DirectCast(conduitProtectiveLayer, ICalcParam))
            End If

            '## === 喷淋管径 ===

            Me._sprayConduitDiameter = Nothing
            If sprayConduitDiameter IsNot Nothing Then
                ' The spray diameter is built only when the source's FormatType is "A".
                If sprayConduitDiameter.FormatType = "A" Then
                    Me._sprayConduitDiameter = New CalcParameter.SprayConduitDiameterModelA()
                End If

                sprayConduitDiameter.CopyTo(Me._sprayConduitDiameter)
            End If
        End Sub

#End Region

    End Class

End Namespace
