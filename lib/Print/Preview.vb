Imports System.Drawing.Printing

Namespace Print

    Public Class Preview

        ''' <summary>
        ''' A print preview of the table, named cReportName: the column headers on every page, then
        ''' the rows, over as many pages as they need.
        ''' </summary>
        Public Shared Sub Begin(ByVal cReportName As String, ByVal setting As Object, ByVal dt As DataTable)
            Dim doc As New PrintDocument With {.DocumentName = cReportName}
            Dim iRow As Integer
            AddHandler doc.BeginPrint, Sub() iRow = 0
            AddHandler doc.PrintPage, Sub(sender, e) iRow = PrintPage(e, dt, iRow)
            Using dlg As New PrintPreviewDialog With {.Document = doc, .Width = 800, .Height = 600}
                dlg.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' Draws the headers and the rows from iRow on that fit the page; returns the next row.
        ''' </summary>
        Private Shared Function PrintPage(ByVal e As PrintPageEventArgs, ByVal dt As DataTable, ByVal iRow As Integer) As Integer
            Using font As New Font(FontFamily.GenericSansSerif, 9)
                Dim area As Rectangle = e.MarginBounds
                Dim h As Single = font.GetHeight(e.Graphics) + 4
                Dim w As Single = area.Width / Math.Max(dt.Columns.Count, 1)
                Dim y As Single = area.Top
                Dim format As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                For i As Integer = 0 To dt.Columns.Count - 1
                    e.Graphics.DrawString(dt.Columns(i).ColumnName, font, Brushes.Black, New RectangleF(area.Left + i * w, y, w, h), format)
                Next
                y += h
                e.Graphics.DrawLine(Pens.Black, area.Left, y, area.Right, y)
                Do While iRow < dt.Rows.Count And y + h <= area.Bottom
                    For i As Integer = 0 To dt.Columns.Count - 1
                        e.Graphics.DrawString(Convert.ToString(dt.Rows(iRow)(i)), font, Brushes.Black, New RectangleF(area.Left + i * w, y, w, h), format)
                    Next
                    y += h
                    iRow += 1
                Loop
                e.HasMorePages = iRow < dt.Rows.Count
            End Using
            Return iRow
        End Function

    End Class

End Namespace
