' Part of the replacement of the composite-UI application block, which no registry serves: the base
' of a module's controller, which runs in its own work item.
Imports Microsoft.Practices.CompositeUI

Namespace Infrastructure.Interface

    ''' <summary>
    ''' Base of a module controller: it gets its work item by injection, and Run sets the module up.
    ''' </summary>
    Public Class WorkItemController

#Region "Properties"

        <ServiceDependency()>
        Public Property WorkItem As WorkItem

#End Region

#Region "Methods"

        ''' <summary>
        ''' Sets the module up; the module's initializer calls it once the controller is built.
        ''' </summary>
        Public Overridable Sub Run()
        End Sub

        ''' <summary>
        ''' Builds a view as a smart part of the work item and shows it in the named workspace.
        ''' </summary>
        Protected Function ShowViewInWorkspace(Of TView)(ByVal workspaceName As String) As TView
            Dim view As TView = Me.WorkItem.SmartParts.AddNew(Of TView)()
            Me.WorkItem.Workspaces(workspaceName).Show(view)
            Return view
        End Function

#End Region

    End Class

End Namespace
