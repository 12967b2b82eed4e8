' Provides a SmartPart view that implements IInterviewView for the presenter. The injected
' presenter is given a back-reference to the view, and on load the view tells the presenter it is
' ready before base loading continues. Every IInterviewView member shown here either has an empty
' body or returns Nothing, so calls made through this view change nothing on screen. Data queries
' such as Participants and CurrentParticipantData yield Nothing.
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports Microsoft.Practices.CompositeUI.SmartParts
Imports Microsoft.Practices.ObjectBuilder
<SmartPart()>
Public Class InterviewView
    Implements IInterviewView
#Region "Constants"

#End Region

#Region "Fields"

#End Region
#Region "Properties"

    Private _presenter As InterviewViewPresenter = Nothing

    ''' <summary>
    ''' ObjectBuilder builds a new presenter for this view and sets it here, which also sets the
    ''' presenter's View. This must happen before OnLoad, because OnLoad calls the presenter
    ''' directly.
    ''' </summary>
    <CreateNew()>
    Public WriteOnly Property Presenter As InterviewViewPresenter
        Set(ByVal value As InterviewViewPresenter)
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

#End Region

#Region "Construction and Destruction"

    Public Sub New()

        InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' OnLoad
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)

        ' The presenter is notified before MyBase.OnLoad, so its work runs before any Load event
        ' handlers attached to the view.
        _presenter.OnViewReady()

        MyBase.OnLoad(e)

    End Sub
#Region "Methods"

    Public Sub BindData() Implements IInterviewView.BindData

    End Sub

    Public Sub BindParticipantHeaderData() Implements IInterviewView.BindParticipantHeaderData

    End Sub

    ''' <summary>
    ''' Always returns Nothing, so callers must handle a missing list.
    ''' </summary>
    Public ReadOnly Property Participants() As Infrastructure.Interface.BusinessEntities.ClientList(Of ClinicServicesDataModule.Interface.BusinessEntities.cParticipant) Implements IInterviewView.Participants
        Get
            Return Nothing
        End Get
    End Property

    Public Sub SetFocus() Implements IInterviewView.SetFocus

    End Sub

    Public Sub EnableButtons() Implements IInterviewView.EnableButtons

    End Sub

    Public Sub BindDtaPtext(ByVal value As String) Implements IInterviewView.BindDtaPtext

    End Sub

    Public Sub ChangeInfant() Implements IInterviewView.ChangeInfant

    End Sub

    Public Sub SetValidate() Implements IInterviewView.SetValidate

    End Sub

    Public Sub MakeControlsReadonly() Implements IInterviewView.MakeControlsReadonly

    End Sub

    Public Sub BindData(newid As Guid) Implements IInterviewView.BindData

    End Sub

    ''' <summary>
    ''' The body is empty, so the function returns the default Guid, Guid.Empty.
    ''' </summary>
    Public Function CurrentinterviewId() As System.Guid Implements IInterviewView.CurrentinterviewId

    End Function

    Public Sub EnableChangeInfoButton() Implements IInterviewView.EnableChangeInfoButton

    End Sub

    ''' <summary>
    ''' This is implemented privately, so it can be reached only through an IInterviewView
    ''' reference.
    ''' </summary>
    Private Sub ProcessPreClose() Implements IInterviewView.ProcessPreClose

    End Sub

    Private Sub PrepareToClose() Implements IInterviewView.PrepareToClose

    End Sub

    ''' <summary>
    ''' Always returns Nothing, so callers receive no participant from this view.
    ''' </summary>
    Function CurrentParticipantData() As cParticipant Implements IInterviewView.CurrentParticipantData
        Return Nothing
    End Function

#End Region

End Class
