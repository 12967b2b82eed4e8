' The host's part, and no more: the shell that the interview module is a plug-in of. It makes the
' root work item with the host's services (the stand-ins of stubs/Services), shows the workspace
' MainWorkspace, loads the module and fires the actions the module and its presenter subscribe to.
Imports System.IO
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.CompositeUI.WinForms
Imports Microsoft.Practices.ObjectBuilder
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.CSViewModule
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.Constants

''' <summary>
''' The shell's main window: a menu of actions, the workspace and a status line.
''' </summary>
Public Class ShellForm
    Inherits Form

#Region "Fields"

    Private ReadOnly _rootWorkItem As WorkItem
    Private ReadOnly _status As New ToolStripStatusLabel()
    Private ReadOnly _showOverAgeAndDeceased As New ToolStripMenuItem("Show &Over-Age and Deceased")

#End Region

#Region "Start"

    ''' <summary>
    ''' Starts the shell on the data beside it; the first argument, when given, names another
    ''' family file.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim rootWorkItem As New WorkItem()
        StandInServices.Register(rootWorkItem, Path.Combine(Application.StartupPath, "data"), If(args.Length > 0, Path.GetFullPath(args(0)), Nothing))
        Application.Run(rootWorkItem.Items.AddNew(Of ShellForm)())
    End Sub

    ''' <summary>
    ''' Builds the window with the workspace MainWorkspace, then loads the module as the host loads a
    ''' module.
    ''' </summary>
    <InjectionConstructor()>
    Public Sub New(<ServiceDependency()> ByVal rootWorkItem As WorkItem)
        _rootWorkItem = rootWorkItem
        Me.Text = "Clinic Services"
        Me.ClientSize = New Size(1000, 720)
        Dim menu As New MenuStrip()
        menu.Items.Add(New ToolStripMenuItem("&Nutrition Interview", Nothing, Sub() Me.Fire(EventTopicNames.NutritionInterview, EventArgs.Empty)))
        menu.Items.Add(New ToolStripMenuItem("&Save", Nothing, Sub() Me.Fire(EventTopicNames.Save, EventArgs.Empty)))
        menu.Items.Add(New ToolStripMenuItem("&Close", Nothing, Sub() Me.Fire(EventTopicNames.Close, EventArgs.Empty)))
        menu.Items.Add(New ToolStripMenuItem("&Refresh Family", Nothing, AddressOf Me.OnRefreshFamily))
        _showOverAgeAndDeceased.CheckOnClick = True
        AddHandler _showOverAgeAndDeceased.Click, Sub() Me.Fire(EventTopicNames.ShowOverAgeAndDeceased, New EventArgs(Of Boolean)(_showOverAgeAndDeceased.Checked))
        menu.Items.Add(_showOverAgeAndDeceased)
        Dim statusStrip As New StatusStrip()
        statusStrip.Items.Add(_status)
        Dim workspace As New DeckWorkspace()
        workspace.Dock = DockStyle.Fill
        Me.Controls.Add(workspace)
        Me.Controls.Add(menu)
        Me.Controls.Add(statusStrip)
        Me.MainMenuStrip = menu

        _rootWorkItem.Workspaces.Add(workspace, "MainWorkspace")
        _rootWorkItem.Items.AddNew(Of TALMEBEX.Interview.ModuleInitializer)().Load()
    End Sub

#End Region

#Region "Actions"

    Private Sub Fire(ByVal topic As String, ByVal e As EventArgs)
        _rootWorkItem.EventTopics(topic).Fire(Me, e)
    End Sub

    ''' <summary>
    ''' Reads the family again from its file, then tells the screens.
    ''' </summary>
    Private Sub OnRefreshFamily(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(_rootWorkItem.Services.Get(Of IClinicServicesDataModuleService)(True), StandInServices.FamilyDataService).Reload()
        Me.Fire(EventTopicNames.FamilyRefreshed, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Shows the family-alert updates the screens publish.
    ''' </summary>
    <EventSubscription(EventTopicNames.FamilyAlertsUpdated, Thread:=ThreadOption.UserInterface)>
    Public Sub OnFamilyAlertsUpdated(ByVal sender As Object, ByVal e As EventArgs(Of Enumerations.FamilyAlertUpdateData))
        _status.Text = String.Format("{0:T} family alerts updated: {1}", Date.Now, e.Data)
    End Sub

#End Region

End Class
