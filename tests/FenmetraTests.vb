Imports Xunit

Public Class FenmetraTests
    <Fact>
    Public Sub IconCodeBecomesItsCharacter()
        Assert.Equal(ChrW(&HF30F), FenmetraControls.Main.图标输入("F30F"))
        Assert.Equal(ChrW(&HF13F), FenmetraControls.Main.图标输入("f13f"))
        Assert.Equal(Char.ConvertFromUtf32(&H1F600), FenmetraControls.Main.图标输入("1F600"))
    End Sub

    <Fact>
    Public Sub TextThatIsNoCodePassesUnchanged()
        ' A glyph already turned, an icon name, a short word, an empty value and a surrogate half are no codes.
        Assert.Equal(ChrW(&HF30F), FenmetraControls.Main.图标输入(ChrW(&HF30F)))
        Assert.Equal("文件夹", FenmetraControls.Main.图标输入("文件夹"))
        Assert.Equal("Add", FenmetraControls.Main.图标输入("Add"))
        Assert.Equal("", FenmetraControls.Main.图标输入(""))
        Assert.Equal("D800", FenmetraControls.Main.图标输入("D800"))
    End Sub
End Class
