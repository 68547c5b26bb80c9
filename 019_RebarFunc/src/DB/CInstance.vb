' Wraps Revit family instances for rebar calculation and resolves each property through a chain of
' fallbacks: the instance's own parameter or database value first, then the type-level wrapper
' CSymble, then project or constant defaults. CSymble is built lazily from the FamilySymble that
' InitData fetches, and levels, location and host lookups are cached on first read. Setting Tqd
' sends DoFunc through RevitCommandManager.SendCommand, and DoFunc writes the parameters inside a
' Revit transaction before raising a value-changed event. The two haunched subclasses replace four
' of these properties with values copied once from the wrapper of the host element, or with
' defaults when there is no host.
Imports Autodesk.Revit.DB
Imports RebarEngine
Imports RebarFunc.Calculate
Imports Autodesk.Revit.UI
Imports RevitLib
Imports DataStructureLib
Imports Func

Namespace DB

    ''' <summary>
    ''' Base for instance-level wrappers; Elem, doc and CalLevel come from CElement, while
    ''' FamilySymble is set here in InitData before the base initialization runs.
    ''' </summary>
    Public MustInherit Class CInstance
        Inherits CElement


        ''' <summary>
        ''' Cache for the type-level wrapper; it stays Nothing until CSymble is first read.
        ''' </summary>
        Private mSymble As CSymble

        Public ReadOnly Property CSymble As CSymble
            Get
                ' Built on first access only; if CreateCSymble returns Nothing, creation is tried
                ' again on every later read.
                If mSymble Is Nothing Then
                    mSymble = CElementCreate.CreateCSymble(doc, FamilySymble, CalLevel)
                End If
                Return mSymble
            End Get
        End Property

        Friend Overrides Sub InitData(doc As Document, elem As Element, className As String, level As CalLevel)
            ' The type element is fetched before the base InitData runs, so anything reached
            ' during base initialization that reads FamilySymble already sees it.
            _FamilySymble = doc.GetElement(elem.GetTypeId)
            MyBase.InitData(doc, elem, className, level)
        End Sub

        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
            ' Adds five UI-property bounds after those of the base class; the second argument is
            ' descriptive text.
            bouds.Add("根数计算公式", "在计算其它钢筋时使用", EPropertyParamType.UIProperty)
            bouds.Add("根数", "根数旧名称", EPropertyParamType.UIProperty)
            bouds.Add("根数1", "根数（点标注时的根数）", EPropertyParamType.UIProperty)
            bouds.Add("其他钢筋长度计算公式", "引用顶部、底部、侧面、籍筋时使用", EPropertyParamType.UIProperty)
            bouds.Add("其他钢筋长度", "长度=长度计算公式中的数字*长度单位换算", EPropertyParamType.UIProperty)
        End Sub

        ''' <summary>
        ''' Reading forwards to Parameter. Writing first normalizes the text with FormatString using
        ''' the caption, then stores it only if VerifyValue accepts it; rejected input is dropped
        ''' without any error being reported.
        ''' </summary>
        Default Public Overridable Overloads Property InstanceValue(ByVal pPro As PropertyItemData) As String

            Get
                Return Me.Parameter(pPro)
            End Get

            Set(ByVal Value As String)

                Dim sName As String = pPro.GetCaption
                Dim index As String = pPro.IndexName
                Value = FormatString(Value, sName)
                If VerifyValue(Value, pPro.GetHintValue, pPro.BoolAllowEmpty, pPro.BoolNewVerify) Then
                    Me.Parameter(pPro) = Value


                End If

            End Set

        End Property

        ''' <summary>
        ''' 清除所有属性，主要用于重新下底筋时，或者重新计算时需要清除所有属性
        ''' </summary>
        ''' <remarks></remarks>
        Protected Overrides Sub ClearAllProperty()
            ' Drops the instance's property items and, when a type wrapper exists, the type's as
            ' well; reading Me.CSymble here may create the wrapper if it was not built yet.
            ProItemArray = Nothing
            If Me.CSymble IsNot Nothing Then
                Me.CSymble.ProItemArray = Nothing
            End If

        End Sub

        Public NotOverridable Overrides ReadOnly Property EPropertyType() As EPropertyType
            Get
                Return EPropertyType.实例属性
            End Get
        End Property

        Public Property OtherSteelCount As Integer
            Get
                ' Every read reloads the count from the database, keyed by the type element id and
                ' the level id, and overwrites whatever the setter stored, so a value set here is
                ' not returned by a later get.
                _OtherSteelCount = SqlRebarData.Load_tbl_other_steel_count(Me.FamilySymble.Id.IntegerValue, CalLevel.Id)
                Return _OtherSteelCount
            End Get
            Set(ByVal value As Integer)
                _OtherSteelCount = value
            End Set
        End Property
        Private _OtherSteelCount As Integer = 0

        Public ReadOnly Property IsLoack() As Boolean
            Get
                ' Queried from the database on every read; nothing is cached.
                Return SqlRebarData.Load_tbl_com_lock_LockedState(Elem.Id.IntegerValue)
            End Get

        End Property

        Public ReadOnly Property FloorNumble As Integer
            Get
                Return CalLevel.Index
            End Get
        End Property


        Public ReadOnly Property FloorPlane As String
            Get
                Return CalLevel.Name
            End Get
        End Property
        ''' <summary>
        ''' 腾齐点
        ''' </summary>
        Public Overrides Property Tqd() As String
            Get
                '获取属性值

                Dim value As String = RevitDBOClass.GetPropertyValue(Elem, "腾齐点", doc)
                ' Order: element parameter, then the type wrapper when the parameter is blank or
                ' "未定义", then the default constant. Example: parameter "未定义" and type Tqd "" gives
                ' ParameterName.默认值_腾齐点.
                If String.IsNullOrWhiteSpace(value) OrElse value = "未定义" Then
                    If Me.CSymble IsNot Nothing Then
                        value = Me.CSymble.Tqd
                    End If

                Else
                    ' Only a real instance value is mirrored into the item's OtherValue;
                    ' ProItemArray must already hold the 腾齐点 item, since no existence check is
                    ' made.
                    ProItemArray.Item(ParameterName.腾齐点).OtherValue = value
                End If

                If String.IsNullOrWhiteSpace(value) Then

                    value = ParameterName.默认值_腾齐点

                End If

                Return value

            End Get

            Set(ByVal value As String)
                '设置属性值
                RevitCommandManager.SendCommand(AddressOf DoFunc, value, ParameterName.腾齐点, Elem)
            End Set

        End Property
        ''' <summary>
        ''' Callback for the Tqd setter via SendCommand; args must arrive as value, parameter name,
        ''' element in that order. It writes "U" to 顺序号 and the value to 腾齐点 in one transaction on
        ''' the active UI document, so on failure neither change is kept.
        ''' </summary>
        Public Sub DoFunc(app As UIApplication, args() As Object)
            Dim strValue As String = args(0)
            Dim paraName As String = args(1)
            Dim tElem As Element = args(2)
            Dim doc As Document = app.ActiveUIDocument.Document
            Dim tx As New Transaction(doc, "设置属性值")
            Try
                tx.Start()
                RevitDBOClass.SetPropertyValue(tElem, "顺序号", "U", doc)
                RevitDBOClass.SetPropertyValue(tElem, "腾齐点", strValue, doc)
                tx.Commit()
            Catch ex As Exception
                ' Rollback is attempted only while the transaction is still Started; the error is
                ' shown to the user and the method carries on.
                If tx.GetStatus() = TransactionStatus.Started Then tx.RollBack()
                TaskDialog.Show("设置属性值", ex.Message)
            End Try

            Try
                ' The change notification is raised whether or not the transaction succeeded, and
                ' any exception it throws is swallowed.
                RaiseExternalEventValueChanged(ProItemArray.Item(ParameterName.腾齐点))
            Catch ex As Exception
            Finally

            End Try


        End Sub
        Public Overrides Property Hjlb() As String
            '获取属性值
            Get
                ' Order: this instance's database value, then the type wrapper, then the default
                ' constant; blank or whitespace counts as missing at each step.
                Dim value As String = GetProItemValueFromDB(ParameterName.混凝土类别)
                If String.IsNullOrWhiteSpace(value) Then
                    If Me.CSymble IsNot Nothing Then
                        value = Me.CSymble.Hjlb
                    End If
                End If

                If String.IsNullOrWhiteSpace(value) Then
                    Return ParameterName.默认值_混凝土类别
                End If
                Return value
            End Get
            Set(ByVal value As String)
                '设置属性值
                Me.UpdatePropertyValue(Elem.Id.IntegerValue, ParameterName.混凝土类别, value)
            End Set
        End Property

        Public Overrides Property Kzdj() As String
            Get
                Dim value As String = GetProItemValueFromDB(ParameterName.抗震等级)
                If String.IsNullOrWhiteSpace(value) Then
                    If Me.CSymble IsNot Nothing Then
                        value = Me.CSymble.Kzdj
                    End If

                End If

                If String.IsNullOrWhiteSpace(value) Then
                    Return ParameterName.默认值_抗震等级
                End If
                Return value
            End Get
            Set(ByVal value As String)
                ' Writes to the database record keyed by the element id, the same key GetDbId
                ' returns; the Revit parameter is not touched.
                Me.UpdatePropertyValue(Elem.Id.IntegerValue, ParameterName.抗震等级, value)
            End Set
        End Property

        Public Overrides ReadOnly Property JTBFL() As String
            Get
                ' Uses the calculation-settings value when present, otherwise the type wrapper;
                ' the default applies only when no wrapper exists, so a blank value from the
                ' wrapper is returned as it is.
                If Me.GetCalcSetPro.ProperCol.Contains(ParameterName.绑扎连接绑扎方式) Then
                    Return Me.GetCalcSetPro.ProperCol.GetValue(ParameterName.绑扎连接绑扎方式)
                Else
                    If Me.CSymble IsNot Nothing Then
                        Return Me.CSymble.JTBFL
                    End If
                End If

                Return ParameterName.默认值_绑扎分类

            End Get

        End Property

        Public Overrides Property Bhc(ByVal pPro As PropertyItemData) As String

            Get
                ' Fallback chain: instance database value, type database value, project value
                ' looked up from Hjlb and Tqd, the ProItemArray entry, then pPro.NewValue.
                ' Example: all database lookups blank and no ProItemArray key gives NewValue.
                Dim value As String = GetProItemValueFromDB(pPro.IndexName)
                If String.IsNullOrWhiteSpace(value) Then
                    If Me.CSymble IsNot Nothing Then
                        value = Me.CSymble.GetProItemValueFromDB(pPro.IndexName)
                    End If
                End If

                If String.IsNullOrWhiteSpace(value) Then

                    ' Reading Hjlb and Tqd here runs their own fallback chains, and Tqd may also
                    ' write into ProItemArray.
                    value = RebarDbClass.GetProjBhcVale(Hjlb, Tqd, ParameterName.实例, Me.ClassName)

                End If

                If String.IsNullOrWhiteSpace(value) Then
                    If ProItemArray.Contains(pPro.IndexName) Then
                        value = ProItemArray.GetValue(pPro.IndexName)
                    End If
                End If

                If String.IsNullOrWhiteSpace(value) Then

                    Return pPro.NewValue

                Else
                    Return value
                End If

            End Get

            Set(ByVal value As String)
                ' Routed through the default property so the value is formatted and verified
                ' before storing.
                InstanceValue(pPro) = value
            End Set

        End Property

        ''' <summary>
        ''' Double.MinValue marks a level not yet computed; each level is looked up at most once per
        ''' wrapper.
        ''' </summary>
        Dim _topLevel As Double = Double.MinValue
        Dim _bottomLevel As Double = Double.MinValue
        Public ReadOnly Property TopLevel As Double
            Get
                If _topLevel = Double.MinValue Then
                    ' Rounded to three decimals before the division; e.g. a raw 3000.12345 is
                    ' cached as 3000.123 and returned as 3.000123.
                    _topLevel = Math.Round(UpDownHeightClass.GetTopLevel(doc, Elem), 3, MidpointRounding.AwayFromZero)
                End If
                Return _topLevel / 1000
            End Get

        End Property


        Public ReadOnly Property BottomLevel As Double

            Get
                If _bottomLevel = Double.MinValue Then
                    ' Same caching and rounding as TopLevel, using the bottom-level lookup.
                    _bottomLevel = Math.Round(UpDownHeightClass.GetBotLevel(doc, Elem), 3, MidpointRounding.AwayFromZero)

                End If
                Return _bottomLevel / 1000
            End Get
        End Property

