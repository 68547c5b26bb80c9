' A form hosting a WPF result view through ElementHost, with one shared instance that is shown and
' refreshed from a document. When the single-calc command flag is set and something is selected,
' UpdateCalcResultData creates and shows the form at (600,750) if none exists or the last one was
' disposed. Whenever a live form exists, it passes the document to the shared UpdateCalcResult.
' Each new form replaces that updater with one bound to its own WPF view.
Imports BIMBaseCS.Core
Imports BIMBaseCS.Core.Utilities
Imports System.Windows.Forms.Integration
Imports System.Windows

Public Class SingleCalcResult

    Public wpf As WPFSingleCalcResult
    Public Shared UpdateCalc As UpdateCalcResult
    Public Sub New()
        wpf = New WPFSingleCalcResult
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ElementHost1.Child = wpf
        ' 在 InitializeComponent() 调用之后添加任何初始化。

        UpdateCalc = New UpdateCalcResult(wpf)
    End Sub

    ''' <summary>
    ''' 监听命令退出事件后，结果设置为不可见，所以再次单击按钮，窗口不显示
    ''' from不为null
    ''' </summary>
    Public Shared from As SingleCalcResult
    Public Shared Sub UpdateCalcResultData(doc As BPDocument)
        Try
            If PubModule.isClickSingleCalcCmd = True Then
                '单体计算
                If doc.selection.count > 0 Then
                    If from Is Nothing Then
                        from = New SingleCalcResult
                        from.Location = New System.Drawing.Point(600, 750)
                        from.Show()
                    Else
                        ' This reopens the form after the user has closed it, because a closed
                        ' form stays referenced but disposed.
                        If from IsNot Nothing AndAlso from.IsDisposed = True Then
                            from = New SingleCalcResult
                            from.Location = New System.Drawing.Point(600, 750)
                            from.Show()
                        End If

                    End If
                End If

            End If
            ' This runs even when the flag is off, so an already open form keeps updating.
            If from IsNot Nothing AndAlso from.IsDisposed = False Then
                UpdateCalc.Execute(doc)
            End If

        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
        End Try
    End Sub

End Class
