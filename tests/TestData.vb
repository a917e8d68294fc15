Imports System.IO
Imports NPOI.HSSF.UserModel

''' <summary>Inspection sheets written with NPOI as a user's .xls would be, and the steps that drive the main window.</summary>
Friend Module TestData
    ''' <summary>Writes the headings to row 1 and the rows below them; returns the file's path.</summary>
    Function WriteSheet(ByVal headings() As String, ByVal rows As IEnumerable(Of Double()), Optional ByVal sheetName As String = "Sheet1") As String
        Dim book As New HSSFWorkbook
        Dim sheet = book.CreateSheet(sheetName)
        Dim r As Integer = 0
        Dim head = sheet.CreateRow(0)
        For c As Integer = 0 To headings.Length - 1
            head.CreateCell(c).SetCellValue(headings(c))
        Next
        For Each values In rows
            r += 1
            Dim row = sheet.CreateRow(r)
            For c As Integer = 0 To values.Length - 1
                row.CreateCell(c).SetCellValue(values(c))
            Next
        Next
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using
        Return file
    End Function

    ''' <summary>
    ''' Records of rank before, rank after, interval (1 to 5 years) and factors, drawn from the
    ''' hazards θ(i) = beta(0, i) + Σ beta(m, i)·x(m) of ranks i = 1..JMAX-1, rank JMAX absorbing.
    ''' Factor m is drawn evenly from 0 to 10.
    ''' </summary>
    Function Simulate(ByVal n As Integer, ByVal seed As Integer, ByVal beta(,) As Double) As List(Of Double())
        Dim rand As New Random(seed)
        Dim factors As Integer = beta.GetLength(0) - 1
        Dim jmax As Integer = beta.GetLength(1) + 1
        Dim records As New List(Of Double())
        For k As Integer = 1 To n
            Dim x(factors - 1) As Double
            For m As Integer = 0 To factors - 1
                x(m) = Math.Round(rand.NextDouble() * 10, 1)
            Next
            Dim before As Integer = rand.Next(1, jmax)
            Dim z As Double = rand.Next(1, 6)
            Dim rank As Integer = before
            Dim t As Double = 0
            Do While rank < jmax
                Dim theta As Double = beta(0, rank - 1)
                For m As Integer = 1 To factors
                    theta += beta(m, rank - 1) * x(m - 1)
                Next
                t += -Math.Log(1 - rand.NextDouble()) / theta
                If t > z Then Exit Do
                rank += 1
            Loop
            Dim record As New List(Of Double) From {before, rank, z}
            record.AddRange(x)
            records.Add(record.ToArray())
        Next
        Return records
    End Function

    ''' <summary>Reads the file through インプット as a user would; returns the texts of the dialogs seen.</summary>
    Function Input(ByVal form As MainForm, ByVal file As String) As List(Of String)
        form.OpenFileDialog1.FileName = file
        Using dialogs As New Dialogs(Dialogs.Click("Open"), Dialogs.Answer(DialogResult.OK))
            form.bt_datainput.PerformClick()
            Return dialogs.Seen
        End Using
    End Function

    ''' <summary>The main window, shown, after インプット has read the file.</summary>
    Function Opened(ByVal file As String) As MainForm
        Dim form As New MainForm
        form.Show()
        Input(form, file)
        Return form
    End Function

    ''' <summary>Which of インプット, 推計, 表示 and 保存 are enabled, as 1s and 0s.</summary>
    Function Steps(ByVal form As MainForm) As String
        Return String.Concat(Enumerable.Range(0, 4).Select(Function(i) If(form.Panel1.Controls(i).Enabled, "1", "0")))
    End Function

    Function Record(ByVal ParamArray values() As Double) As Double()
        Return values
    End Function
End Module
