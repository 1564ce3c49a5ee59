Partial Public Class RowCp2
    ' The styles (Sty) and the pinyin grid the row is drawn with, as the names the code takes with NameOf.
    Private Const TiaoZiCiZiZi = "TiaoZiCiZiZi", TiaoZiCiYinZi = "TiaoZiCiYinZi", YinShun_Zi = "YinShun_Zi"
    Private Const Yin_Shun = "Yin_Shun", Yin_Shun_2 = "Yin_Shun_2", Yin_Shun_3 = "Yin_Shun_3", DL_两线三_Ge = "DL_两线三_Ge"
End Class
