Imports System.Reflection
Imports System.Runtime.InteropServices

' 有关程序集的常规信息由以下
' 控制。更改这些特性值可修改
' 与程序集关联的信息。
<Assembly: AssemblyTitle("RaldaZa.AzCommon3D")> 
<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCompany("")> 
<Assembly: AssemblyProduct("RaldaZa.AzCommon3D")> 
<Assembly: AssemblyCopyright("Copyright ©  2019")> 
<Assembly: AssemblyTrademark("")> 

'将 ComVisible 设置为 false 将使此程序集中的类型
'对 COM 组件不可见。 如果需要从 COM 访问此程序集中的类型，
'请将此类型的 ComVisible 特性设置为 true。
<Assembly: ComVisible(False)> 

' 如果此项目向 COM 公开，则下列 GUID 用于类型库的 ID
<Assembly: Guid("9bc76b9b-5648-4f6b-ac30-8257885a4efd")> 

' 程序集的版本信息由下列四个值组成: 
'
'      主版本
'      次版本 
'      生成号
'      修订号
'
<Assembly: AssemblyVersion("1.0.0.0")> 
<Assembly: AssemblyFileVersion("1.0.0.0")> 
