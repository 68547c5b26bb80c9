' Holds the state of the ChaKanReportForm window, plus its constructor and disposal. Shared fields
' carry display options and collections that belong to the class rather than to any one window.
' Instance fields carry load flags, many result collections and lookup dictionaries. All fields
' get their starting values from initializers, which run before the constructor body calls
' InitializeComponent. Dispose releases the designer's component container and then always passes
' control to the base form.
Imports ReportCommonLib

Partial Public Class ChaKanReportForm
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的

    Private m_dicNotShowResultClassname As Dictionary(Of String, String) = New Dictionary(Of String, String)()
    Private m_dicNotShowResultType As Dictionary(Of String, String) = New Dictionary(Of String, String)()

    ''' <summary>
    ''' These Shared fields exist once per process, so a value set through one window remains for
    ''' every later window and for any other code that reads them.
    ''' </summary>
    Public Shared isShow As Boolean = True
    Public Shared floorCol As Collection = New Microsoft.VisualBasic.Collection
    Public Shared gjNameCol As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Public Shared s_colCategory As Collection = New Collection
    Public Shared s_colUnit As Collection = New Collection
    Public Shared s_isUnitTransform As Boolean = True
    Public Shared s_isShowCharacter As Boolean = True
    Public Shared s_isShowNegative As Boolean = False
    Public Shared s_isShowZero As Boolean = False
    Public Shared s_isUnionGirderFormula As Boolean = False
    Public Shared s_isTopmost As Boolean = False
    Public Shared s_isAfterArrangement As Boolean = True

    ''' <summary>
    ''' All of these instance flags start False, so a newly built window begins with every one of
    ''' them cleared.
    ''' </summary>
    Private FbQdIsLoad As Boolean = False
    Private FbQdDeIsload As Boolean = False
    Private fbDeJJIsload As Boolean = False
    Private CsQdIsload As Boolean = False
    Private CsQdDeIsload As Boolean = False
    Private CsDeJJIsload As Boolean = False
    Private DORLETOR_FBQDIsLoad As Boolean = False
    Private DORLETOR_FBQdDeIsLoad As Boolean = False
    Private DORLETOR_CSQDIsload As Boolean = False
    Private DORLETOR_CSQdDeIsload As Boolean = False
    Private DORLETOR_FBDeIsload As Boolean = False
    Private DORLETOR_CSDeIsload As Boolean = False
    Private SWLGCL_FBQDIsLoad As Boolean = False
    Private zs_load As Boolean = False
    Private Mcd_load As Boolean = False

    ''' <summary>
    ''' The bound 5 gives six elements, indexed 0 through 5, and each starts at zero.
    ''' </summary>
    Private itemIdx(5) As Integer

    ''' <summary>
    ''' Each window gets its own empty Microsoft.VisualBasic.Collection objects. These collections
    ''' are 1-based, and their string keys are compared without regard to case.
    ''' </summary>
    Public qdkResultCol As New Microsoft.VisualBasic.Collection
    Public DekResultCol As New Microsoft.VisualBasic.Collection
    Public CsqdResultcol As New Microsoft.VisualBasic.Collection
    Public CsdeResultCol As New Microsoft.VisualBasic.Collection
    Public sgqdkResultCol As New Microsoft.VisualBasic.Collection
    Public sgDekResultCol As New Microsoft.VisualBasic.Collection
    Public sgCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public sgCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public unionqdkResultCol As New Microsoft.VisualBasic.Collection
    Public unionDekResultCol As New Microsoft.VisualBasic.Collection
    Public unionCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public unionCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public autoQdkResultCol As New Microsoft.VisualBasic.Collection
    Public autoDekResultCol As New Microsoft.VisualBasic.Collection
    Public autoCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public autoCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public autoSgqdkResultCol As New Microsoft.VisualBasic.Collection
    Public autoSgDekResultCol As New Microsoft.VisualBasic.Collection
    Public autoSgCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public autoSgCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public autoUnionqdkResultCol As New Microsoft.VisualBasic.Collection
    Public autoUnionDekResultCol As New Microsoft.VisualBasic.Collection
    Public autoUnionCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public autoUnionCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public zdyUnionqdkResultCol As New Microsoft.VisualBasic.Collection
    Public zdyUnionDekResultCol As New Microsoft.VisualBasic.Collection
    Public zdyUnionCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public zdyUnionCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public swlResultCol As New Microsoft.VisualBasic.Collection

    Public zdyQDUnionqdkResultCol As New Microsoft.VisualBasic.Collection
    Public zdyQDUnionDekResultCol As New Microsoft.VisualBasic.Collection
    Public zdyQDUnionCsqdResultcol As New Microsoft.VisualBasic.Collection
    Public zdyQDUnionCsdeResultCol As New Microsoft.VisualBasic.Collection
    Public swlQDResultCol As New Microsoft.VisualBasic.Collection

    Private colQDDEDJ As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' The three rule flags start True, and m_firstLoad starts True for each new window.
    ''' </summary>
    Private m_isQDMxRule As Boolean = True
    Private m_isQDHzRule As Boolean = True
    Private m_isQDUserdefinedRule As Boolean = True
    Private m_firstLoad As Boolean = True

    ''' <summary>
    ''' Each string key maps to an ArrayList. Calling Add with a key that already exists throws, and
    ''' so does reading a missing key through the indexer.
    ''' </summary>
    Private m_dicFbfxmxDataResultKeyIsFBNameAndXmbh As Dictionary(Of String, ArrayList) = New Dictionary(Of String, ArrayList)
    Private m_dicCsmxDataResultKeyIsFBNameAndXmbh As Dictionary(Of String, ArrayList) = New Dictionary(Of String, ArrayList)

    ''' <summary>
    ''' The default text is set per window, so changing it affects only this instance.
    ''' </summary>
    Private m_unionFloor As String = "首层合计"
    Private m_isRuleFrmShow As Boolean = False
    Private m_isCheckFrmShow As Boolean = False

    ''' <summary>
    ''' The field initializers above have already run by the time InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if components.Dispose
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed container
            ' is left alone. components is Nothing when the designer created nothing that needs
            ' releasing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose releases the form's own window handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
