''' <summary>
''' PropertyItemData holds one property. Its default comes from an XML element or a
''' PropertyNodeInfo, and optional DbValue and OtherValue overrides are resolved by NewValue in that
''' order. Its display metadata is forwarded to its PropertyNodeInfo. PropertyItemDataArray stores
''' these items in a dictionary keyed by the upper-cased IndexName, plus a key list that keeps
''' insertion order, so lookups by name and by position agree. GetValue and the split helpers parse
''' NewValue. ToTree rebuilds a three-level tree from the flat order using each item's Level, and
''' Copy clones the items with their overrides cleared.
''' </summary>
Public Class PropertyItemData
    Public Property Parent As PropertyItemData
    Public ReadOnly Property DefaultValue As String
    Public Property DbValue As String
    ''' <summary>
    ''' Compares the resolved NewValue, not the source. With DefaultValue "5" and DbValue "5" this
    ''' is still True.
    ''' </summary>
    Public ReadOnly Property IsDefultValue As Boolean
        Get
            If Me.NewValue = Me.DefaultValue Then
                Return True
            End If
            Return False
        End Get
    End Property
    Private _Caption As String
    ''' <summary>
    ''' The result is cached in _Caption on the first call, so later IndexName or node changes are
    ''' not seen. With a blank node caption, IndexName "A_B_C" yields "B", the second underscore
    ''' segment, already upper-cased.
    ''' </summary>
    Public Function GetCaption() As String
        If _Caption Is Nothing Then
            _Caption = Me.PropertyNodeInfo.Caption
            If String.IsNullOrWhiteSpace(_Caption) Then
                If Me.IndexName.Contains("_") Then
                    _Caption = Me.IndexName.Split("_")(1)
                Else
                    _Caption = Me.IndexName
                End If
            End If
        End If
        Return _Caption
    End Function

    Private _CaptionValue As Object
    ''' <summary>
    ''' A value set here wins. Setting it back to Nothing restores the NewValue fallback.
    ''' </summary>
    Public Property CaptionValue As Object
        Get
            If _CaptionValue IsNot Nothing Then
                Return _CaptionValue
            End If
            Return NewValue
        End Get
        Set(value As Object)
            _CaptionValue = value
        End Set
    End Property
    Public Property IsBoundingDB As Boolean
    Public Property OtherValue As String
    Public Enum ValueCaseEnum
        DefaultValue
        OtherValue
        DbValue
    End Enum
    ''' <summary>
    ''' Follows the same precedence as NewValue. A DbValue of "" still counts as DbValue, while an
    ''' OtherValue that is blank or whitespace is skipped.
    ''' </summary>
    Public ReadOnly Property ValueCase As ValueCaseEnum
        Get
            If Me.DbValue IsNot Nothing Then
                Return ValueCaseEnum.DbValue
            ElseIf Not String.IsNullOrWhiteSpace(Me.OtherValue) Then
                Return ValueCaseEnum.OtherValue
            Else
                Return ValueCaseEnum.DefaultValue
            End If
        End Get
    End Property
    ''' <summary>
    ''' DbValue wins whenever it is not Nothing, even if it is empty. Example: DbValue Nothing,
    ''' OtherValue " ", DefaultValue "x" gives "x". DbValue "" gives "".
    ''' </summary>
    Public ReadOnly Property NewValue As String
        Get
            If Me.DbValue IsNot Nothing Then
                Return Me.DbValue
            ElseIf Not String.IsNullOrWhiteSpace(Me.OtherValue) Then
                Return Me.OtherValue
            Else
                Return Me.DefaultValue
            End If
        End Get
    End Property

    Private _IndexName As String
    ''' <summary>
    ''' The setter upper-cases the value, and the array's dictionary keys rely on this. Passing
    ''' Nothing throws.
    ''' </summary>
    Public Property IndexName As String
        Get
            Return _IndexName
        End Get
        Set(value As String)
            _IndexName = value.ToUpper
        End Set
    End Property

    Public Property IsLink As Boolean
    ''' <summary>
    ''' 树结构节点数据
    ''' </summary>
    ''' <returns></returns>
    Public Property Node As Xml.XmlElement
    ''' <summary>
    ''' Assigned only by the constructors. ToTree places items by the values 1, 2 and 3.
    ''' </summary>
    Public ReadOnly Property Level As Integer

    Public Property Tag As Object
    ''' <summary>
    ''' ToTree clears and refills this list on every call.
    ''' </summary>
    Public Property Nodes As New List(Of PropertyItemData)

    ''' <summary>
    ''' True when IndexName has no underscore, the same rule GetCaption uses to split the name.
    ''' </summary>
    Public ReadOnly Property IsFirstNode As Boolean
        Get
            If Me.IndexName.Contains("_") Then
                Return False
            End If
            Return True
        End Get
    End Property


    Public ReadOnly Property PropertyNodeInfo As PropertyNodeInfo
    Public Sub New(IndexName As String, Node As Xml.XmlElement, Level As Integer)
        Me.New(IndexName, Node, Level, Nothing)
    End Sub
    ''' <summary>
    ''' The default is taken from the info's DefualtValue, and the Node element is left Nothing.
    ''' </summary>
    Public Sub New(IndexName As String, Node As PropertyNodeInfo, Level As Integer)
        Me.IndexName = IndexName
        _Level = Level
        _DefaultValue = Node.DefualtValue
        _PropertyNodeInfo = Node
    End Sub
    Public Sub New(IndexName As String, Node As Xml.XmlElement, Level As Integer, tag As Object)
        Me.IndexName = IndexName
        Me.Node = Node
        _Level = Level
        Me.Tag = tag
        ' XmlElement.GetAttribute returns "" for a missing attribute. If both "Paramsm" and
        ' "default" are absent, DefaultValue is therefore "" rather than Nothing.
        Dim def As String = Node.GetAttribute("Paramsm")
        If String.IsNullOrWhiteSpace(def) Then
            def = Node.GetAttribute("default")
        End If
        _DefaultValue = def
        ' Wraps the same element, so the metadata accessors below read this node's attributes.
        _PropertyNodeInfo = New PropertyNodeInfo(Node)
    End Sub
    Public Function Copy() As PropertyItemData
        ' MemberwiseClone is shallow: Parent, Nodes, Tag, Node, PropertyNodeInfo and the cached
        ' caption are shared with the original.
        Dim p As PropertyItemData = MemberwiseClone()
        p.OtherValue = Nothing
        ' With both overrides cleared, the copy's NewValue falls back to DefaultValue.
        p.DbValue = Nothing
        Return p
    End Function

    ''' <summary>
    ''' Walks the Parent chain upward, joining with backslashes. A child "A_B" whose parent is "A"
    ''' gives "A\A_B". ToTree fills Nodes but leaves Parent untouched, so without linked parents the
    ''' result is just IndexName.
    ''' </summary>
    Public Function GetProPath() As String
        Dim str As String = Me.IndexName
        Dim pt As PropertyItemData = Me.Parent
        While pt IsNot Nothing
            str = pt.IndexName & "\" & str
            pt = pt.Parent
        End While
        Return str
    End Function

    Public Function GetHintValue() As String
        Return Me.PropertyNodeInfo.Hint
    End Function

    ''' <summary>
    ''' When the node lacks the attribute this returns True. For a hand-built info it returns False
    ''' unless the value was set.
    ''' </summary>
    Public Function BoolAllowEmpty() As Boolean
        Return Me.PropertyNodeInfo.AllowEmpty
    End Function
    Public Function BoolNewVerify() As Boolean
        Return Me.PropertyNodeInfo.NewVerify
    End Function
    Public Function IsProperty() As Boolean
        Return Me.PropertyNodeInfo.IsProperty
    End Function
    Public Function IsSystemVar() As Boolean
        Return Me.PropertyNodeInfo.IsSystemVar
    End Function
    Public Function IsUpdate() As Boolean
        Return Me.PropertyNodeInfo.IsUpdate
    End Function

    Public Function IsExpand() As Boolean
        Return Me.PropertyNodeInfo.IsExpand
    End Function

    Public Function GetTypeValue() As String
        Return Me.PropertyNodeInfo.Type
    End Function
    Public Function GetListValue() As String
        Return Me.PropertyNodeInfo.List
    End Function
    Public Function GetExcuteName() As String
        Return Me.PropertyNodeInfo.ExcuteName
    End Function

