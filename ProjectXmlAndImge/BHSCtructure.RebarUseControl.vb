' ProjectXmlAndImge.BHSCtructure: one setting of a rebar settings table (保护层/弯钩 …) as the settings pages of
' 026 RebarUseControl (BHCSettingForm, HookSettingForm) read it from a configuration file and the project database;
' written from those pages.

''' <summary>
''' 设置项: a setting's key (name), the group it is shown under (caption) and its shown name (NewName); its value in
''' the project (Value), the configuration's default (DefaultValue) and whether the two differ (IsUpdate). A setting
''' chosen from a list has typeValue "list" and its choices, comma-separated, in ListValue.
''' </summary>
Public Class BHSCtructure
    Public name As String = ""
    Public caption As String = ""
    Public NewName As String = ""
    Public Value As String = ""
    Public DefaultValue As String = ""
    Public IsUpdate As Boolean = False
    Public typeValue As String = ""
    Public ListValue As String = ""
End Class
