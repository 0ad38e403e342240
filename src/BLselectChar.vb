' Collects punctuation, Greek, Cyrillic, bopomofo, kana, box-drawing and other symbol characters
' into one string at construction, and getRndChar returns one of them picked at random.
Imports System

Public Class BLselectChar
    Public chars As String
    Public Sub New()
        Dim makechars As String
        '标识符
        makechars = "!@#$%^&*()_-+=" & Chr(34) & "{}[]|\<>,.';:~`" & "！＃＄％︿＆＊（）—－＋＝：；《》？，。～" & "αβγδεζηθικλμνξοπρστυφχψω" & "ΔΘΛΞΠΣΦΨΩΓ"
        makechars = makechars & "бдёжзийфцчщъюэ" & "ДЁЖЗИЙКЛФЦЧШЩЪЫЭЮㄆㄊㄍㄐ" & "ㄔㄗㄧㄛㄟㄣㄇㄋㄎㄑ" & "ㄕㄘㄨㄜㄠㄤㄈㄌㄏㄒ" & "ㄖㄙㄩㄝㄡㄥㄞㄚㄢㄦ" & "ㄓㄅㄉˋˊ"
        '日语文本
        makechars = makechars & "āáǎàōóǒòêēéěè" & "īíǐìūúǔùǖǘǚǜü" & "ぁぃぅぇぉかきくけこんしさすせそたちつってとゐなにぬねのはひふへほゑまみむめもゃゅょゎを"
        makechars = makechars & "ァィゥヴェォカヵキクケヶコサシスセソタチツッテトヰンナニヌネノハヒフヘホヱマミムメモャュョヮヮ" & "〖〗『』「」【】…¨ˇ〃" & "ⅡⅢⅣⅥⅦⅧⅨⅪⅫ" & "㈠㈡㈢㈣㈤㈥㈦㈧㈨㈩"
        makechars = makechars & "∫∮∝∞∧∨∑∏∪∩∈∵∴⊥∥∠⌒⊙≌∽√≠≡≈≤≥≮≯∷" & "┌┍┎┏┐┑┒┓─┄┈├┝┞┟┠┡┢┣│┆┊┬┭┮┯┰┱┲┳┼┽┾┿╀╁╂" & "└┕┖┗┘┙┚┛━┅┉┤┥┦┧┨┩┪┫┃┇┋┴┵┶┷┸┹┺┻"
        '特殊符号
        makechars = makechars & "§№☆★○●◎◇◆□℃‰€■△▲※→←↑↓〓" & "¤°♂♀￥¤￠￡úùóòDàáèéêìí" & "▄█▌▓■□▲▼○●♂♀" & ChrW(&HE801) & ChrW(&HE802) & ChrW(&HE803) & ChrW(&HE804) & ChrW(&HE805) & ChrW(&HE818) & " "
        chars = makechars
    End Sub
    Public Function getRndChar() As Char
        Dim i As Integer
        Dim cN As Integer
        cN = chars.Length
        ' Rnd lies in [0,1) and CInt rounds, so the two end indexes get half the share of the
        ' others. With cN = 3, 2*Rnd up to 0.5 gives 0, below 1.5 gives 1, and the rest gives 2.
        ' Randomize in main.Main seeds it.
        i = CInt((cN - 1) * Rnd())
        Return chars(i)
    End Function
End Class
