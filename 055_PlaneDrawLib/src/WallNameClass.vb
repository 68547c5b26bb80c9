' Holds descriptive data for walls, beams, and doors or windows, each as a BaseDataClass subclass
' whose System.ComponentModel attributes give a property grid its Chinese labels and lock some
' fields against editing there. The wall and beam classes are filled once through their
' constructors. The door and window class also tallies how many openings occur on each level and
' keeps a running total.
Imports System.ComponentModel

Public Class WallNameClass
    Inherits BaseDataClass
    ''' <summary>
    ''' Parameters map by position: gjName fills WallNum, name fills WallLevel, spValue fills Hfbj
    ''' and czValue fills Vfbj, written straight into the auto-property backing fields.
    ''' </summary>
    Sub New(gjName As String, name As String, wallH As String, spValue As String, czValue As String, ljj As String)

        _WallNum = gjName
        _WallLevel = name
        _WallH = wallH
        _Hfbj = spValue
        _Vfbj = czValue
        _WallLj = ljj

    End Sub
    ''' <summary>
    ''' ReadOnly(True) only stops editing in a designer or property grid; code can still assign the
    ''' property.
    ''' </summary>
    <DisplayName("编号")>
    <[ReadOnly](True)>
    Public Property WallNum As String
    <DisplayName("标高")>
    <[ReadOnly](True)>
    Public Property WallLevel As String
    <DisplayName("墙厚")>
    Public Property WallH As String
    <DisplayName("水平分布筋")>
    Public Property Hfbj As String
    <DisplayName("垂直分布筋")>
    Public Property Vfbj As String
    <DisplayName("拉筋")>
    Public Property WallLj As String
End Class

Public Class BeamNameClass
    Inherits BaseDataClass
    Private _IsTable As Boolean = True

    <DisplayName("编号")>
    <[ReadOnly](True)>
    Public Property BeamNum As String
    <DisplayName("所在层号")>
    <[ReadOnly](True)>
    Public Property BeamLevel As String
    <DisplayName("标相对高差")>
    <[ReadOnly](True)>
    Public Property BeamBgc As String
    <DisplayName("梁截面bxh")>
    <[ReadOnly](True)>
    Public Property BeamLjm As String
    <DisplayName("上部纵筋")>
    <[ReadOnly](True)>
    Public Property Top As String
    <DisplayName("下部纵筋")>
    <[ReadOnly](True)>
    Public Property Down As String
    <DisplayName("箍筋")>
    <[ReadOnly](True)>
    Public Property BeamGj As String
    <DisplayName("腰筋")>
    <[ReadOnly](True)>
    Public Property BeamYj As String
    ''' <summary>
    ''' Every beam property is marked read-only for the grid, so this constructor is where their
    ''' values are set.
    ''' </summary>
    Sub New(beamNum As String, beamLevel As String, beamBgc As String, beamLjm As String, top As String, down As String, beamGj As String, beamYj As String)
        _BeamNum = beamNum
        _BeamLevel = beamLevel
        _BeamBgc = beamBgc
        _BeamLjm = beamLjm
        _Top = top
        _Down = down
        _BeamGj = beamGj
        _BeamYj = beamYj

    End Sub
End Class


Public Class MCDNameClass
    Inherits BaseDataClass
    <DisplayName("类别")>
    <[ReadOnly](True)>
    Public Property Category As String
    <DisplayName("门窗编号")>
    <[ReadOnly](True)>
    Public Property MCDNum As String
    <DisplayName("门窗名称")>
    <[ReadOnly](True)>
    Public Property Name As String
    <DisplayName("洞口尺寸")>
    <[ReadOnly](True)>
    Public Property Size As String
    <DisplayName("所在层号")>
    <[ReadOnly](True)>
    Public Property Level As String
    <DisplayName("数量")>
    Public Property Num As String
    ''' <summary>
    ''' Maps a level string to its opening count; it matches Num only while changes go through
    ''' AddLevelNum.
    ''' </summary>
    Public LevelNumDic As New Dictionary(Of String, Integer)
    Public Sub New(Category As String, MCDNum As String, Name As String, Size As String, level As String)

        _MCDNum = MCDNum
        _Category = Category
        _Name = Name
        _Size = Size
        _Level = level

        _Num = "0"
        '添加第一条
        AddLevelNum(level, 1)
    End Sub
    Public Sub AddLevelNum(level As String, num As Integer)
        If Me.LevelNumDic.Keys.Contains(level) Then
            Me.LevelNumDic(level) += num
        Else
            Me.LevelNumDic.Add(level, num)
        End If
        ' Str pads non-negative numbers with a leading space, so after the constructor Num is "
        ' 1"; Int accepts that on the next call.
        Me.Num = Str(Int(Me.Num) + num)
    End Sub
    ''' <summary>
    ''' Only the five descriptive fields are copied; the constructor restarts the tally at one for
    ''' Level, dropping the other levels and the accumulated Num.
    ''' </summary>
    Public Function Clone() As MCDNameClass
        Return New MCDNameClass(Me.Category, Me.MCDNum, Me.Name, Me.Size, Me.Level)
    End Function
End Class
