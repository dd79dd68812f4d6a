Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>
    ''' The product's grid. Its columns come from the designer, and it tracks the row in edit and
    ''' whether that row is valid for the view. A single item appended to the bound list becomes
    ''' the current row (Mono's BindingSource.AddNew does not move there by itself).
    ''' </summary>
    Public Class WICDataGridView
        Inherits DataGridView

        Private _listManager As CurrencyManager

        Public Sub New()
            MyBase.New()
            Me.AutoGenerateColumns = False
        End Sub

        ''' <summary>
        ''' The button that adds a row; the view handles its clicks.
        ''' </summary>
        Public Property AddRowButton() As Button

        ''' <summary>
        ''' The button that removes a row; the view handles its clicks.
        ''' </summary>
        Public Property RemoveRowButton() As Button

        ''' <summary>
        ''' The index of the row in edit, -1 when none.
        ''' </summary>
        Public Property RowEditing() As Integer = -1

        ''' <summary>
        ''' Whether the view found the row in edit valid.
        ''' </summary>
        Public Property RowValid() As Boolean = True

        ''' <summary>
        ''' Applies the product's plain grid style.
        ''' </summary>
        Public Sub SetGridStyle()
            Me.EnableHeadersVisualStyles = False
            Me.SelectionMode = DataGridViewSelectionMode.CellSelect
            Me.RowHeadersVisible = True
        End Sub

        ''' <summary>
        ''' The item bound to the row in edit, or Nothing when no row is in edit.
        ''' </summary>
        Public Function CurrentEditItem(Of T As Class)() As T
            If RowEditing < 0 OrElse RowEditing >= Me.Rows.Count Then
                Return Nothing
            End If
            Return TryCast(Me.Rows(RowEditing).DataBoundItem, T)
        End Function

        Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
            MyBase.OnCellBeginEdit(e)
            If Not e.Cancel Then
                RowEditing = e.RowIndex
            End If
        End Sub

        ''' <summary>
        ''' Gives combo columns a cell that shows a value as its item's display text and takes a
        ''' chosen text back as that item's value (Mono's combo cell takes the text for the value).
        ''' </summary>
        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            Dim column As DataGridViewComboBoxColumn = TryCast(e.Column, DataGridViewComboBoxColumn)
            If Not column Is Nothing AndAlso Not TypeOf column.CellTemplate Is ItemValueComboBoxCell Then
                Dim dropDownWidth As Integer = column.DropDownWidth
                column.CellTemplate = New ItemValueComboBoxCell()
                column.DropDownWidth = dropDownWidth
            End If
            MyBase.OnColumnAdded(e)
        End Sub

        Private Class ItemValueComboBoxCell
            Inherits DataGridViewComboBoxCell

            Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
                Dim item As Object = FindItem(ValueMember, value)
                If Not item Is Nothing Then Return CallByName(item, DisplayMember, CallType.Get)
                Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
            End Function

            Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal valueTypeConverter As System.ComponentModel.TypeConverter) As Object
                Dim item As Object = FindItem(DisplayMember, formattedValue)
                If Not item Is Nothing Then Return CallByName(item, ValueMember, CallType.Get)
                Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
            End Function

            Private Function FindItem(ByVal member As String, ByVal value As Object) As Object
                If Not TypeOf DataSource Is IList OrElse String.IsNullOrEmpty(member) OrElse value Is Nothing Then Return Nothing
                Return DirectCast(DataSource, IList).Cast(Of Object).FirstOrDefault(Function(x) Object.Equals(CallByName(x, member, CallType.Get), value))
            End Function
        End Class

        ''' <summary>
        ''' Listens to the bound list once the grid has bound to it. The handler is (re)added after
        ''' the grid's own, so the grid has already added its row when it runs.
        ''' </summary>
        Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
            Dim manager As CurrencyManager = Nothing
            If Not Me.DataSource Is Nothing AndAlso Not Me.BindingContext Is Nothing Then
                manager = TryCast(Me.BindingContext(Me.DataSource, Me.DataMember), CurrencyManager)
            End If
            If Not _listManager Is Nothing Then
                RemoveHandler _listManager.ListChanged, AddressOf OnBoundListChanged
            End If
            _listManager = manager
            If Not _listManager Is Nothing Then
                AddHandler _listManager.ListChanged, AddressOf OnBoundListChanged
            End If
            MyBase.OnDataBindingComplete(e)
        End Sub

        ''' <summary>
        ''' Makes a single item appended to the bound list the current row. Rows added while the
        ''' grid binds or rebuilds after a reset come with no ItemAdded and are left alone.
        ''' </summary>
        Private Sub OnBoundListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
            ' Mono types a detail list of an empty master by the list property itself, so the grid
            ' binds none of its columns; once a reset brings the real list, it is bound anew.
            If e.ListChangedType = System.ComponentModel.ListChangedType.Reset AndAlso Not Type.GetType("Mono.Runtime") Is Nothing AndAlso _
               Me.Columns.Cast(Of DataGridViewColumn).Any(Function(c) c.DataPropertyName <> "" AndAlso Not c.IsDataBound) Then
                ReBindMethod.Invoke(Me, Nothing)
            End If
            If e.ListChangedType <> System.ComponentModel.ListChangedType.ItemAdded OrElse Me.DataSource Is Nothing Then
                Return
            End If
            Dim lastRow As Integer = Me.RowCount - 1
            If Me.AllowUserToAddRows Then
                lastRow -= 1
            End If
            If e.NewIndex <> lastRow OrElse lastRow < 0 Then
                Return
            End If
            ' Mono's Columns.GetFirstColumn(Visible) finds nothing, so the columns are searched here.
            Dim column As DataGridViewColumn = Nothing
            For Each aColumn As DataGridViewColumn In Me.Columns
                If aColumn.Visible AndAlso (column Is Nothing OrElse aColumn.DisplayIndex < column.DisplayIndex) Then
                    column = aColumn
                End If
            Next
            If Not column Is Nothing AndAlso _
               (Me.CurrentCell Is Nothing OrElse Me.CurrentCell.RowIndex <> lastRow) Then
                Me.CurrentCell = Me.Rows(lastRow).Cells(column.Index)
            End If
        End Sub

        ''' <summary>
        ''' Mono's CurrencyManager keeps its old position when its list is reset (for example a detail
        ''' list after its master moved), and the grid then throws moving to that row once it has
        ''' added the new rows. The grid clears its rows first, so here a position past the end of
        ''' the new list is brought back to its last item, as .NET does on a reset.
        ''' </summary>
        Protected Overrides Sub OnRowsRemoved(ByVal e As DataGridViewRowsRemovedEventArgs)
            If Not Me.DataSource Is Nothing AndAlso Not Me.BindingContext Is Nothing AndAlso Not ListPositionField Is Nothing Then
                Dim manager As CurrencyManager = TryCast(Me.BindingContext(Me.DataSource, Me.DataMember), CurrencyManager)
                If Not manager Is Nothing AndAlso manager.Position >= manager.Count Then
                    ListPositionField.SetValue(manager, manager.Count - 1)
                End If
            End If
            MyBase.OnRowsRemoved(e)
        End Sub

        ''' <summary>
        ''' CurrencyManager's protected position field (named listposition on .NET and Mono).
        ''' </summary>
        Private Shared ReadOnly ListPositionField As System.Reflection.FieldInfo = _
            GetType(CurrencyManager).GetField("listposition", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        Private Shared ReadOnly ReBindMethod As System.Reflection.MethodInfo = _
            GetType(DataGridView).GetMethod("ReBind", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Not _listManager Is Nothing Then
                RemoveHandler _listManager.ListChanged, AddressOf OnBoundListChanged
                _listManager = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
