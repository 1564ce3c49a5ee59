Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  一个强类型的资源类，用于查找本地化的字符串等。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  返回此类使用的缓存的 ResourceManager 实例。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Template.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  使用此强类型资源类，为所有资源查找
        '''  重写当前线程的 CurrentUICulture 属性。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property _2019080800() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2019080800", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A_A3MT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_A3MT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A_A4FS() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_A4FS", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A_A4HK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_A4HK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A_A4MM() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_A4MM", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A_A4XR() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A_A4XR", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A3_12X17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A3_12X17", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A3_4_20X15() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A3_4_20X15", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property A4_1_4X4X5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("A4_1_4X4X5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BaBian10X11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BaBian10X11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Bajiao84() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Bajiao84", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Baxing() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Baxing", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDanKongMore() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDanKongMore", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDanKongOne() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDanKongOne", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDanShiMore() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDanShiMore", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDanShiOne() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDanShiOne", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDuoKongBai() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDuoKongBai", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDuoShi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDuoShi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BhDuoShiBai() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BhDuoShiBai", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BIhuaDrag() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BIhuaDrag", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BP7JUE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BP7JUE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property BushouDrag() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("BushouDrag", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Chan8X8() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chan8X8", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Danzimu() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Danzimu", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property danzimu_sl_ys() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("danzimu_sl_ys", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property danzimu_zx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("danzimu_zx", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property dingzhi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("dingzhi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property DL5JUE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DL5JUE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Dun5X10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dun5X10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Dunbi5X11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dunbi5X11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Elogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Elogo", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property EZT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("EZT", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property F10X10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F10X10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property F10X19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F10X19", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property F14X6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("F14X6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Fang10X6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fang10X6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Fang8X12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fang8X12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Fang8X14() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fang8X14", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Fxian7X10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Fxian7X10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property HanziPinyinKong() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HanziPinyinKong", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property HanziXiePinyin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HanziXiePinyin", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property HuaBan6X7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HuaBan6X7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property jiaobiao() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("jiaobiao", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Jueju() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Jueju", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Jueju7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Jueju7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Jueju7B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Jueju7B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property JueMi5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("JueMi5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Kong2_10X11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kong2_10X11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Kong2_8X14() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Kong2_8X14", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property LiuB7X6() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LiuB7X6", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Load() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Load", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Lv5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lv5", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Lv7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lv7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property M19080400() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M19080400", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property M19080401() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M19080401", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property M19080402() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M19080402", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property M19080403() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("M19080403", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MeiLan() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MeiLan", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property mokuai() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("mokuai", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property More() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("More", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property MoreRennovex() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("MoreRennovex", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Nan12_10X10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Nan12_10X10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Nobody() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Nobody", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PiLun11X11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PiLun11X11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property pinyin() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pinyin", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property pinyin_sl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pinyin_sl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Pinyin1B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pinyin1B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PinYin1H() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PinYin1H", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PinYin1HK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PinYin1HK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Pinyin1K() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pinyin1K", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PINYIN2B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PINYIN2B", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PinYin2H() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PinYin2H", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PinYin2K() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PinYin2K", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PinyinDanzimuShou() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PinyinDanzimuShou", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property PinyinXieHanzi() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PinyinXieHanzi", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property pinyinxiehanziKong() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("pinyinxiehanziKong", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property S7JUE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("S7JUE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Shan10X7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shan10X7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ShanLv7() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShanLv7", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Shuang_5X12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shuang_5X12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Shuang0_4X12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Shuang0_4X12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ShuangLian3X14x2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ShuangLian3X14x2", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property TuoY13X10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TuoY13X10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property TXZYK() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("TXZYK", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Wen3X10() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Wen3X10", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property xinjiaobiao() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("xinjiaobiao", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Y5JUE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Y5JUE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Y60X11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Y60X11", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property YJMRX() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("YJMRX", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property YP7JUE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("YP7JUE", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Zajiao9X12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Zajiao9X12", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property ZGJ9X9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ZGJ9X9", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Zhuanwen() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Zhuanwen", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property Zimu_sl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Zimu_sl", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
        
        '''<summary>
        '''  查找 System.Drawing.Bitmap 类型的本地化资源。
        '''</summary>
        Friend ReadOnly Property zimu_zx() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("zimu_zx", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
