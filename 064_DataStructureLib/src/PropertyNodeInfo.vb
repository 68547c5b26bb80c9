' Presents the attributes of an XML element as typed properties, with each value cached in a
' private string field after the first read. When Node is set, setters do nothing and getters read
' the attribute once and then return the cached value, so later attribute edits are not seen.
' Without a Node, values come only from setters. An unset string returns its fallback (Type gives
' "text"), and an unset Boolean returns False. Boolean values are kept as the strings "True" or
' "False" and converted back when read.
Imports System.Xml
Public Class PropertyNodeInfo

    ''' <summary>
    ''' Assigning Node does not clear values already cached, so set it before reading any property.
    ''' </summary>
    Public Property Node As XmlElement
    Public Sub New(pNode As XmlElement)
        Me.Node = pNode
    End Sub

    ''' <summary>
    ''' With no Node, every property comes from its setter or its fallback.
    ''' </summary>
    Public Sub New()
    End Sub


    Public Property Caption As String
        Get
            Return GetString("Caption", _Caption)

        End Get
        Set(value As String)
            SetValue(value, _Caption)
        End Set
    End Property
    Public Property Name As String
        Get
            Return GetString("Name", _Name)
        End Get
        Set(value As String)
            SetValue(value, _Name)
        End Set
    End Property
    ''' <summary>
    ''' Reads the attribute "default", one of the two attributes PropertyItemData checks for its
    ''' default.
    ''' </summary>
    Public Property DefualtValue As String
        Get
            Return GetString("default", _DefualtValue)

        End Get
        Set(value As String)
            SetValue(value, _DefualtValue)
        End Set
    End Property
    Public Property Hint As String
        Get
            Return GetString("hint", _Hint)

        End Get
        Set(value As String)
            SetValue(value, _Hint)
        End Set
    End Property
    ''' <summary>
    ''' "text" applies only without a Node. A node lacking the attribute gives "", because
    ''' GetAttribute returns empty.
    ''' </summary>
    Public Property Type As String
        Get
            Return GetString("Type", _Type, "text")
        End Get
        Set(value As String)
            SetValue(value, _Type)
        End Set
    End Property

    Public Property ExcuteName As String
        Get
            Return GetString("ExcuteName", _ExcuteName)
        End Get
        Set(value As String)
            SetValue(value, _ExcuteName)
        End Set
    End Property
    Public Property Enabled As Boolean
        Get
            ' True when a node's attribute is blank. Without a node and without a setter call, the
            ' value is False.
            Return GetBoolean("Enabled", _Enabled, True)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _Enabled)
        End Set
    End Property


    Public Property List As String
        Get
            Return GetString("List", _List)
        End Get
        Set(value As String)
            SetValue(value, _List)
        End Set
    End Property
    Public Property Describe As String
        Get
            Return GetString("Describe", _Describe)
        End Get
        Set(value As String)
            SetValue(value, _Describe)
        End Set
    End Property
    Public Property Branch As String
        Get
            Return GetString("Branch", _Branch)
        End Get
        Set(value As String)
            SetValue(value, _Branch)
        End Set
    End Property
    Public Property TypeName As String
        Get
            Return GetString("TypeName", _TypeName)
        End Get
        Set(value As String)
            SetValue(value, _TypeName)
        End Set
    End Property
    Public Property BranchLinkName As String
        Get
            Return GetString("BranchLinkName", _BranchLinkName)
        End Get
        Set(value As String)
            SetValue(value, _BranchLinkName)
        End Set
    End Property
    Public Property IsProperty As Boolean
        Get
            Return GetBoolean("IsProperty", _IsProperty)
        End Get
        Set(value As Boolean)
            If Node IsNot Nothing Then
                Exit Property
            End If
            SetBoolean(value, _IsProperty)
        End Set
    End Property

    Public Property IsRecursionName As Boolean
        Get
            Return GetBoolean("IsRecursionName", _IsRecursionName)
        End Get
        Set(value As Boolean)
            If Node IsNot Nothing Then
                Exit Property
            End If
            SetBoolean(value, _IsRecursionName)
        End Set
    End Property


    Public Property IsSystemVar As Boolean
        Get
            ' XML attribute names are case-sensitive, so only the lower-case "issystemvar"
            ' attribute is read.
            Return GetBoolean("issystemvar", _issystemvar)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _issystemvar)
        End Set
    End Property
    Public Property AllowEmpty As Boolean
        Get
            Return GetBoolean("AllowEmpty", _AllowEmpty, True)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _AllowEmpty)
        End Set
    End Property
    Public Property NewVerify As Boolean
        Get
            Return GetBoolean("NewVerify", _NewVerify)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _NewVerify)
        End Set
    End Property
    Public Property IsUpdate As Boolean
        Get
            Return GetBoolean("IsUpdate", _IsUpdate, True)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _IsUpdate)
        End Set
    End Property

    Public Property IsExpand As Boolean
        Get
            Return GetBoolean("IsExpand", _IsExpand)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _IsExpand)
        End Set
    End Property
    Public Property IsHide As Boolean
        Get
            Return GetBoolean("IsHide", _IsHide)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _IsHide)
        End Set
    End Property

    Public Property IsEditedLoadUI As Boolean
        Get
            ' The property name differs from the attribute it reads, "IsEditedRefreshUI".
            Return GetBoolean("IsEditedRefreshUI", _IsEditedRefreshUI)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _IsEditedRefreshUI)
        End Set
    End Property

    Public Property IsEditedRefreshSketch As Boolean
        Get
            Return GetBoolean("IsEditedRefreshSketch", _IsEditedRefreshSketch)
        End Get
        Set(value As Boolean)
            SetBoolean(value, _IsEditedRefreshSketch)
        End Set
    End Property

    Dim _DescribeData As DescribeData
    ''' <summary>
    ''' Created lazily from Node on the first read. Without a Node it stays Nothing until set.
    ''' Unlike the other setters, this one works even when Node is present.
    ''' </summary>
    Public Property DescribeData As DescribeData
        Get
            If _DescribeData Is Nothing Then
                If Node IsNot Nothing Then
                    _DescribeData = DescribeData.Create(Node)
                End If
            End If
            Return _DescribeData
        End Get
        Set(value As DescribeData)
            _DescribeData = value
        End Set
    End Property
