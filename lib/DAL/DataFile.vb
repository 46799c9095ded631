Imports System.IO

Namespace DAL

    ''' <summary>
    ''' The ERP's tables, kept in one XML file read into a DataSet. The host sets FileName; what a
    ''' job changes is written back with Save.
    ''' </summary>
    Public Class DataFile
        Private Shared _FileName As String
        Private Shared _Data As DataSet

        Public Shared Property FileName() As String
            Get
                Return _FileName
            End Get
            Set(ByVal value As String)
                _FileName = value
                _Data = Nothing
            End Set
        End Property

        ''' <summary>
        ''' The tables, read from the file on first use.
        ''' </summary>
        Public Shared ReadOnly Property Data() As DataSet
            Get
                If _Data Is Nothing Then
                    _Data = CreateSchema()
                    If File.Exists(_FileName) Then _Data.ReadXml(_FileName, XmlReadMode.IgnoreSchema)
                    ' A value the file leaves out takes its column's default.
                    For Each dt As DataTable In _Data.Tables
                        For Each r As DataRow In dt.Rows
                            For Each col As DataColumn In dt.Columns
                                If IsDBNull(r(col)) Then r(col) = col.DefaultValue
                            Next
                        Next
                    Next
                End If
                Return _Data
            End Get
        End Property

        Public Shared Function Table(ByVal name As String) As DataTable
            Return Data.Tables(name)
        End Function

        Public Shared Sub Save()
            Data.WriteXml(_FileName)
        End Sub

        ''' <summary>
        ''' The value of an option, or "" when the file has none.
        ''' </summary>
        Public Shared Function getOption(ByVal cName As String) As String
            For Each r As DataRow In Table("Option").Rows
                If r("cName") = cName Then Return r("cValue").ToString
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Every table and its typed columns.
        ''' </summary>
        Private Shared Function CreateSchema() As DataSet
            Dim ds As New DataSet("Data")
            Dim order As String() = {"cCode", "cVouchType", "dDate:D", "cDWCode", "iMoney:N", "cMemo", "cMaker", "cChecker"}
            AddTable(ds, "GradeBase", "iType:I", "cCode", "cName")
            AddTable(ds, "CustomerVendor", "iId:I", "bType:B", "cDWCode", "cDWName", "cDWAbbName", "cDWCCode", _
                     "iBalance:N", "cDef1", "cDef2", "cDef3")
            AddTable(ds, "CommonOrder", order)
            AddTable(ds, "CaiWuOrder", order)
            AddTable(ds, "Define", "cField", "cCaption")
            AddTable(ds, "Option", "cName", "cValue")
            AddTable(ds, "GridSetting", "cFormKey", "cGridName", "cColumn", "iIndex:I", "iWidth:I", "bVisible:B")
            Return ds
        End Function

        ''' <summary>
        ''' A column is "name:kind", kind I integer, B boolean, N number, D date; plain is text.
        ''' </summary>
        Private Shared Sub AddTable(ByVal ds As DataSet, ByVal name As String, ByVal ParamArray columns As String())
            Dim dt As DataTable = ds.Tables.Add(name)
            For Each col As String In columns
                Dim p As String() = col.Split(":"c)
                Dim kind As String = If(p.Length > 1, p(1), "")
                Select Case kind
                    Case "I" : dt.Columns.Add(p(0), GetType(Integer)).DefaultValue = 0
                    Case "B" : dt.Columns.Add(p(0), GetType(Boolean)).DefaultValue = False
                    Case "N" : dt.Columns.Add(p(0), GetType(Double)).DefaultValue = 0.0
                    Case "D" : dt.Columns.Add(p(0), GetType(Date)).DateTimeMode = DataSetDateTime.Unspecified
                    Case Else : dt.Columns.Add(p(0), GetType(String)).DefaultValue = ""
                End Select
            Next
        End Sub
    End Class

End Namespace
