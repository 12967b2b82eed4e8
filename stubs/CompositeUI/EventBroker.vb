' Replacement of the composite-UI application block, which no registry serves: the event broker that
' joins publishers and EventSubscription methods by topic name, with only the members the product calls.
Imports System.Runtime.ExceptionServices
Imports System.Threading

Namespace Microsoft.Practices.CompositeUI.EventBroker

    ''' <summary>
    ''' Where a subscriber's handler runs.
    ''' </summary>
    Public Enum ThreadOption
        ''' <summary>On the thread that fires the topic.</summary>
        Publisher
        ''' <summary>On the thread that subscribed, the user-interface thread.</summary>
        UserInterface
    End Enum

    ''' <summary>
    ''' Marks a method Sub(sender As Object, e As X) that handles the topic; X is System.EventArgs or a
    ''' subclass, and the method is skipped for fired data that is not an X.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class EventSubscriptionAttribute
        Inherits Attribute

        Public Sub New(ByVal topic As String)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic As String
        Public Property Thread As ThreadOption = ThreadOption.Publisher
    End Class

    ''' <summary>
    ''' The event topics of a work-item tree by name; a topic is made when first asked for.
    ''' </summary>
    Public Class EventTopicCollection

        Private ReadOnly _topics As New Dictionary(Of String, EventTopic)

        Default Public ReadOnly Property Item(ByVal name As String) As EventTopic
            Get
                SyncLock Me._topics
                    Dim topic As EventTopic = Nothing
                    If Not Me._topics.TryGetValue(name, topic) Then
                        topic = New EventTopic()
                        Me._topics.Add(name, topic)
                    End If
                    Return topic
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Drops every subscription of the subscriber.
        ''' </summary>
        Friend Sub RemoveSubscriber(ByVal subscriber As Object)
            SyncLock Me._topics
                For Each topic As EventTopic In Me._topics.Values
                    topic.RemoveSubscriber(subscriber)
                Next
            End SyncLock
        End Sub

    End Class

    ''' <summary>
    ''' One topic and its subscribers.
    ''' </summary>
    Public Class EventTopic

#Region "Subscription"

        ''' <summary>
        ''' A subscribed method, with the thread and synchronization context it subscribed on.
        ''' </summary>
        Private Class Subscription
            Public Subscriber As Object
            Public Handler As MethodInfo
            Public ArgsType As Type
            Public Thread As ThreadOption
            Public Context As SynchronizationContext
            Public ContextThread As Threading.Thread
        End Class

#End Region

        Private ReadOnly _subscriptions As New List(Of Subscription)

        Friend Sub AddSubscription(ByVal subscriber As Object, ByVal handler As MethodInfo, ByVal thread As ThreadOption)
            Dim item As New Subscription With {
                .Subscriber = subscriber, .Handler = handler, .ArgsType = handler.GetParameters()(1).ParameterType,
                .Thread = thread, .Context = SynchronizationContext.Current, .ContextThread = Threading.Thread.CurrentThread}
            SyncLock Me._subscriptions
                Me._subscriptions.Add(item)
            End SyncLock
        End Sub

        Friend Sub RemoveSubscriber(ByVal subscriber As Object)
            SyncLock Me._subscriptions
                Me._subscriptions.RemoveAll(Function(s) s.Subscriber Is subscriber)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Calls every subscribed method whose event-data type accepts e, in subscription order;
        ''' UserInterface handlers are marshalled to the thread they subscribed on.
        ''' </summary>
        Public Sub Fire(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim current As Subscription()
            SyncLock Me._subscriptions
                current = Me._subscriptions.ToArray()
            End SyncLock
            For Each item As Subscription In current
                If e IsNot Nothing AndAlso Not item.ArgsType.IsInstanceOfType(e) Then Continue For
                Dim target As Subscription = item
                If item.Thread = ThreadOption.UserInterface AndAlso item.Context IsNot Nothing AndAlso item.ContextThread IsNot Threading.Thread.CurrentThread Then
                    item.Context.Send(Sub(state) Me.Invoke(target, sender, e), Nothing)
                Else
                    Me.Invoke(item, sender, e)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Calls the handler, letting its own exception through rather than the reflection wrapper.
        ''' </summary>
        Private Sub Invoke(ByVal item As Subscription, ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                item.Handler.Invoke(item.Subscriber, New Object() {sender, e})
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        End Sub

    End Class

End Namespace
