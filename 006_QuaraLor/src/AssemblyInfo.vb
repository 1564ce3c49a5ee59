Imports System.Windows.Markup

' The main program's forms may name QuaraLor's controls by this XML namespace.
<Assembly: XmlnsDefinition("http://QuaraLor.cn/winfx/2024/xaml/presentation", "QuaraLor")>
