<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the forms as a user does: a timer answers the dialog that a step opens.
''' </summary>
Friend Module UI

    ''' <summary>
    ''' A fresh copy of the sample data file, and the data layer pointed at it.
    ''' </summary>
    Function UseSample() As String
        Dim file As String = Path.GetTempFileName()
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.xml"), file, True)
        DAL.DataFile.FileName = file
        Return file
    End Function

    ''' <summary>
    ''' Runs act; the first form titled title (or of that type name) that shows meanwhile is handed to answer.
    ''' </summary>
    Sub Answer(ByVal title As String, ByVal answer As Action(Of Form), ByVal act As Action)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If (f.Text = title Or f.GetType.Name = title) And f.Visible Then
                                       t.Stop()
                                       answer(f)
                                       Exit Sub
                                   End If
                               Next
                           End Sub
        t.Start()
        act()
        t.Stop()
    End Sub

    ''' <summary>
    ''' Fills the query dialog and presses its OK.
    ''' </summary>
    Function Query(ByVal code1 As String, ByVal code2 As String, ByVal date1 As String, ByVal date2 As String) As Action(Of Form)
        Return Sub(f)
                   Find(f, "txtDWCode1").Text = code1
                   Find(f, "txtDWCode2").Text = code2
                   Find(f, "txtDate1").Text = date1
                   Find(f, "txtDate2").Text = date2
                   CType(Find(f, "btnOK"), Button).PerformClick()
               End Sub
    End Function

    Function Find(ByVal parent As System.Windows.Forms.Control, ByVal name As String) As System.Windows.Forms.Control
        Return parent.Controls.Find(name, True)(0)
    End Function

    Function Grid(ByVal f As Form) As DataGridView
        Return Find(f, "dg1")
    End Function

    ''' <summary>
    ''' The grid's cell texts by row, under the column headers.
    ''' </summary>
    Function Cell(ByVal g As DataGridView, ByVal row As Integer, ByVal header As String) As String
        For Each col As DataGridViewColumn In g.Columns
            If col.HeaderText = header Then Return Convert.ToString(g.Rows(row).Cells(col.Index).Value)
        Next
        Throw New ArgumentException(header)
    End Function

    ''' <summary>
    ''' Opens a report form as the host does, answering its query dialog.
    ''' </summary>
    Function Open(ByVal id As Forms, Optional ByVal query As Action(Of Form) = Nothing) As Form
        Dim f As Form = Report.CreateForm(id)
        Answer("查询", If(query, Sub(q) q.Close()), Sub() f.Show())
        Return f
    End Function

End Module

Friend Module Mouse

    ''' <summary>
    ''' Double-clicks on the screen at the point of the control (xdotool), then pumps messages
    ''' until done() or ten seconds have passed.
    ''' </summary>
    Sub DoubleClick(ByVal c As System.Windows.Forms.Control, ByVal pt As Drawing.Point, ByVal done As Func(Of Boolean))
        Dim p As Drawing.Point = c.PointToScreen(pt)
        Application.DoEvents()
        Process.Start("xdotool", String.Format("mousemove {0} {1} click --repeat 2 --delay 80 1", p.X, p.Y))
        Dim until As Date = Now.AddSeconds(10)
        Do While Not done() And Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Clicks a toolbar button of the form, and waits until the form has handled it.
    ''' </summary>
    Sub Click(ByVal f As Form, ByVal item As String)
        Dim ts As ToolStrip = Find(f, "TS")
        Dim b As Drawing.Rectangle = ts.Items(item).Bounds
        Dim done As Boolean
        Dim handler As ToolStripItemClickedEventHandler = Sub() done = True
        AddHandler ts.ItemClicked, handler
        Dim p As Drawing.Point = ts.PointToScreen(New Drawing.Point(b.X + b.Width \ 2, b.Y + b.Height \ 2))
        Application.DoEvents()
        Process.Start("xdotool", String.Format("mousemove {0} {1} click 1", p.X, p.Y))
        Dim until As Date = Now.AddSeconds(10)
        Do While Not done And Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        RemoveHandler ts.ItemClicked, handler
    End Sub

    ''' <summary>
    ''' Double-clicks a grid cell.
    ''' </summary>
    Sub DoubleClickCell(ByVal g As DataGridView, ByVal row As Integer, ByVal done As Func(Of Boolean))
        Dim r As Drawing.Rectangle = g.GetCellDisplayRectangle(0, row, False)
        DoubleClick(g, New Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2), done)
    End Sub

End Module

Friend Module Cells

    Function Column(ByVal g As DataGridView, ByVal header As String) As String()
        Return Enumerable.Range(0, g.RowCount).Select(Function(i) Cell(g, i, header)).ToArray
    End Function

    ''' <summary>
    ''' Types text into the row's balance cell as a user does; False where the edit is refused.
    ''' </summary>
    Function Edit(ByVal g As DataGridView, ByVal row As Integer, ByVal text As String) As Boolean
        Dim col As DataGridViewColumn = g.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.HeaderText.EndsWith("余额"))
        g.CurrentCell = g.Rows(row).Cells(col.Index)
        If Not g.BeginEdit(True) Then Return False
        g.EditingControl.Text = text
        g.EndEdit()
        Return True
    End Function

End Module
