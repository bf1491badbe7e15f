' Stand-in for the ContourComponents.OLAP pivot grid: a small working pivot over an in-memory
' DataTable, with axes of distinct dimension values, subtotals, grand totals and summed cells.
Namespace ContourComponents.OLAP

    ''' <summary>The rows of a table, its dimension columns on each axis, and the rest as facts.</summary>
    Public Class ContourSlice
        Public Sub New(ByVal table As DataTable, ByVal verticalDims As IEnumerable(Of String), ByVal horizontalDims As IEnumerable(Of String))
            Me.Table = table
            Me.VerticalDims = verticalDims.ToList
            Me.HorizontalDims = horizontalDims.ToList
            For Each column As DataColumn In table.Columns
                If Not Me.VerticalDims.Contains(column.ColumnName) AndAlso Not Me.HorizontalDims.Contains(column.ColumnName) Then
                    Facts.Add(column.ColumnName)
                End If
            Next
        End Sub

        Public ReadOnly Property Table As DataTable
        Public ReadOnly Property VerticalDims As List(Of String)
        Public ReadOnly Property HorizontalDims As List(Of String)
        Public ReadOnly Property Facts As New List(Of String)

        Public ReadOnly Property Active As Boolean
            Get
                Return Table.Rows.Count > 0
            End Get
        End Property
    End Class

    Public Class ViewFact
        Public Sub New(ByVal name As String, ByVal visible As Boolean)
            Me.Name = name
            Me.Visible = visible
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Visible As Boolean

        Public ReadOnly Property Caption As String
            Get
                Return Name
            End Get
        End Property
    End Class

    Public Class ContourView
        Public Sub New(ByVal slice As ContourSlice)
            Me.Slice = slice
            VerticalAxis = New ViewAxis(Me, True)
            HorizontalAxis = New ViewAxis(Me, False)
        End Sub

        Public ReadOnly Property Slice As ContourSlice
        Public ReadOnly Property Facts As New List(Of ViewFact)
        Public ReadOnly Property VerticalAxis As ViewAxis
        Public ReadOnly Property HorizontalAxis As ViewAxis
        Public Property Transposed As Boolean
        Public Property NoTotals As Boolean
        Public Property NoGrandTotals As Boolean
        Public Property Active As Boolean

        Public ReadOnly Property VisibleFacts As List(Of ViewFact)
            Get
                Return Facts.Where(Function(fact) fact.Visible).ToList
            End Get
        End Property

        ''' <summary>The horizontal index comes first.</summary>
        Public Function Cell(ByVal h As Integer, ByVal v As Integer) As ViewCell
            Return New ViewCell(Slice.Table, HorizontalAxis.Sections(h).Datapoint, VerticalAxis.Sections(v).Datapoint)
        End Function

        Public Function Clone() As ContourView
            Dim copy As New ContourView(Slice) With {.Transposed = Transposed, .NoTotals = NoTotals,
                                                     .NoGrandTotals = NoGrandTotals, .Active = Active}
            copy.Facts.AddRange(Facts)
            copy.VerticalAxis.Level = VerticalAxis.Level
            copy.HorizontalAxis.Level = HorizontalAxis.Level
            Return copy
        End Function
    End Class

    Public Class ViewAxis
        Private ReadOnly mView As ContourView
        Private ReadOnly mVertical As Boolean
        Private mKey As Object
        Private mSections As List(Of AxisSection)
        ''' <summary>-1 until a level is set: all levels show.</summary>
        Friend Level As Integer = -1

        Friend Sub New(ByVal view As ContourView, ByVal vertical As Boolean)
            mView = view
            mVertical = vertical
        End Sub

        Public ReadOnly Property Dims As List(Of String)
            Get
                Return If(mVertical Xor mView.Transposed, mView.Slice.VerticalDims, mView.Slice.HorizontalDims)
            End Get
        End Property

        Public Property DrillDownLevel As Integer
            Get
                Return If(Level < 0, Dims.Count - 1, Level)
            End Get
            Set(ByVal value As Integer)
                Level = value
            End Set
        End Property

        Public ReadOnly Property Length As Integer
            Get
                Return Sections.Count
            End Get
        End Property

        ''' <summary>
        ''' The distinct value combinations of the shown levels, in order of first appearance and
        ''' grouped by the first dimension; a subtotal closes each group when two or more levels
        ''' show, and a grand total ends the axis.
        ''' </summary>
        Public ReadOnly Property Sections As List(Of AxisSection)
            Get
                Dim shown = Dims.Take(DrillDownLevel + 1).ToArray
                Dim key = Tuple.Create(String.Join(vbTab, shown), mView.NoTotals, mView.NoGrandTotals)
                If key.Equals(mKey) Then Return mSections
                Dim combos As New List(Of Object())
                For Each row As DataRow In mView.Slice.Table.Rows
                    Dim values = shown.Select(Function(name) row(name)).ToArray
                    If Not combos.Any(Function(combo) combo.SequenceEqual(values)) Then combos.Add(values)
                Next
                mSections = New List(Of AxisSection)
                For Each first In combos.Select(Function(combo) combo(0)).Distinct
                    mSections.AddRange(From combo In combos Where combo(0).Equals(first) Select New AxisSection(shown, combo))
                    If shown.Length > 1 AndAlso Not mView.NoTotals Then mSections.Add(New AxisSection(shown, {first}))
                Next
                If shown.Length = 0 OrElse Not mView.NoGrandTotals Then mSections.Add(New AxisSection(shown, {}))
                mKey = key
                Return mSections
            End Get
        End Property
    End Class

    Public Class AxisSection
        Friend Sub New(ByVal dims As String(), ByVal values As Object())
            Datapoint = New ContourDatapoint(dims, values)
        End Sub

        Public ReadOnly Property Datapoint As ContourDatapoint
    End Class

    Public Class ContourDatapoint
        Private ReadOnly mDims As String()
        Private ReadOnly mValues As Object()

        Friend Sub New(ByVal dims As String(), ByVal values As Object())
            mDims = dims
            mValues = values
        End Sub

        ''' <summary>How many dimension values the section has: 0 for a grand total.</summary>
        Public ReadOnly Property Cardinality As Integer
            Get
                Return mValues.Length
            End Get
        End Property

        ''' <summary>Nothing for an empty member.</summary>
        Public Function GetDimValue(ByVal k As Integer) As Object
            Return If(IsDBNull(mValues(k)), Nothing, mValues(k))
        End Function

        Friend Function Matches(ByVal row As DataRow) As Boolean
            For k = 0 To mValues.Length - 1
                If Not row(mDims(k)).Equals(mValues(k)) Then Return False
            Next
            Return True
        End Function
    End Class

    Public Class ViewCell
        Private ReadOnly mRows As List(Of DataRow)

        Friend Sub New(ByVal table As DataTable, ByVal h As ContourDatapoint, ByVal v As ContourDatapoint)
            mRows = (From row In table.Rows.Cast(Of DataRow)() Where h.Matches(row) AndAlso v.Matches(row)).ToList
        End Sub

        ''' <summary>The sum of the fact over the matching rows; not valid when none has a value.</summary>
        Public Function GetValue(ByVal fact As ViewFact) As CalcResult
            Dim values = (From row In mRows Where Not IsDBNull(row(fact.Name)) Select CDbl(row(fact.Name))).ToList
            Return New CalcResult(values.Count > 0, values.Sum)
        End Function
    End Class

    Public Class CalcResult
        Friend Sub New(ByVal valid As Boolean, ByVal value As Double)
            IsValid = valid
            Me.Value = value
        End Sub

        Public ReadOnly Property IsValid As Boolean
        Public ReadOnly Property Value As Double
    End Class

    ''' <summary>A read-only grid that shows its View: a row per vertical section, a column per horizontal section and visible fact.</summary>
    Public Class ContourGrid
        Inherits DataGridView
        Private mView As New ContourView(New ContourSlice(New DataTable, {}, {}))

        Public Sub New()
            [ReadOnly] = True
            AllowUserToAddRows = False
            RowHeadersWidth = 160
        End Sub

        Public Property View As ContourView
            Get
                Return mView
            End Get
            Set(ByVal value As ContourView)
                mView = value
                Rows.Clear()
                Columns.Clear()
                Dim facts = value.VisibleFacts
                For h = 0 To value.HorizontalAxis.Length - 1
                    For Each fact In facts
                        Columns.Add("", Header(value.HorizontalAxis.Sections(h).Datapoint) & "/" & fact.Caption)
                    Next
                Next
                If Columns.Count = 0 Then Return
                For v = 0 To value.VerticalAxis.Length - 1
                    Dim cells As New List(Of Object)
                    For h = 0 To value.HorizontalAxis.Length - 1
                        Dim cell = value.Cell(h, v)
                        cells.AddRange(From fact In facts Let result = cell.GetValue(fact) Select If(result.IsValid, CObj(result.Value), Nothing))
                    Next
                    Rows(Rows.Add(cells.ToArray)).HeaderCell.Value = Header(value.VerticalAxis.Sections(v).Datapoint)
                Next
            End Set
        End Property

        Private Shared Function Header(ByVal dp As ContourDatapoint) As String
            If dp.Cardinality = 0 Then Return "Total"
            Return String.Join("/", Enumerable.Range(0, dp.Cardinality).Select(Function(k) dp.GetDimValue(k)))
        End Function
    End Class

End Namespace
