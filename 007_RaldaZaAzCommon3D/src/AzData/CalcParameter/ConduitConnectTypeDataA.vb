' Maps one pipe diameter range to a connection method name. The StartSize and EndSize setters
' reject any value that would not leave StartSize below EndSize. SizeRange shows and edits both
' bounds as a single text. CopyFrom copies the fields directly, and rows sort by StartSize.
Imports System.ComponentModel
Imports RaldaZa.AzBase3D
Imports RaldaZa.NetExtension

Namespace AzData.CalcParameter
    <Xml.Serialization.XmlRoot("ConnectType")>
    Public Class ConduitConnectTypeDataA
        Implements IComparable(Of ConduitConnectTypeDataA), ICopyFrom(Of ConduitConnectTypeDataA)


        <Xml.Serialization.XmlAttribute("EndSize")>
        <Browsable(False)>
        Public Property EndSize As UShort
            Get
                Return _endSize
            End Get
            Set(ByVal value As UShort)
                ' Values at or below the current start are ignored. For example, with a range of
                ' 0–200, setting EndSize to 0 leaves 200 in place.
                If value <= _startSize Then
                    Return
                End If
                _endSize = value
            End Set
        End Property

        Private _endSize As UShort = 200

        <Xml.Serialization.XmlAttribute("StartSize")>
        <Browsable(False)>
        Public Property StartSize As UShort
            Get
                Return _startSize
            End Get
            Set(ByVal value As UShort)
                ' Because of the guard, setting StartSize to 300 while EndSize is still 200 has no
                ' effect. To move the range up, set EndSize first, or set both at once through
                ' SizeRange.
                If value >= _endSize Then
                    Return
                End If
                _startSize = value
            End Set
        End Property

        Private _startSize As UShort = 0

        ''' <summary>
        ''' 获取或设置管道尺寸范围，范围不包含当前最小值，包含当前最大值。 
        ''' </summary>
        <Xml.Serialization.XmlIgnore()>
        <DisplayName("管径(mm)")>
        <Description("管道尺寸范围，用于指示一定范围的管道管径连接方式取值")>
        Public Property SizeRange As String
            Get
                ' Shows the default range as "0＜D≤200", matching the rule that the start is
                ' excluded and the end included.
                Return _startSize & "＜D≤" & _endSize
            End Get
            Set(ByVal value As String)
                Dim match As Text.RegularExpressions.Match = AzRegex.RgxIntValueRange.Match(value.Trim())
                If match.Success = False Then
                    Return
                End If
                ' Groups A and C of the match become the new start and end. Text that does not
                ' match, or a start that is not below the end, leaves both bounds unchanged.
                Dim newStartSize As UShort = match.Groups("A").Value
                Dim newEndSize As UShort = match.Groups("C").Value
                If newStartSize >= newEndSize Then
                    Return
                End If
                _startSize = newStartSize
                _endSize = newEndSize
            End Set
        End Property


        Private _connectType As String = "热熔连接"

        ''' <summary>
        ''' 获取或设置取值范围内管道尺寸所适用的连接方式。
        ''' </summary>
        <Xml.Serialization.XmlAttribute("Value")>
        <DisplayName("连接方式")>
        <Description("当前所指定管径范围所适用的连接方式。")>
        Public Property ConnectType As String
            Get
                Return _connectType
            End Get
            Set(ByVal value As String)
                ' Surrounding spaces are removed and the text is upper-cased; a value that ends up
                ' empty is ignored. A Nothing value throws at Trim.
                value = UCase(value.Trim())
                If String.IsNullOrEmpty(value) Then
                    Return
                End If
                _connectType = value
            End Set
        End Property

        Public Sub CopyFrom(
                ByVal otherData As ConduitConnectTypeDataA) _
            Implements ICopyFrom(Of ConduitConnectTypeDataA).CopyFrom

            ' Field assignment bypasses the setter guards, so the source's range is copied as it
            ' is.
            _connectType = otherData._connectType
            _startSize = otherData._startSize
            _endSize = otherData._endSize
        End Sub

        Private Function _
            IComparable_CompareTo(
                ByVal other As ConduitConnectTypeDataA) _
            As Integer _
            Implements IComparable(Of ConduitConnectTypeDataA).CompareTo
            ' Rows are ordered by start size only, so rows with the same start compare equal.
            Return _startSize.CompareTo(other._startSize)
        End Function

    End Class
End Namespace
