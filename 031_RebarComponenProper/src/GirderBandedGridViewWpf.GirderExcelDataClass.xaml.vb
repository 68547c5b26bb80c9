' Holds one row of girder rebar data for a grid, alongside a partial declaration of a WPF user
' control that serves as a Revit dockable pane. Each rebar property setter passes the incoming
' text to GetBeamNewValue with a key chosen for that property. The stored value is either the text
' as given or an empty string when RegexLib.CommonFunction.NewVerifyGirderSteel rejects it. The
' two side-face setters first rebuild the text by inserting BeamSteelStrKey.h after its first
' character. The count and length fields only strip trailing semicolons and are not validated. No
' backing field is shared between properties, so the setters can be called in any order.
Imports Autodesk.Revit.UI

Imports DevExpress.XtraEditors


Imports DataStructureLib.XmlData.ImgText
Imports DataStructureLib.XmlData

Imports RebarEngine.Func.Girder
Imports RebarEngine.XmlLab

Imports ProjectXmlAndImge.ImgText
Imports ProjectXmlAndImge

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Markup

Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Editors

Partial Public Class GirderBandedGridViewWpf
    Inherits System.Windows.Controls.UserControl
    Implements Autodesk.Revit.UI.IDockablePaneProvider

    Private _contentLoaded As Boolean

End Class