End Class
''' <summary>
''' Ordered dictionary of PropertyItemData. mDic and mListKey must change together so that Count,
''' Item(index) and key lookups stay consistent.
''' </summary>
Public Class PropertyItemDataArray
    ''' <summary>
    ''' Only the pParam constructor sets this. Copy builds with the empty constructor, so copies
    ''' have no ProperCol.
    ''' </summary>
    Public ReadOnly Property ProperCol As DbPropertyArray
    Private mListKey As New List(Of String)
    Public Sub New(pProperCol As DbPropertyArray)
        _ProperCol = pProperCol
    End Sub
    Public Sub New()

    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return mListKey.Count
        End Get
    End Property
    Public Property DescribeData As DescribeData
    Public Property FocusedRowPath As String
    ''' <summary>
    ''' Expects NewValue in the form "key:v1:v2;key2:...". With "A:1:2;B:3:4", key "B" and index 1,
    ''' the result is "4". Segments too short for index are skipped, the key comparison is
    ''' case-sensitive, and with no match the whole string is returned.
    ''' </summary>
    Public Function GetSplitValue(indexName As String, childerKey As String, Optional index As Integer = 0) As String
        Dim value As String = GetValue(indexName)
        Dim values As String() = value.Split(";")
        For Each a In values

            Dim vs As String() = a.Split(":")
            If vs.Length < 1 Then
                Continue For
            Else
                If index > vs.Length - 2 Then
                    Continue For
                End If
                If vs(0) = childerKey Then
                    Return vs(index + 1)
                End If
            End If

        Next
        Return value
    End Function
    Public Sub SetOtherValue(indexName As String, value As String)
        Dim pData As PropertyItemData = Nothing
        ' indexName is used as given, not upper-cased, so it only matches the upper-case form.
        ' Unknown keys are ignored silently.
        If Not mDic.TryGetValue(indexName, pData) Then
            Exit Sub
        End If
        pData.OtherValue = value
    End Sub

    Private mDic As New Dictionary(Of String, PropertyItemData)
    ''' <summary>
    ''' Duplicate keys are ignored, so the first item added under a name stays.
    ''' </summary>
    Public Sub Add(pPrp As PropertyItemData)
        If Not Me.mDic.ContainsKey(pPrp.IndexName) Then
            Me.mDic.Add(pPrp.IndexName, pPrp)
            mListKey.Add(pPrp.IndexName)
        End If
    End Sub
    ''' <summary>
    ''' 添加临时数据
    ''' </summary>
    ''' <param name="indexName"></param>
    ''' <param name="value"></param>
    ''' <param name="level"></param>
    ''' <param name="ishide"></param>
    Public Sub Add(indexName As String, value As String, level As Integer, Optional ishide As Boolean = False)
        ' The item is always built at Level 1 with IsHide set on its node info. The value is
        ' stored as DbValue, so NewValue returns it ahead of any default. An existing key is left
        ' unchanged.
        Dim nData As New PropertyNodeInfo
        nData.IsHide = True
        Dim pData As New PropertyItemData(indexName, nData, 1)
        pData.DbValue = value
        Add(pData)

    End Sub

    Public Function Item(key As String) As PropertyItemData
        ' Upper-cases the key to match IndexName. A missing key throws KeyNotFoundException, so
        ' guard with Contains.
        Return Me.mDic.Item(key.ToUpper)
    End Function
    Public Function Item(index As Integer) As PropertyItemData
        ' The position follows insertion order from mListKey. An index out of range throws.
        Return Me.mDic.Item(mListKey(index))
    End Function
    Public Sub Insert(index As Integer, pPro As PropertyItemData)
        If Not Me.mDic.ContainsKey(pPro.IndexName) Then
            Me.mDic.Add(pPro.IndexName, pPro)
            ' Places the key at the given position in the order. Duplicates are ignored, just as
            ' in Add.
            mListKey.Insert(index, pPro.IndexName)
        End If
    End Sub
    Public Function Contains(key As String) As Boolean
        key = key.ToUpper
        Return Me.mDic.ContainsKey(key)
    End Function
    Public Function GetValue(keyIndex As String) As String
        keyIndex = keyIndex.ToUpper
        If Contains(keyIndex) Then
            Return Item(keyIndex).NewValue
        End If
        ' A missing key yields "" rather than an exception.
        Return ""
    End Function
    ''' <summary>
    ''' Example: "a:b;c:d" gives a 2x2 array with (0,0)="a", (0,1)="b", (1,0)="c", (1,1)="d". The
    ''' array size comes from the number of ";" segments and the parts of the first segment.
    ''' </summary>
    Public Function GetValueOfArray(keyIndex As String) As String(,)
        keyIndex = keyIndex.ToUpper
        Dim values(,) As String = {{""}}
        If Contains(keyIndex) Then
            Dim pValue As String = Item(keyIndex).NewValue
            If pValue.Contains(":") Then
                Dim vs As String() = pValue.Split(";")
                Dim m1 As Integer = vs.Length - 1
                Dim m2 As Integer = vs(0).Split(":").Length - 1
                ReDim values(m1, m2)
                Dim i As Integer = -1
                For Each v In vs
                    i += 1
                    Dim vArr As String() = v.Split(":")
                    Dim j As Integer = -1
                    For Each x In vArr
                        j += 1
                        values(i, j) = x
                    Next

                Next
            Else
                ' A value without ":" becomes a 1x1 array. A missing key returns {{""}}.
                values = {{pValue}}
            End If

        End If
        Return values
    End Function
    Public Function ToCollection() As Collection
        Dim ic As New Collection
        ' Enumerates mDic.Values, keyed by IndexName, rather than following mListKey.
        For Each pPro As PropertyItemData In Me.mDic.Values
            Dim keyIndex As String = pPro.IndexName
            ic.Add(pPro.NewValue, pPro.IndexName)

        Next
        Return ic
    End Function
    ''' <summary>
    ''' Walks the items in insertion order. Level 2 attaches to the last Level 1 item, and Level 3
    ''' attaches to that item's last child. Keys A(1), B(2), C(3), D(2) give A.Nodes=[B,D] and
    ''' B.Nodes=[C]. A Level 2 or 3 item before any Level 1 item throws. Other levels are dropped.
    ''' </summary>
    Public Function ToTree() As List(Of PropertyItemData)
        Dim pList As New List(Of PropertyItemData)
        For Each key In mListKey

            Dim pPro As PropertyItemData = Item(key)
            ' Clearing first keeps repeated calls from duplicating children.
            pPro.Nodes.Clear()
            If pPro.Level = 1 Then
                pList.Add(pPro)
            ElseIf pPro.Level = 2 Then
                pList(pList.Count - 1).Nodes.Add(pPro)
            ElseIf pPro.Level = 3 Then
                pList(pList.Count - 1).Nodes(pList(pList.Count - 1).Nodes.Count - 1).Nodes.Add(pPro)
            End If
        Next
        Return pList

    End Function
    ''' <summary>
    ''' Pre-order depth-first flattening: a node is added before its children, recursively.
    ''' </summary>
    Private Sub GetChirldNodes(pPro As PropertyItemData, ByRef list As List(Of PropertyItemData))
        list.Add(pPro)
        If pPro.Nodes.Count > 0 Then
            For Each pRpo1 In pPro.Nodes
                GetChirldNodes(pRpo1, list)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps insertion order. DescribeData is shared by reference, while FocusedRowPath and
    ''' ProperCol are not carried over.
    ''' </summary>
    Public Function Copy() As PropertyItemDataArray
        Dim pProMgr As New PropertyItemDataArray()
        pProMgr.DescribeData = Me.DescribeData
        For i As Integer = 0 To Me.Count - 1
            Dim pItem As PropertyItemData = Item(i)
            pProMgr.Add(pItem.Copy)
        Next
        Return pProMgr
    End Function
    ''' <summary>
    ''' Appends into an existing array. Keys already present there keep their item, because Add
    ''' ignores duplicates.
    ''' </summary>
    Public Sub CopyTo(ByRef pProMgr As PropertyItemDataArray)
        pProMgr.DescribeData = Me.DescribeData
        For i As Integer = 0 To Me.Count - 1
            Dim pItem As PropertyItemData = Item(i)
            pProMgr.Add(pItem.Copy)
        Next
    End Sub
End Class
