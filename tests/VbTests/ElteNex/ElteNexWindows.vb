''' <summary>Answers the windows that 061's commands open, as the user does.</summary>
Public NotInheritable Class ElteNexWindows
    ''' <summary>The project set-up asks a fixed address named in the code for the newest version, once a session; no
    ''' test calls it, so the tests run as a session where that has happened.</summary>
    Public Shared Sub NoUpdateCheck()
        GetType(AZCommInit.CommInit).GetField("mIsUpdateInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, False)
    End Sub

    ''' <summary>Answers the next visible form of type T (reply runs on the UI thread).</summary>
    Public Shared Function Answer(Of T As Form)(reply As Action(Of T)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim dlg As T = OpenFormsNow().OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                If dlg Is Nothing Then Return
                timer.Stop()
                reply(dlg)
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>An installation configuration with one discipline (给排水) and its pipe class (管道).</summary>
    Public Shared Function Config() As XElement
        Return <AZConfig ProjectType="产品">
                   <Root>
                       <Params Name="管道" GUID="0b1f7a52-5d0b-4c4e-8c1a-7d6f3e2a9b11" NewGuid="6a3c1c55-8d0e-4a53-9d55-2b8f0b3a7c02" Id="1" IsType="1" Speciality="给排水">
                           <Param Name="材质" Value="钢"/>
                           <Param Name="构件类型" Value=""/>
                           <Param Name="分类" Value=""/>
                       </Params>
                   </Root>
                   <Specialtys>
                       <Specialty Name="给排水" OrderId="1"><Cpt Name="管道" RuleId="1"/></Specialty>
                   </Specialtys>
                   <ClassificationKeyConvert/>
               </AZConfig>
    End Function

    ''' <summary>The host's main window, which the commands' modeless windows are shown owned by.</summary>
    Public Shared Function HostWindow() As Form
        Dim host As New Form With {.Text = "Revit", .ShowInTaskbar = False}
        host.Show()
        Return host
    End Function

    ''' <summary>A property of a row that the window lists (its class is the part's own, not public).</summary>
    Public Shared Function Prop(row As Object, name As String) As Object
        Return row.GetType().GetProperty(name).GetValue(row)
    End Function
End Class
