Imports System.IO
Imports System.Text

Namespace ExportExcel

    Public Class DataToExcel

        ''' <summary>
        ''' Asks where to save and writes the table there as a CSV file that Excel opens: UTF-8
        ''' with BOM, a header row, then the rows. A cancelled dialog writes nothing.
        ''' </summary>
        Public Shared Sub toExcel(ByVal dt As DataTable)
            Using dlg As New SaveFileDialog With {.Filter = "CSV (*.csv)|*.csv", .DefaultExt = "csv", .FileName = dt.TableName}
                If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                Using w As New StreamWriter(dlg.FileName, False, New UTF8Encoding(True))
                    w.WriteLine(String.Join(",", dt.Columns.Cast(Of DataColumn).Select(Function(c) Field(c.ColumnName))))
                    For Each r As DataRow In dt.Rows
                        w.WriteLine(String.Join(",", r.ItemArray.Select(Function(v) Field(Convert.ToString(v)))))
                    Next
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' A CSV field: quoted, with quotes doubled, where it holds a comma, quote or line break.
        ''' </summary>
        Private Shared Function Field(ByVal text As String) As String
            If text.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return text
            Return """" & text.Replace("""", """""") & """"
        End Function

    End Class

End Namespace
