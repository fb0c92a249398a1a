Imports WelroVik
Namespace Global.Microsoft.Office.Core
<System.Runtime.InteropServices.TypeIdentifier("2df8d04c-5bfa-101b-bde5-00aa0044de52", "Microsoft.Office.Core.MsoArrowheadStyle")>
Public Enum MsoArrowheadStyle As Integer
    msoArrowheadStyleMixed = -2 '描画状態が混在していることを示します。
    msoArrowheadNone = 1 '矢印なしを指定します。値は 1 です。
    msoArrowheadTriangle = 2 '三角形の矢印を指定します。値は 2 です。
    msoArrowheadOpen = 3 'ハイフンの矢印を指定します。値は 3 です。
    msoArrowheadStealth = 4 'くさび形の矢印を指定します。値は 4 です。
    msoArrowheadDiamond = 5 'ひし形の矢印を指定します。値は 5 です。
    msoArrowheadOval = 6 '円形の矢印を指定します。値は 6 です。
End Enum
End Namespace
