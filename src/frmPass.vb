Imports System.Globalization
Imports ChartFX.WinForms
Imports ContourComponents.OLAP

Public Class frmPass

    ' The open file's name, without its folder, names each chart tab.
    Private NombreArchivo As String = ""

    Private Sub frmPass_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' A file association passes the file to open on the command line.
        If My.Application.CommandLineArgs.Count > 0 Then Abrir(My.Application.CommandLineArgs(0))
    End Sub

    Private Sub tsbAbrir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbAbrir.Click
        Using dlg As New OpenFileDialog With {.Filter = "CSV (*.csv)|*.csv"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then Abrir(dlg.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Reads a CSV file, its first line the column names, into the grid. A column whose every
    ''' non-empty value is a number is a fact, the others are dimensions: all dimensions but the
    ''' last go on the vertical axis, the last on the horizontal one.
    ''' </summary>
    Friend Sub Abrir(ByVal archivo As String)
        Dim columnas As String()
        Dim filas As New List(Of String())
        Using parser As New FileIO.TextFieldParser(archivo)
            parser.SetDelimiters(",")
            columnas = parser.ReadFields()
            While Not parser.EndOfData
                filas.Add(parser.ReadFields())
            End While
        End Using

        Dim tabla As New DataTable With {.Locale = CultureInfo.InvariantCulture}
        Dim dims As New List(Of String)
        Dim numero As Double
        For c = 0 To columnas.Length - 1
            Dim columna = c
            Dim esHecho = filas.All(Function(fila) fila(columna) = "" OrElse
                                        Double.TryParse(fila(columna), NumberStyles.Float, CultureInfo.InvariantCulture, numero))
            tabla.Columns.Add(columnas(c), If(esHecho, GetType(Double), GetType(String)))
            If Not esHecho Then dims.Add(columnas(c))
        Next
        For Each fila In filas
            tabla.Rows.Add(fila.Select(Function(valor) If(valor = "", DBNull.Value, CObj(valor))).ToArray)
        Next

        Dim slice As New ContourSlice(tabla, dims.Take(dims.Count - 1), dims.Skip(dims.Count - 1))
        Dim vista As New ContourView(slice)
        For Each hecho In slice.Facts
            vista.Facts.Add(New ViewFact(hecho, True))
        Next
        vista.Active = True
        ContourGrid1.View = vista
        NombreArchivo = IO.Path.GetFileName(archivo)
    End Sub

    Private Sub tsbBarras_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbBarras.Click
        Generar_Grafico(ContourGrid1, NombreArchivo, Gallery.Bar)
    End Sub

    Private Sub tsbLineas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbLineas.Click
        Generar_Grafico(ContourGrid1, NombreArchivo, Gallery.Lines)
    End Sub

    Private Sub tsbTarta_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbTarta.Click
        Generar_Grafico(ContourGrid1, NombreArchivo, Gallery.Pie)
    End Sub

    Private Sub tsmRadio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmRadio.Click
        Grafico_burbuja(ContourGrid1, NombreArchivo, 1)
    End Sub

    Private Sub tsmSuperficie_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmSuperficie.Click
        Grafico_burbuja(ContourGrid1, NombreArchivo, 2)
    End Sub

    Private Sub tsmVolumen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsmVolumen.Click
        Grafico_burbuja(ContourGrid1, NombreArchivo, 3)
    End Sub

End Class
