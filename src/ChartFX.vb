' Builds ChartFX charts from the OLAP view behind a ContourGrid and shows each chart in a new tab
' of FrmChartFx. Both public routines pass the grid's view through MakeViewClone, hold the result
' in the module field mview, and fill one chart series per vertical-axis section with one point
' per horizontal-axis section. Point labels come from horizontal datapoint dimension values and
' series names from vertical ones. Generar_Grafico plots the first visible fact, plus the second
' fact in an extra pane when present; Grafico_burbuja pairs a Y series with a size series.
' IdPest_2 numbers the tabs for both routines.
Imports ContourComponents.OLAP
Imports ChartFX.WinForms
Imports System.Math

Module ChartFX

#Region "Variables"
    ' ChartFX is a product for displaying charts according to the needs
    Private mview As ContourView
    ''' <summary>
    ''' Used only in the bubble radius formulas of Grafico_burbuja.
    ''' </summary>
    Private Const Pi As Double = 3.14159265358979
    Public IdPest As Integer = 0
    ''' <summary>
    ''' Incremented before each tab is named, so successive charts from either routine get
    ''' increasing numbers: Graph 1, Graph 2, and so on.
    ''' </summary>
    Public IdPest_2 As Integer = 0
#End Region


#Region "Functions"

    ''' <summary>
    ''' Builds a fresh view over the same slice, keeping only the visible facts in their order and
    ''' the transposed flag. Totals and grand totals are switched off, so the axes hold only detail
    ''' sections and no total rows or columns become series or points. The new view is marked active
    ''' only when the slice is active; callers draw nothing otherwise.
    ''' </summary>
    Private Function MakeViewClone(ByVal MycView As ContourView, _
                ByVal collapse As Boolean) As ContourView
        ' make a clone
        Dim newview As New ContourView(MycView.Slice)

        For Each fact As ViewFact In MycView.VisibleFacts
            ' Each fact is added as visible, so VisibleFacts(0) and VisibleFacts(1) in the callers
            ' are the grid's first two visible facts.
            newview.Facts.Add(New ViewFact(fact.Name, True))
        Next

        newview.Transposed = MycView.Transposed

        ' collapse levels
        If collapse = True Then
            If newview.VerticalAxis.Dims.Count > 1 Then
                ' With collapse set and more than one vertical dimension, drilling back to level 0
                ' leaves fewer vertical sections and therefore fewer series.
                newview.VerticalAxis.DrillDownLevel = 0
            End If
        End If

        ' Hide totals
        newview.NoTotals = True
        newview.NoGrandTotals = True

        ' make it active
        If MycView.Slice.Active Then
            newview.Active = True
        End If

        Return newview

    End Function

    Public Sub Generar_Grafico(ByVal Cgrid As ContourGrid, ByVal StrTab As String, _
                                Optional ByVal BarrasOLineas As Gallery = Gallery.Bar)
        ' Counts the vertical sections handled in the first fill loop; afterwards it equals
        ' VerticalAxis.Length and is the index offset of the second fact's series.
        Dim x As Long
        Dim i As Long
        Dim j As Long
        Dim head As String
        Dim sepLine As String
        Dim myCell As ViewCell
        Dim dp As ContourDatapoint
        Dim value As CalcResult
        Dim value2 As CalcResult
        Dim dim_str As String
        Dim ii As Integer = 0

        head = ""
        sepLine = vbCrLf
        dim_str = ""

        Dim chart As New Chart
        ' make a clone of the view
        mview = MakeViewClone(Cgrid.View.Clone, True)

        If Not mview.Active Then
        Else
            ' Warning, chart should alert for number of series and or number of points < 1000
            If ((mview.VerticalAxis.Length * mview.HorizontalAxis.Length) > 1000) Then
                If MsgBox("El gráfico que va a generar tiene: " & sepLine & FormatNumber(mview.VerticalAxis.Length, 0, , , TriState.True) & " series y" & sepLine & FormatNumber(mview.HorizontalAxis.Length, 0, , , TriState.True) & " puntos por serie." & sepLine & sepLine & "¿Está seguro que quiere dibujar el gráfico?", vbInformation + vbYesNo, "PELRAVEL Visualizer") = vbNo Then
                    Exit Sub
                End If
            End If

            ' clear series and data
            With chart
                .Data.Clear()
                'If the view has more than one fact, make an area graph (one area of vertical axis variable and one area of facts)
                If mview.VisibleFacts.Count > 1 Then
                    ' With two or more facts the series count is doubled. Indexes 0 to Length-1
                    ' hold the first fact, and Length to 2*Length-1 hold the second. Facts after
                    ' the second are not plotted.
                    .Data.Series = (mview.VerticalAxis.Length * 2)
                Else
                    .Data.Series = mview.VerticalAxis.Length
                End If

                .Data.Points = mview.HorizontalAxis.Length

                For j = 0 To mview.VerticalAxis.Length - 1
                    ' Each first-fact series is set to Bar here, independent of BarrasOLineas.
                    .Series(j).Gallery = Gallery.Bar
                    For i = 0 To mview.HorizontalAxis.Length - 1
                        ' Cell is indexed by horizontal section first, then vertical section.
                        myCell = mview.Cell(i, j)
                        value = myCell.GetValue(mview.VisibleFacts(0))
                        If value.IsValid Then
                            dp = mview.HorizontalAxis.Sections(i).Datapoint
                            ' The point label is the last dimension value, prefixed by the first
                            ' and a slash when there are several; values A, B, C give "A/C",
                            ' leaving middle dimensions out.
                            If dp.Cardinality > 0 Then
                                If Not IsNothing(dp.GetDimValue(dp.Cardinality - 1)) Then
                                    dim_str = dp.GetDimValue(dp.Cardinality - 1).ToString
                                    If dp.Cardinality > 1 Then
                                        head = dp.GetDimValue(0).ToString
                                        dim_str = head & "/" & dim_str
                                    End If
                                End If
                            End If
                            ' An invalid cell is plotted as 0 and does not touch the label.
                            ' Because every series writes the same label index i, a label stays
                            ' unset only when all series are invalid at that point.
                            .Data(j, i) = value.Value

                            .AxisX.Labels(i) = dim_str
                            ' Reset so the next point, or the series name built below, does not
                            ' start from this label.
                            dim_str = ""
                        Else
                            .Data(j, i) = 0
                        End If
                    Next

                    ' The series name joins every non-Nothing vertical dimension value with
                    ' slashes, and the trailing slash is trimmed: "North" and "Retail" give
                    ' "North/Retail".
                    If mview.VerticalAxis.Sections(j).Datapoint.Cardinality > 0 Then
                        dp = mview.VerticalAxis.Sections(j).Datapoint
                        For ii = 0 To dp.Cardinality - 1
                            If Not IsNothing(dp.GetDimValue(ii)) Then
                                dim_str = dim_str & dp.GetDimValue(ii).ToString & "/"
                            End If
                        Next

                        If dim_str <> "" Then
                            dim_str = dim_str.Substring(0, dim_str.Length - 1)
                            .Series(j).Text = dim_str
                        Else : .Series(j).Text = ""
                        End If

                    End If

                    dim_str = ""
                    ' Runs once per vertical section, which is what makes x usable as the offset
                    ' in the dual-chart loop.
                    x = x + 1
                Next
                .ContextMenus = True
                .ToolBar.Visible = True
                .DataGrid.Visible = True
                .DataSourceSettings.Style = DataSourceStyles.ExtendedStyles
                .DataGrid.Dock = DockArea.Bottom
                .DataGrid.Font = New Font("Univers Condensed", 8)
                .Highlight.PointAttributes.PointLabels.Visible = True
                .Highlight.Speed = HighlightSpeed.VerySlow
                ' Gallery
                .Gallery = BarrasOLineas
                ' Only the pie gallery gets 3D view.
                If BarrasOLineas = Gallery.Pie Then .View3D.Enabled = True ' Select to do the graph more the intelligible
                .AllSeries.Line.Width = 2
                .AllSeries.MarkerShape = MarkerShape.None
                .AxisX.Staggered = True
                ' "#,0" shows thousands separators and no decimals.
                .AxisX.DataFormat.CustomFormat = "#,0"
                .AxisX.LabelsFormat.CustomFormat = "#,0"
                .AxisX.Font = New Font("Univers Condensed", 8)
                .AxisY.Staggered = True
                .AxisY.DataFormat.CustomFormat = "#,0"
                .AxisY.LabelsFormat.CustomFormat = "#,0"
                .AxisY.Font = New Font("Univers Condensed", 8)
                .LegendBox.Visible = False
                .LegendBox.Font = New Font("Univers Condensed", 8)

            End With

            ' Dual Chart Process
            If (mview.VisibleFacts.Count > 1) Then
                With chart
                    .Panes.Add(New Pane)
                    For j = 0 To mview.VerticalAxis.Length - 1
                        .Series(j + x).Pane = .Panes(1)
                        If BarrasOLineas = Gallery.Pie Then
                            'For 3d we don't allow the second chart, as Chart FX fails
                        Else
                            .Series(j + x).Gallery = BarrasOLineas
                        End If
                        For i = 0 To mview.HorizontalAxis.Length - 1
                            myCell = mview.Cell(i, j)
                            ' Same cell as in the first loop, read for the second visible fact.
                            value2 = myCell.GetValue(mview.VisibleFacts(1))
                            If value2.IsValid Then
                                dp = mview.HorizontalAxis.Sections(i).Datapoint
                                If dp.Cardinality > 0 Then
                                    If Not IsNothing(dp.GetDimValue(dp.Cardinality - 1)) Then
                                        dim_str = dp.GetDimValue(dp.Cardinality - 1).ToString
                                        If dp.Cardinality > 1 Then
                                            head = dp.GetDimValue(0).ToString
                                            dim_str = head & "/" & dim_str
                                        End If
                                    End If
                                End If
                                ' Writes to the upper half of the series created when the count
                                ' was doubled.
                                .Data(x + j, i) = value2.Value
                                .AxisX.Labels(i) = dim_str
                                dim_str = ""
                            Else
                                .Data(x + j, i) = 0
                            End If
                        Next
                        If mview.VerticalAxis.Sections(j).Datapoint.Cardinality > 0 Then
                            dp = mview.VerticalAxis.Sections(j).Datapoint
                            For ii = 0 To dp.Cardinality - 1
                                If Not IsNothing(dp.GetDimValue(ii)) Then
                                    dim_str = dim_str & dp.GetDimValue(ii).ToString & "/"
                                End If
                            Next
                            If dim_str <> "" Then dim_str = dim_str.Substring(0, dim_str.Length - 1)
                            .Series(x + j).Text = dim_str
                        End If
                        dim_str = ""
                    Next

                    .Panes(1).AxisY.Staggered = True
                    .Panes(1).AxisY.DataFormat.CustomFormat = "#,0"
                    .Panes(1).AxisY.LabelsFormat.CustomFormat = "#,0"
                    .Panes(1).AxisY.Font = New Font("Univers Condensed", 8)
                    ' Relative sizes of 17 to 13 give the first fact's pane a slightly larger
                    ' share; each pane title shows its fact's caption.
                    .Panes(0).Proportion = 17
                    .Panes(0).Title.Text = mview.VisibleFacts(0).Caption
                    .Panes(0).Title.Font = New Font("Univers Condensed", 8, FontStyle.Bold)
                    .Panes(0).Separation = 10
                    .Panes(1).Proportion = 13
                    .Panes(1).Title.Text = mview.VisibleFacts(1).Caption
                    .Panes(1).Title.Font = New Font("Univers Condensed", 8, FontStyle.Bold)
                    .Panes(1).Separation = 10
                End With
            End If

            ' Released once all values are in the chart, since nothing after this point reads the
            ' view.
            mview = Nothing

            ' show window
            FrmChartFx.Show()

            With chart
                .Dock = DockStyle.Fill
            End With

            Dim NombreTab As String = "Graph "
            IdPest_2 = IdPest_2 + 1
            ' With StrTab "Sales" and two earlier charts, the tab reads "Graph 3: Sales".
            NombreTab = NombreTab & IdPest_2 & ": " & StrTab

            Dim tab As New FarsiLibrary.Win.FATabStripItem(NombreTab, Nothing)
            FrmChartFx.FatTabCnt.AddTab(tab, True)

            ' The chart was docked to fill, so it occupies the whole new tab.
            tab.Controls.Add(chart)
        End If
    End Sub


    ''' <summary>
    ''' Draws a bubble chart that needs at least two visible facts. The first fact gives the bubble
    ''' size and the second gives the Y value. BubbleSize chooses how the first fact is turned into
    ''' a radius.
    ''' </summary>
    Public Sub Grafico_burbuja(ByVal cgrid As ContourGrid, ByVal StrTab As String, _
                               ByVal BubbleSize As Long)
        Dim p As Long
        Dim i As Long
        Dim j As Long
        Dim i2 As Long
        Dim r As Double
        Dim head As String
        Dim sepLine As String
        Dim myCell As ViewCell
        Dim dp As ContourDatapoint
        Dim value As CalcResult
        Dim value2 As CalcResult
        Dim dim_str As String
        Dim ii As Integer

        dim_str = ""
        sepLine = vbCrLf

        Dim chart As New Chart

        mview = MakeViewClone(cgrid.View.Clone, True)

        If Not mview.Active Then
        ElseIf (mview.VisibleFacts.Count < 2) Then
            MsgBox("Para dibujar un gráfico de burbujas se necesitan dos dimensiones," & sepLine & _
                   "la primera dimensión le da el tamaño a la burbuja," & sepLine & _
                   "la segunda dimensión se graficará en el eje de las 'Y'.", _
                   vbInformation Or vbOKOnly, "PELRAVEL Visualizer")

        Else
            ' Warning, chart should alert for number of series and or number of points < 250
            If ((mview.VerticalAxis.Length * mview.HorizontalAxis.Length) > 250) Then
                If MsgBox("El gráfico que va a generar tiene: " & sepLine & mview.VerticalAxis.Length & " series y" & sepLine & mview.HorizontalAxis.Length & " puntos por serie." & sepLine & sepLine & "¿Está seguro que quiere dibujar el gráfico?", vbInformation + vbYesNo, "PELRAVEL Visualizer") = vbNo Then
                    Exit Sub
                End If
            End If

            ' After the dialog asking, Chart should be cleared
            With chart

                ' clear series and data
                .Data.Clear()
                ' Each vertical section takes two series: one for the Y values and one for the
                ' sizes.
                .Data.Series = (mview.VerticalAxis.Length * 2)
                .Data.Points = mview.HorizontalAxis.Length

                For j = 0 To mview.VerticalAxis.Length - 1
                    ' Gives the pair 2j and 2j+1: j=0 gives i2=0 and p=1, j=1 gives i2=2 and p=3,
                    ' j=2 gives i2=4 and p=5.
                    i2 = p + 1
                    If j = 0 Then i2 = 0
                    p = i2 + 1
                    ' Size series are bound to the secondary Y axis, hidden below, so their
                    ' magnitudes do not set the scale of the visible Y axis.
                    .Series(p).AxisY = .AxisY2
                    For i = 0 To mview.HorizontalAxis.Length - 1
                        myCell = mview.Cell(i, j)
                        value = myCell.GetValue(mview.VisibleFacts(0))
                        value2 = myCell.GetValue(mview.VisibleFacts(1))
                        If value.IsValid Then
                            dp = mview.HorizontalAxis.Sections(i).Datapoint
                            If dp.Cardinality > 0 Then
                                If Not IsNothing(dp.GetDimValue(dp.Cardinality - 1)) Then
                                    dim_str = dp.GetDimValue(dp.Cardinality - 1).ToString
                                    If dp.Cardinality > 1 Then
                                        head = dp.GetDimValue(0).ToString
                                        dim_str = head & "/" & dim_str
                                    End If
                                End If
                            End If

                            ' The Y value comes from the second fact and falls back to 0 when
                            ' invalid; this holds even when the size is valid.
                            .Data(i2, i) = If(value2.IsValid, value2.Value, 0)

                            If value2.IsValid Then
                                ' Case 1 uses the value as the radius. Case 2 treats it as a
                                ' sphere surface 4πr², so 113.1 gives about 3. Case 3 treats it as
                                ' a volume (4/3)πr³, so 33.51 gives about 2.
                                Select Case BubbleSize
                                    Case 1
                                        r = value.Value
                                    Case 2
                                        r = Sqrt(value.Value / (4 * Pi))
                                    Case 3
                                        r = ((value.Value) / ((4 / 3) * Pi)) ^ (1 / 3)
                                End Select
                                .Data(p, i) = r
                            Else
                                ' Without a Y value the size is also forced to 0.
                                .Data(p, i) = 0
                            End If
                            .AxisX.Labels(i) = dim_str
                            dim_str = ""
                        Else
                            ' An invalid first fact zeroes both series of the pair at this point
                            ' and leaves the label unchanged.
                            .Data(i2, i) = 0
                            .Data(p, i) = 0
                        End If
                    Next
                    If mview.VerticalAxis.Sections(j).Datapoint.Cardinality > 0 Then
                        'Datapoint
                        dp = mview.VerticalAxis.Sections(j).Datapoint
                        'añade el nombre de la variable en Y
                        For ii = 0 To dp.Cardinality - 1
                            If Not IsNothing(dp.GetDimValue(ii)) Then
                                dim_str = dim_str & dp.GetDimValue(ii).ToString & "/"
                            End If
                        Next
                        If dim_str <> "" Then dim_str = dim_str.Substring(0, dim_str.Length - 1)
                        ' The Y series takes the joined vertical dimension values as its name, and
                        ' its size partner is named "Size".
                        .Series(i2).Text = dim_str
                        .Series(p).Text = "Size"
                    End If
                    dim_str = ""
                Next
                .ContextMenus = True
                .ToolBar.Visible = True
                .DataGrid.Visible = True
                .DataSourceSettings.Style = DataSourceStyles.ExtendedStyles
                .DataGrid.Dock = DockArea.Bottom
                .DataGrid.Font = New Font("Univers Condensed", 8)
                .Highlight.PointAttributes.PointLabels.Visible = True
                .Highlight.Speed = HighlightSpeed.VerySlow
                .Gallery = Gallery.Bubble
                .AllSeries.Line.Width = 2
                .AllSeries.MarkerShape = MarkerShape.Cube
                .AxisX.Staggered = True
                .AxisX.DataFormat.CustomFormat = "#,0"
                .AxisX.LabelsFormat.CustomFormat = "#,0"
                .AxisX.Font = New Font("Univers Condensed", 8)
                .AxisY.Staggered = True
                .AxisY.DataFormat.CustomFormat = "#,0"
                .AxisY.LabelsFormat.CustomFormat = "#,0"
                .AxisY.Font = New Font("Univers Condensed", 8)
                .LegendBox.Visible = False
                .LegendBox.Font = New Font("Univers Condensed", 8)
                ' Clustered 3D places each series on its own depth row instead of overlapping
                ' them.
                .View3D.Enabled = True
                .View3D.Cluster = True
                .AllSeries.Volume = 500                 ' 500% (five times) approx the maker size
                ' Kept hidden; it only serves as the scale for the size series.
                .AxisY2.Visible = False
                .AxisY2.Staggered = True
                .AxisY2.DataFormat.CustomFormat = "#,0"
                .AxisY2.LabelsFormat.CustomFormat = "#,0"
                .AxisY2.Font = New Font("Univers Condensed", 8)
            End With

            ' Released once the data has been filled, as in Generar_Grafico.
            mview = Nothing

            ' show window
            FrmChartFx.Show()

            chart.Dock = DockStyle.Fill

            Dim NombreTab As String = "Graph "
            IdPest_2 = IdPest_2 + 1
            ' Shares the IdPest_2 counter, so bar and bubble tabs number in one sequence.
            NombreTab = NombreTab & IdPest_2 & ": " & StrTab
            Dim tab As New FarsiLibrary.Win.FATabStripItem(NombreTab, Nothing)
            FrmChartFx.FatTabCnt.AddTab(tab, True)

            tab.Controls.Add(chart)
        End If
    End Sub


#End Region



End Module
