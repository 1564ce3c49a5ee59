Imports CyvoTo

''' <summary>
''' What the program keeps in memory once read: the dictionary cards (卡库), the readings of each
''' character (ReadHY) and the cards now being filled (NowHY), and the glyph data decoded from the Fonts
''' folders, keyed by character (or image path for 手写库, folder path for 解析库) with the time of last use.
''' </summary>
Public Module 缓存
    Public 卡库 As New List(Of 卡)
    Public ReadHY As New CardLI
    Public NowHY As New CardLI
    Public 部首库 As New List(Of 部)
    Public 笔画库 As New List(Of 笔)
    Public 笔势库 As New List(Of 势)
    Public 散点库 As New List(Of 散)
    Public 解析库 As New List(Of 解)
    Public 手写库 As New List(Of 手)
End Module
