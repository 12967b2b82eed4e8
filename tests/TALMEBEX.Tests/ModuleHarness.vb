Imports System.IO
Imports System.Reflection
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.WinForms
Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.Infrastructure.Interface.Constants
Imports TALMEBEX.Interview
Imports Screen = TALMEBEX.Interview.Interview

''' <summary>
''' The program as the shell joins it: a root work item with the stand-in services on a copy of the
''' seeded data, the workspace MainWorkspace in a shown window, and the module loaded.
''' </summary>
Public NotInheritable Class ModuleHarness
    Implements IDisposable

    Public ReadOnly RootWorkItem As New WorkItem()
    Public ReadOnly Workspace As New DeckWorkspace With {.Dock = DockStyle.Fill}
    Public ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "interview-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _host As New Form With {.ClientSize = New Size(1000, 720)}

    Public Sub New()
        Directory.CreateDirectory(Me.DataFolder)
        For Each file As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            System.IO.File.Copy(file, Path.Combine(Me.DataFolder, Path.GetFileName(file)))
        Next
        StandInServices.Register(Me.RootWorkItem, Me.DataFolder)
        _host.Controls.Add(Me.Workspace)
        _host.Show()
        Me.RootWorkItem.Workspaces.Add(Me.Workspace, "MainWorkspace")
        Me.RootWorkItem.Items.AddNew(Of ModuleInitializer)().Load()
    End Sub

    Public ReadOnly Property Family As cBenefitFamily
        Get
            Return Me.RootWorkItem.Services.Get(Of IClinicServicesDataModuleService)().BenefitFamily
        End Get
    End Property

    Public Function Participant(ByVal firstName As String) As cParticipant
        Return Me.Family.AllParticipants.Find(Function(p) p.FirstName = firstName)
    End Function

    Public Sub Fire(ByVal topic As String, Optional ByVal e As EventArgs = Nothing)
        Me.RootWorkItem.EventTopics(topic).Fire(Me, If(e, EventArgs.Empty))
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Opens the screen from the menu and picks the participant in the header.
    ''' </summary>
    Public Function Open(ByVal firstName As String) As Screen
        Me.Fire(EventTopicNames.NutritionInterview)
        Dim screen As Screen = Me.Workspace.Controls.OfType(Of Screen)().Last()
        Pick(screen, firstName)
        Return screen
    End Function

    ''' <summary>
    ''' Picks the participant in the screen's header.
    ''' </summary>
    Public Shared Sub Pick(ByVal screen As Screen, ByVal firstName As String)
        Find(Of PrimaryNavigator)(screen).Controls.OfType(Of ComboBox)().First().SelectedIndex = screen.Participants.FindIndex(Function(p) p.FirstName = firstName)
        Application.DoEvents()
    End Sub

    Public Shared Function Presenter(ByVal screen As Screen) As InterviewViewPresenter
        Return DirectCast(GetType(Screen).GetField("_presenter", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(screen), InterviewViewPresenter)
    End Function

    ''' <summary>
    ''' The first control of type T below parent (named name, when given).
    ''' </summary>
    Public Shared Function Find(Of T As Control)(ByVal parent As Control, Optional ByVal name As String = Nothing) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso (name Is Nothing OrElse child.Name = name) AndAlso Not (name Is Nothing AndAlso TypeOf child Is PrimaryNavigator AndAlso GetType(T) Is GetType(RecordNavigator)) Then Return DirectCast(child, T)
            Dim found As T = Find(Of T)(child, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clicks a button by name, or by its text on the record navigator or in the header.
    ''' </summary>
    Public Shared Sub Click(ByVal screen As Screen, ByVal nameOrText As String)
        Dim button As Button = Find(Of Button)(screen, nameOrText)
        If button Is Nothing Then button = Find(Of RecordNavigator)(screen).Controls.Cast(Of Control).Concat(Find(Of PrimaryNavigator)(screen).Parent.Controls.Cast(Of Control)).OfType(Of Button)().First(Function(b) b.Text = nameOrText)
        button.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs action and answers every message box or dialog it opens with result; returns the texts
    ''' the message boxes showed.
    ''' </summary>
    Public Shared Function Answer(ByVal result As DialogResult, ByVal action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           Dim text As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                           If text IsNot Nothing Then texts.Add(CStr(text.GetValue(dialog)))
                                           dialog.DialogResult = result
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return texts
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _host.Dispose()
        Directory.Delete(Me.DataFolder, True)
    End Sub

End Class
