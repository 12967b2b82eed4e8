' Part of the replacement of the composite-UI application block, which no registry serves: a work
' item that builds its controller.
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.ObjectBuilder

Namespace Infrastructure.Interface

    ''' <summary>
    ''' A work item whose controller is built in it, with its dependencies and subscriptions, when the
    ''' work item itself is built by its parent's WorkItems.AddNew.
    ''' </summary>
    Public Class ControlledWorkItem(Of TController)
        Inherits WorkItem

#Region "Properties"

        Private _controller As TController

        <CreateNew()>
        Public Property Controller As TController
            Get
                Return Me._controller
            End Get
            Private Set(ByVal value As TController)
                Me._controller = value
            End Set
        End Property

#End Region

    End Class

End Namespace
