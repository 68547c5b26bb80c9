' The rebar tool's records (RebarEngine.CxTool) that 009's tool document (CxToolDocument) and its windows read and set,
' written from those callers: the member the tool is set on (CxToolElement), the views of a member (CxViewArray) and the
' view being worked on (UICutView), with the kind of change told when the views change (EChangedType), and what a view
' holds once its outline is worked out.
Imports CadLib
Imports CXSolidClass

Namespace CxTool

    ''' <summary>How the views of the tool changed (CxToolDocument.CutViewChanged).</summary>
    Public Enum EChangedType
        ''' <summary>Another view was made the active one.</summary>
        None = 0
        ''' <summary>No view is active any more.</summary>
        Null = 1
        ''' <summary>A view or a range line was added.</summary>
        Add = 2
    End Enum

    Partial Public Class CxView
        ''' <summary>The view's outline: the member's lines cut by (or seen in) the view.</summary>
        Public ListLineObjpm As New List(Of GraphicsBlock)
        ''' <summary>Why the view's outline could not be worked out; empty when it could.</summary>
        Public InitViewErrorInfo As String = ""

        ''' <summary>Whether the view's outline could not be worked out (InitViewErrorInfo tells why).</summary>
        Public ReadOnly Property IsErrorView As Boolean
            Get
                Return Not String.IsNullOrEmpty(InitViewErrorInfo)
            End Get
        End Property
    End Class

    Partial Public Class PlaneView
        ''' <summary>The member's box, which the plan is seen in.</summary>
        Public Box As CxBoundingBox
    End Class

    ''' <summary>The member that the tool's views are cut from, with its plan outline and box.</summary>
    Partial Public Class CxToolElement
        Public ReadOnly Property CBase As Calculate.CalBase
        ''' <summary>The lines of the member's upper face.</summary>
        Public lineObjfs As New List(Of UnionBlock)
        ''' <summary>The member's box in 3D.</summary>
        Public Box As CxBoundingBox
        ''' <summary>The bounding outline of the upper face's lines.</summary>
        Public MbrObjGrapghy As GraphicsBlock
        ''' <summary>What went wrong while the member was set up; Nothing when nothing did.</summary>
        Public ErrorMsg As String
        ''' <summary>The text height of the views' labels.</summary>
        Public ProfileTextSize As Integer

        Public Sub New(ByVal pBase As Calculate.CalBase)
            _CBase = pBase
        End Sub
    End Class

    ''' <summary>The views of one member (Pid, the member's id).</summary>
    Partial Public Class CxViewArray
        Inherits List(Of CxView)

        Public ReadOnly Property Pid As Integer

        Public Sub New(ByVal pid As Integer)
            _Pid = pid
        End Sub

        ''' <summary>
        ''' The name itself when no view has it; else the name's stem (the name without its trailing digits) with the
        ''' first number from 1 up that no view has ("剖面1" taken gives "剖面2").
        ''' </summary>
        Public Function GetNextViewName(ByVal viewName As String) As String
            If Not HasName(viewName) Then Return viewName
            Dim stem As String = viewName.TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c)
            Dim n As Integer = 1
            Do While HasName(stem & n)
                n += 1
            Loop
            Return stem & n
        End Function

        ''' <summary>The assisting views, in their order.</summary>
        Public Function GetAssistViews() As List(Of AssistView)
            Return Me.OfType(Of AssistView)().ToList()
        End Function

        Private Function HasName(ByVal viewName As String) As Boolean
            Return Me.Any(Function(v) v.Name = viewName)
        End Function
    End Class

    ''' <summary>The view that the tool works on (CxToolDocument.ActivityView).</summary>
    Partial Public Class UICutView
        Public ReadOnly Property View As CxView

        Public Sub New(ByVal pView As CxView)
            _View = pView
        End Sub

        Public ReadOnly Property ViewName As String
            Get
                Return View.Name
            End Get
        End Property

        Public ReadOnly Property Id As Integer
            Get
                Return View.Id
            End Get
        End Property
    End Class
End Namespace
