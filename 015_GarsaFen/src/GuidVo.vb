' Holds one step of the on-screen guide that GuidWin walks through. It carries the automation
' element whose screen rectangle stays uncovered, the hint text, and two tag strings that GuidWin
' reads for the step's label and behaviour.
Imports System.Windows.Automation

Public Class GuidVo
    Private uc As AutomationElement
    Public Property Uc1 As AutomationElement
        Get
            Return uc
        End Get
        Set(value As AutomationElement)
            uc = value
        End Set
    End Property

    Private content As String
    Public Property Content1 As String
        Get
            Return content
        End Get
        Set(value As String)
            content = value
        End Set
    End Property

    Private gj As String
    ''' <summary>
    ''' GuidWin compares this with "view", "ztl", "statusbar" and its strs array to choose where the
    ''' hint goes and what a click does.
    ''' </summary>
    Public Property Gj1 As String
        Get
            Return gj
        End Get
        Set(value As String)
            gj = value
        End Set
    End Property

    Private jd As String
    Public Property Jd1 As String
        Get
            Return jd
        End Get
        Set(value As String)
            jd = value
        End Set
    End Property

End Class
