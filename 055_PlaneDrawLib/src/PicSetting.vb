' PicSetting is a Revit external event handler that applies name settings to a set of views. The
' caller fills allProject, getInfo and doc before raising the event. Execute then takes the first
' entry of getInfo and finds the allProject list stored under the same key. It calls
' MethodPublicClass.SetElement on each listed view inside one transaction. newPicNameClass is a
' plain record of style name, line colour and type, and fill colour and pattern, with display
' attributes for a property grid.
Imports System.ComponentModel
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB

Public Class PicSetting
    Implements IExternalEventHandler
    ''' <summary>
    ''' Must be assigned before the event runs, because the transaction and every element lookup use
    ''' it.
    ''' </summary>
    Public doc As Document
    Function GetName() As String Implements IExternalEventHandler.GetName
        Return "name"
    End Function
    ''' <summary>
    ''' If no allProject key equals getInfo's first key, nameClass stays an empty list and
    ''' SetElement still runs for every view.
    ''' </summary>
    Public Sub Execute(app As UIApplication) Implements IExternalEventHandler.Execute
        Dim nameClass As New List(Of PlotSettingFrm.PicNameClass)
        For Each kv In allProject.Keys
            If kv = getInfo.Keys(0) Then
                nameClass = allProject(kv)
            End If
        Next

        ' SetElement changes the document, so all its calls share one open transaction, which is
        ' committed once after the loop.
        Dim docTrans As New Transaction(doc, "setElement")
        docTrans.Start()

        For Each ele In getInfo.Values(0)
            ' CType requires that each id resolves to a View element.
            Dim view = CType(doc.GetElement(ele), Autodesk.Revit.DB.View)
            MethodPublicClass.SetElement(view, nameClass)
        Next

        docTrans.Commit()
    End Sub

    Public allProject As New Dictionary(Of String, List(Of PlotSettingFrm.PicNameClass))
    ''' <summary>
    ''' Not initialised here, so the caller must assign it before Execute runs.
    ''' </summary>
    Public getInfo As Dictionary(Of String, List(Of Autodesk.Revit.DB.ElementId))

End Class

Public Class newPicNameClass
    Private _StyleName As String = ""
    ''' <summary>
    ''' ReadOnly(True) makes this property non-editable in a PropertyGrid, and DisplayName sets its
    ''' shown label.
    ''' </summary>
    <[ReadOnly](True), DisplayName("类型名称")>
    Public Property StyleName() As String
        Get
            Return _StyleName
        End Get
        Set(ByVal Value As String)
            _StyleName = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for the Color structure gives its default value, Color.Empty.
    ''' </summary>
    Private _LineColor As System.Drawing.Color = Nothing
    <DisplayName("线颜色")>
    Public Property LineColor() As System.Drawing.Color
        Get
            Return _LineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _LineColor = Value
        End Set
    End Property

    Private _LineStyle As String = ""
    <DisplayName("线型")>
    Public Property LineStyle() As String
        Get
            Return _LineStyle
        End Get
        Set(ByVal Value As String)
            _LineStyle = Value
        End Set
    End Property

    Private _FillColor As System.Drawing.Color = Nothing
    <DisplayName("填充颜色")>
    Public Property FillColor() As System.Drawing.Color
        Get
            Return _FillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            _FillColor = Value
        End Set
    End Property

    Private _FillPic As String = ""
    <DisplayName("填充图案")>
    Public Property FillPic() As String
        Get
            Return _FillPic
        End Get
        Set(ByVal Value As String)
            _FillPic = Value
        End Set
    End Property

    Private _StylePic As String = ""
    <DisplayName("类型名称")>
    Public Property StylePic() As String
        Get
            Return _StylePic
        End Get
        Set(ByVal Value As String)
            _StylePic = Value
        End Set
    End Property


End Class
