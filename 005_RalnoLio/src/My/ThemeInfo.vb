Imports System.Windows

' The default looks of Cbox, FixedBox, Mtips, pathCh and Dwen are in this assembly's Themes/Generic.xaml.
<Assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)>
