' Replacement of the composite-UI application block, which no registry serves: the work item,
' its collections and the building of the objects it holds, with only the members the product calls.
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI

    ''' <summary>
    ''' A container of services, objects, smart parts, child work items and workspaces. Objects it
    ''' builds get their dependencies from it (and its parents) and join the event topics of its tree.
    ''' </summary>
    Public Class WorkItem

#Region "Fields"

        Private _parent As WorkItem
        Private ReadOnly _services As ServiceCollection
        Private ReadOnly _items As ManagedObjectCollection
        Private ReadOnly _smartParts As ManagedObjectCollection
        Private ReadOnly _workItems As ManagedObjectCollection
        Private ReadOnly _workspaces As WorkspaceCollection
        Private ReadOnly _eventTopics As New EventTopicCollection()

#End Region

#Region "Construction and Destruction"

        Public Sub New()
            Me._services = New ServiceCollection(Me)
            Me._items = New ManagedObjectCollection(Me, True)
            Me._smartParts = New ManagedObjectCollection(Me, False)
            Me._workItems = New ManagedObjectCollection(Me, False)
            Me._workspaces = New WorkspaceCollection(Me)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' The work item that built this one; Nothing for the root.
        ''' </summary>
        Public ReadOnly Property Parent As WorkItem
            Get
                Return Me._parent
            End Get
        End Property

        Public ReadOnly Property Services As ServiceCollection
            Get
                Return Me._services
            End Get
        End Property

        ''' <summary>
        ''' Objects built and kept here; removing one drops its event subscriptions.
        ''' </summary>
        Public ReadOnly Property Items As ManagedObjectCollection
            Get
                Return Me._items
            End Get
        End Property

        ''' <summary>
        ''' Views built and kept here; removing one neither closes it nor drops its subscriptions.
        ''' </summary>
        Public ReadOnly Property SmartParts As ManagedObjectCollection
            Get
                Return Me._smartParts
            End Get
        End Property

        ''' <summary>
        ''' Child work items, whose Parent is this work item.
        ''' </summary>
        Public ReadOnly Property WorkItems As ManagedObjectCollection
            Get
                Return Me._workItems
            End Get
        End Property

        Public ReadOnly Property Workspaces As WorkspaceCollection
            Get
                Return Me._workspaces
            End Get
        End Property

        ''' <summary>
        ''' The event topics of the root work item, shared by its whole tree.
        ''' </summary>
        Public ReadOnly Property EventTopics As EventTopicCollection
            Get
                If Me._parent IsNot Nothing Then Return Me._parent.EventTopics
                Return Me._eventTopics
            End Get
        End Property

#End Region

#Region "Building"

        ''' <summary>
        ''' Builds an object of the given type: constructor injection, then (in the new object itself
        ''' when it is a work item, else in this one) ServiceDependency and CreateNew properties, then
        ''' its EventSubscription methods.
        ''' </summary>
        Friend Function BuildUp(ByVal type As Type) As Object
            Dim constructors As ConstructorInfo() = type.GetConstructors()
            If constructors.Length = 0 Then Throw New InvalidOperationException("Type " & type.FullName & " has no public constructor.")
            Dim constructor As ConstructorInfo = constructors.FirstOrDefault(Function(c) Attribute.IsDefined(c, GetType(InjectionConstructorAttribute)))
            If constructor Is Nothing Then constructor = constructors(0)

            Dim parameters As ParameterInfo() = constructor.GetParameters()
            Dim arguments(parameters.Length - 1) As Object
            For i As Integer = 0 To parameters.Length - 1
                If Attribute.IsDefined(parameters(i), GetType(ServiceDependencyAttribute)) Then
                    arguments(i) = Me._services.Get(parameters(i).ParameterType, True)
                End If
            Next
            Dim built As Object = constructor.Invoke(arguments)

            Dim context As WorkItem = Me
            If TypeOf built Is WorkItem Then
                context = DirectCast(built, WorkItem)
                context._parent = Me
            End If

            For Each prop As PropertyInfo In type.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If Attribute.IsDefined(prop, GetType(ServiceDependencyAttribute)) Then
                    prop.GetSetMethod(True).Invoke(built, New Object() {context.Services.Get(prop.PropertyType, True)})
                ElseIf Attribute.IsDefined(prop, GetType(CreateNewAttribute)) Then
                    prop.GetSetMethod(True).Invoke(built, New Object() {context.Items.AddNew(prop.PropertyType)})
                End If
            Next

            For Each method As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim subscription As EventSubscriptionAttribute = DirectCast(Attribute.GetCustomAttribute(method, GetType(EventSubscriptionAttribute)), EventSubscriptionAttribute)
                If subscription IsNot Nothing Then
                    context.EventTopics(subscription.Topic).AddSubscription(built, method, subscription.Thread)
                End If
            Next
            Return built
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The services of a work item, each kept under the type it was added as.
    ''' </summary>
    Public Class ServiceCollection

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Friend Sub New(ByVal owner As WorkItem)
            Me._owner = owner
        End Sub

        Public Sub Add(Of TService)(ByVal serviceInstance As TService)
            Me._services.Add(GetType(TService), serviceInstance)
        End Sub

        ''' <summary>
        ''' The service added as TService here or in a parent work item; for WorkItem, the asking
        ''' work item itself. When missing: Nothing, or an exception when ensureExists is True.
        ''' </summary>
        Public Function [Get](Of TService)(Optional ByVal ensureExists As Boolean = False) As TService
            Return DirectCast(Me.Get(GetType(TService), ensureExists), TService)
        End Function

        Friend Function [Get](ByVal serviceType As Type, ByVal ensureExists As Boolean) As Object
            If serviceType Is GetType(WorkItem) Then Return Me._owner
            Dim found As Object = Nothing
            If Me._services.TryGetValue(serviceType, found) Then Return found
            If Me._owner.Parent IsNot Nothing Then Return Me._owner.Parent.Services.Get(serviceType, ensureExists)
            If ensureExists Then Throw New InvalidOperationException("The service " & serviceType.FullName & " is not available in the work item or its parents.")
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Objects that a work item built and keeps.
    ''' </summary>
    Public Class ManagedObjectCollection

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _dropsSubscriptions As Boolean
        Private ReadOnly _items As New List(Of Object)

        Friend Sub New(ByVal owner As WorkItem, ByVal dropsSubscriptions As Boolean)
            Me._owner = owner
            Me._dropsSubscriptions = dropsSubscriptions
        End Sub

        ''' <summary>
        ''' Builds a T with its dependencies and subscriptions, and keeps it.
        ''' </summary>
        Public Function AddNew(Of T)() As T
            Return DirectCast(Me.AddNew(GetType(T)), T)
        End Function

        Friend Function AddNew(ByVal type As Type) As Object
            Dim built As Object = Me._owner.BuildUp(type)
            Me._items.Add(built)
            Return built
        End Function

        Public Sub Remove(ByVal item As Object)
            Me._items.Remove(item)
            If Me._dropsSubscriptions Then Me._owner.EventTopics.RemoveSubscriber(item)
        End Sub

    End Class

    ''' <summary>
    ''' The workspaces of a work item by name.
    ''' </summary>
    Public Class WorkspaceCollection

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _workspaces As New Dictionary(Of String, IWorkspace)

        Friend Sub New(ByVal owner As WorkItem)
            Me._owner = owner
        End Sub

        Public Sub Add(ByVal workspace As IWorkspace, ByVal name As String)
            Me._workspaces.Add(name, workspace)
        End Sub

        ''' <summary>
        ''' The workspace of that name in this work item or its parents.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As IWorkspace
            Get
                Dim found As IWorkspace = Nothing
                If Me._workspaces.TryGetValue(name, found) Then Return found
                If Me._owner.Parent IsNot Nothing Then Return Me._owner.Parent.Workspaces(name)
                Throw New KeyNotFoundException("No workspace named " & name & " in the work item or its parents.")
            End Get
        End Property

    End Class

End Namespace
