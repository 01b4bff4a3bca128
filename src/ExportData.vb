''' <summary>
''' Collects records of four strings (quyu, sheng, shi, xian) into a growable array and writes them
''' to a file. The constructor or IntLoad resets the array to a single unused slot 0. AddOneData
''' appends each call's values without checking for duplicates. OutData serializes the whole list
''' with PublicBas.Serialize and reports success as a Boolean.
''' </summary>
Public Class ExportData
    Private datalist As PublicBas.ShenShiXianList
    Sub New()
        ReDim Me.datalist.data(0)
    End Sub
    Public Sub IntLoad()
        ReDim Me.datalist.data(0)
    End Sub
    Public Sub AddOneData(ByVal quyu As String, ByVal sheng As String, ByVal shi As String, ByVal xian As String)
        Dim kk As Long = UBound(Me.datalist.data)
        ReDim Preserve Me.datalist.data(kk + 1)
        Me.datalist.data(kk + 1).quyu = quyu
        Me.datalist.data(kk + 1).sheng = sheng
        Me.datalist.data(kk + 1).shi = shi
        Me.datalist.data(kk + 1).xian = xian
    End Sub
    Public Function OutData(ByVal savepath As String) As Boolean
        Dim data As Byte()
        Dim fs As System.IO.FileStream
        Try
            PublicBas.Serialize(Me.datalist, data)
            fs = System.IO.File.Create(savepath, data.Length - 1)
            fs.Write(data, 0, data.Length - 1)
            fs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