''' <summary>
''' Plain data row: lc, kh, kdId, zzzId and yzzId are public fields with no checking, while the
''' remaining members are properties whose setters trim or validate what they receive.
''' </summary>
Public Class GirderExcelDataClass
    Public lc As String = "" '楼层名称
    Public kh As String = "" '跨号序号
    Public kdId As String = "" '跨段号
    Public zzzId As String = "" '左支座
    Public yzzId As String = "" '右支座

    Private _stcj As String = "" '上通层筋
    Public Property stcj As String
        Get
            Return _stcj
        End Get
        Set(ByVal value As String)
            ' A rejected value overwrites any earlier value with "", so a bad edit clears the cell
            ' instead of keeping the old text.
            _stcj = GetBeamNewValue(BeamSteelStrKey.last_p, value) '第二个参数为GridControl传过来的参数
        End Set
    End Property

    Private _zzzgj As String = "" '左支座钢筋
    Public Property zzzgj As String
        Get
            Return _zzzgj
        End Get
        Set(ByVal value As String)
            _zzzgj = GetBeamNewValue(BeamSteelStrKey.last_p, value)
        End Set
    End Property

    Private _kzgj As String = "" '跨中钢筋
    Public Property kzgj As String
        Get
            Return _kzgj
        End Get
        Set(ByVal value As String)
            _kzgj = GetBeamNewValue(BeamSteelStrKey.last_p, value)
        End Set
    End Property

    Private _yzzgj As String = "" '右支座钢筋
    Public Property yzzgj As String
        Get
            Return _yzzgj
        End Get
        Set(ByVal value As String)
            _yzzgj = GetBeamNewValue(BeamSteelStrKey.last_p, value)
        End Set
    End Property

    Private _xtcj As String = "" '下通长筋
    Public Property xtcj As String
        Get
            Return _xtcj
        End Get
        Set(ByVal value As String)
            ' Bottom fields validate against last_b rather than the last_p key used by the four
            ' top fields above.
            _xtcj = GetBeamNewValue(BeamSteelStrKey.last_b, value)
        End Set
    End Property

    Private _xbgj As String = "" '下部钢筋
    Public Property xbgj As String
        Get
            Return _xbgj
        End Get
        Set(ByVal value As String)
            _xbgj = GetBeamNewValue(BeamSteelStrKey.last_b, value)
        End Set
    End Property

    Private _cmtcj As String = "" '侧面通长筋
    Public Property cmtcj As String
        Get
            Return _cmtcj
        End Get
        Set(ByVal value As String)
            ' Null or whitespace input returns without assigning, so unlike the other rebar
            ' setters the previous value is kept.
            If Not String.IsNullOrWhiteSpace(value) Then
                Dim newstr As String = ""
                Dim lst = value.ToCharArray().ToList()

                For i As Integer = 0 To lst.Count - 1
                    ' For input "ABC" the loop builds "A", then BeamSteelStrKey.h, then "BC"; a
                    ' one-character input becomes that character followed by h.
                    If i = 0 Then
                        newstr = lst(i) & BeamSteelStrKey.h
                    Else
                        newstr = newstr & lst(i)
                    End If
                Next
                ' Validation and storage both use the rebuilt string, not the raw value.
                _cmtcj = GetBeamNewValue(BeamSteelStrKey.last_sp, newstr)
            End If
        End Set
    End Property

    Private _cmywbzj As String = "" '侧面抗扭或构造筋
    Public Property cmywbzj As String
        Get
            Return _cmywbzj
        End Get
        Set(ByVal value As String)
            ' Same rebuild-and-validate steps as cmtcj, with the same last_sp key and the same
            ' whitespace skip.
            If Not String.IsNullOrWhiteSpace(value) Then
                Dim newstr As String = ""
                Dim lst = value.ToCharArray().ToList()

                For i As Integer = 0 To lst.Count - 1
                    If i = 0 Then
                        newstr = lst(i) & BeamSteelStrKey.h
                    Else
                        newstr = newstr & lst(i)
                    End If
                Next
                _cmywbzj = GetBeamNewValue(BeamSteelStrKey.last_sp, newstr)
            End If
        End Set
    End Property

    Private _lj As String = "" '拉钩
    Public Property lj As String
        Get
            Return _lj
        End Get
        Set(ByVal value As String)
            ' lj and gj share the stir key; lj checks the text exactly as given, without trimming.
            _lj = GetBeamNewValue(BeamSteelStrKey.stir, value)
        End Set
    End Property

    Private _gj As String = "" '箍筋
    Public Property gj As String
        Get
            Return _gj
        End Get
        Set(ByVal value As String)
            ' Trailing semicolons are stripped before validation, so "x;;" is checked and stored
            ' as "x". The value must not be Nothing, because TrimEnd is called on it directly.
            _gj = GetBeamNewValue(BeamSteelStrKey.stir, value.TrimEnd(";"c))
        End Set
    End Property

    Private _zs As String = "" '左上或右上或中部筋根数
    Public Property zs As String
        Get
            Return _zs
        End Get
        Set(ByVal value As String)
            ' This and the count and length setters below do no validation. They only drop every
            ' trailing ';', so "2;3;" is stored as "2;3" and inner semicolons stay. A Nothing
            ' value would fail at TrimEnd.
            _zs = value.TrimEnd(";"c)
        End Set
    End Property

    Private _zjmqcd As String = ""
    Public Property zjmqcd As String
        Get
            Return _zjmqcd
        End Get
        Set(ByVal value As String)
            _zjmqcd = value.TrimEnd(";"c)
        End Set
    End Property

    Private _yjmqcd As String = ""
    Public Property yjmqcd As String
        Get
            Return _yjmqcd
        End Get
        Set(ByVal value As String)
            _yjmqcd = value.TrimEnd(";"c)
        End Set
    End Property

    Private _zjmqpj As String = ""
    Public Property zjmqpj As String
        Get
            Return _zjmqpj
        End Get
        Set(ByVal value As String)
            _zjmqpj = value.TrimEnd(";"c)
        End Set
    End Property

    Private _zzs As String = "" '左下根数
    Public Property zzs As String
        Get
            Return _zzs
        End Get
        Set(ByVal value As String)
            _zzs = value.TrimEnd(";"c)
        End Set
    End Property

    Private _yjmqpj As String = ""
    Public Property yjmqpj As String
        Get
            Return _yjmqpj
        End Get
        Set(ByVal value As String)
            _yjmqpj = value.TrimEnd(";"c)
        End Set
    End Property

    Private _yzs As String = "" '右下根数
    Public Property yzs As String
        Get
            Return _yzs
        End Get
        Set(ByVal value As String)
            _yzs = value.TrimEnd(";"c)
        End Set
    End Property

    Private _dj As String = "" '单筋
    Public Property dj As String
        Get
            Return _dj
        End Get
        Set(ByVal value As String)
            _dj = value.TrimEnd(";"c)
        End Set
    End Property

    Private _fjgj As String = "" '附加钢筋
    Public Property fjgj As String
        Get
            Return _fjgj
        End Get
        Set(ByVal value As String)
            _fjgj = value.TrimEnd(";"c)
        End Set
    End Property

    Private _cl As String = "" '箍筋、吊筋除量
    Public Property cl As String
        Get
            Return _cl
        End Get
        Set(ByVal value As String)
            ' Stored as trimmed text only; any check on its content has to happen where it is
            ' read.
            _cl = value.TrimEnd(";"c)
        End Set
    End Property


    '得到合规的值
    Private Function GetBeamNewValue(ByVal key As String, ByVal gjxx As String) As String
        ' The third argument is passed as False. The outcome is all-or-nothing: gjxx comes back
        ' unchanged when the check passes, otherwise "" is returned, so no partially corrected
        ' text is ever stored.
        If RegexLib.CommonFunction.NewVerifyGirderSteel(gjxx, key, False) Then
            Return gjxx
        End If
        Return ""
    End Function

End Class
