' Stand-in for the .NET Framework's chart control (System.Windows.Forms.DataVisualization.Charting), whose Mono
' build throws NotImplementedException in BeginInit, EndInit, ChartAreas.Add and Series.Add. Only the types and
' members that Melvirel calls (frmSubstitutes_Reason's designer and CreateChart): a Chart control holding chart
' areas, legends and series of points, which paints the first series' points as plain bars with their labels.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As New ChartAreaCollection
        Public ReadOnly Property Legends As New LegendCollection
        Public ReadOnly Property Series As New SeriesCollection

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ''' <summary>
        ''' Draws only the first series, as bars scaled to its largest Y value (at least 1) with
        ''' axis labels below; chart areas, legends, axis intervals and chart types are not used,
        ''' unlike the .NET chart, which draws every series by its chart type with axes and legends.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Series.Count = 0 OrElse Series(0).Points.Count = 0 Then Return
            Dim points = Series(0).Points
            Dim top = Math.Max(1.0, points.Max(Function(p) p.YValues(0)))
            Dim slot = ClientSize.Width / points.Count
            Dim high = ClientSize.Height - Font.Height - 2
            For i = 0 To points.Count - 1
                Dim h = CSng(high * points(i).YValues(0) / top)
                e.Graphics.FillRectangle(Brushes.SteelBlue, CSng(i * slot + slot / 4), high - h, CSng(slot / 2), h)
                e.Graphics.DrawString(points(i).AxisLabel, Font, Brushes.Black, CSng(i * slot), high + 1)
                If Series(0).IsValueShownAsLabel Then e.Graphics.DrawString(points(i).YValues(0).ToString(), Font, Brushes.Black, CSng(i * slot + slot / 4), Math.Max(0, high - h - Font.Height))
            Next
        End Sub
    End Class

    Public MustInherit Class ChartNamedElement
        Public Property Name As String
    End Class

    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                Return Me.First(Function(x) x.Name = name)
            End Get
        End Property
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Public ReadOnly Property AxisX As New Axis
    End Class

    Public Class Axis
        Public Property Interval As Double
    End Class

    Public Class Legend
        Inherits ChartNamedElement
    End Class

    Public Class Series
        Inherits ChartNamedElement
        Public ReadOnly Property Points As New DataPointCollection
        Public Property IsValueShownAsLabel As Boolean
    End Class

    Public Class DataPoint
        Public Property AxisLabel As String
        Public Property YValues As Double()
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Public Overloads Function Add(name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Public Function AddXY(xValue As Object, ParamArray yValue As Object()) As Integer
            Add(New DataPoint With {.AxisLabel = Convert.ToString(xValue), .YValues = yValue.Select(Function(y) Convert.ToDouble(y)).ToArray()})
            Return Count - 1
        End Function
    End Class
End Namespace
