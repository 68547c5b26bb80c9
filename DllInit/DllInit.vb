' DllInit: written from its caller (absent from the first commit). 038's RibbonAddClass.OnStartup creates it
' first thing with the add-in's "Dev" folder: "有主进程初始化加载的dll放到Dev文件夹里面" (the dlls that the main
' process loads at start-up are put in the Dev folder). Such a dll is found by name only when the runtime asks
' for it, so from then on an assembly that the runtime cannot find elsewhere is loaded from that folder.
Imports System.Reflection

Public Class DllInit
    Private ReadOnly folder As String

    Public Sub New(ByVal path As String)
        folder = path
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveFromFolder
    End Sub

    ' Gives back the assembly <name>.dll of the folder, or Nothing (the runtime then reports it missing).
    Private Function ResolveFromFolder(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
        Dim name As String = New AssemblyName(args.Name).Name
        Dim file As String = System.IO.Path.Combine(folder, name & ".dll")
        If Not System.IO.File.Exists(file) Then Return Nothing
        Return Assembly.LoadFrom(file)
    End Function
End Class
