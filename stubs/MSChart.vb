' Stand-in for the MSChart ActiveX control (AxMSChart20Lib / MSChart20Lib), a Windows renderer
' that can't be had here. It keeps only what MainForm sets and paints it plainly: the title, one
' filled band per column in its fill colour, stacked by the values passed, the row labels under
' the plot and the column labels as a legend.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace MSChart20Lib
    Public Enum VtChChartType
        VtChChartType2dArea
    End Enum
    Public Enum VtChSeriesType
        VtChSeriesType2dBar
    End Enum
    Public Enum VtChLocationType
        VtChLocationTypeRight
    End Enum
    Public Enum VtChAxisId
        VtChAxisIdX
        VtChAxisIdY
    End Enum
    Public Enum VtHorizontalAlignment
        VtHorizontalAlignmentLeft
        VtHorizontalAlignmentCenter
        VtHorizontalAlignmentRight
    End Enum
    Public Enum VtOrientation
        VtOrientationHorizontal
        VtOrientationVertical
    End Enum

    Public Class VtFont
        Public Size As Single = 9
    End Class
    Public Class TextLayout
        Public HorzAlignment As VtHorizontalAlignment = VtHorizontalAlignment.VtHorizontalAlignmentCenter
        Public Orientation As VtOrientation = VtOrientation.VtOrientationHorizontal
    End Class
    Public Class Title
        Public Text As String = ""
        Public ReadOnly TextLayout As New TextLayout
        Public ReadOnly VtFont As New VtFont
    End Class
    Public Class LegendLocation
        Public Visible As Boolean
        Public LocationType As VtChLocationType
    End Class
    Public Class Legend
        Public ReadOnly Location As New LegendLocation
    End Class
    Public Class ValueScale
        Public Auto As Boolean = True
        Public Maximum As Double = 100
        Public MajorDivision As Integer = 5
    End Class
    Public Class Axis
        Public ReadOnly AxisTitle As New Title
        Public ReadOnly ValueScale As New ValueScale
    End Class
    Public Class VtColor
        Public Automatic As Boolean = True
        Public Color As Color = Color.Gray
        Public Sub [Set](ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
            Color = Color.FromArgb(r, g, b)
        End Sub
    End Class
    Public Class Brush
        Public ReadOnly FillColor As New VtColor
    End Class
    Public Class DataPoint
        Public ReadOnly Brush As New Brush
    End Class
    ''' <summary>Item(-1) stands for every point of the series.</summary>
    Public Class DataPoints
        Private ReadOnly all As New DataPoint
        ''' <summary>
        ''' The index is ignored: -1 or a point number gives the same shared DataPoint, so one fill
        ''' colour serves the whole series, while in MSChart only -1 stands for all points and a
        ''' point number gives that point alone.
        ''' </summary>
        Public Function Item(ByVal index As Integer) As DataPoint
            Return all
        End Function
    End Class
    Public Class Series
        Public ReadOnly DataPoints As New DataPoints
    End Class
    Public Class Plot
        Private ReadOnly axes() As Axis = {New Axis, New Axis}
        Friend ReadOnly Series As New List(Of Series)
        Public ReadOnly Property Axis(ByVal id As VtChAxisId) As Axis
            Get
                Return axes(id)
            End Get
        End Property
        Public ReadOnly Property SeriesCollection(ByVal index As Integer) As Series
            Get
                Return Series(index - 1)
            End Get
        End Property
    End Class
    Public Class DataGrid
        Friend ReadOnly ColumnLabels As New Dictionary(Of Integer, String)
        Friend ReadOnly RowLabels As New Dictionary(Of Integer, String)
        ''' <summary>
        ''' labelIndex is ignored, so each column and row keeps a single label, where MSChart keeps
        ''' a separate label for each label level.
        ''' </summary>
        Public Property ColumnLabel(ByVal column As Integer, ByVal labelIndex As Integer) As String
            Get
                Return If(ColumnLabels.ContainsKey(column), ColumnLabels(column), "")
            End Get
            Set(ByVal value As String)
                ColumnLabels(column) = value
            End Set
        End Property
        Public Property RowLabel(ByVal row As Integer, ByVal labelIndex As Integer) As String
            Get
                Return If(RowLabels.ContainsKey(row), RowLabels(row), "")
            End Get
            Set(ByVal value As String)
                RowLabels(row) = value
            End Set
        End Property
    End Class
End Namespace

Namespace AxMSChart20Lib
    Public Class AxMSChart
        Inherits Control
        Implements ISupportInitialize

        Public ContainingControl As ContainerControl
        Public DataSource As Object
        Public OcxState As AxHost.State
        ''' <summary>
        ''' chartType and SeriesType are only stored here, and OnPaint always draws filled bands
        ''' whatever they hold, while MSChart draws the chart type that is set.
        ''' </summary>
        Public chartType As MSChart20Lib.VtChChartType
        Public SeriesType As MSChart20Lib.VtChSeriesType
        Public ReadOnly Legend As New MSChart20Lib.Legend
        Public ReadOnly Title As New MSChart20Lib.Title
        Public ReadOnly Plot As New MSChart20Lib.Plot
        Public ReadOnly DataGrid As New MSChart20Lib.DataGrid
        Public Row As Integer = 1
        Public Column As Integer = 1
        Private values(0, 0) As Double
        Private nRow, nColumn As Integer

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            BackColor = Color.White
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing and OcxState is never read, so no designer-saved state
        ''' is applied, unlike AxHost, which loads the control's state from OcxState.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property ColumnCount As Integer
            Get
                Return nColumn
            End Get
            Set(ByVal value As Integer)
                nColumn = value
                Do While Plot.Series.Count < value
                    Plot.Series.Add(New MSChart20Lib.Series)
                Loop
                ResizeValues(nRow, nColumn)
            End Set
        End Property
        Public Property RowCount As Integer
            Get
                Return nRow
            End Get
            Set(ByVal value As Integer)
                nRow = value
                ResizeValues(nRow, nColumn)
            End Set
        End Property
        ''' <summary>The value of the cell at Row and Column, both counted from 1.</summary>
        Public Property Data As Double
            Get
                Return values(Row - 1, Column - 1)
            End Get
            Set(ByVal value As Double)
                values(Row - 1, Column - 1) = value
                Invalidate()
            End Set
        End Property

        ''' <summary>A new grid of zeros; MainForm sets the counts before it sets the data.</summary>
        Private Sub ResizeValues(ByVal rows As Integer, ByVal cols As Integer)
            ReDim values(Math.Max(rows, 1) - 1, Math.Max(cols, 1) - 1)
        End Sub

        Private Function FontOf(ByVal t As MSChart20Lib.Title) As Font
            Return New Font(Font.FontFamily, t.VtFont.Size)
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim yAxis As MSChart20Lib.Axis = Plot.Axis(MSChart20Lib.VtChAxisId.VtChAxisIdY)
            Dim xAxis As MSChart20Lib.Axis = Plot.Axis(MSChart20Lib.VtChAxisId.VtChAxisIdX)
            Dim small As New Font(Font.FontFamily, 8)

            ' Title, aligned as TextLayout says.
            Dim titleFont As Font = FontOf(Title)
            Dim titleSize As SizeF = g.MeasureString(Title.Text, titleFont)
            Dim tx As Single = (Width - titleSize.Width) / 2
            If Title.TextLayout.HorzAlignment = MSChart20Lib.VtHorizontalAlignment.VtHorizontalAlignmentLeft Then tx = 4
            If Title.TextLayout.HorzAlignment = MSChart20Lib.VtHorizontalAlignment.VtHorizontalAlignmentRight Then tx = Width - titleSize.Width - 4
            g.DrawString(Title.Text, titleFont, Brushes.Black, tx, 4)

            Dim legendWidth As Integer = If(Legend.Location.Visible, 90, 0)
            Dim plotRect As New Rectangle(60, CInt(titleSize.Height) + 12, Width - 80 - legendWidth, Height - CInt(titleSize.Height) - 60)
            If plotRect.Width < 10 OrElse plotRect.Height < 10 OrElse nRow = 0 OrElse nColumn = 0 Then Exit Sub

            Dim max As Double = yAxis.ValueScale.Maximum
            If yAxis.ValueScale.Auto Then
                max = 0
                For Each v As Double In values
                    max = Math.Max(max, v)
                Next
                If max <= 0 Then max = 1
            End If
            Dim xStep As Single = plotRect.Width / Math.Max(nRow - 1, 1)
            Dim yOf = Function(v As Double) CSng(plotRect.Bottom - Math.Min(Math.Max(v, 0), max) / max * plotRect.Height)

            ' The largest column first, so each smaller one lies over it and the bands show.
            For j As Integer = nColumn - 1 To 0 Step -1
                Dim pts As New List(Of PointF)
                pts.Add(New PointF(plotRect.Left, plotRect.Bottom))
                For i As Integer = 0 To nRow - 1
                    pts.Add(New PointF(plotRect.Left + i * xStep, yOf(values(i, j))))
                Next
                pts.Add(New PointF(plotRect.Left + (nRow - 1) * xStep, plotRect.Bottom))
                Using b As New SolidBrush(Plot.Series(j).DataPoints.Item(-1).Brush.FillColor.Color)
                    g.FillPolygon(b, pts.ToArray())
                End Using
            Next

            ' Axes, Y ticks and row labels.
            g.DrawRectangle(Pens.Black, plotRect)
            Dim div As Integer = Math.Max(yAxis.ValueScale.MajorDivision, 1)
            For k As Integer = 0 To div
                Dim v As Double = max * k / div
                Dim y As Single = yOf(v)
                g.DrawLine(Pens.Black, plotRect.Left - 4, y, plotRect.Left, y)
                Dim s As String = v.ToString("0.##")
                g.DrawString(s, small, Brushes.Black, plotRect.Left - 6 - g.MeasureString(s, small).Width, y - 6)
            Next
            For i As Integer = 0 To nRow - 1
                Dim s As String = DataGrid.RowLabel(i + 1, 1)
                If s <> "" Then
                    Dim x As Single = plotRect.Left + i * xStep
                    g.DrawLine(Pens.Black, x, plotRect.Bottom, x, plotRect.Bottom + 4)
                    g.DrawString(s, small, Brushes.Black, x - g.MeasureString(s, small).Width / 2, plotRect.Bottom + 4)
                End If
            Next

            ' Axis titles; the Y one turned when its layout is vertical.
            Dim xFont As Font = FontOf(xAxis.AxisTitle)
            Dim xs As SizeF = g.MeasureString(xAxis.AxisTitle.Text, xFont)
            g.DrawString(xAxis.AxisTitle.Text, xFont, Brushes.Black, plotRect.Left + (plotRect.Width - xs.Width) / 2, plotRect.Bottom + 20)
            Dim yFont As Font = FontOf(yAxis.AxisTitle)
            Dim ys As SizeF = g.MeasureString(yAxis.AxisTitle.Text, yFont)
            Dim state As GraphicsState = g.Save()
            If yAxis.AxisTitle.TextLayout.Orientation = MSChart20Lib.VtOrientation.VtOrientationVertical Then
                g.TranslateTransform(4, plotRect.Top + (plotRect.Height + ys.Width) / 2)
                g.RotateTransform(-90)
                g.DrawString(yAxis.AxisTitle.Text, yFont, Brushes.Black, 0, 0)
            Else
                g.DrawString(yAxis.AxisTitle.Text, yFont, Brushes.Black, 2, plotRect.Top - ys.Height)
            End If
            g.Restore(state)

            ' Legend: one swatch and column label a line, top row the last column as it is the top band.
            If Legend.Location.Visible Then
                Dim lx As Integer = plotRect.Right + 12
                For j As Integer = nColumn - 1 To 0 Step -1
                    Dim ly As Integer = plotRect.Top + (nColumn - 1 - j) * 18
                    Using b As New SolidBrush(Plot.Series(j).DataPoints.Item(-1).Brush.FillColor.Color)
                        g.FillRectangle(b, lx, ly + 2, 12, 12)
                    End Using
                    g.DrawRectangle(Pens.Black, lx, ly + 2, 12, 12)
                    g.DrawString(DataGrid.ColumnLabel(j + 1, 1), small, Brushes.Black, lx + 16, ly)
                Next
            End If
        End Sub
    End Class
End Namespace
