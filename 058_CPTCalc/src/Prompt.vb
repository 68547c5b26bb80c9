' Shows the Revit task dialogs that report an element's state (uncategorized, unsolved, grouped,
' out of range, and so on). Every dialog uses the shared prompt title and turns off
' TitleAutoPrefix, so Revit does not prepend its own prefix to that title. A few prompts act when
' the user answers Yes: they run a floor-conversion command, run a property command, or open a
' type-change form. Those actions read the command data and document held in PubModule, so both
' must be set before these methods are called.
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

Public Class Prompt
    ''' <summary>
    ''' 提示是否将窗体转换为楼层
    ''' </summary>
    ''' <returns>点击Yes返回True,否则返回False</returns>
    Public Function ShowUnDiviseFloorMessage() As Boolean
        ' Yes runs the form-to-floor command and then returns True; any other answer returns False
        ' without running anything.
        Dim dlg As TaskDialog
        Dim result As TaskDialogResult
        dlg = New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = "是否将窗体转换为楼层?"
        dlg.CommonButtons = TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No
        dlg.TitleAutoPrefix = False
        result = dlg.Show
        If result = TaskDialogResult.Yes Then
            Dim newFloorProj As New ComponentProper.NewFormProj

            ' The command runs with the stored command data, and Nothing is passed for its message
            ' and element-set arguments.
            newFloorProj.Execute(PubModule.m_commandData, Nothing, Nothing)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reads the category names from one XML settings file into a list. Any failure, such as a
    ''' missing file or a missing root node, is caught and yields whatever was collected before it,
    ''' which may be an empty list.
    ''' </summary>
    Private Function GetCategorys(ByVal path As String) As List(Of BuiltInCategory)
        Dim ls As New List(Of BuiltInCategory)
        Dim docs As New Xml.XmlDocument
        Dim root As Xml.XmlNode
        Try
            root = (New ProjectXmlAndImge.docConfigLib).loadXml(path).SelectSingleNode(ComponentProper.CategoryRootNode)
            For Each cn As Xml.XmlElement In root.ChildNodes
                ' Enum.Parse accepts a member name or a numeric string. A name that is not a
                ' member throws, which ends the loop through the Catch with a partial list.
                Dim type As BuiltInCategory = System.Enum.Parse(GetType(BuiltInCategory), cn.GetAttribute(ComponentProper.CategoryAttribute))
                ' A numeric string parses even when no member has that value. IsDefined keeps only
                ' the values that name a real category.
                If System.Enum.IsDefined(GetType(BuiltInCategory), type) Then
                    ls.Add(type)
                End If
            Next

        Catch ex As Exception

        End Try
        Return ls
    End Function

    Public Sub ShowUncategorizedMessage(elem As Element)
        ' GetDirectoryName returns the folder without a trailing separator, so the settings-file
        ' constant must start with one to resolve inside the assembly's folder.
        Dim settingpath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + ComponentProper.CategorySettingFile
        ' Both settings files are read again on every call; nothing is cached between calls.
        Dim ls As List(Of BuiltInCategory) = GetCategorys(settingpath)

        Dim furnpath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) + ComponentProper.FurnitureSettingFile
        Dim furnls As List(Of BuiltInCategory) = GetCategorys(furnpath)

        ' The prompt appears only if the element's category id matches a category in either file.
        ' The integer id is compared against the enum values in the lists.
        If ls.Contains(elem.Category.Id.IntegerValue) OrElse furnls.Contains(elem.Category.Id.IntegerValue) Then
            Dim dlg As TaskDialog
            Dim result As TaskDialogResult
            dlg = New TaskDialog(ComponentProper.PromptTitle)
            dlg.MainInstruction = ComponentProper.ElementPrefix + elem.Name.ToString + ComponentProper.UncategorizedSuffix
            dlg.CommonButtons = TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No
            dlg.TitleAutoPrefix = False
            result = dlg.Show
            If result = TaskDialogResult.Yes Then
                Dim ChangeElemTypeFrm As New ChangeElemTypeFrm
                ' The form gets the element's own type, looked up through its type id in the
                ' shared document.
                ChangeElemTypeFrm.init(PubModule.m_doc, elem, CType(PubModule.m_doc.GetElement(elem.GetTypeId()), ElementType))
                ' Show opens the form modelessly, so this Sub returns while the form stays open.
                ChangeElemTypeFrm.Show()


            End If
        End If

    End Sub
    ''' <summary>
    ''' 提示实体是不是组
    ''' </summary>
    Public Sub ShowTypeIsGroupMessage(elem As Element)
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = ComponentProper.ElementPrefix + elem.Name.ToString + ComponentProper.TypeIsGroupSuffix
        dlg.CommonButtons = TaskDialogCommonButtons.Yes
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub
    ''' <summary>
    ''' 提示实体是否被求解
    ''' </summary>
    Public Sub ShowUnSolvedMessage(elem As Element)
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.CommonButtons = TaskDialogCommonButtons.Close
        dlg.TitleAutoPrefix = False
        dlg.FooterText = ComponentProper.FooterText
        ' The footer text gives extra guidance under the message, and Close is the only button
        ' offered.
        dlg.MainInstruction = ComponentProper.ElementPrefix + elem.Name.ToString() + ComponentProper.UnSolvedSuffix
        dlg.Show()
    End Sub
    ''' <summary>
    ''' 图元属性是否需要设置
    ''' </summary>
    Public Sub ShowNoApplyMessage(elem As Element)
        Dim dlg As TaskDialog
        Dim result As TaskDialogResult

        dlg = New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = ComponentProper.ElementPrefix & elem.Name.ToString & ComponentProper.NoApplySuffix
        dlg.CommonButtons = TaskDialogCommonButtons.Yes Or TaskDialogCommonButtons.No
        dlg.TitleAutoPrefix = False
        result = dlg.Show
        If result = TaskDialogResult.Yes Then
            Dim newprop As New ComponentProper.NewProperty


            ' As in the floor prompt, the property command runs with the stored command data and
            ' with Nothing for its other two arguments.
            newprop.Execute(PubModule.m_commandData, Nothing, Nothing)
        End If


    End Sub

    Public Sub ShowNonSpecifiedMessage(elem As Element)
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.CommonButtons = TaskDialogCommonButtons.Close
        dlg.TitleAutoPrefix = False
        dlg.MainInstruction = ComponentProper.ElementPrefix + elem.Name.ToString() + ComponentProper.NonSpecifiedSuffix
        dlg.Show()
    End Sub
    ''' <summary>
    ''' 显示异常
    ''' </summary>
    ''' <param name="elem">异常图元</param>
    ''' <param name="msg">异常信息</param>
    Public Sub ShowExceptionMessage(elem As Element, ByVal msg As String)
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = ComponentProper.ExceptionInstruction

        ' The exception text goes into the collapsible expanded section, so the main instruction
        ' stays short until the user expands it.
        dlg.ExpandedContent = msg.ToString()
        dlg.FooterText = ComponentProper.FooterText
        dlg.CommonButtons = TaskDialogCommonButtons.Close
        dlg.MainIcon = TaskDialogIcon.TaskDialogIconWarning
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub

    Public Sub ShowFloorNumRepeat(msg As String)
        ' The dialog is built, configured and shown in a single object-initializer expression, and
        ' the button the user pressed is kept in result.
        Dim result As TaskDialogResult = New TaskDialog(ComponentProper.PromptTitle) With {
                    .MainInstruction = ComponentProper.FloorNumRepeatInstruction,
                    .CommonButtons = TaskDialogCommonButtons.Close,
                    .ExpandedContent = msg,
                    .TitleAutoPrefix = False
                }.Show()
        If result <> TaskDialogResult.Yes Then
        End If

    End Sub
    Public Sub ShowComponentDeletedMessage()
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        Dim info As String = ComponentProper.ComponentDeletedInstruction
        dlg.MainInstruction = info
        dlg.CommonButtons = TaskDialogCommonButtons.Ok
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub
    ''' <summary>
    ''' 显示超出设定范围的实体
    ''' </summary>
    Public Sub ShowOutofSettingMessage(elem As Element)
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = ComponentProper.ElementPrefix + elem.Name.ToString() + ComponentProper.OutofSettingSuffix
        dlg.CommonButtons = TaskDialogCommonButtons.Yes
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub
    ''' <summary>
    ''' 显示信息
    ''' </summary>
    Public Sub ShowFloorConnectionMessage()
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = ComponentProper.FloorConnectionInstruction
        dlg.CommonButtons = TaskDialogCommonButtons.Yes
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub

    ''' <summary>
    ''' The caller's flag is passed ByRef. When it is False, the lock tip window opens modally and
    ''' the state of its checkbox is written back into the flag. Once the user ticks the box, later
    ''' calls with that flag skip the window.
    ''' </summary>
    Public Sub ShowWithOutElementMessage(ByRef isCheck As Boolean)
        If isCheck = False Then
            Dim check As New WELSAVIOLockTipWPF
            check.ShowDialog()
            isCheck = check.cbIsShow.IsChecked
        End If

    End Sub

    Public Sub ShowUnselectedRoomMessage()
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)
        dlg.MainInstruction = ComponentProper.UnselectedRoomInstruction
        dlg.CommonButtons = TaskDialogCommonButtons.Yes
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub

    ''' <summary>
    ''' Generic message dialog: the caller's text becomes the main instruction, with a single Yes
    ''' button to dismiss it.
    ''' </summary>
    Public Sub ShowMessage(info As String)
        Dim dlg As New TaskDialog(ComponentProper.PromptTitle)

        dlg.MainInstruction = info
        dlg.CommonButtons = TaskDialogCommonButtons.Yes
        dlg.TitleAutoPrefix = False
        dlg.Show()
    End Sub
End Class
