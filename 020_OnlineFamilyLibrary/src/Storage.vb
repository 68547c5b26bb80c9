Imports System.IO
Imports System.IO.Packaging

''' <summary>
''' 读族文件(.rfa)的信息: 族文件是 OLE 复合文档, 经 WindowsBase 的结构化存储(StorageRoot, 框架内部类, 反射打开)读取;
''' PartAtomInfo 读 "PartAtom" 流(XML, 保存时的 Revit 版本), ThumbnailImage 读 "RevitPreview4.0" 流(预览图, PNG)。
''' 用完须 Dispose。没有结构化存储的运行时(Mono)打不开, 抛 NotSupportedException。
''' </summary>
Public Class Storage
    Inherits StorageBase
    Implements IDisposable

    Private _root As StorageInfo

    Sub New(fileName As String)
        MyBase.New(fileName)
        Dim rootType = GetType(StorageInfo).Assembly.GetType("System.IO.Packaging.StorageRoot")
        Dim open = If(rootType Is Nothing, Nothing, rootType.GetMethod("Open", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic, Nothing,
                                                                        {GetType(String), GetType(FileMode), GetType(FileAccess), GetType(FileShare)}, Nothing))
        If open Is Nothing Then
            Throw New NotSupportedException("此运行环境不能读取族文件的结构化存储: " & fileName)
        End If
        Try
            _root = CType(open.Invoke(Nothing, New Object() {fileName, FileMode.Open, FileAccess.Read, FileShare.Read}), StorageInfo)
        Catch ex As Reflection.TargetInvocationException
            Throw ex.InnerException
        End Try
        PartAtomInfo = New PartAtomInfo(fileName, _root)
        ThumbnailImage = New ThumbnailImage(fileName, _root)
    End Sub

    ReadOnly Property PartAtomInfo As PartAtomInfo

    ReadOnly Property ThumbnailImage As ThumbnailImage

    Public Sub Dispose() Implements IDisposable.Dispose
        If _root IsNot Nothing Then
            _root.GetType().GetMethod("Close", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(_root, Nothing)
            _root = Nothing
        End If
    End Sub

    ''' <summary>
    ''' 复合文档中一个流的全部字节; 没有这个流时为 Nothing
    ''' </summary>
    Friend Shared Function ReadStream(storage As StorageInfo, name As String) As Byte()
        If Not storage.StreamExists(name) Then
            Return Nothing
        End If
        Using s = storage.GetStreamInfo(name).GetStream(FileMode.Open, FileAccess.Read), ms As New MemoryStream
            s.CopyTo(ms)
            Return ms.ToArray()
        End Using
    End Function
End Class

''' <summary>
''' 族文件的 PartAtom(描述族的 XML): RevitVersion 为保存族文件的 Revit 版本(product-version), 没有时为 ""。
''' </summary>
Public Class PartAtomInfo
    Inherits StorageStreamBase

    Sub New(fileName As String, storage As StorageInfo)
        MyBase.New(fileName, storage)
        Dim data = Global.OnlineFamilyLibrary.Storage.ReadStream(storage, "PartAtom")
        If data IsNot Nothing Then
            Using ms As New MemoryStream(data)
                Dim version = XDocument.Load(ms).Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "product-version")
                If version IsNot Nothing Then
                    RevitVersion = version.Value.Trim()
                End If
            End Using
        End If
    End Sub

    ReadOnly Property RevitVersion As String = ""
End Class

''' <summary>
''' 族文件的预览图: "RevitPreview4.0" 流中, 一段文件头之后的 PNG 图片。
''' </summary>
Public Class ThumbnailImage
    Inherits StorageStreamBase

    Private ReadOnly _data As Byte()

    Sub New(fileName As String, storage As StorageInfo)
        MyBase.New(fileName, storage)
        _data = Global.OnlineFamilyLibrary.Storage.ReadStream(storage, "RevitPreview4.0")
    End Sub

    ''' <summary>
    ''' 预览图; 族文件没有预览图时为 Nothing
    ''' </summary>
    Public Function GetPreviewAsImage() As Image
        If _data Is Nothing Then
            Return Nothing
        End If
        Dim signature As Byte() = {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA}
        For i As Integer = 0 To _data.Length - signature.Length
            Dim found As Boolean = True
            For k As Integer = 0 To signature.Length - 1
                If _data(i + k) <> signature(k) Then
                    found = False
                    Exit For
                End If
            Next
            If found Then
                Using ms As New MemoryStream(_data, i, _data.Length - i)
                    Return New Bitmap(Image.FromStream(ms))
                End Using
            End If
        Next
        Return Nothing
    End Function
End Class
