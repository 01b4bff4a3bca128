''' <summary>
''' The structures that ExportData and Export_JiJiaFangAn fill, and the serializer that turns them
''' into the bytes written by OutData.
''' </summary>
Public Module PublicBas
    ''' <summary>
    ''' One region, province, city and county row.
    ''' </summary>
    Public Structure ShenShiXian
        Public quyu As String
        Public sheng As String
        Public shi As String
        Public xian As String
    End Structure
    Public Structure ShenShiXianList
        Public data() As ShenShiXian
    End Structure

    Public Structure JiFeiFangAn
        Public FangAnMingCheng As String
        Public ShengFen As String
        Public ShiXiao As String
        Public JiFeiMoShi As String
        Public JiFeiMingCheng As String
        Public ZhongLiangQuJian As String
        Public QuJianLianDai As String
        Public YouHuiFangAn As String
        Public FuJiaJiaoBen As String
    End Structure
    Public Structure ZhongLiangDuan
        Public FangAnMingCheng As String
        Public ZhongLiangXiaoZhi As Double
        Public ZhongLiangDaZhi As Double
        Public JiFeiMoShi As String
        Public JiFeiMingCheng As String
    End Structure
    Public Structure PiaoShu
        Public JiaGeBiaoMingCheng As String
        Public ShengFen As String
        Public JinE As Double
    End Structure
    Public Structure ShiZhong
        Public JiaGeBiaoMingCheng As String
        Public ShengFen As String
        Public DanJia As Double
        Public FuJiaJinE As Double
        Public ZuiDiShouFei As Double
    End Structure
    Public Structure XuZhong
        Public JiaGeBiaoMingCheng As String
        Public ShengFen As String
        Public ShouZhongJinE As Double
        Public XuZhongJinE As Double
        Public ShouZhongZhongLiang As Double
        Public XuZhongZhongLiang As Double
        Public XiFenZhongLiang As Double
        Public XiFenJinE As Double
    End Structure
    Public Structure ZiDingYi
        Public JiaGeBiaoMingCheng As String
        Public ShengFen As String
        Public ZhongLiangXiaoZhi As Double
        Public ZhongLiangDaZhi As Double
        Public JinE As Double
        Public DiZengDian As String
        Public DiZengZhongLiang As Double
        Public DiZengJinE As Double
        Public FuJiaDanJia As Double
    End Structure
    Public Structure YouHuiFangAn
        Public FangAnMingCheng As String
        Public ZhongLiangXiaoZhi As Double
        Public ZhongLiangDaZhi As Double
        Public MuDeShengFen As String
        Public YouHuiLeiXing As String
        Public YouHuiShuZhi As Double
    End Structure
    Public Structure JiaoBen
        Public JiaoBenMingCheng As String
        Public JiaoBenNeiRong As String
    End Structure
    ''' <summary>
    ''' A whole price scheme: its name and eight tables, each with a placeholder at index 0.
    ''' </summary>
    Public Structure JiFeiFangAnData
        Public jifeifangan_Name As String
        Public jifeifangan_data() As JiFeiFangAn
        Public zhngliangduan_data() As ZhongLiangDuan
        Public piaoshu_data() As PiaoShu
        Public shizhong_data() As ShiZhong
        Public xuzhong_data() As XuZhong
        Public zidingyi_data() As ZiDingYi
        Public youhuifangan_data() As YouHuiFangAn
        Public jiaoben_data() As JiaoBen
    End Structure

    ''' <summary>
    ''' Fills data with obj as XML, followed by one spare byte: the callers write data.Length - 1
    ''' bytes. The file reads back with an XmlSerializer of obj's type.
    ''' </summary>
    Public Sub Serialize(ByVal obj As Object, ByRef data As Byte())
        Dim ms As New System.IO.MemoryStream
        Dim xs As New System.Xml.Serialization.XmlSerializer(obj.GetType())
        xs.Serialize(ms, obj)
        data = ms.ToArray()
        ReDim Preserve data(data.Length)
    End Sub
End Module
