Imports System.Globalization
Imports System.Reflection

Namespace Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' Base of the stored entities: identity, the new-record flag and change tracking.
    ''' The tracked values are the stored ones: public read/write properties of simple type that
    ''' are written to XML (not marked XmlIgnore). The loaded values are taken by AcceptChanges,
    ''' which the data service calls after loading and after saving; an object that has none yet
    ''' (a record built on the screen) takes them at the first question about its changes.
    ''' </summary>
    Public MustInherit Class cWICBusinessObject

#Region "Fields"

        Private Shared ReadOnly _trackedProperties As New Dictionary(Of Type, PropertyInfo())
        Private _loadedValues As Dictionary(Of String, Object)
        Private _defaultValues As New Hashtable(StringComparer.OrdinalIgnoreCase)

#End Region

#Region "Construction"

        Protected Sub New()
        End Sub

        ''' <summary>
        ''' A record made with isNew True is new to the store and gets a new ID.
        ''' </summary>
        Protected Sub New(ByVal isNew As Boolean)
            Me.ID = Guid.NewGuid()
            Me.isNew = isNew
        End Sub

#End Region

#Region "Properties"

        Public Property ID As Guid

        ''' <summary>
        ''' True until the record has been saved (AcceptChanges).
        ''' </summary>
        Public ReadOnly Property isNew As Boolean

        ''' <summary>
        ''' True when a stored value differs from its loaded value.
        ''' </summary>
        Public ReadOnly Property isChanged As Boolean
            Get
                Return Me.CheckIfChanged
            End Get
        End Property

        Public ReadOnly Property CheckIfChanged As Boolean
            Get
                Dim loaded As Dictionary(Of String, Object) = Me.LoadedValues()
                For Each prop As PropertyInfo In TrackedProperties(Me.GetType())
                    If Not SameValue(loaded(prop.Name), prop.GetValue(Me, Nothing)) Then Return True
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The edit defaults applied by SetDefaultValuesOnEdit: property name and value.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property DefaultValues As ICollection
            Get
                Return Me._defaultValues
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' The value a stored property had when the record was loaded (before the edits).
        ''' </summary>
        Public Function OriginalValues(ByVal propertyName As String) As Object
            Dim value As Object = Nothing
            Me.LoadedValues().TryGetValue(propertyName, value)
            Return value
        End Function

        ''' <summary>
        ''' Fills the record's empty values with their defaults. Entities with defaults override it.
        ''' </summary>
        Public Overridable Sub SetDefaultValues()
        End Sub

        ''' <summary>
        ''' Gives an older record the defaults a new one gets, for the values it left empty, and
        ''' records what was applied in DefaultValues.
        ''' </summary>
        Public Sub SetDefaultValuesOnEdit()
            ' The loaded values are taken before the defaults change the record.
            Me.LoadedValues()
            Dim before As Dictionary(Of String, Object) = Me.CurrentValues()
            Me.SetDefaultValues()
            For Each entry As KeyValuePair(Of String, Object) In Me.CurrentValues()
                If Not SameValue(before(entry.Key), entry.Value) Then Me._defaultValues(entry.Key) = entry.Value
            Next
        End Sub

        ''' <summary>
        ''' Marks the record and the records in its stored lists as loaded (saved): the current
        ''' values become the loaded values and the record is no longer new. Lists named
        ''' ...DeletedList hold records removed since the last save; they are not stored, and
        ''' are emptied here.
        ''' </summary>
        Public Sub AcceptChanges()
            Me._loadedValues = Me.CurrentValues()
            Me._isNew = False
            Me._defaultValues.Clear()
            For Each prop As PropertyInfo In Me.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Not GetType(IList).IsAssignableFrom(prop.PropertyType) OrElse prop.GetIndexParameters().Length > 0 Then Continue For
                Dim list As IList = DirectCast(prop.GetValue(Me, Nothing), IList)
                If list Is Nothing Then Continue For
                If prop.Name.EndsWith("DeletedList", StringComparison.Ordinal) Then
                    list.Clear()
                ElseIf prop.GetCustomAttributes(GetType(XmlIgnoreAttribute), True).Length = 0 Then
                    For Each item As Object In list
                        Dim record As cWICBusinessObject = TryCast(item, cWICBusinessObject)
                        If record IsNot Nothing Then record.AcceptChanges()
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' A copy of the record that is new and has its own change tracking.
        ''' </summary>
        Protected Function CloneAsNew() As cWICBusinessObject
            Dim copy As cWICBusinessObject = DirectCast(Me.MemberwiseClone(), cWICBusinessObject)
            copy._loadedValues = Nothing
            copy._isNew = True
            copy._defaultValues = New Hashtable(StringComparer.OrdinalIgnoreCase)
            Return copy
        End Function

        ''' <summary>
        ''' The text that stores a DateTimeOffset value in XML (XmlSerializer cannot write one).
        ''' </summary>
        Protected Shared Function DateText(ByVal value As DateTimeOffset?) As String
            If Not value.HasValue Then Return Nothing
            Return value.Value.ToString("o", CultureInfo.InvariantCulture)
        End Function

        Protected Shared Function TextDate(ByVal text As String) As DateTimeOffset?
            If String.IsNullOrEmpty(text) Then Return Nothing
            Return DateTimeOffset.Parse(text, CultureInfo.InvariantCulture)
        End Function

        Private Function LoadedValues() As Dictionary(Of String, Object)
            If Me._loadedValues Is Nothing Then Me._loadedValues = Me.CurrentValues()
            Return Me._loadedValues
        End Function

        Private Function CurrentValues() As Dictionary(Of String, Object)
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each prop As PropertyInfo In TrackedProperties(Me.GetType())
                values(prop.Name) = prop.GetValue(Me, Nothing)
            Next
            Return values
        End Function

        ''' <summary>
        ''' Equal values; for text, Nothing and an empty string count as the same.
        ''' </summary>
        Private Shared Function SameValue(ByVal first As Object, ByVal second As Object) As Boolean
            If TypeOf first Is String OrElse TypeOf second Is String Then Return String.Equals(If(CStr(first), String.Empty), If(CStr(second), String.Empty))
            Return Object.Equals(first, second)
        End Function

        Private Shared Function TrackedProperties(ByVal type As Type) As PropertyInfo()
            SyncLock _trackedProperties
                Dim found As PropertyInfo() = Nothing
                If Not _trackedProperties.TryGetValue(type, found) Then
                    found = type.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
                        Function(p As PropertyInfo) p.CanRead AndAlso p.GetSetMethod() IsNot Nothing AndAlso p.GetIndexParameters().Length = 0 AndAlso
                            IsSimple(p.PropertyType) AndAlso p.GetCustomAttributes(GetType(XmlIgnoreAttribute), True).Length = 0).ToArray()
                    _trackedProperties(type) = found
                End If
                Return found
            End SyncLock
        End Function

        Private Shared Function IsSimple(ByVal type As Type) As Boolean
            type = If(Nullable.GetUnderlyingType(type), type)
            Return type.IsPrimitive OrElse type.IsEnum OrElse type Is GetType(String) OrElse type Is GetType(Decimal) OrElse
                type Is GetType(Date) OrElse type Is GetType(DateTimeOffset) OrElse type Is GetType(Guid)
        End Function

#End Region

    End Class

End Namespace
