' Registers the interview module with the CompositeUI shell. ModuleInitializer receives the root
' WorkItem through injection. On Load it adds a child ControlledWorkItem and runs that WorkItem's
' ModuleController. The controller then handles the navigation event by showing the Interview view
' in the main workspace.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.ObjectBuilder
Imports TALMEBEX.ClinicServicesDataModule.Interface.CommonData

Public Class ModuleController
    Inherits WorkItemController

#Region "Methods"

    ''' <summary>
    ''' Runs the setup steps in a fixed order: services, menu, tool strip, then views.
    ''' </summary>
    Public Overrides Sub Run()
        AddServices()
        ExtendMenu()
        ExtendToolStrip()
        AddViews()
    End Sub

    Private Sub AddServices()
    End Sub

    Private Sub ExtendMenu()

    End Sub

    Private Sub ExtendToolStrip()

    End Sub

    Private Sub AddViews()

    End Sub


#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Runs on the UI thread so the view can be created there. The Interview is shown in
    ''' "MainWorkspace" and is then removed from the WorkItem's SmartParts collection.
    ''' </summary>
    <EventSubscription("nodeClinicServicesAssessmentNutritionInterview", Thread:=ThreadOption.UserInterface)>
    Public Sub OnShowInterview(ByVal sender As Object, ByVal e As System.EventArgs)
        'Begin WIC-618
        Dim oInterview As Interview = ShowViewInWorkspace(Of Interview)("MainWorkspace")
        WorkItem.SmartParts.Remove(oInterview)
        'End WIC-618
    End Sub

#End Region
End Class

Public Class ModuleInitializer
    Inherits ModuleInit

#Region "Properties"

    ''' <summary>
    ''' Holds the injected root WorkItem. Load uses it as the parent of this module's WorkItem.
    ''' </summary>
    Private _rootWorkItem As Microsoft.Practices.CompositeUI.WorkItem

#End Region

#Region "Construction and Destruction"

    <InjectionConstructor()>
    Public Sub New(<ServiceDependency()> ByVal rootWorkItem As Microsoft.Practices.CompositeUI.WorkItem)

        _rootWorkItem = rootWorkItem

    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Load()
        MyBase.Load()

        ' AddNew creates the child WorkItem together with its ModuleController, and Run is called
        ' on it straight away, during module loading.
        _rootWorkItem.WorkItems.AddNew(Of ControlledWorkItem(Of ModuleController))().Controller.Run()

    End Sub

#End Region

End Class
