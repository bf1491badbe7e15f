' Stand-in for the ChartFX.WinForms chart control, a renderer that is not rebuilt: Chart keeps every
' value that src/ChartFX.vb sets and paints it as plain text.
Imports System.Text

Namespace ChartFX.WinForms

    ''' <summary>
    ''' Only four galleries are declared in this stub, while the ChartFX Gallery enum has more, such
    ''' as Area and Scatter.
    ''' </summary>
    Public Enum Gallery
        Bar
        Lines
        Pie
        Bubble
    End Enum

    Public Enum DataSourceStyles
        ExtendedStyles
    End Enum

    ''' <summary>
    ''' Only Bottom is declared in this stub, while ChartFX can also dock an element Top, Left or
    ''' Right.
    ''' </summary>
    Public Enum DockArea
        Bottom
    End Enum

    Public Enum HighlightSpeed
        VerySlow
    End Enum

    Public Enum MarkerShape
        None
        Cube
    End Enum

    Public Class ValueFormat
        Public Property CustomFormat As String
    End Class

    ''' <summary>A tool bar, data grid, legend box or point labels: only shown or not, docked, with a font.</summary>
    Public Class ChartElement
        Public Property Visible As Boolean
        Public Property Dock As DockArea
        Public Property Font As Font
    End Class

    Public Class Axis
        Inherits ChartElement
        Private ReadOnly mLabels As New Dictionary(Of Integer, String)
        Public Property Staggered As Boolean
        Public ReadOnly Property DataFormat As New ValueFormat
        Public ReadOnly Property LabelsFormat As New ValueFormat

        Public Property Labels(ByVal index As Integer) As String
            Get
                Dim text As String = Nothing
                Return If(mLabels.TryGetValue(index, text), text, "")
            End Get
            Set(ByVal value As String)
                mLabels(index) = value
            End Set
        End Property
    End Class

    Public Class Title
        Public Property Text As String = ""
        Public Property Font As Font
    End Class

    Public Class Pane
        Public Property Proportion As Integer
        Public Property Separation As Integer
        Public ReadOnly Property Title As New Title
        Public ReadOnly Property AxisY As New Axis
    End Class

    Public Class SeriesAttributes
        Public Property Gallery As Gallery
        Public Property Text As String = ""
        Public Property Pane As Pane
        Public Property AxisY As Axis
    End Class

    Public Class LineAttributes
        Public Property Width As Integer
    End Class

    Public Class AllSeriesAttributes
        Public ReadOnly Property Line As New LineAttributes
        Public Property MarkerShape As MarkerShape
        Public Property Volume As Integer
    End Class

    Public Class PointAttributes
        Public ReadOnly Property PointLabels As New ChartElement
    End Class

    Public Class HighlightAttributes
        Public ReadOnly Property PointAttributes As New PointAttributes
        Public Property Speed As HighlightSpeed
    End Class

    Public Class View3D
        Public Property Enabled As Boolean
        Public Property Cluster As Boolean
    End Class

    Public Class DataSourceSettings
        Public Property Style As DataSourceStyles
    End Class

    ''' <summary>The values of the chart: Data(series, point).</summary>
    Public Class ChartData
        Private mValues(-1, -1) As Double
        Private mSeries As Integer
        Private mPoints As Integer

        Public Sub Clear()
            Series = 0
            Points = 0
        End Sub

        Public Property Series As Integer
            Get
                Return mSeries
            End Get
            Set(ByVal value As Integer)
                mSeries = value
                ReDim mValues(mSeries - 1, mPoints - 1)
            End Set
        End Property

        Public Property Points As Integer
            Get
                Return mPoints
            End Get
            Set(ByVal value As Integer)
                mPoints = value
                ReDim mValues(mSeries - 1, mPoints - 1)
            End Set
        End Property

        Default Public Property Item(ByVal serie As Integer, ByVal point As Integer) As Double
            Get
                Return mValues(serie, point)
            End Get
            Set(ByVal value As Double)
                mValues(serie, point) = value
            End Set
        End Property
    End Class

    Public Class Chart
        Inherits Control
        Private ReadOnly mSeries As New List(Of SeriesAttributes)
        Private mGallery As Gallery

        Public ReadOnly Property Data As New ChartData
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property AxisY2 As New Axis
        Public ReadOnly Property Panes As New List(Of Pane) From {New Pane}
        Public ReadOnly Property View3D As New View3D
        Public ReadOnly Property AllSeries As New AllSeriesAttributes
        Public ReadOnly Property LegendBox As New ChartElement
        Public ReadOnly Property ToolBar As New ChartElement
        Public ReadOnly Property DataGrid As New ChartElement
        Public ReadOnly Property DataSourceSettings As New DataSourceSettings
        Public ReadOnly Property Highlight As New HighlightAttributes
        Public Property ContextMenus As Boolean

        ''' <summary>A series not yet used starts with the chart's gallery, in the first pane.</summary>
        Public ReadOnly Property Series(ByVal index As Integer) As SeriesAttributes
            Get
                While mSeries.Count <= index
                    mSeries.Add(New SeriesAttributes With {.Gallery = mGallery, .Pane = Panes(0), .AxisY = AxisY})
                End While
                Return mSeries(index)
            End Get
        End Property

        ''' <summary>Setting the chart's gallery sets every series' gallery.</summary>
        Public Property Gallery As Gallery
            Get
                Return mGallery
            End Get
            Set(ByVal value As Gallery)
                mGallery = value
                For Each serie In mSeries
                    serie.Gallery = value
                Next
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim text As New StringBuilder(mGallery.ToString & If(View3D.Enabled, " 3D", "") & vbCrLf)
            For Each pane In Panes
                text.AppendLine().AppendLine(pane.Title.Text).Append("".PadRight(24))
                For i = 0 To Data.Points - 1
                    text.Append(AxisX.Labels(i).PadLeft(14))
                Next
                text.AppendLine()
                For k = 0 To Data.Series - 1
                    If Series(k).Pane Is pane Then
                        text.Append(Series(k).Text.PadRight(24))
                        For i = 0 To Data.Points - 1
                            text.Append(Data(k, i).ToString("#,0.##").PadLeft(14))
                        Next
                        text.AppendLine()
                    End If
                Next
            Next
            Using font As New Font(FontFamily.GenericMonospace, 9)
                e.Graphics.DrawString(text.ToString, font, Brushes.Black, 4, 4)
            End Using
        End Sub
    End Class

End Namespace
