' Builds the guide-line layers for the grid named by Name, drawn on a 0–1024 square with 512 as
' the centre. Each matched Case creates one or more DLineS.Dline objects and fills 数据 with
' SVG-style path commands. It then sets 粗细 and usually 虚线, and in some cases 填充 or 线色 from
' CyvoTo.颜色, before appending each object to the result. Layers are appended in the order they
' should stack, and any property a Case leaves unset keeps the Dline default. A Name that matches
' no Case returns an empty list rather than Nothing.
Imports DLineS.路径构造段
Imports GA.SvgPath
Imports RENLAVAN
Imports mPotrace
Imports Newtonsoft.Json
Imports System.Windows.Threading
Partial Public Class PathDige
    ''' <summary>
    ''' Every call creates new Dline instances, so a caller can change the returned objects without
    ''' affecting later calls.
    ''' </summary>
    Public Function DL() As List(Of DLineS.Dline)
        ' The list is created before the Select so the method returns an empty list, not Nothing,
        ' when no Case matches.
        Dim 结果 As New List(Of DLineS.Dline)
        ' Name must equal one of the labels below; several labels produce identical geometry and
        ' differ only in their label.
        Select Case Name
            ' This label and the next build the same single horizontal line at y=512, spanning the
            ' full width.
            Case "DL_HENGZHONGXIAN_GE"
                Dim DL1 = New DLineS.Dline With {.数据 = "M 0 512 L 1024 512", .粗细 = 0.5, .虚线 = "5 10 5 10"}
                结果.Add(DL1)
            Case "DL_横中_GE"
                Dim DL1 = New DLineS.Dline With {.数据 = "M 0 512 L 1024 512", .粗细 = 0.5, .虚线 = "5 10 5 10"}
                结果.Add(DL1)
            Case "DL_十字_GE"
                ' Builds a half-length cross: each arm runs from 256 to 768, so it is centred on
                ' 512 and stops a quarter of the way in from every edge.
                Dim DL1 = New DLineS.Dline With {.数据 = "M 512 256 L 512 768M 256 512 L768 512", .粗细 = 0.5, .虚线 = "5 10 5 10"}
                结果.Add(DL1)
            Case "DL_MISHIHHUIXU_GE"
                Dim DL1 = New DLineS.Dline With {.数据 = "M256,256L768,256L768,768L256,768Z", .粗细 = 0.5, .虚线 = "3 3"}
                结果.Add(DL1)
                ' Draws both diagonals and the full centre cross; the inner 256–768 square comes
                ' from the previous layer, which uses a different dash pattern.
                Dim DL2 = New DLineS.Dline With {.数据 = "M0,0L1024 1024M0,1024L1024,0M512,0L512,1024M0,512L1024,512", .粗细 = 0.5, .虚线 = ""}
                结果.Add(DL2)
            Case "DL_YuanX_Ge"
                ' Draws a near-full circle with radius 416 centred on (512,512). It starts at
                ' (96,512) and ends one unit away at (96,513), because an arc whose end equals its
                ' start draws nothing. Z then closes the one-unit gap. The centre is 96+416=512.
                Dim DL1 = New DLineS.Dline With {.数据 = "M 96,512 A 416,416 45 1 1 96,513 Z", .粗细 = 0.75, .虚线 = ""}
                结果.Add(DL1)
                ' Draws tick marks 10 long spaced every 83 units (10 drawn plus 73 moved),
                ' starting at 175 along each centre line. The diagonal runs use 7,7 ticks stepped
                ' by 59,59 from (273,273) and, in the mirrored direction, from (273,751).
                Dim DL2 = New DLineS.Dline With {.数据 = "M 175,512 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 m 73 0 l 10 0 M 512 175 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 l 0 10  m 0 73 M 273,273 l 7 7 m 52 52 l 7 7 m 52 52l 7 7 m 52 52l 7 7 m 52 52l 7 7 m 52 52l 7 7 m 52 52l 7 7 m 52 52l 7 7 m 52 52 l 7 7 M 273,751 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52 l 7 -7 m 52 -52", .粗细 = 0.5, .虚线 = ""}
                结果.Add(DL2)
            Case "DL_20062500_Ge"
                ' Each dot is a radius-16 arc from a point to a neighbour one unit away. The sweep
                ' flag is 1 for the centre dot and 0 for the top and bottom dots, which sets which
                ' side of the start point each circle falls on.
                Dim DL1 = New DLineS.Dline With {.数据 = "M 170 496 l 0 32 M 854 496 l 0 32 M 496 512 A 16 16 360 1 1 496 513 Z M 496 158 A 16 16 360 1 0 496 157 Z M 496 866 A 16 16 360 1 0 496 865 Z", .粗细 = 0.5, .虚线 = "", .填充 = CyvoTo.颜色.描红笔刷}
                结果.Add(DL1)
                Dim DL2 = New DLineS.Dline With {.数据 = "M 170 170 l 172 0 l 0 684 l -172 0 M 854 170 l -172 0 l 0 684 l 172 0 M 512 0 l 0 1024 M 0 512 L 1024 512", .粗细 = 0.5, .虚线 = "2 2"}
                结果.Add(DL2)
            Case "DL_200329_2_Ge"
                ' 粗细 is 0 and 填充 and 线色 share one brush, so these five dots show as solid discs
                ' rather than outlines.
                Dim DL1 = New DLineS.Dline With {.数据 = "M 142 512 A 16 16 360 1 1 142 513 Z M 850 512 A 16 16 360 1 1 850 513 Z M 496 512 A 16 16 360 1 1 496 513 Z M 496 158 A 16 16 360 1 0 496 157 Z M 496 866 A 16 16 360 1 0 496 865 Z", .粗细 = 0, .虚线 = "", .填充 = CyvoTo.颜色.描红笔刷, .线色 = CyvoTo.颜色.描红笔刷}
                结果.Add(DL1)
                ' Draws an L-shaped bracket in each corner, with both arms of each bracket ending
                ' on the 158 and 866 lines.
                Dim DL2 = New DLineS.Dline With {.数据 = "M 158 0 L 158 158 L 0 158 M 866 0 L 866 158 L 1024 158 M 0 866 L 158 866 L158 1024 M 1024 866 L 866 866 L 866 1024", .粗细 = 0.5, .虚线 = ""}
                结果.Add(DL2)
                ' Dots use relative arcs of radius 8 that end .01 below their start, so each later
                ' m step inherits that small drift. With steps of 35 and wider jumps of 90 or 58,
                ' the rows begin at x=35, 70, 105, then 195.
                Dim DL3 = New DLineS.Dline With {.数据 = "M 35 512 a 8 8 360 1 1 0 .001 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 90 0 a 8 8 360 1 1 0 .01  m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 58 0 a 8 8 360 1 1 0 .01  m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01 m 90 0 a 8 8 360 1 1 0 .01  m 35 0 a 8 8 360 1 1 0 .01 m 35 0 a 8 8 360 1 1 0 .01", .粗细 = 0, .虚线 = "", .填充 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL3)
                Dim DL4 = New DLineS.Dline With {.数据 = "M504 35 a 8 8 360 1 1 0 .01  m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 90 a 8 8 360 1 1 0 .01  m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 75 a 8 8 360 1 1 0 .01  m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 75 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01 m 0 35 a 8 8 360 1 1 0 .01", .粗细 = 0, .虚线 = "", .填充 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL4)
                ' Draws short red-brush strokes beside the corner brackets. It then traces a
                ' dashed square from (316,316) built from 38-unit strokes with 79-unit gaps, going
                ' clockwise with relative moves.
                Dim DL5 = New DLineS.Dline With {.数据 = "M 316 158l0 60m0 20l0 60 m-18 18l-60 0m-20 0l-60,0 M705 158l0 60 m0 20 l 0 60 m 18 18 l 60 0 m 20 0 l 60 0 M158 705 l60 0 m 20 0 l 60 0 m 18 18 l 0 60 m 0 20 l 0 60 M866 705 l -60 0 m -20 0 l -60 0 m -18 18 l 0 60 m 0 20 l 0 60 M316 316 l 38 0 m 79 0 l 38 0 m 79 0 l 38 0 m 79 0 l 38 0l0 38 m 0 79 l 0 38 m 0 79 l 0 38 m 0 79 l 0 38 l-38,0 m -79 0 l -38 0 m -79 0 l -38 0 m -79 0l -38 0l0 -38 m 0 -79 l 0 -38m0-79l0-38m0-79l0-38", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.描红笔刷}
                结果.Add(DL5)
            Case "DL_20072600_Ge"
                ' Eight rays leave the centre: four reach the corners, and four are 435 long,
                ' ending at 77 and 947. Two verticals at x=205 and x=819 span 205 to 819.
                Dim DL1 = New DLineS.Dline With {.数据 = "M512,512 L1024 1024 M512,512 L1024,0M512 512L0 0M512 512L0 1024M512 512l0-435M512,512l0,435M512,512l-435,0M512 512l435,0M205,205l0,614M819 205l0,614", .粗细 = 0.5, .虚线 = "0.5,0,0.5,2.5", .填充 = CyvoTo.颜色.描红笔刷, .线色 = CyvoTo.颜色.描红笔刷}
                结果.Add(DL1)
            Case "DL_20072900_Ge"
                ' The circle has radius 400 and starts at (112,512), so its centre is 112+400=512.
                ' The three slanted lines are separate subpaths, each opened with its own M.
                Dim DL1 = New DLineS.Dline With {.数据 = "M112 512 a400 400 360 1 1 0 1 M 312 166 L 312 860 M 712 166 L 712 860 M 512 112 L 512 912 M 113 549 L910 475M149 345L838 281M186 743L875 679", .粗细 = 0.5, .虚线 = "0.5,0,0.5,2.5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_HUIMIXU_GE"
                ' The inner square is written with relative l steps from (256,256), and z closes
                ' it back to that corner.
                Dim DL2 = New DLineS.Dline With {.数据 = "M0,0L1024,1024M1024,0L0,1024M512,0L512,1024M0,512L1024,512M256,256l0,512l512,0l0-512z", .粗细 = 0.5, .虚线 = "0.5,0,0.5,2.5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL2)
            Case "DL_MIXU_GE"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,0L1024,1024M1024,0L0,1024M512,0L512,1024M0,512L1024,512", .粗细 = 0.8, .虚线 = "8,8", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_TIXIAN_GE"
                ' Three full-height verticals sit 196 apart, at 512-196=316 and 512+196=708.
                Dim DL1 = New DLineS.Dline With {.数据 = "M316,0L316,1024M512,0L512,1024M708,0L708,1024", .粗细 = 0.5, .虚线 = "5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_HUITIANXU_GE"
                Dim DL1 = New DLineS.Dline With {.数据 = "M512,0L512,1024M0,512L1024,512M256,256l0,512l512,0l0-512z", .粗细 = 0.5, .虚线 = "0.5,0,0.5,2.5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_TIANXU_GE"
                Dim DL1 = New DLineS.Dline With {.数据 = "M512,0L512,1024M0,512L1024,512", .粗细 = 0.5, .虚线 = "0.5,0,0.5,2.5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_SIDIANYUAN_Ge"
                ' A radius-340 circle starting at x=172 is centred on 512. Eight rays go from the
                ' centre to the corners and edge midpoints.
                Dim DL1 = New DLineS.Dline With {.数据 = "M172,512a340,340 360 1 1 0,0.1M512,512L0,0M512,512L0,512M512,512L0,1024M512,512L512,1024M512,512L1024,1024M512,512L1024,512M512,512L1024,0M512,512L512,0", .粗细 = 0.5, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
                ' Four 60-long bars are centred on the axes at 170 units from the centre (342 and
                ' 682): 482+30=512.
                Dim DL2 = New DLineS.Dline With {.数据 = "M482,342l60,0M342,482l0,60M482,682l60,0M682,482l0,60", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL2)
            Case "DL_SIDIAN_Ge"
                ' Both axes are drawn full length, plus four 80-long bars at 256 and 768, each
                ' centred on the axis (472+40=512).
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,512L1024,512M512,0L512,1024M472,256l80,0M472,768l80,0M256,472l0,80M768,472l0,80", .粗细 = 1, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_两线三_Ge"
                ' The two horizontals at 341 and 682 split the height into roughly equal thirds;
                ' the next Case uses 340 for the upper line instead.
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,341L1024,341M0,682L1024,682", .粗细 = 0.5, .虚线 = "8 8", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_两线三格_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,340L1024,340M0,682L1024,682", .粗细 = 0.5, .虚线 = "0,0.01,8,8", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_两线三格8_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,340L1024,340M0,682L1024,682", .粗细 = 1.5, .虚线 = "0,0.01,2,2", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_拼音中心_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,340L1024,340M0,682L1024,682", .粗细 = 0.5, .虚线 = "0,0.01,10,10", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
                ' The slanted line from (612,0) to (412,1024) passes through (512,512), because
                ' the midpoint of its two ends is the centre.
                Dim DL2 = New DLineS.Dline With {.数据 = "M612,0L412,1024", .粗细 = 1, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL2)
            Case "DL_拼音界限_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,341L1024,341M0,682L1024,682", .粗细 = 0.5, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_双宫格_Ge"
                ' Adds the centre cross plus a rectangle spanning x 273–751 and y 171–853, which
                ' is narrower than it is tall.
                Dim DL1 = New DLineS.Dline With {.数据 = "M512,0L512,1024M0,512L1024,512M273,171L751,171L751,853L273,853Z", .粗细 = 0.5, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_虚线田格_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M512,0L512,1024M0,512L1024,512", .粗细 = 0.5, .虚线 = "0,0.01,10,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_五点格_Ge"
                ' Each axis has 64-long dashes every 128 units, with 32-long half dashes at each
                ' end, so one dash sits centred on 512. Tracing it: 0–32, 96–160 … 480–544 …
                ' 992–1024. Four 64-long bars cross the axes at 256 and 768.
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,512l32,0m64,0l64,0m64,0l64,0m64,0l64,0m64,0l64,0m64,0l64,0m64,0l64,0m64,0l64,0m64,0l32,0M512,0l0,32m0,64l0,64m0,64l0,64m0,64l0,64m0,64l0,64m0,64l0,64m0,64l0,64m0,64l0,64m0,64l0,64m0,64l0,32M480,256l64,0M480,768l64,0M256,480l0,64M768,480l0,64", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
                ' Only one radius-16 circle is drawn here, at (250,250), with a heavier 粗细 of 2
                ' and no 填充.
                Dim DL2 = New DLineS.Dline With {.数据 = "M250,250a 16 16 360 1 1 0 .01", .粗细 = 2, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL2)
            Case "DL_六分格_Ge"
                ' Each axis is drawn as three runs, leaving gaps at 170–340 and 684–854. The
                ' middle run from 340 to 684 covers the centre.
                Dim DL1 = New DLineS.Dline With {.数据 = "M512,0l0,170m0 170l0,344m0,170l0,170M0,512l170,0m170,0l344,0m170,0l170,0", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_九宫十字中空格_Ge"
                ' The lines at 292 and 732 form a centre square. The 146-long stubs start on that
                ' square's edges and point outward, so nothing crosses the centre square itself.
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,292l1024,0M0,732l1024,0M292,0l0,1024M732,0l0,1024M512,292l0-146M512,732l0,146M292,512l-146,0M732,512l146,0", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_八边十字格_Ge"
                ' The eight outer edges are separate M…L pairs and do not join, leaving the
                ' octagon's corners open. The last two subpaths add a tilted line and a vertical
                ' through the middle.
                Dim DL1 = New DLineS.Dline With {.数据 = "M130,257L257,130M422,62L602,62M766,130L894,257M962,422L962,602M894,767L767,894M602,962L422,962M257,894L130,767M62,602L62,422M53,604L971,420M512,53L512,970", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_20091900_Ge"
                ' Each run starts with a 10-unit dash from the centre and then alternates 20-unit
                ' gaps and dashes. Mirrored in the opposite direction, this gives one 20-unit dash
                ' from 502 to 522 centred exactly on 512. The later blocks repeat the pattern from
                ' points 200 units off the centre.
                Dim DL1 = New DLineS.Dline With {.数据 = "M512 512l0 10m0,20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20l0 20m0 20M512 512l0-10m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20l0-20m0-20M512 512l10,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0M512,512l-10,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0M512 512m-200,0l0,10m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20M512 512m200,0l0,10m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20m0,20l0,20M512 512m-200,0l0,-10m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20M512 512m200,0l0,-10m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20m0,-20l0,-20M512 512m0-200l-10,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-10,0M512 512m0-200l10,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l10,0M512 512m0,200l-10,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-20,0m-20,0l-10,0M512 512m0,200l10,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l20,0m20,0l10,0", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_tormetia_Ge"
                ' Four lines at 280 and 744, each running from 120 to 904, form a frame; the next
                ' layer adds a solid centre cross with the same 120–904 extent.
                Dim DL1 = New DLineS.Dline With {.数据 = "M120,280l784,0M120,744l784,0M280,120l0,784M744,120l0,784", .粗细 = 1, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
                Dim DL2 = New DLineS.Dline With {.数据 = "M512,120l0,784M120,512l784,0", .粗细 = 0.5, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL2)
            Case "DL_谢老师虚米_Ge"
                ' After z, the current point returns to (105,105). The relative steps then trace
                ' (917,917), move to (105,917), draw to (917,105), move to (511,105), draw to
                ' (511,917), move to (105,511), and draw to (917,511).
                Dim DL1 = New DLineS.Dline With {.数据 = "M105,105l812,0l0,812l-812,0zl812,812m-812,0l812-812m-406,0l0,812m-406-406l812,0", .粗细 = 0.5, .虚线 = "0,0.01,5,5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_字母约束_Ge"
                ' Two parallel slanted lines, each rising 180 across the full height, are combined
                ' with horizontals at 341 and 682.
                Dim DL1 = New DLineS.Dline With {.数据 = "M166,1024L346,0M678,1024L858,0M0,341L1024,341M0,682L1024,682", .粗细 = 0.5, .虚线 = "0,0.01,2,2", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_田字000_Ge"
                ' The four cases that follow draw the same centre cross and differ only in 粗细 and
                ' 虚线.
                Dim DL1 = New DLineS.Dline With {.数据 = "M0 512L1024 512M512 0L512 1024", .粗细 = 0.5, .虚线 = "10 5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_田字855_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0 512L1024 512M512 0L512 1024", .粗细 = 0.8, .虚线 = "5 5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_田字453_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0 512L1024 512M512 0L512 1024", .粗细 = 0.4, .虚线 = "5 3", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_田字21020_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0 512L1024 512M512 0L512 1024", .粗细 = 0.2, .虚线 = "10 20", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_田米21020_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0 512L1024 512M512 0L512 1024 M 0 0L1024 1024 M0 1024 L1024 0", .粗细 = 0.2, .虚线 = "10 20", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_左右约束_Ge"
                ' Verticals sit one eighth of the width in from each side: 1024/8=128 and
                ' 1024-128=896.
                Dim DL1 = New DLineS.Dline With {.数据 = "M128 0L128 1024M896 0L896 1024", .粗细 = 1, .虚线 = "", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_nordefen_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0 512L1024 512M512 0L512 1024M256 256L256 768M768 256L768 768", .粗细 = 0.5, .虚线 = "10", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_SiShi_Ge"
                ' This layer sets no 粗细, so the four radius-12 dots rely on 填充 and the default
                ' thickness. The next layer's cross stops 100 units short of every edge.
                Dim DL1 = New DLineS.Dline With {.数据 = "M240,252A 12,12 0 1 0 240,253 Z M760,252A 12,12 0 1 0 760,253 ZM240,772A 12,12 0 1 0 240,773 ZM760,772A 12,12 0 1 0 760,773 Z", .填充 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
                Dim DL2 = New DLineS.Dline With {.数据 = " M 512 100 L 512 924 M 100 512L924 512", .粗细 = 0.4, .虚线 = "5 5", .线色 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL2)
            Case "DL_VelriRia_Ge"
                ' This layer and the next assign 填充 but not 线色 to plain lines; the lines sit at
                ' 256, or at 128 and 896.
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,256L1024 256", .粗细 = 0.4, .虚线 = "5 5", .填充 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_VelriRia2_Ge"
                Dim DL1 = New DLineS.Dline With {.数据 = "M0,128L1024 128M0,896L1024 896", .粗细 = 0.4, .虚线 = "5 5", .填充 = CyvoTo.颜色.黑色笔刷}
                结果.Add(DL1)
            Case "DL_Cybelix_Ge"
                ' The Cybelix entries set neither 线色 nor 虚线, so they use whatever Dline defaults
                ' to.
                Dim DL3 = New DLineS.Dline With {.数据 = "M64,64L960 64 L960 960 L64 960 Z", .粗细 = 0.8}
                结果.Add(DL3)
                ' Both diagonals and the centre cross are clipped to the 64–960 square drawn by
                ' the previous layer.
                Dim DL1 = New DLineS.Dline With {.数据 = "M64,64L960 960 M960 64 L64 960M512 64L512 960M64 512L960 512", .粗细 = 0.8}
                结果.Add(DL1)
                ' Horizontal rules start at y=120 and step down 56 units at a time. They alternate
                ' direction (l896 then l-896), so each move only drops 56 instead of returning to
                ' x=64; the next layer does the same for verticals.
                Dim DL2 = New DLineS.Dline With {.数据 = "M64 120l896 0m0 56l-896 0m0 56l896 0m0 56l-896 0m0 56l896 0m0 56l-896 0m0 56l896 0m0 56l-896 0m0 56l896 0m0 56l-896 0m0 56l896 0m0 56l-896 0m0 56l896 0m0 56l-896 0m0 56l896 0", .粗细 = 0.4}
                结果.Add(DL2)
                Dim DL4 = New DLineS.Dline With {.数据 = "M120 64l0 896m56 0l0-896m56 0l0 896m56 0l0-896m56 0l0 896m56 0l0-896m56 0l0 896m56 0l0-896m56 0l0 896m56 0l0-896m56 0l0 896m56 0l0-896m56 0l0 896m56 0l0-896m56 0l0 896", .粗细 = 0.4}
                结果.Add(DL4)
            Case "DL_Guang_Ge"
                ' Relative steps trace an eight-sided outline: (242,140) → (782,140) → (882,340) →
                ' (882,684) → (782,884) → (242,884) → (142,684) → (142,340), and z closes it.
                Dim DL1 = New DLineS.Dline With {.数据 = "M242 140l540 0l100 200l0 344l-100 200l-540 0l-100-200l0-344z", .粗细 = 0.8, .线色 = CyvoTo.颜色.可调笔刷}
                结果.Add(DL1)
                ' Radius-25 and radius-12 dots are drawn as near-closed arcs ending 0.1 below
                ' their start. Relative m offsets between dots are measured from each dot's end
                ' point, so the small drift carries along every row.
                Dim DL5 = New DLineS.Dline With {.数据 = "M320 340 a25,25  0 1 1 0,0.1 M654 310 a25,25  0 1 1 0,0.1M487 512 a25,25  1 1 1 0,0.1M320 714 a25,25  1 1 1 0,0.1M654 684 a25,25  1 1 1 0,0.1     M345 340m71 -8a12 12 0 1 1 0,0.1m80 -7a12 12 0 1 1 0,0.1m83 -8a12 12 0 1 1 0,0.1 M345 714m71 -8a12 12 0 1 1 0,0.1m80 -7a12 12 0 1 1 0,0.1m83 -8a12 12 0 1 1 0,0.1   M142 538m62 0a12 12 0 1 1 0,0.1m74 -7a12 12 0 1 1 0,0.1m74 -7a12 12 0 1 1 0,0.1m74 -7a12 12 0 1 1 0,0.1m148 -12a12 12 0 1 1 0,0.1m74 -7a12 12 0 1 1 0,0.1m74 -6a12 12 0 1 1 0,0.1m74 -6a12 12 0 1 1 0,0.1", .粗细 = 0, .填充 = CyvoTo.颜色.可调笔刷}
                结果.Add(DL5)
        End Select
        ' Returns the layers in the order they were added, which is the order the cases above list
        ' them in.
        Return 结果
    End Function
End Class
