Imports System
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows

' 一般情報は以下の属性セットにより制御されます。
' アセンブリに関連付けられている情報を変更するには、
' これらの属性値を変更します

<Assembly: AssemblyDescription("")> 
<Assembly: AssemblyCopyright("Copyright ©  2011")> 
<Assembly: AssemblyProduct("")> 

' アセンブリ内の各ファイルを一意に識別するための GUID
<Assembly: Guid("a5d7de3f-cd54-4125-b78b-26c48d8b6cc3")> 

' テーマ固有のリソース ディクショナリの場所は次の目的で使用されます。
' (1)ページでリソースが見つからない場合
' (2)アプリケーションまたはほかのいずれかのアセンブリ内のリソースが見つからない場合
<Assembly: ThemeInfo(
    ResourceDictionaryLocation.None, 
    ResourceDictionaryLocation.SourceAssembly )> 