#Region "获取构件位置"
        Private _ComponentLocation As String = Nothing
        Public ReadOnly Property ComponentLocation As String
            Get
                ' Nothing means not yet computed, so a lookup that returns Nothing is repeated on
                ' each read; it uses m_doc rather than doc.
                If _ComponentLocation Is Nothing Then
                    _ComponentLocation = GraphyLocationClass.GetComponentLocation(m_doc, Elem)
                End If
                Return _ComponentLocation
            End Get
        End Property

#End Region

        Friend NotOverridable Overrides Function GetDefualtItemValue(pPro As PropertyItemData) As Boolean
            ' The base class gets the first chance; only system variables fall through to the type
            ' wrapper, and anything else returns False.
            If MyBase.GetDefualtItemValue(pPro) = True Then Return True
            If pPro.IsSystemVar() Then
                If Me.CSymble IsNot Nothing Then Return Me.CSymble.GetDefualtItemValue(pPro)
            End If
            Return False
        End Function

        Public NotOverridable Overrides Function SetItemValue(pPro As PropertyItemData, newValue As String, ByRef reErrMsg As String) As Boolean
            ' Same order as GetDefualtItemValue, with reErrMsg passed on to whichever handler
            ' runs.
            If MyBase.SetItemValue(pPro, newValue, reErrMsg) = True Then Return True
            If pPro.IsSystemVar() Then
                If Me.CSymble IsNot Nothing Then Return Me.CSymble.SetItemValue(pPro, newValue, reErrMsg)
            End If
            Return False
        End Function

        Protected NotOverridable Overrides Function GetDbId() As Integer
            ' Instance database records are keyed by the element id's integer value.
            Return Elem.Id.IntegerValue
        End Function

        ''' <summary>
        ''' 获取宽度，如：风道-宽度，用于连接区计算
        ''' </summary>
        ''' <returns></returns>
        Public Overridable Function GetWidth() As Integer
            ' Returns 0 unless a subclass overrides it.
            Return 0
        End Function

        Public Function GetCalCustom() As RebarEngine.Calculate.CalCustom
            ' Bundles settings, property items and identity for the calculation engine; reading
            ' ComponentLocation here may trigger its location lookup.
            Dim custom As New RebarEngine.Calculate.CalCustom
            custom.CalcSetPro = Me.GetCalcSetPro
            custom.NodeSetPro = Me.GetNodeSetPro
            custom.ProperPro = ProItemArray
            custom.DJSetPro = Me.GetDJSetPro
            custom.ClassName = Me.ClassName
            custom.Id = Me.Id
            custom.Name = Me.Elem.Name
            custom.Level = CalLevel
            custom.Pubid = Pubid
            custom.ExDataManager = ExDataManager
            custom.ComponentLocation = Me.ComponentLocation
            custom.FamilyTypeName = Me.FamilyTypeName
            ' TypeId is filled only when a type id exists; otherwise it keeps its default.
            If Elem.GetTypeId IsNot Nothing Then
                custom.TypeId = Elem.GetTypeId.IntegerValue
            End If
            custom.CusElement = Me.CusElement
            Return custom
        End Function
    End Class

    ''' <summary>
    ''' Wraps an element placed on a host; Kzdj, Tqd, Hjlb and JTBFL come from the host's wrapper,
    ''' and their setters do nothing.
    ''' </summary>
    Public Class CInstanceBoardHaunched
        Inherits CInstance
        Dim _hostElem As Element = Nothing

        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
            ' DirectCast throws if CSymble is not a CSymbleBoardHaunched.
            DirectCast(Me.CSymble, CSymbleBoardHaunched).AddBoundingsParams(bouds)
        End Sub

        ''' <summary>
        ''' 板或承台底梁斜截腋上部纵筋的宿主构件，完全是为了获取宿主构件的属性值二写
        ''' </summary>
        Public ReadOnly Property HostElem As Element
            Get
                If _hostElem Is Nothing Then
                    ' Requires Elem to be a FamilyInstance; when Host is Nothing, it is queried
                    ' again on every read.
                    _hostElem = DirectCast(Elem, FamilyInstance).Host
                End If
                Return _hostElem
            End Get
        End Property
        Dim _hostCIns As CInstance = Nothing
        Public ReadOnly Property HostCIns As CInstance
            Get
                If HostElem IsNot Nothing AndAlso _hostCIns Is Nothing Then
                    ' The host wrapper is built with PubModule.m_doc and a Nothing level, and it
                    ' is cached once created.
                    _hostCIns = CElementCreate.CreateCInstance(PubModule.m_doc, HostElem, Nothing)
                End If

                Return _hostCIns
            End Get
        End Property

        Private _kzdj As String = ""      ' 抗震等级
        Private Sub GetTheHostData()
            ' Fills all four caches at once, from the host wrapper or from default constants, so
            ' the first getter read also serves the other three.
            If HostCIns IsNot Nothing Then
                Me._kzdj = HostCIns.Kzdj
                Me._tqd = HostCIns.Tqd
                Me._hjlb = HostCIns.Hjlb
                Me._JTBFL = HostCIns.JTBFL
            Else
                Me._kzdj = ParameterName.默认值_抗震等级
                Me._tqd = ParameterName.默认值_腾齐点
                Me._hjlb = ParameterName.默认值_混凝土类别
                Me._JTBFL = ParameterName.默认值_绑扎分类
            End If
        End Sub

        Public Overrides Overloads Property Kzdj() As String
            Get
                ' A blank cache triggers a reload; if the host itself yields a blank value, the
                ' lookup repeats on every read.
                If String.IsNullOrWhiteSpace(_kzdj) Then
                    GetTheHostData()
                End If
                Return _kzdj
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Public Overrides ReadOnly Property JTBFL() As String
            Get
                If String.IsNullOrWhiteSpace(_JTBFL) Then
                    GetTheHostData()
                End If
                Return _JTBFL
            End Get
        End Property
        Private _JTBFL As String = ""     '绑扎分类
        Private _tqd As String = ""
        Public Overrides Overloads Property Tqd() As String
            Get
                If String.IsNullOrWhiteSpace(_tqd) Then
                    GetTheHostData()
                End If
                Return _tqd
            End Get
            Set(ByVal value As String)

            End Set
        End Property


        Private _hjlb As String = ""  '混凝土类别
        Public Overrides Overloads Property Hjlb() As String
            Get
                If String.IsNullOrWhiteSpace(_hjlb) Then
                    GetTheHostData()
                End If
                Return _hjlb
            End Get
            Set(ByVal value As String)

            End Set
        End Property

    End Class

    ''' <summary>
    ''' Same host-copy pattern as CInstanceBoardHaunched, but CSymble must be a
    ''' CSymbleRaftBoardHaunched.
    ''' </summary>
    Public Class CInstanceRaftBoardHaunched
        Inherits CInstance
        Dim _hostElem As Element = Nothing

        Protected Overrides Sub InitBoundingsParams(ByRef bouds As BoundingsParams)
            MyBase.InitBoundingsParams(bouds)
            DirectCast(Me.CSymble, CSymbleRaftBoardHaunched).AddBoundingsParams(bouds)
        End Sub

        ''' <summary>
        ''' 板或承台底梁斜截腋上部纵筋的宿主构件，完全是为了获取宿主构件的属性值二写
        ''' </summary>
        Public ReadOnly Property HostElem As Element
            Get
                If _hostElem Is Nothing Then
                    ' Requires Elem to be a FamilyInstance; a Nothing host leads to default values
                    ' in GetTheHostData.
                    _hostElem = DirectCast(Elem, FamilyInstance).Host
                End If
                Return _hostElem
            End Get
        End Property

        Dim _hostCIns As CInstance = Nothing
        Public ReadOnly Property HostCIns As CInstance
            Get
                If HostElem IsNot Nothing AndAlso _hostCIns Is Nothing Then
                    _hostCIns = CElementCreate.CreateCInstance(PubModule.m_doc, HostElem, Nothing)
                End If

                Return _hostCIns
            End Get
        End Property

        Private _kzdj As String = ""      ' 抗震等级
        Private Sub GetTheHostData()
            ' Loads all four cached values together from the host wrapper, or from default
            ' constants when there is no host.
            If HostCIns IsNot Nothing Then
                Me._kzdj = HostCIns.Kzdj
                Me._tqd = HostCIns.Tqd
                Me._hjlb = HostCIns.Hjlb
                Me._JTBFL = HostCIns.JTBFL
            Else
                Me._kzdj = ParameterName.默认值_抗震等级
                Me._tqd = ParameterName.默认值_腾齐点
                Me._hjlb = ParameterName.默认值_混凝土类别
                Me._JTBFL = ParameterName.默认值_绑扎分类
            End If

        End Sub


        Public Overrides Overloads Property Kzdj() As String
            Get
                If String.IsNullOrWhiteSpace(_kzdj) Then
                    GetTheHostData()
                End If
                Return _kzdj
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Public Overrides ReadOnly Property JTBFL() As String
            Get
                ' Reloads whenever the cache is blank, so a blank host value is fetched again on
                ' the next read.
                If String.IsNullOrWhiteSpace(_JTBFL) Then
                    GetTheHostData()
                End If
                Return _JTBFL
            End Get
        End Property
        Private _JTBFL As String = ""     '绑扎分类
        Private _tqd As String = ""
        Public Overrides Overloads Property Tqd() As String
            Get
                ' Returns the host's Tqd; the setter below ignores assignments.
                If String.IsNullOrWhiteSpace(_tqd) Then
                    GetTheHostData()
                End If
                Return _tqd
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Private _hjlb As String = ""  '混凝土类别

        Public Overrides Overloads Property Hjlb() As String
            Get
                ' Returns the host's Hjlb, reloading only while the cache is blank.
                If String.IsNullOrWhiteSpace(_hjlb) Then
                    GetTheHostData()
                End If
                Return _hjlb
            End Get
            Set(ByVal value As String)

            End Set
        End Property

    End Class

End Namespace
