' Stand-in for the Composite UI Application Block and ObjectBuilder, which no package registry
' serves here: a small working replacement written from this module's calls (building views
' with presenters, service injection, per-WorkItem state, the event broker).

Imports System.Reflection

Namespace Global.Microsoft.Practices.CompositeUI

    ''' <summary>
    ''' A container for services, state and the objects it builds. WorkItems form a tree; service
    ''' lookups go up to the parent, and the event topics belong to the root.
    ''' </summary>
    Public Class WorkItem

        Private ReadOnly _parent As WorkItem
        Private ReadOnly _services As ServiceCollection
        Private ReadOnly _state As New State
        Private ReadOnly _eventTopics As EventBroker.EventTopicCollection
        Private ReadOnly _publications As New List(Of Publication)

        ''' <summary>
        ''' Creates a root WorkItem.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing)
        End Sub

        ''' <summary>
        ''' Creates a child of the given WorkItem (a root when parent is Nothing).
        ''' </summary>
        Public Sub New(ByVal parent As WorkItem)
            _parent = parent
            _services = New ServiceCollection(Me)
            _services.Add(Of WorkItem)(Me)
            If parent Is Nothing Then _eventTopics = New EventBroker.EventTopicCollection
        End Sub

        Public ReadOnly Property Parent() As WorkItem
            Get
                Return _parent
            End Get
        End Property

        ''' <summary>
        ''' The top of the parent chain; the root returns itself.
        ''' </summary>
        Public ReadOnly Property RootWorkItem() As WorkItem
            Get
                Dim item As WorkItem = Me
                While item._parent IsNot Nothing
                    item = item._parent
                End While
                Return item
            End Get
        End Property

        Public ReadOnly Property Services() As ServiceCollection
            Get
                Return _services
            End Get
        End Property

        ''' <summary>
        ''' Values kept by this WorkItem only (not shared with the parent).
        ''' </summary>
        Public ReadOnly Property State() As State
            Get
                Return _state
            End Get
        End Property

        ''' <summary>
        ''' The event topics, shared by the whole WorkItem tree.
        ''' </summary>
        Public ReadOnly Property EventTopics() As EventBroker.EventTopicCollection
            Get
                Return RootWorkItem._eventTopics
            End Get
        End Property

        Public Function BuildNew(Of T)() As T
            Return DirectCast(BuildNew(GetType(T)), T)
        End Function

        ''' <summary>
        ''' Creates an object, injects its services and CreateNew properties, and joins its
        ''' publications and subscriptions to the event topics.
        ''' </summary>
        Public Function BuildNew(ByVal type As Type) As Object
            Dim item As Object = Construct(type)

            Dim properties As PropertyInfo() = type.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            For Each prop As PropertyInfo In properties
                If prop.CanWrite AndAlso prop.GetIndexParameters().Length = 0 AndAlso Attribute.IsDefined(prop, GetType(ServiceDependencyAttribute), True) Then
                    SetProperty(item, prop, _services.Get(prop.PropertyType, True))
                End If
            Next
            For Each prop As PropertyInfo In properties
                If prop.CanWrite AndAlso prop.GetIndexParameters().Length = 0 AndAlso Attribute.IsDefined(prop, GetType(Global.Microsoft.Practices.ObjectBuilder.CreateNewAttribute), True) Then
                    SetProperty(item, prop, BuildNew(prop.PropertyType))
                End If
            Next

            For Each ev As EventInfo In type.GetEvents(BindingFlags.Public Or BindingFlags.Instance)
                Dim pub As EventBroker.EventPublicationAttribute = DirectCast(Attribute.GetCustomAttribute(ev, GetType(EventBroker.EventPublicationAttribute), True), EventBroker.EventPublicationAttribute)
                If pub IsNot Nothing Then
                    Dim publication As New Publication(Me, item, ev, pub.Topic, pub.Scope)
                    ev.AddEventHandler(item, publication.Handler)
                    RootWorkItem._publications.Add(publication)
                End If
            Next

            For Each method As MethodInfo In type.GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                Dim subscription As EventBroker.EventSubscriptionAttribute = DirectCast(Attribute.GetCustomAttribute(method, GetType(EventBroker.EventSubscriptionAttribute), True), EventBroker.EventSubscriptionAttribute)
                If subscription IsNot Nothing Then
                    EventTopics(subscription.Topic).AddSubscription(item, method)
                End If
            Next

            Return item
        End Function

        ''' <summary>
        ''' Ends the object's subscriptions and stops its published events from reaching the topics.
        ''' </summary>
        Public Sub Teardown(ByVal item As Object)
            If item Is Nothing Then Return
            EventTopics.RemoveSubscriber(item)
            Dim publications As List(Of Publication) = RootWorkItem._publications
            For Each publication As Publication In publications.ToArray()
                If publication.Publisher Is item Then
                    publication.Active = False
                    publication.EventInfo.RemoveEventHandler(item, publication.Handler)
                    publications.Remove(publication)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the public constructor whose parameters are all ServiceDependency (the longest one);
        ''' otherwise the parameterless constructor.
        ''' </summary>
        Private Function Construct(ByVal type As Type) As Object
            Dim best As ConstructorInfo = Nothing
            For Each ctor As ConstructorInfo In type.GetConstructors(BindingFlags.Public Or BindingFlags.Instance)
                Dim parameters As ParameterInfo() = ctor.GetParameters()
                If parameters.All(Function(p) Attribute.IsDefined(p, GetType(ServiceDependencyAttribute))) Then
                    If best Is Nothing OrElse parameters.Length > best.GetParameters().Length Then best = ctor
                End If
            Next
            If best Is Nothing Then Return Activator.CreateInstance(type)

            Dim args As New List(Of Object)
            For Each p As ParameterInfo In best.GetParameters()
                args.Add(_services.Get(p.ParameterType, True))
            Next
            Try
                Return best.Invoke(args.ToArray())
            Catch ex As TargetInvocationException
                Global.System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                Throw
            End Try
        End Function

        Private Shared Sub SetProperty(ByVal item As Object, ByVal prop As PropertyInfo, ByVal value As Object)
            Try
                prop.SetValue(item, value, Nothing)
            Catch ex As TargetInvocationException
                Global.System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            End Try
        End Sub

        ''' <summary>
        ''' Links one published event of one object to its topic.
        ''' </summary>
        Private Class Publication
            Public ReadOnly Owner As WorkItem
            Public ReadOnly Publisher As Object
            Public ReadOnly EventInfo As EventInfo
            Public ReadOnly Topic As String
            Public ReadOnly Scope As EventBroker.PublicationScope
            Public ReadOnly Handler As [Delegate]
            Public Active As Boolean = True

            Public Sub New(ByVal owner As WorkItem, ByVal publisher As Object, ByVal eventInfo As EventInfo, ByVal topic As String, ByVal scope As EventBroker.PublicationScope)
                Me.Owner = owner
                Me.Publisher = publisher
                Me.EventInfo = eventInfo
                Me.Topic = topic
                Me.Scope = scope
                Handler = [Delegate].CreateDelegate(eventInfo.EventHandlerType, Me, GetType(Publication).GetMethod("Handle"))
            End Sub

            Public Sub Handle(ByVal sender As Object, ByVal e As System.EventArgs)
                If Active Then Owner.EventTopics(Topic).Fire(sender, e, Owner, Scope)
            End Sub
        End Class

    End Class

    ''' <summary>
    ''' The services of one WorkItem; a lookup that misses goes on to the parent WorkItem.
    ''' </summary>
    Public Class ServiceCollection

        Private ReadOnly _owner As WorkItem
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Friend Sub New(ByVal owner As WorkItem)
            _owner = owner
        End Sub

        ''' <summary>
        ''' Registers the service under the type TService.
        ''' </summary>
        Public Sub Add(Of TService)(ByVal service As TService)
            _services(GetType(TService)) = service
        End Sub

        Public Function [Get](Of TService)(Optional ByVal ensureExists As Boolean = False) As TService
            Dim service As Object = [Get](GetType(TService), ensureExists)
            If service Is Nothing Then Return Nothing
            Return DirectCast(service, TService)
        End Function

        ''' <summary>
        ''' Finds the service in this WorkItem or its parents. When missing, returns Nothing, or
        ''' throws when ensureExists is True.
        ''' </summary>
        Public Function [Get](ByVal serviceType As Type, Optional ByVal ensureExists As Boolean = False) As Object
            Dim item As WorkItem = _owner
            While item IsNot Nothing
                Dim service As Object = Nothing
                If item.Services._services.TryGetValue(serviceType, service) Then Return service
                item = item.Parent
            End While
            If ensureExists Then Throw New InvalidOperationException("The service " & serviceType.FullName & " is not registered.")
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' Named values kept by one WorkItem.
    ''' </summary>
    Public Class State

        Private ReadOnly _items As New Dictionary(Of String, Object)

        ''' <summary>
        ''' The value stored under key, or Nothing when there is none.
        ''' </summary>
        Default Public Property Item(ByVal key As String) As Object
            Get
                Dim value As Object = Nothing
                _items.TryGetValue(key, value)
                Return value
            End Get
            Set(ByVal value As Object)
                _items(key) = value
            End Set
        End Property

        Public Sub Remove(ByVal key As String)
            _items.Remove(key)
        End Sub

    End Class

    ''' <summary>
    ''' Marks a constructor parameter or property to be filled with a service of its type.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)> _
    Public Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace Global.Microsoft.Practices.CompositeUI.EventBroker

    ''' <summary>
    ''' Where a subscription runs. All subscriptions run on the caller's thread here.
    ''' </summary>
    Public Enum ThreadOption
        UserInterface
    End Enum

    ''' <summary>
    ''' Which WorkItems a publication reaches. All topics are global to the WorkItem tree here.
    ''' </summary>
    Public Enum PublicationScope
        [Global]
    End Enum

    ''' <summary>
    ''' Marks an event whose raising fires the named topic.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Event)> _
    Public Class EventPublicationAttribute
        Inherits Attribute

        Private ReadOnly _topic As String
        Private ReadOnly _scope As PublicationScope

        Public Sub New(ByVal topic As String)
            Me.New(topic, PublicationScope.Global)
        End Sub

        Public Sub New(ByVal topic As String, ByVal scope As PublicationScope)
            _topic = topic
            _scope = scope
        End Sub

        Public ReadOnly Property Topic() As String
            Get
                Return _topic
            End Get
        End Property

        Public ReadOnly Property Scope() As PublicationScope
            Get
                Return _scope
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Marks a method (sender, e) to be called when the named topic fires.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method)> _
    Public Class EventSubscriptionAttribute
        Inherits Attribute

        Private ReadOnly _topic As String

        Public Sub New(ByVal topic As String)
            _topic = topic
        End Sub

        Public ReadOnly Property Topic() As String
            Get
                Return _topic
            End Get
        End Property

        Public Property Thread() As ThreadOption

    End Class

    ''' <summary>
    ''' The event topics by name; a topic is created on first use.
    ''' </summary>
    Public Class EventTopicCollection

        Private ReadOnly _topics As New Dictionary(Of String, EventTopic)

        Default Public ReadOnly Property Item(ByVal topic As String) As EventTopic
            Get
                Dim result As EventTopic = Nothing
                If Not _topics.TryGetValue(topic, result) Then
                    result = New EventTopic
                    _topics(topic) = result
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' Removes every subscription of the subscriber from all topics.
        ''' </summary>
        Friend Sub RemoveSubscriber(ByVal subscriber As Object)
            For Each topic As EventTopic In _topics.Values
                topic.RemoveSubscriptions(subscriber)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' One topic and the methods subscribed to it, called in subscription order.
    ''' </summary>
    Public Class EventTopic

        Private ReadOnly _subscriptions As New List(Of Subscription)

        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Calls each subscribed method with (sender, e) on the caller's thread.
        ''' </summary>
        Public Sub Fire(ByVal sender As Object, ByVal e As System.EventArgs, ByVal workItem As WorkItem, ByVal scope As PublicationScope)
            For Each subscription As Subscription In _subscriptions.ToArray()
                If subscription.Removed Then Continue For
                Try
                    subscription.Method.Invoke(subscription.Subscriber, New Object() {sender, e})
                Catch ex As TargetInvocationException
                    Global.System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                End Try
            Next
        End Sub

        Friend Sub AddSubscription(ByVal subscriber As Object, ByVal method As MethodInfo)
            _subscriptions.Add(New Subscription(subscriber, method))
        End Sub

        Friend Sub RemoveSubscriptions(ByVal subscriber As Object)
            For Each subscription As Subscription In _subscriptions.ToArray()
                If subscription.Subscriber Is subscriber Then
                    subscription.Removed = True
                    _subscriptions.Remove(subscription)
                End If
            Next
        End Sub

        Private Class Subscription
            Public ReadOnly Subscriber As Object
            Public ReadOnly Method As MethodInfo
            Public Removed As Boolean

            Public Sub New(ByVal subscriber As Object, ByVal method As MethodInfo)
                Me.Subscriber = subscriber
                Me.Method = method
            End Sub
        End Class

    End Class

End Namespace

Namespace Global.Microsoft.Practices.CompositeUI.SmartParts

    ''' <summary>
    ''' Marks a class as a view that can be shown in a workspace.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)> _
    Public Class SmartPartAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace Global.Microsoft.Practices.ObjectBuilder

    ''' <summary>
    ''' Marks a property to be filled with a new object built by the same WorkItem.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)> _
    Public Class CreateNewAttribute
        Inherits Attribute
    End Class

End Namespace
