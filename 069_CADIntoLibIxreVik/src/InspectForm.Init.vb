' Sets up the inspection form: Init stores the items to check and their kind, and IsExistErr scans
' those items for any recorded issue.
Imports FuncIxreVik

Partial Public Class InspectForm
    Inherits System.Windows.Forms.Form
    Implements BaseFormInterFace
    Implements IModelChangeUpdata

    Public ReadOnly Property ClassName() As String Implements BaseFormInterFace.ClassName
        Get
            Return "构件核查"
        End Get
    End Property

    ''' <summary>
    ''' IsExistErr reads the list stored here, so Init should run before it.
    ''' </summary>
    Public Sub Init(ByVal inspectList As List(Of InspectClass), kind As String)
        Me.inspectList = inspectList
        Me.Kind = kind
        Types = True
    End Sub

    Public Function IsExistErr() As Boolean
        For Each inspect As InspectClass In inspectList
            For Each err As IssueEnum In inspect.ErrList
                ' Returns at the first issue that is not Succes; an empty list, or items with
                ' empty ErrLists, yield False.
                If err <> IssueEnum.Succes Then Return True
            Next
        Next
        Return False
    End Function
End Class
