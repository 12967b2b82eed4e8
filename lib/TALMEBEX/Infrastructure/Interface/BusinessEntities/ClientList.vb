Imports System.Reflection

Namespace Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' A bindable list of business entities. A BindingSource can navigate it, add to it and remove
    ''' from it; the finders mirror those of List(Of T).
    ''' </summary>
    <Serializable()>
    Public Class ClientList(Of T)
        Inherits BindingList(Of T)

#Region "Construction"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of T))
            MyBase.New()
            For Each item As T In items
                Me.Add(item)
            Next
        End Sub

#End Region

#Region "Finders"

        Public Function Exists(ByVal match As Predicate(Of T)) As Boolean
            Return Me.FindIndex(match) >= 0
        End Function

        Public Function Find(ByVal match As Predicate(Of T)) As T
            Dim index As Integer = Me.FindIndex(match)
            If index < 0 Then Return Nothing
            Return Me.Item(index)
        End Function

        Public Function FindAll(ByVal match As Predicate(Of T)) As List(Of T)
            Dim found As New List(Of T)
            For Each item As T In Me
                If match(item) Then found.Add(item)
            Next
            Return found
        End Function

        Public Function FindIndex(ByVal match As Predicate(Of T)) As Integer
            For index As Integer = 0 To Me.Count - 1
                If match(Me.Item(index)) Then Return index
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Returns the first item whose properties, named by the keys of criteria, hold the given
        ''' values, or Nothing. Names are matched ignoring case; text values are compared as codes
        ''' (IsEqual), other values with Equals.
        ''' </summary>
        Public Function FindFirstInTheList(ByVal criteria As Hashtable) As T
            Return Me.Find(Function(item As T) Matches(item, criteria))
        End Function

        Private Shared Function Matches(ByVal item As T, ByVal criteria As Hashtable) As Boolean
            If item Is Nothing Then Return False
            For Each entry As DictionaryEntry In criteria
                Dim prop As PropertyInfo = item.GetType().GetProperty(CStr(entry.Key), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If prop Is Nothing Then Return False
                Dim value As Object = prop.GetValue(item, Nothing)
                If TypeOf value Is String OrElse TypeOf entry.Value Is String Then
                    If Not WICExtensions.IsEqual(CStr(value), CStr(entry.Value)) Then Return False
                ElseIf Not Object.Equals(value, entry.Value) Then
                    Return False
                End If
            Next
            Return True
        End Function

#End Region

#Region "Changes"

        ''' <summary>
        ''' Puts newItem in the place of oldItem; when oldItem is not in the list, newItem is added.
        ''' </summary>
        Public Sub ReplaceTarget(ByVal oldItem As T, ByVal newItem As T)
            Dim index As Integer = If(oldItem Is Nothing, -1, Me.IndexOf(oldItem))
            If index < 0 Then
                Me.Add(newItem)
            Else
                Me.Item(index) = newItem
            End If
        End Sub

        ''' <summary>
        ''' Orders the list by the named property; items without a value come first when ascending.
        ''' </summary>
        Public Sub SortList(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(T)).Find(propertyName, True)
            Dim items As New List(Of T)(Me)
            Dim sign As Integer = If(direction = ListSortDirection.Ascending, 1, -1)
            Dim ordered As IEnumerable(Of T) = items.OrderBy(Function(item As T) item, Comparer(Of T).Create(Function(a As T, b As T) sign * Comparer.Default.Compare(prop.GetValue(a), prop.GetValue(b))))
            Dim raise As Boolean = Me.RaiseListChangedEvents
            Me.RaiseListChangedEvents = False
            Try
                Me.ClearItems()
                For Each item As T In ordered.ToList()
                    Me.Add(item)
                Next
            Finally
                Me.RaiseListChangedEvents = raise
            End Try
            Me.ResetBindings()
        End Sub

#End Region

    End Class

End Namespace
