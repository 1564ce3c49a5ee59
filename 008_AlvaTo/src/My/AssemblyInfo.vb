Imports System.Windows

' Lets WPF find the default styles of IBtn, Mimage and CustomControl1 in Themes/Generic.xaml.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
