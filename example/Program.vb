''' <summary>
''' The host's part, as the ERP's main program plays it: points the data layer at the data file
''' and opens the report form named (or numbered) on the command line.
''' Usage: Example.exe DATAFILE FORM, FORM a CusVenReport.Forms name such as A02应收帐簿, or 0-7.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        DAL.DataFile.FileName = args(0)
        Application.Run(CusVenReport.Report.CreateForm([Enum].Parse(GetType(CusVenReport.Forms), args(1))))
    End Sub
End Module
