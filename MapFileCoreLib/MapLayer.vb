' MapFileCoreLib (the program's own 2D drawing engine, absent from the tree; written from what CadLib calls).
' This file: one layer of the open drawing, its settings and draw resources, and the map file that keeps its
' objects. An empty file (such as the blank CadEmpty.* templates a project copies) is an empty layer.
Imports System.IO

''' <summary>A pen (kind 1) or brush (kind 2) added to a layer; colours are packed R * 65536 + G * 256 + B.</summary>
Friend Class MapResource
    Public Width As Integer
    Public Pattern As Integer
    Public Style As Integer
    Public Color As Integer
    Public BackColor As Integer
End Class

Friend Class MapLayer
    Private Const FileTag As String = "MFCL"
    Private Const FileVersion As Integer = 1

    Public Fno As Integer
    Public AliasName As String
    Public FileName As String
    Public ReadOnly Objects As New SortedDictionary(Of Integer, MapObject)
    ''' <summary>Objects changed since the file was read or written.</summary>
    Public Modified As Boolean

    ' settings read and written through OperateLayerParam; flags are 1 for on, anything else off
    Public Selected As Integer = 1
    Public Visible As Integer = 1
    Public Writeable As Integer = 1
    Public Captured As Integer = 1
    Public MaxScale As Integer = Integer.MaxValue
    Public MinScale As Integer = Integer.MinValue
    Public NeedData As Integer = 1
    Public UseLayStyle As Integer = 1
    Public PenColor As Integer = &H808080
    Public PenWidth As Integer = 1
    Public BrushPattern As Integer = 0
    Public BrushFore As Integer
    Public BrushBack As Integer
    Public GraphyFont As String = ""
    Public GraphySymbol As Integer = 74
    Public GraphySize As Integer = 12
    Public GraphyFontColor As Integer = &H808080
    Public ShowLabels As Integer = 2
    Public LabelOverlap As Integer = 2
    Public LabelColor As Integer = &HFF0000
    Public LabelField As Integer = 0
    Public LabelFont As String = ""
    Public LabelSize As Integer = 9
    Public LabelMinView As Integer = 1000

    ''' <summary>Pens and brushes in the order added: pen code n is the n-th pen, pattern code n the n-th brush.</summary>
    Public ReadOnly Pens As New List(Of MapResource)
    Public ReadOnly Brushes As New List(Of MapResource)

    ''' <summary>Pen codes filtered on this layer; Nothing shows every object.</summary>
    Public Filter() As Integer
    ''' <summary>True: only the filtered pen codes are shown. False: the filtered pen codes are hidden.</summary>
    Public FilterShowsOnly As Boolean

    Public Function Shows(ByVal o As MapObject) As Boolean
        If Filter Is Nothing OrElse Filter.Length = 0 Then Return True
        Dim listed As Boolean = Array.IndexOf(Filter, o.Pen) >= 0
        Return If(FilterShowsOnly, listed, Not listed)
    End Function

    Public Function GetPen(ByVal code As Integer) As MapResource
        If code >= 1 AndAlso code <= Pens.Count Then Return Pens(code - 1)
        Return Nothing
    End Function

    Public Function GetBrush(ByVal code As Integer) As MapResource
        If code >= 1 AndAlso code <= Brushes.Count Then Return Brushes(code - 1)
        Return Nothing
    End Function

    ''' <summary>Reads the objects from the layer's file, replacing those held.</summary>
    Public Sub Load()
        Objects.Clear()
        Modified = False
        Dim info As New FileInfo(FileName)
        If Not info.Exists Then Throw New FileNotFoundException("图层文件不存在: " & FileName, FileName)
        If info.Length = 0 Then Return
        Using r As New BinaryReader(File.OpenRead(FileName), Text.Encoding.UTF8)
            Dim tag As String = New String(r.ReadChars(4))
            If tag <> FileTag Then Throw New InvalidDataException("不是图层文件: " & FileName)
            Dim version As Integer = r.ReadInt32()
            If version <> FileVersion Then Throw New InvalidDataException("图层文件版本不对: " & FileName)
            Dim n As Integer = r.ReadInt32()
            For i As Integer = 1 To n
                Dim o As New MapObject
                o.Fid = r.ReadInt32()
                o.Code = r.ReadInt32()
                o.Caption = r.ReadString()
                o.Type = r.ReadInt32()
                o.Status = r.ReadInt32()
                Dim m As Integer = r.ReadInt32()
                ReDim o.Param(m - 1)
                For k As Integer = 0 To m - 1
                    o.Param(k) = r.ReadDouble()
                Next
                Objects(o.Fid) = o
            Next
        End Using
    End Sub

    ''' <summary>Writes the objects to the layer's file.</summary>
    Public Sub Save()
        Dim tmp As String = FileName & ".tmp"
        Using w As New BinaryWriter(File.Create(tmp), Text.Encoding.UTF8)
            w.Write(FileTag.ToCharArray())
            w.Write(FileVersion)
            w.Write(Objects.Count)
            For Each o As MapObject In Objects.Values
                w.Write(o.Fid)
                w.Write(o.Code)
                w.Write(If(o.Caption, ""))
                w.Write(o.Type)
                w.Write(o.Status)
                w.Write(o.Param.Length)
                For Each v As Double In o.Param
                    w.Write(v)
                Next
            Next
        End Using
        If File.Exists(FileName) Then File.Delete(FileName)
        File.Move(tmp, FileName)
        Modified = False
    End Sub

    ''' <summary>Deletes the layer's file and the companion files of its family (.DAM/.DAD/.DAI/.DAX or .MAP/.DAT/.ID/.IDX/.TAB).</summary>
    Public Sub DeleteFiles()
        Dim dir As String = Path.GetDirectoryName(FileName)
        Dim stem As String = Path.GetFileNameWithoutExtension(FileName)
        Dim ext As String = Path.GetExtension(FileName).ToUpperInvariant()
        Dim family() As String
        If ext = ".MAP" OrElse ext = ".DAT" OrElse ext = ".ID" OrElse ext = ".IDX" OrElse ext = ".TAB" Then
            family = {".MAP", ".DAT", ".ID", ".IDX", ".TAB"}
        ElseIf ext = ".DAM" OrElse ext = ".DAD" OrElse ext = ".DAI" OrElse ext = ".DAX" Then
            family = {".DAM", ".DAD", ".DAI", ".DAX"}
        Else
            family = {ext}
        End If
        If File.Exists(FileName) Then File.Delete(FileName)
        If dir = "" OrElse Not Directory.Exists(dir) Then Return
        For Each f As String In Directory.GetFiles(dir, stem & ".*")
            If Array.IndexOf(family, Path.GetExtension(f).ToUpperInvariant()) >= 0 Then File.Delete(f)
        Next
    End Sub
End Class
