''' <summary>
''' Drives both exports as a caller would and reads each written file back with XmlSerializer.
''' </summary>
Public Class ExportTests
    ''' <summary>
    ''' Opens the written file and deserializes it as T. The Object that Deserialize returns is
    ''' converted to T on return, and the Using block closes the stream so the test can delete the
    ''' file afterwards.
    ''' </summary>
    Private Shared Function ReadBack(Of T)(ByVal path As String) As T
        Using fs As System.IO.FileStream = System.IO.File.OpenRead(path)
            Return New System.Xml.Serialization.XmlSerializer(GetType(T)).Deserialize(fs)
        End Using
    End Function

    Private Shared Function TempFile() As String
        ' Builds a random name under the temp folder without creating the file, so each test
        ' writes to its own fresh path.
        Return System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())
    End Function

    ''' <summary>
    ''' One entry in each of the eight tables; v goes into every table's last field.
    ''' </summary>
    Private Shared Sub Fill(ByVal e As Export_JiJiaFangAn, ByVal v As Double)
        ' The Double v is also passed where the stored field is a String, so 7 is read back as the
        ' text "7" in the asserts below.
        e.AddOneJiJiaFangAn("FA", "JS", "T1", "M", "MC", "QJ", "LD", "YH", v)
        e.AddOneZhongLiangQuJian("FA", 0.5, 1.5, "M", v)
        e.AddOnePiaoShu("JG", "JS", v)
        e.AddOneShiZhong("JG", "JS", 2.5, 1, v)
        e.AddOneXuZhong("JG", "JS", 10, 2, 1, 0.5, 0.1, v)
        e.AddOneZiDingYi("JG", "JS", 0, 3, 8, "D", 1, 2, v)
        e.AddOneYouHuiFangAn("FA", 0, 3, "ZJ", "ZK", v)
        e.AddOneJiaoBen("JB", v)
    End Sub

    Private Shared Sub AssertEveryTableLength(ByVal n As Integer, ByVal d As JiFeiFangAnData)
        ' Collecting the eight arrays as System.Array lets one loop check Length despite their
        ' different element types.
        For Each table As System.Array In {d.jifeifangan_data, d.zhngliangduan_data, d.piaoshu_data, d.shizhong_data,
                                           d.xuzhong_data, d.zidingyi_data, d.youhuifangan_data, d.jiaoben_data}
            Assert.Equal(n, table.Length)
        Next
    End Sub

    <Fact>
    Public Sub ExportDataWritesEveryRowInOrderAndIntLoadEmptiesIt()
        Dim e As New ExportData()
        e.AddOneData("East", "Jiangsu", "Nanjing", "Xuanwu")
        e.AddOneData("North", "Hebei", "Shijiazhuang", "Chang'an")
        e.AddOneData("East", "Jiangsu", "Nanjing", "Xuanwu")
        Dim path As String = TempFile()
        Assert.True(e.OutData(path))
        Dim r1 As New ShenShiXian With {.quyu = "East", .sheng = "Jiangsu", .shi = "Nanjing", .xian = "Xuanwu"}
        Dim r2 As New ShenShiXian With {.quyu = "North", .sheng = "Hebei", .shi = "Shijiazhuang", .xian = "Chang'an"}
        ' Index 0 holds a default row, and r1 appears twice, so a region row is kept even when an
        ' identical one was already added.
        Assert.Equal({New ShenShiXian(), r1, r2, r1}, ReadBack(Of ShenShiXianList)(path).data)

        e.IntLoad()
        Assert.True(e.OutData(path))
        ' After IntLoad, only the default row at index 0 is left.
        Assert.Equal({New ShenShiXian()}, ReadBack(Of ShenShiXianList)(path).data)
        System.IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub SchemeExportWritesNameAndAllEightTablesAndIntLoadKeepsTheName()
        Dim e As New Export_JiJiaFangAn()
        e.AddOneFangAnName("Standard")
        Fill(e, 7)
        Dim path As String = TempFile()
        Assert.True(e.OutData(path))
        Dim d As JiFeiFangAnData = ReadBack(Of JiFeiFangAnData)(path)
        Assert.Equal("Standard", d.jifeifangan_Name)
        ' Each table holds its default placeholder followed by the one entry that Fill added.
        Assert.Equal({New JiFeiFangAn(), New JiFeiFangAn With {.FangAnMingCheng = "FA", .ShengFen = "JS", .ShiXiao = "T1",
            .JiFeiMoShi = "M", .JiFeiMingCheng = "MC", .ZhongLiangQuJian = "QJ", .QuJianLianDai = "LD",
            .YouHuiFangAn = "YH", .FuJiaJiaoBen = "7"}}, d.jifeifangan_data)
        Assert.Equal({New ZhongLiangDuan(), New ZhongLiangDuan With {.FangAnMingCheng = "FA", .ZhongLiangXiaoZhi = 0.5,
            .ZhongLiangDaZhi = 1.5, .JiFeiMoShi = "M", .JiFeiMingCheng = "7"}}, d.zhngliangduan_data)
        Assert.Equal({New PiaoShu(), New PiaoShu With {.JiaGeBiaoMingCheng = "JG", .ShengFen = "JS", .JinE = 7}}, d.piaoshu_data)
        Assert.Equal({New ShiZhong(), New ShiZhong With {.JiaGeBiaoMingCheng = "JG", .ShengFen = "JS", .DanJia = 2.5,
            .FuJiaJinE = 1, .ZuiDiShouFei = 7}}, d.shizhong_data)
        Assert.Equal({New XuZhong(), New XuZhong With {.JiaGeBiaoMingCheng = "JG", .ShengFen = "JS", .ShouZhongJinE = 10,
            .XuZhongJinE = 2, .ShouZhongZhongLiang = 1, .XuZhongZhongLiang = 0.5, .XiFenZhongLiang = 0.1,
            .XiFenJinE = 7}}, d.xuzhong_data)
        Assert.Equal({New ZiDingYi(), New ZiDingYi With {.JiaGeBiaoMingCheng = "JG", .ShengFen = "JS", .ZhongLiangXiaoZhi = 0,
            .ZhongLiangDaZhi = 3, .JinE = 8, .DiZengDian = "D", .DiZengZhongLiang = 1, .DiZengJinE = 2,
            .FuJiaDanJia = 7}}, d.zidingyi_data)
        Assert.Equal({New YouHuiFangAn(), New YouHuiFangAn With {.FangAnMingCheng = "FA", .ZhongLiangXiaoZhi = 0,
            .ZhongLiangDaZhi = 3, .MuDeShengFen = "ZJ", .YouHuiLeiXing = "ZK", .YouHuiShuZhi = 7}}, d.youhuifangan_data)
        Assert.Equal({New JiaoBen(), New JiaoBen With {.JiaoBenMingCheng = "JB", .JiaoBenNeiRong = "7"}}, d.jiaoben_data)

        ' IntLoad clears the tables back to their placeholder but leaves the name set by
        ' AddOneFangAnName.
        e.IntLoad()
        Assert.True(e.OutData(path))
        d = ReadBack(Of JiFeiFangAnData)(path)
        Assert.Equal("Standard", d.jifeifangan_Name)
        ' Length 1 means only the placeholder remains in each of the eight tables.
        AssertEveryTableLength(1, d)
        System.IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub EveryTableSkipsAnExactRepeatAndKeepsAnEntryWithOneFieldChanged()
        Dim e As New Export_JiJiaFangAn()
        ' Filling a second time with 1 adds nothing, and filling with 2 changes one field in every
        ' table. Each table therefore ends with the placeholder plus two entries, a length of 3.
        Fill(e, 1)
        Fill(e, 1)
        Fill(e, 2)
        Dim path As String = TempFile()
        Assert.True(e.OutData(path))
        Dim d As JiFeiFangAnData = ReadBack(Of JiFeiFangAnData)(path)
        AssertEveryTableLength(3, d)
        System.IO.File.Delete(path)
    End Sub

    <Fact>
    Public Sub OutDataReturnsFalseWhenTheFileCannotBeCreated()
        ' The random folder is never created, so the combined path points into a directory that
        ' does not exist. Both this path and the empty path make OutData return False instead of
        ' throwing.
        Dim missing As String = System.IO.Path.Combine(TempFile(), "out.xml")
        Assert.False(New ExportData().OutData(""))
        Assert.False(New ExportData().OutData(missing))
        Assert.False(New Export_JiJiaFangAn().OutData(""))
        Assert.False(New Export_JiJiaFangAn().OutData(missing))
    End Sub
End Class
