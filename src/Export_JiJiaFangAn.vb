''' <summary>
''' Builds one PublicBas.JiFeiFangAnData value, made of several record arrays plus a single name,
''' and serializes it to a file. The constructor and IntLoad reset every array to just slot 0, which
''' is never filled, so real entries sit at indexes 1 to UBound. Each AddOne method scans that range
''' and returns silently if an entry equal in every field already exists. Otherwise it grows the
''' array by one with ReDim Preserve and fills the new last slot. Calling OutData after the adds
''' writes the accumulated state and returns True or False.
''' </summary>
Public Class Export_JiJiaFangAn
    ''' <summary>
    ''' Shared by every method of this class and kept between calls, so entries pile up until
    ''' IntLoad resets the arrays.
    ''' </summary>
    Private datalist As PublicBas.JiFeiFangAnData
    Sub New()
        ' Every array needs an upper bound of 0 before the first add, because the AddOne methods
        ' call UBound on it and UBound fails on an array that was never allocated.
        ReDim Me.datalist.jiaoben_data(0)
        ReDim Me.datalist.jifeifangan_data(0)
        ReDim Me.datalist.piaoshu_data(0)
        ReDim Me.datalist.shizhong_data(0)
        ReDim Me.datalist.xuzhong_data(0)
        ReDim Me.datalist.youhuifangan_data(0)
        ReDim Me.datalist.zhngliangduan_data(0)
        ReDim Me.datalist.zidingyi_data(0)
    End Sub
    ''' <summary>
    ''' Clears every array back to the single placeholder slot so the same instance can build a new
    ''' export; jifeifangan_Name is left as it was.
    ''' </summary>
    Public Sub IntLoad()
        ReDim Me.datalist.jiaoben_data(0)
        ReDim Me.datalist.jifeifangan_data(0)
        ReDim Me.datalist.piaoshu_data(0)
        ReDim Me.datalist.shizhong_data(0)
        ReDim Me.datalist.xuzhong_data(0)
        ReDim Me.datalist.youhuifangan_data(0)
        ReDim Me.datalist.zhngliangduan_data(0)
        ReDim Me.datalist.zidingyi_data(0)
    End Sub

    Public Sub AddOneJiJiaFangAn(ByVal FangAnMingCheng As String, ByVal ShengFen As String, _
                                 ByVal ShiXiao As String, ByVal JiFeiMoShi As String, _
                                 ByVal JiFeiMingCheng As String, ByVal ZhongLiangQuJian As String, _
                                 ByVal QuJianLianDai As String, ByVal YouHuiFangAn As String, _
                                 ByVal FuJiaJiaoBen As String)
        ' kk is the index of the last stored entry; after a reset it is 0, so the duplicate loop
        ' runs zero times and the first entry goes to index 1.
        Dim kk As Long = UBound(Me.datalist.jifeifangan_data)
        For i As Long = 1 To kk Step 1
            ' A call is ignored only when all nine strings match an existing entry; the same
            ' FangAnMingCheng with a different ShengFen, for example, is stored as a new row. VB
            ' And evaluates every comparison rather than stopping at the first mismatch.
            If Me.datalist.jifeifangan_data(i).FangAnMingCheng = FangAnMingCheng And _
               Me.datalist.jifeifangan_data(i).ShengFen = ShengFen And _
               Me.datalist.jifeifangan_data(i).ShiXiao = ShiXiao And _
               Me.datalist.jifeifangan_data(i).JiFeiMoShi = JiFeiMoShi And _
               Me.datalist.jifeifangan_data(i).JiFeiMingCheng = JiFeiMingCheng And _
               Me.datalist.jifeifangan_data(i).ZhongLiangQuJian = ZhongLiangQuJian And _
               Me.datalist.jifeifangan_data(i).QuJianLianDai = QuJianLianDai And _
               Me.datalist.jifeifangan_data(i).YouHuiFangAn = YouHuiFangAn And _
               Me.datalist.jifeifangan_data(i).FuJiaJiaoBen = FuJiaJiaoBen Then Exit Sub
        Next
        ' Trace: with two stored entries kk is 2, so the array is grown to bound 3, entries 1 and
        ' 2 are kept, and the new values go into index 3.
        ReDim Preserve Me.datalist.jifeifangan_data(kk + 1)
        Me.datalist.jifeifangan_data(kk + 1).FangAnMingCheng = FangAnMingCheng
        Me.datalist.jifeifangan_data(kk + 1).ShengFen = ShengFen
        Me.datalist.jifeifangan_data(kk + 1).ShiXiao = ShiXiao
        Me.datalist.jifeifangan_data(kk + 1).JiFeiMoShi = JiFeiMoShi
        Me.datalist.jifeifangan_data(kk + 1).JiFeiMingCheng = JiFeiMingCheng
        Me.datalist.jifeifangan_data(kk + 1).ZhongLiangQuJian = ZhongLiangQuJian
        Me.datalist.jifeifangan_data(kk + 1).QuJianLianDai = QuJianLianDai
        Me.datalist.jifeifangan_data(kk + 1).YouHuiFangAn = YouHuiFangAn
        Me.datalist.jifeifangan_data(kk + 1).FuJiaJiaoBen = FuJiaJiaoBen
    End Sub

    Public Sub AddOneZhongLiangQuJian(ByVal FangAnMingCheng As String, ByVal ZhongLiangXiaoZhi As Double, ByVal ZhongLiangDaZhi As Double, _
                            ByVal JiFeiMoShi As String, ByVal JiFeiMingCheng As String)
        ' Follows the same scan-then-append pattern as AddOneJiJiaFangAn, but for weight ranges.
        Dim kk As Long = UBound(Me.datalist.zhngliangduan_data)
        For i As Long = 1 To kk Step 1
            ' The two weight bounds are Doubles compared with =, so ranges that differ only
            ' slightly, such as 1.0 and 1.0000001, count as different and both are kept.
            If Me.datalist.zhngliangduan_data(i).FangAnMingCheng = FangAnMingCheng And _
               Me.datalist.zhngliangduan_data(i).ZhongLiangXiaoZhi = ZhongLiangXiaoZhi And _
               Me.datalist.zhngliangduan_data(i).ZhongLiangDaZhi = ZhongLiangDaZhi And _
               Me.datalist.zhngliangduan_data(i).JiFeiMoShi = JiFeiMoShi And _
               Me.datalist.zhngliangduan_data(i).JiFeiMingCheng = JiFeiMingCheng Then Exit Sub
        Next
        ReDim Preserve Me.datalist.zhngliangduan_data(kk + 1)
        Me.datalist.zhngliangduan_data(kk + 1).FangAnMingCheng = FangAnMingCheng
        Me.datalist.zhngliangduan_data(kk + 1).ZhongLiangXiaoZhi = ZhongLiangXiaoZhi
        Me.datalist.zhngliangduan_data(kk + 1).ZhongLiangDaZhi = ZhongLiangDaZhi
        Me.datalist.zhngliangduan_data(kk + 1).JiFeiMoShi = JiFeiMoShi
        Me.datalist.zhngliangduan_data(kk + 1).JiFeiMingCheng = JiFeiMingCheng
    End Sub

    ''' <summary>
    ''' A duplicate here means the same table name, ShengFen and JinE together; the same name and
    ''' ShengFen with another amount are appended as a separate entry.
    ''' </summary>
    Public Sub AddOnePiaoShu(ByVal JiaGeBiaoMingCheng As String, ByVal ShengFen As String, ByVal JinE As Double)
        Dim kk As Long = UBound(Me.datalist.piaoshu_data)
        For i As Long = 1 To kk Step 1
            If Me.datalist.piaoshu_data(i).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng And _
               Me.datalist.piaoshu_data(i).ShengFen = ShengFen And _
               Me.datalist.piaoshu_data(i).JinE = JinE Then Exit Sub
        Next
        ReDim Preserve Me.datalist.piaoshu_data(kk + 1)
        Me.datalist.piaoshu_data(kk + 1).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng
        Me.datalist.piaoshu_data(kk + 1).ShengFen = ShengFen
        Me.datalist.piaoshu_data(kk + 1).JinE = JinE
    End Sub

    Public Sub AddOneShiZhong(ByVal JiaGeBiaoMingCheng As String, ByVal ShengFen As String, _
                              ByVal DanJia As Double, ByVal FuJiaJinE As Double, ByVal ZuiDiShouFei As Double)
        ' Upper bound of shizhong_data; 0 means the array holds only the placeholder slot.
        Dim kk As Long = UBound(Me.datalist.shizhong_data)
        For i As Long = 1 To kk Step 1
            ' All five fields, including the three Double amounts, must be exactly equal for the
            ' call to be skipped.
            If Me.datalist.shizhong_data(i).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng And _
               Me.datalist.shizhong_data(i).ShengFen = ShengFen And _
               Me.datalist.shizhong_data(i).DanJia = DanJia And _
               Me.datalist.shizhong_data(i).FuJiaJinE = FuJiaJinE And _
               Me.datalist.shizhong_data(i).ZuiDiShouFei = ZuiDiShouFei Then Exit Sub
        Next
        ReDim Preserve Me.datalist.shizhong_data(kk + 1)
        Me.datalist.shizhong_data(kk + 1).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng
        Me.datalist.shizhong_data(kk + 1).ShengFen = ShengFen
        Me.datalist.shizhong_data(kk + 1).DanJia = DanJia
        Me.datalist.shizhong_data(kk + 1).FuJiaJinE = FuJiaJinE
        Me.datalist.shizhong_data(kk + 1).ZuiDiShouFei = ZuiDiShouFei
    End Sub

    Public Sub AddOneXuZhong(ByVal JiaGeBiaoMingCheng As String, ByVal ShengFen As String, _
                              ByVal ShouZhongJinE As Double, ByVal XuZhongJinE As Double, _
                              ByVal ShouZhongZhongLiang As Double, ByVal XuZhongZhongLiang As Double, _
                              ByVal XiFenZhongLiang As Double, ByVal XiFenJinE As Double)
        ' Upper bound of xuzhong_data; new entries always go just past it.
        Dim kk As Long = UBound(Me.datalist.xuzhong_data)
        For i As Long = 1 To kk Step 1
            ' Eight fields must all match for the call to be ignored, so an entry that differs
            ' only in XiFenJinE is still appended.
            If Me.datalist.xuzhong_data(i).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng And _
               Me.datalist.xuzhong_data(i).ShengFen = ShengFen And _
               Me.datalist.xuzhong_data(i).ShouZhongJinE = ShouZhongJinE And _
               Me.datalist.xuzhong_data(i).XuZhongJinE = XuZhongJinE And _
               Me.datalist.xuzhong_data(i).ShouZhongZhongLiang = ShouZhongZhongLiang And _
               Me.datalist.xuzhong_data(i).XuZhongZhongLiang = XuZhongZhongLiang And _
               Me.datalist.xuzhong_data(i).XiFenZhongLiang = XiFenZhongLiang And _
               Me.datalist.xuzhong_data(i).XiFenJinE = XiFenJinE Then Exit Sub
        Next
        ReDim Preserve Me.datalist.xuzhong_data(kk + 1)
        Me.datalist.xuzhong_data(kk + 1).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng
        Me.datalist.xuzhong_data(kk + 1).ShengFen = ShengFen
        Me.datalist.xuzhong_data(kk + 1).ShouZhongJinE = ShouZhongJinE
        Me.datalist.xuzhong_data(kk + 1).XuZhongJinE = XuZhongJinE
        Me.datalist.xuzhong_data(kk + 1).ShouZhongZhongLiang = ShouZhongZhongLiang
        Me.datalist.xuzhong_data(kk + 1).XuZhongZhongLiang = XuZhongZhongLiang
        Me.datalist.xuzhong_data(kk + 1).XiFenZhongLiang = XiFenZhongLiang
        Me.datalist.xuzhong_data(kk + 1).XiFenJinE = XiFenJinE
    End Sub

    Public Sub AddOneZiDingYi(ByVal JiaGeBiaoMingCheng As String, ByVal ShengFen As String, _
                              ByVal ZhongLiangXiaoZhi As Double, ByVal ZhongLiangDaZhi As Double, ByVal JinE As Double, _
                              ByVal DiZengDian As String, ByVal DiZengZhongLiang As Double, _
                              ByVal DiZengJinE As Double, ByVal FuJiaDanJia As Double)
        ' Upper bound of zidingyi_data, used both as the scan limit and to find the next free
        ' index.
        Dim kk As Long = UBound(Me.datalist.zidingyi_data)
        For i As Long = 1 To kk Step 1
            ' DiZengDian is compared as a string while the other amounts are compared as Doubles;
            ' a match is required on all nine fields before the add is skipped.
            If Me.datalist.zidingyi_data(i).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng And _
               Me.datalist.zidingyi_data(i).ShengFen = ShengFen And _
               Me.datalist.zidingyi_data(i).ZhongLiangXiaoZhi = ZhongLiangXiaoZhi And _
               Me.datalist.zidingyi_data(i).ZhongLiangDaZhi = ZhongLiangDaZhi And _
               Me.datalist.zidingyi_data(i).JinE = JinE And _
               Me.datalist.zidingyi_data(i).DiZengDian = DiZengDian And _
               Me.datalist.zidingyi_data(i).DiZengZhongLiang = DiZengZhongLiang And _
               Me.datalist.zidingyi_data(i).DiZengJinE = DiZengJinE And _
               Me.datalist.zidingyi_data(i).FuJiaDanJia = FuJiaDanJia Then Exit Sub
        Next
        ' ReDim Preserve keeps entries 1 to kk and adds one empty element at index kk + 1, which
        ' the following lines fill field by field.
        ReDim Preserve Me.datalist.zidingyi_data(kk + 1)
        Me.datalist.zidingyi_data(kk + 1).JiaGeBiaoMingCheng = JiaGeBiaoMingCheng
        Me.datalist.zidingyi_data(kk + 1).ShengFen = ShengFen
        Me.datalist.zidingyi_data(kk + 1).ZhongLiangXiaoZhi = ZhongLiangXiaoZhi
        Me.datalist.zidingyi_data(kk + 1).ZhongLiangDaZhi = ZhongLiangDaZhi
        Me.datalist.zidingyi_data(kk + 1).JinE = JinE
        Me.datalist.zidingyi_data(kk + 1).DiZengDian = DiZengDian
        Me.datalist.zidingyi_data(kk + 1).DiZengZhongLiang = DiZengZhongLiang
        Me.datalist.zidingyi_data(kk + 1).DiZengJinE = DiZengJinE
        Me.datalist.zidingyi_data(kk + 1).FuJiaDanJia = FuJiaDanJia
    End Sub

    Public Sub AddOneYouHuiFangAn(ByVal FangAnMingCheng As String, _
                          ByVal ZhongLiangXiaoZhi As Double, ByVal ZhongLiangDaZhi As Double, _
                          ByVal MuDeShengFen As String, ByVal YouHuiLeiXing As String, ByVal YouHuiShuZhi As Double)
        ' Upper bound of youhuifangan_data; 0 means no entries have been stored yet.
        Dim kk As Long = UBound(Me.datalist.youhuifangan_data)
        For i As Long = 1 To kk Step 1
            ' An existing entry blocks the add only when the name, both weight bounds,
            ' MuDeShengFen, YouHuiLeiXing and YouHuiShuZhi all match.
            If Me.datalist.youhuifangan_data(i).FangAnMingCheng = FangAnMingCheng And _
               Me.datalist.youhuifangan_data(i).ZhongLiangXiaoZhi = ZhongLiangXiaoZhi And _
               Me.datalist.youhuifangan_data(i).ZhongLiangDaZhi = ZhongLiangDaZhi And _
               Me.datalist.youhuifangan_data(i).MuDeShengFen = MuDeShengFen And _
               Me.datalist.youhuifangan_data(i).YouHuiLeiXing = YouHuiLeiXing And _
               Me.datalist.youhuifangan_data(i).YouHuiShuZhi = YouHuiShuZhi Then Exit Sub
        Next
        ReDim Preserve Me.datalist.youhuifangan_data(kk + 1)
        Me.datalist.youhuifangan_data(kk + 1).FangAnMingCheng = FangAnMingCheng
        Me.datalist.youhuifangan_data(kk + 1).ZhongLiangXiaoZhi = ZhongLiangXiaoZhi
        Me.datalist.youhuifangan_data(kk + 1).ZhongLiangDaZhi = ZhongLiangDaZhi
        Me.datalist.youhuifangan_data(kk + 1).MuDeShengFen = MuDeShengFen
        Me.datalist.youhuifangan_data(kk + 1).YouHuiLeiXing = YouHuiLeiXing
        Me.datalist.youhuifangan_data(kk + 1).YouHuiShuZhi = YouHuiShuZhi
    End Sub

    Public Sub AddOneJiaoBen(ByVal JiaoBenMingCheng As String, ByVal JiaoBenNeiRong As String)
        ' Upper bound of jiaoben_data; the loop below checks indexes 1 to this value.
        Dim kk As Long = UBound(Me.datalist.jiaoben_data)
        For i As Long = 1 To kk Step 1
            ' The duplicate test uses both the name and the content, so two entries with the same
            ' JiaoBenMingCheng but different JiaoBenNeiRong are both kept.
            If Me.datalist.jiaoben_data(i).JiaoBenMingCheng = JiaoBenMingCheng And _
               Me.datalist.jiaoben_data(i).JiaoBenNeiRong = JiaoBenNeiRong Then Exit Sub
        Next
        ReDim Preserve Me.datalist.jiaoben_data(kk + 1)
        Me.datalist.jiaoben_data(kk + 1).JiaoBenMingCheng = JiaoBenMingCheng
        Me.datalist.jiaoben_data(kk + 1).JiaoBenNeiRong = JiaoBenNeiRong
    End Sub

    Public Sub AddOneFangAnName(ByVal FangAnName As String)
        ' This field is a single value rather than an array: each call overwrites the previous
        ' name, and neither the constructor nor IntLoad clears it.
        Me.datalist.jifeifangan_Name = FangAnName
    End Sub

    Public Function OutData(ByVal savepath As String) As Boolean
        Dim data As Byte()
        Dim fs As System.IO.FileStream
        Try
            ' PublicBas.Serialize fills data through its second argument from the whole datalist,
            ' so every array and the name are written together.
            PublicBas.Serialize(Me.datalist, data)
            ' File.Create replaces any existing file at savepath; its second argument sets the
            ' stream's buffer size.
            fs = System.IO.File.Create(savepath, data.Length - 1)
            fs.Write(data, 0, data.Length - 1)
            fs.Close()
            Return True
        Catch ex As Exception
            ' Any exception from serializing, creating the file or writing it becomes False, so
            ' callers get no error detail.
            Return False
        End Try
    End Function

End Class
