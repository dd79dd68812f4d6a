Imports System.ComponentModel

Namespace Global.TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' A bindable list of business entities with sorting and search by property values.
    ''' </summary>
    Public Class ClientList(Of T)
        Inherits BindingList(Of T)

        Public Sub New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of T))
            AddRange(items)
        End Sub

        Public Sub AddRange(ByVal items As IEnumerable(Of T))
            For Each item As T In items.ToList()
                Add(item)
            Next
        End Sub

        Public Function RemoveAll(ByVal match As Predicate(Of T)) As Integer
            Dim matches As List(Of T) = Me.Where(Function(x) match(x)).ToList()
            For Each item As T In matches
                Remove(item)
            Next
            Return matches.Count
        End Function

        ''' <summary>
        ''' Sorts the list in place by the value of the named property.
        ''' </summary>
        Public Sub SortList(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(T)).Find(propertyName, False)
            Dim sorted As List(Of T) = If(direction = ListSortDirection.Ascending,
                                          Me.OrderBy(Function(x) prop.GetValue(x), Comparer(Of Object).Default),
                                          Me.OrderByDescending(Function(x) prop.GetValue(x), Comparer(Of Object).Default)).ToList()
            Dim raise As Boolean = RaiseListChangedEvents
            RaiseListChangedEvents = False
            ClearItems()
            For Each item As T In sorted
                Add(item)
            Next
            RaiseListChangedEvents = raise
            ResetBindings()
        End Sub

        ''' <summary>
        ''' Adds to result every item whose properties equal all the criteria (property name = value).
        ''' </summary>
        Public Sub FindIntheList(ByVal criteria As Hashtable, ByRef result As ClientList(Of T))
            If result Is Nothing Then result = New ClientList(Of T)
            For Each item As T In Me
                If Matches(item, criteria) Then result.Add(item)
            Next
        End Sub

        ''' <summary>
        ''' Sets item to the first item whose properties equal all the criteria, or Nothing.
        ''' </summary>
        Public Sub FindFirstInTheList(ByVal criteria As Hashtable, ByRef item As T)
            item = Me.FirstOrDefault(Function(x) Matches(x, criteria))
        End Sub

        Private Shared Function Matches(ByVal item As T, ByVal criteria As Hashtable) As Boolean
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(T))
            For Each entry As DictionaryEntry In criteria
                If Not Object.Equals(props.Find(CStr(entry.Key), False).GetValue(item), entry.Value) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