#Region "NODE赋值等操作"
    ''' <summary>
    ''' Nothing means the value has not been read or set yet. Booleans are held as the strings
    ''' "True" or "False".
    ''' </summary>
    Private _Caption As String
    Private _Name As String
    Private _DefualtValue As String
    Private _Hint As String
    Private _Type As String
    Private _ExcuteName As String
    Private _Enabled As String
    Private _List As String
    Private _Describe As String
    Private _Branch As String
    Private _TypeName As String
    Private _BranchLinkName As String
    Private _IsProperty As String
    Private _IsRecursionName As String
    Private _issystemvar As String
    Private _AllowEmpty As String
    Private _NewVerify As String
    Private _IsUpdate As String
    Private _IsExpand As String
    Private _IsHide As String
    Private _IsEditedRefreshUI As String
    Private _IsEditedRefreshSketch As String

    ''' <summary>
    ''' Example: "true" or "TRUE" parse to True. "yes" fails TryParse and leaves False. A blank
    ''' attribute gives nullDefault. Without a Node the result is always False and is cached, so
    ''' nullDefault is not applied.
    ''' </summary>
    Private Function GetBoolean(atrrName As String, ByRef setPro As String, Optional nullDefault As Boolean = False) As Boolean
        If setPro IsNot Nothing Then
            Return setPro
        End If
        If Node IsNot Nothing Then
            Dim nvalue As String = Node.GetAttribute(atrrName)
            Dim newValue As Boolean
            If String.IsNullOrWhiteSpace(nvalue) Then
                newValue = nullDefault
            Else
                Boolean.TryParse(nvalue, newValue)
            End If
            ' Stores the Boolean as "True" or "False". Return converts it back, and later calls
            ' return this cached value without reading the node.
            setPro = newValue
        Else
            setPro = False
        End If
        Return setPro
    End Function
    ''' <summary>
    ''' Ignored when Node is set, so node-backed values cannot be overridden.
    ''' </summary>
    Private Sub SetBoolean(value As Boolean, ByRef setPro As String)
        If Node IsNot Nothing Then
            Exit Sub
        End If
        setPro = value
    End Sub
    ''' <summary>
    ''' With a Node, a missing attribute caches "", so it is never re-read and defaultV is not used.
    ''' defaultV applies only without a Node.
    ''' </summary>
    Private Function GetString(atrrName As String, ByRef setPro As String, Optional defaultV As String = Nothing) As String
        If setPro IsNot Nothing Then
            Return setPro
        End If
        If Node IsNot Nothing Then

            setPro = Node.GetAttribute(atrrName)
        Else
            setPro = defaultV
        End If
        Return setPro

    End Function
    ''' <summary>
    ''' Ignored when Node is set. Setting Nothing makes the next read fall back to the default
    ''' again.
    ''' </summary>
    Private Sub SetValue(value As String, ByRef setPro As String)
        If Node IsNot Nothing Then
            Exit Sub
        End If
        setPro = value
    End Sub

#End Region
End Class
