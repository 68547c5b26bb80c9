' Holds one bridge section's settings: selection flag, number and name, start and end stations,
' section labels, offset, comment, and prefabricated component lists grouped by section type. The
' station and offset setters validate their input and keep the previous value on rejection, so
' both constructors go through those checks. Clone gives the copy its own dictionary and lists, so
' editing the copy's collections leaves the original alone.
Imports System.Text.RegularExpressions
Imports Autodesk.Revit.DB.Architecture

Public Class SectionSettingDataClass
    Implements ICloneable

    ''' <summary>
    ''' Backing fields for the validated properties; each stays Nothing until an accepted value is
    ''' assigned.
    ''' </summary>
    Private _startStation As String
    Private _endStation As String
    Private _offset As String

    Public Property Selection As Boolean
    Public Property Number As String
    Public Property Name As String
    Public Property StartStation As String
        Set(value As String)
            ' Invalid input shows a message and keeps the previous value; no exception is raised.
            If Not RoadCommonClass.MatchStation(value) Then MessageBox.Show("桩号格式不符") : Return
            _startStation = value
        End Set
        Get
            Return _startStation
        End Get
    End Property
    Public Property StartSection As String
    Public Property EndStation As String
        Set(value As String)
            ' Requires a leading K, e.g. "K12+345.6" passes and "12+345" fails. Nothing throws
            ' from Regex.IsMatch.
            Dim pattern As String = "^K\d{1,}\+\d{1,3}(\.?\d{1,})?$"
            ' Uses its own pattern instead of RoadCommonClass.MatchStation, so start and end
            ' stations are not guaranteed to follow the same rule.
            If Not Regex.IsMatch(value, pattern) Then MessageBox.Show("桩号格式不符") : Return
            _endStation = value
        End Set
        Get
            Return _endStation
        End Get
    End Property
    Public Property EndSection As String
    Public Property Comment As String
    Public Property Offset As String
        Set(value As String)
            ' Null or empty becomes "0"; other text failing the check is silently ignored, keeping
            ' the old offset.
            If String.IsNullOrEmpty(value) Then
                value = "0"
            Else
                ' The value is only checked, never reformatted, so the stored offset is the
                ' caller's exact text.
                If Not RoadCommonClass.FloatNumberMatch(value, 999, True, True) Then
                    Return
                End If
            End If
            _offset = value
        End Set
        Get
            Return _offset
        End Get
    End Property
    ''' <summary>
    ''' 预制构件集
    ''' </summary>
    Public BridgeFamilyDatas As New Dictionary(Of SectionEnumType, List(Of BridgeFamilyDataClass))
    ''' <summary>
    ''' Grouping by SectionEnumType means each section type has at most one list.
    ''' </summary>
    Public Property IsHollow As Boolean = False

    ''' <summary>
    ''' Leaves the stations and offset as Nothing, because no setter runs.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(selection As Boolean, number As String, name As String, StartStation As String, StartSection As String, EndStation As String, EndSection As String, Offset As String, Comment As String)
        Me.Selection = selection
        Me.Number = number
        Me.Name = name
        ' Setters validate, so invalid stations here raise message boxes during construction.
        Me.StartStation = StartStation
        Me.StartSection = StartSection
        Me.EndStation = EndStation
        Me.EndSection = EndSection
        ' Empty offset text is stored as "0" rather than Nothing.
        Me.Offset = Offset
        Me.Comment = Comment
    End Sub
    ''' <summary>
    ''' EndStation and EndSection stay Nothing with this overload.
    ''' </summary>
    Public Sub New(selection As Boolean, number As String, name As String, StartStation As String, StartSection As String, offset As String, Comment As String)
        Me.Selection = selection
        Me.Number = number
        Me.Name = name
        Me.StartStation = StartStation
        Me.StartSection = StartSection
        Me.Offset = offset
        Me.Comment = Comment
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone alone would leave both objects sharing one dictionary, so the dictionary
        ' is rebuilt below.
        Dim copy As SectionSettingDataClass = DirectCast(Me.MemberwiseClone(), SectionSettingDataClass)
        If Me.BridgeFamilyDatas IsNot Nothing Then
            copy.BridgeFamilyDatas = New Dictionary(Of SectionEnumType, List(Of BridgeFamilyDataClass))
            For Each kv In Me.BridgeFamilyDatas
                ' Each list is new, but it holds the same BridgeFamilyDataClass items, which are
                ' not cloned. A Nothing list stays Nothing.
                copy.BridgeFamilyDatas.Add(kv.Key, If(kv.Value Is Nothing, Nothing, New List(Of BridgeFamilyDataClass)(kv.Value)))
            Next
        End If
        Return copy
    End Function
End Class
