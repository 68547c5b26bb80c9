' Queues model changes so Revit runs them later on its own thread through one shared external
' event. Init must run first, creating the single handler and event. SendCommand stores the work
' and its arguments on that handler and raises the event. Revit then calls Execute, which runs the
' stored work and records any exception text for LastError.
Imports Autodesk.Revit.UI

Public Class RevitCommandManager
    Implements IExternalEventHandler
    Public Delegate Sub DoFunc(ByVal app As UIApplication, ByVal args() As Object)
    Private Shared m_RevitHandler As RevitCommandManager
    Private Shared m_RevitExEvent As ExternalEvent

    ''' <summary>
    ''' Repeated calls do nothing, so the handler and the event are created only once.
    ''' </summary>
    Public Shared Sub Init()
        If m_RevitHandler Is Nothing Then
            m_RevitHandler = New RevitCommandManager
            m_RevitExEvent = ExternalEvent.Create(m_RevitHandler)
        End If
    End Sub

    '在Revit中只能同步执行，不能异步执行，上一步没执行完，主线程已挂起
    '获取异步执行的内容和参数
    Private mIModelUpdata As IModelUpdata
    Private mTag() As Object
    Private _LastError As String
    Public Shared ReadOnly Property LastError() As String
        Get
            Return m_RevitHandler._LastError
        End Get
    End Property

    Public Sub Execute(app As Autodesk.Revit.UI.UIApplication) Implements Autodesk.Revit.UI.IExternalEventHandler.Execute
        ' Cleared on each run, so LastError describes only the latest execution.
        _LastError = Nothing
        If mIModelUpdata Is Nothing Then Exit Sub
        If TypeOf mIModelUpdata Is IModelUpdata Then
            Try
                mIModelUpdata.ChangeModel(app, mTag)
            Catch ex As Exception
                _LastError = ex.Message & ex.StackTrace
            End Try
        End If
    End Sub

    Public Shared Sub SendCommand(ByVal pIModelUpdata As IModelUpdata, ByVal ParamArray tag() As Object)
        ' There is only one pending slot, so a second send before Revit runs Execute replaces the
        ' first.
        m_RevitHandler.mIModelUpdata = pIModelUpdata
        m_RevitHandler.mTag = tag
        m_RevitExEvent.Raise()
    End Sub

    Public Shared Sub SendCommand(ByVal pDoFunc As DoFunc, ByVal ParamArray tag() As Object)
        m_RevitHandler.mIModelUpdata = New DoFuncClass(pDoFunc)
        m_RevitHandler.mTag = tag
        m_RevitExEvent.Raise()
    End Sub

    ''' <summary>
    ''' Wraps a delegate so it can be stored and run like any IModelUpdata.
    ''' </summary>
    Private Class DoFuncClass
        Implements IModelUpdata
        Private mDoFunc As DoFunc
        Public Sub New(ByVal pdo As DoFunc)
            mDoFunc = pdo
        End Sub

        Public Sub ChangeModel(app As UIApplication, ParamArray args() As Object) Implements IModelUpdata.ChangeModel
            mDoFunc(app, args)
        End Sub
    End Class

    Public Function GetName() As String Implements Autodesk.Revit.UI.IExternalEventHandler.GetName
        Return "Dialog Event"
    End Function
End Class
