''' <summary>
''' Makes a data file of a test's own in a temporary file.
''' </summary>
Friend Module Data

    Sub NewFile()
        Dim file As String = Path.GetTempFileName()
        IO.File.Delete(file)
        DAL.DataFile.FileName = file
    End Sub

    Sub Unit(ByVal bType As Boolean, ByVal code As String, ByVal cls As String, ByVal balance As Double)
        Dim t As DataTable = DAL.DataFile.Table("CustomerVendor")
        t.Rows.Add(t.Rows.Count + 1, bType, code, code & "名", code & "简", cls, balance)
    End Sub

    ''' <summary>
    ''' A document: trade types go into CommonOrder, finance types into CaiWuOrder.
    ''' </summary>
    Sub Doc(ByVal type As String, ByVal unit As String, ByVal day As String, ByVal money As Double, Optional ByVal code As String = "D")
        Dim table As String = If(CInt(type) >= 17, "CaiWuOrder", "CommonOrder")
        DAL.DataFile.Table(table).Rows.Add(code, type, CDate(day), unit, money, "memo", "maker", "checker")
    End Sub

    Sub SetOption(ByVal name As String, ByVal value As String)
        DAL.DataFile.Table("Option").Rows.Add(name, value)
    End Sub

End Module
