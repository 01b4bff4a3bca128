''' <summary>
''' Writes a few region rows to the first path given and a small price scheme to the second.
''' </summary>
Module Program
    ''' <summary>
    ''' Expects two paths on the command line: args(0) for the region rows and args(1) for the
    ''' scheme. With fewer than two arguments, the indexing throws.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim regions As New ExportData()
        regions.AddOneData("East", "Jiangsu", "Nanjing", "Xuanwu")
        regions.AddOneData("East", "Zhejiang", "Hangzhou", "Xihu")
        regions.AddOneData("North", "Hebei", "Shijiazhuang", "Chang'an")
        ' Prints the Boolean that OutData returns, which is False when the file cannot be created.
        Console.WriteLine(regions.OutData(args(0)))

        ' Each Add call appends one row to one of the scheme's eight tables, and each table is
        ' written after a placeholder entry at index 0.
        Dim scheme As New Export_JiJiaFangAn()
        scheme.AddOneFangAnName("Standard")
        scheme.AddOneJiJiaFangAn("Standard", "Jiangsu", "2 days", "weight", "by weight", "0-3", "linked", "none", "base")
        scheme.AddOneZhongLiangQuJian("Standard", 0, 3, "weight", "by weight")
        scheme.AddOnePiaoShu("List A", "Jiangsu", 5)
        scheme.AddOneShiZhong("List A", "Jiangsu", 2.5, 1, 6)
        scheme.AddOneXuZhong("List A", "Jiangsu", 10, 2, 1, 1, 0.5, 1)
        scheme.AddOneZiDingYi("List A", "Jiangsu", 0, 3, 8, "1", 1, 2, 0.5)
        scheme.AddOneYouHuiFangAn("Standard", 0, 3, "Zhejiang", "discount", 0.9)
        scheme.AddOneJiaoBen("base", "price = weight * 2")
        Console.WriteLine(scheme.OutData(args(1)))
    End Sub
End Module
