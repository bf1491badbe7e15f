Imports System.IO
Imports System.Windows.Forms
Imports ChartFX.WinForms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Each test opens a CSV through frmPass's own routine, then clicks a chart button.</summary>
Public Class ChartFXTests

    ''' <summary>
    ''' frmPass.Abrir types a column Double only when every value parses, so Region, Tienda and Mes
    ''' become dimensions (Region and Tienda vertical, Mes horizontal) and Unidades becomes a fact.
    ''' </summary>
    Private Const Cabecera As String = "Region,Tienda,Mes,Unidades"
    ''' <summary>
    ''' The Unidades sums by region and month are Norte Ene 10 + 7 = 17, Norte Feb 5, Sur Ene 3 and
    ''' Sur Feb 4, with a total of 29, and the chart tests check these sums.
    ''' </summary>
    Private Shared ReadOnly Filas As String() = {"Norte,N1,Ene,10", "Norte,N1,Feb,5", "Norte,N2,Ene,7", "Sur,S1,Ene,3", "Sur,S1,Feb,4"}
    ' The second fact, one value for each row; Sur/Feb has none.
    Private Shared ReadOnly Importes As String() = {"100.5", "50", "70", "30", ""}
    ' A two-fact row with no region and no month.
    Private Const FilaSinNombres As String = ",X1,,2,20"

    ''' <summary>
    ''' Writes the CSV to the temp folder, overwriting any earlier file of that name, then loads it
    ''' through frmPass.Abrir without showing the form; each test passes its own name because the
    ''' tab caption includes it.
    ''' </summary>
    Private Shared Function Abrir(ByVal nombre As String, ByVal dosHechos As Boolean,
                                  Optional ByVal sinNombres As Boolean = False) As frmPass
        Dim archivo = System.IO.Path.Combine(System.IO.Path.GetTempPath, nombre)
        ' The index k pairs each row with Importes(k), and both arrays hold five entries.
        Dim lineas = Filas.Select(Function(fila, k) fila & If(dosHechos, "," & Importes(k), ""))
        ' The extra row goes last, so its empty region and month come third on their axes, after
        ' Norte/Sur and Ene/Feb.
        If sinNombres Then lineas = lineas.Concat({FilaSinNombres})
        File.WriteAllLines(archivo, {Cabecera & If(dosHechos, ",Importe", "")}.Concat(lineas))
        Dim ventana As New frmPass
        ventana.Abrir(archivo)
        Return ventana
    End Function

    ''' <summary>
    ''' Every test shares the default FrmChartFx instance and its tabs, which is why parallel runs
    ''' are disabled and why the newest chart is found by its position.
    ''' </summary>
    Private Shared ReadOnly Property Pestanas As TabControl.TabPageCollection
        Get
            Return FenreZo.My.MyProject.Forms.FrmChartFx.FatTabCnt.TabPages
        End Get
    End Property

    ''' <summary>
    ''' Single fails the test if the newest tab holds no Chart or holds more than one.
    ''' </summary>
    Private Shared Function UltimoGrafico() As Chart
        Return Pestanas(Pestanas.Count - 1).Controls.OfType(Of Chart).Single
    End Function

    <Fact>
    Public Sub AbrirMuestraElArchivoEnLaRejilla()
        Dim rejilla = Abrir("abrir.csv", True).ContourGrid1
        Assert.True(rejilla.View.Active)
        Assert.Equal({"Unidades", "Importe"}, rejilla.View.VisibleFacts.Select(Function(f) f.Name))
        Assert.Equal({"Region", "Tienda"}, rejilla.View.VerticalAxis.Dims)
        Assert.Equal({"Mes"}, rejilla.View.HorizontalAxis.Dims)
        ' Rows: Norte/N1, Norte/N2, the Norte subtotal, Sur/S1, the Sur subtotal, the grand total.
        Assert.Equal({"Norte/N1", "Norte/N2", "Norte", "Sur/S1", "Sur", "Total"},
                     rejilla.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.HeaderCell.Value))
        ' Columns: Ene, Feb and the total, each with both facts.
        Assert.Equal(6, rejilla.Columns.Count)
        Assert.Equal("Ene/Importe", rejilla.Columns(1).HeaderText)
        ' Row 2 is the Norte subtotal and column 1 is Ene/Importe, so the value is 100.5 + 70.
        Assert.Equal(170.5, rejilla.Rows(2).Cells(1).Value)
        ' Sur/S1 at Feb/Importe has only one row, and its Importe is empty, so the cell is Nothing
        ' rather than 0.
        Assert.Null(rejilla.Rows(3).Cells(3).Value)
        ' This is the grand total row at Total/Unidades, so the value is 10 + 5 + 7 + 3 + 4.
        Assert.Equal(29.0, rejilla.Rows(5).Cells(4).Value)
    End Sub

    <Fact>
    Public Sub BarrasConUnHechoSumaPorLaPrimeraDimension()
        Abrir("barras.csv", False).tsbBarras.PerformClick()

        ' The new tab's caption joins IdPest_2 and the file name.
        Assert.Equal("Graph " & IdPest_2 & ": barras.csv", Pestanas(Pestanas.Count - 1).Text)
        Dim grafico = UltimoGrafico()
        Assert.Equal(Gallery.Bar, grafico.Gallery)
        Assert.False(grafico.View3D.Enabled)
        ' There is one series per region because the Tienda level is summed away, which makes
        ' Norte/Ene 10 + 7.
        Assert.Equal(2, grafico.Data.Series)
        Assert.Equal(2, grafico.Data.Points)
        Assert.Equal({"Norte", "Sur"}, {grafico.Series(0).Text, grafico.Series(1).Text})
        Assert.Equal({"Ene", "Feb"}, {grafico.AxisX.Labels(0), grafico.AxisX.Labels(1)})
        Assert.Equal({17.0, 5.0, 3.0, 4.0}, {grafico.Data(0, 0), grafico.Data(0, 1), grafico.Data(1, 0), grafico.Data(1, 1)})
        Assert.Single(grafico.Panes)
    End Sub

    <Fact>
    Public Sub DosHechosDibujanElSegundoEnOtroPanel()
        Dim ventana = Abrir("lineas.csv", True)
        ventana.tsbLineas.PerformClick()

        Dim grafico = UltimoGrafico()
        ' Two facts times two regions give four series, and each fact gets its own pane; the
        ' asserts place the series of a fact together, at fact index times region count plus
        ' region.
        Assert.Equal(4, grafico.Data.Series)
        Assert.Equal(2, grafico.Panes.Count)
        Assert.Equal({"Unidades", "Importe"}, grafico.Panes.Select(Function(p) p.Title.Text))
        Assert.Same(grafico.Panes(0), grafico.Series(1).Pane)
        Assert.Same(grafico.Panes(1), grafico.Series(2).Pane)
        Assert.Equal(Gallery.Lines, grafico.Series(3).Gallery)
        Assert.Equal("Sur", grafico.Series(3).Text)
        ' Sur/Feb has no Importe, so the chart holds 0 where the grid leaves the cell empty.
        Assert.Equal({170.5, 50.0, 30.0, 0.0}, {grafico.Data(2, 0), grafico.Data(2, 1), grafico.Data(3, 0), grafico.Data(3, 1)})

        ventana.tsbTarta.PerformClick()
        grafico = UltimoGrafico()
        ' The Pie chart turns 3D on, which the Bar and Lines charts left off.
        Assert.True(grafico.View3D.Enabled)
        Assert.Equal(Gallery.Pie, grafico.Series(2).Gallery)

        ' An empty region names its series "" and an empty month labels its point "".
        Abrir("sinnombres.csv", True, True).tsbLineas.PerformClick()
        grafico = UltimoGrafico()
        ' With three regions, series 5 is the Importe series of the third, empty region, since 1 ×
        ' 3 + 2 = 5.
        Assert.Equal("", grafico.Series(5).Text)
        Assert.Equal("", grafico.AxisX.Labels(2))
        ' The value 20 is the extra row's Importe, placed at the third month.
        Assert.Equal(20.0, grafico.Data(5, 2))
    End Sub

    <Fact>
    Public Sub BurbujasTomanElTamanoDelPrimerHecho()
        Dim ventana = Abrir("burbujas.csv", True)
        Dim modos = {ventana.tsmRadio, ventana.tsmSuperficie, ventana.tsmVolumen}
        ' The size of Norte/Ene, whose first fact sums to 17, in each mode.
        Dim tamanos = {17, Math.Sqrt(17 / (4 * Math.PI)), (17 / (4 / 3 * Math.PI)) ^ (1 / 3)}
        For modo = 0 To 2
            modos(modo).PerformClick()
            Dim grafico = UltimoGrafico()
            Assert.Equal(Gallery.Bubble, grafico.Gallery)
            Assert.Equal(4, grafico.Data.Series)
            ' Each region gives a value series followed by a Size series, and the Size series of
            ' Sur is plotted on AxisY2.
            Assert.Equal({"Norte", "Size", "Sur", "Size"}, Enumerable.Range(0, 4).Select(Function(k) grafico.Series(k).Text))
            Assert.Same(grafico.AxisY2, grafico.Series(3).AxisY)
            ' The value series takes the second fact, so Norte/Ene is the Importe sum 100.5 + 70.
            Assert.Equal(170.5, grafico.Data(0, 0))
            ' The size 17 stays 17 as a radius; as a surface it becomes r with 4πr² = 17, about
            ' 1.163; as a volume it becomes r with 4/3πr³ = 17, about 1.595; the comparison is to
            ' six decimals. Sur/Feb below still expects size 0, even though its Unidades is 4.
            Assert.Equal(tamanos(modo), grafico.Data(1, 0), 6)
            ' Sur/Feb has no second fact: its value and size are 0.
            Assert.Equal({0.0, 0.0}, {grafico.Data(2, 1), grafico.Data(3, 1)})
        Next

        ' An empty region and month still give a bubble.
        Abrir("burbujassinnombres.csv", True, True).tsmRadio.PerformClick()
        Dim sinNombres = UltimoGrafico()
        Assert.Equal({"", "Size"}, {sinNombres.Series(4).Text, sinNombres.Series(5).Text})
        ' In radius mode the extra row's size is its Unidades, 2, beside its Importe, 20.
        Assert.Equal({20.0, 2.0}, {sinNombres.Data(4, 2), sinNombres.Data(5, 2)})
    End Sub

    <Fact>
    Public Sub SinArchivoAbiertoNoSeDibujaNada()
        ' Clicking Bars on a form that never opened a file must leave IdPest_2 unchanged.
        Dim antes = IdPest_2
        Dim ventana As New frmPass
        ventana.tsbBarras.PerformClick()
        Assert.Equal(antes, IdPest_2)
    End Sub

End Class
