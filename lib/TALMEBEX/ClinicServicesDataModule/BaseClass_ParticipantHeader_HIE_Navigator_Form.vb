Imports System.Reflection
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants

Namespace ClinicServicesDataModule

    ''' <summary>
    ''' Base form of the clinic-services screens, shown inside the shell's workspace. Above
    ''' y = 125 it holds the participant header over the family's participants (picker, birth
    ''' date, type, feeding, indicators, HIE button), the record-date navigator and the record's
    ''' last-modified labels; at the bottom, the message list. Screens place their controls in
    ''' between and override the navigator's actions, the rights and the HIE steps.
    ''' </summary>
    Public Class BaseClass_ParticipantHeader_HIE_Navigator_Form
        Inherits Form

#Region "Fields"

        Private components As IContainer
        Private _showOverAgeAndDeceased As Boolean

        ''' <summary>The rights on the screen's records, applied to the navigator by SetSecurity.</summary>
        Protected _canAdd As Boolean
        Protected _canEdit As Boolean
        Protected _canDelete As Boolean
        ''' <summary>Set once a record has been added: the new record is validated as it changes.</summary>
        Protected _enableValidate As Boolean

        Protected Friend WithEvents bsParticipant As BindingSource
        Protected Friend WithEvents ttpLabels As ToolTip
        Protected Friend WithEvents pnlHeader As Panel
        Protected Friend WithEvents bngPrimary As PrimaryNavigator
        Protected Friend WithEvents lblBFDescriptionData As Label
        Protected Friend WithEvents lblFMInd As Label
        Protected Friend WithEvents lblFosterInd As Label
        Protected Friend WithEvents lblHighRiskInd As Label
        Protected Friend WithEvents lblSpecialNeedsInd As Label
        Protected Friend WithEvents lblInterpreterInd As Label
        Protected Friend WithEvents lblMiscarriageInd As Label
        Protected Friend WithEvents baseNavigatorUserControl As RecordNavigator
        Protected Friend WithEvents lblmodifiedDate As Label
        Protected Friend WithEvents lblModifiedUser As Label
        Protected Friend WithEvents txtFocus As TextBox
        Private lblHeaderText As Label
        Private lblBirthDateData As Label
        Private lblTypeData As Label
        Private WithEvents btnHIE As Button
        Private lstMessages As ListBox

#End Region

#Region "Construction and Destruction"

        Public Sub New()
            Me.InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.components = New Container()
            Me.bsParticipant = New ParticipantBindingSource(Me.components) With {.DataSource = GetType(cParticipant)}
            Me.ttpLabels = New ToolTip(Me.components)
            Me.lblHeaderText = NewLabel(Nothing, 6, 6)
            Me.lblHeaderText.Font = New Font(Me.Font, FontStyle.Bold)
            Me.lblFMInd = NewLabel("FM", 300, 6)
            Me.lblFosterInd = NewLabel("FC", 330, 6)
            Me.lblHighRiskInd = NewLabel("HR", 360, 6)
            Me.lblSpecialNeedsInd = NewLabel("SN", 390, 6)
            Me.lblInterpreterInd = NewLabel("IN", 420, 6)
            Me.lblMiscarriageInd = NewLabel("MC", 450, 6)
            ' Nothing in the family data sets the indicators: they stay hidden.
            For Each indicator As Label In New Label() {Me.lblFMInd, Me.lblFosterInd, Me.lblHighRiskInd, Me.lblSpecialNeedsInd, Me.lblInterpreterInd, Me.lblMiscarriageInd}
                indicator.Visible = False
            Next
            Me.btnHIE = New Button With {.Text = "HIE", .Location = New Point(712, 2), .Size = New Size(80, 23), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .Visible = False}
            Me.bngPrimary = New PrimaryNavigator With {.Location = New Point(0, 30), .BindingSource = Me.bsParticipant}
            Me.lblBirthDateData = NewLabel(Nothing, 336, 36)
            Me.lblTypeData = NewLabel(Nothing, 466, 36)
            Me.lblBFDescriptionData = NewLabel(Nothing, 566, 36)
            Me.lblBFDescriptionData.DataBindings.Add(New Binding("Text", Me.bsParticipant, "BFDescription", True))
            Me.pnlHeader = New Panel With {.Location = New Point(0, 0), .Size = New Size(800, 62), .BorderStyle = BorderStyle.FixedSingle,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
            Me.pnlHeader.Controls.AddRange(New Control() {Me.lblHeaderText, Me.lblFMInd, Me.lblFosterInd, Me.lblHighRiskInd, Me.lblSpecialNeedsInd,
                Me.lblInterpreterInd, Me.lblMiscarriageInd, Me.btnHIE, Me.bngPrimary, NewLabel("Birth Date:", 270, 36), Me.lblBirthDateData,
                NewLabel("Type:", 430, 36), Me.lblTypeData, NewLabel("Feeding:", 516, 36), Me.lblBFDescriptionData})
            Me.baseNavigatorUserControl = New RecordNavigator With {.Location = New Point(0, 66)}
            Me.lblmodifiedDate = NewLabel(Nothing, 90, 100)
            Me.lblModifiedUser = NewLabel(Nothing, 250, 100)
            Me.txtFocus = New TextBox With {.Location = New Point(-200, 0), .Size = New Size(10, 20), .TabStop = False}
            Me.lstMessages = New ListBox With {.Dock = DockStyle.Bottom, .Height = 30, .IntegralHeight = False, .ForeColor = Color.DarkRed, .Visible = False}
            Me.ClientSize = New Size(800, 500)
            Me.Controls.AddRange(New Control() {Me.pnlHeader, Me.baseNavigatorUserControl, NewLabel("Last Modified:", 6, 100),
                Me.lblmodifiedDate, Me.lblModifiedUser, Me.txtFocus, Me.lstMessages})
        End Sub

        Private Shared Function NewLabel(ByVal text As String, ByVal x As Integer, ByVal y As Integer) As Label
            Return New Label With {.Text = text, .AutoSize = True, .Location = New Point(x, y), .UseMnemonic = False}
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Me.components IsNot Nothing Then Me.components.Dispose()
            MyBase.Dispose(disposing)
        End Sub

#End Region

#Region "ParticipantBindingSource"

        ''' <summary>
        ''' The participants' binding source. It raises PositionChanged only when the position or
        ''' the current participant changes: Mono also raises it, unchanged, on EndInit and on list
        ''' resets, which would run a screen's handlers while the screen is still being built.
        ''' </summary>
        Private Class ParticipantBindingSource
            Inherits BindingSource

            Private _raisedPosition As Integer = -1
            Private _raisedCurrent As Object

            Public Sub New(ByVal container As IContainer)
                MyBase.New(container)
            End Sub

            ''' <summary>
            ''' The item at the position; Nothing while the position is outside the list (Mono's
            ''' Current throws then, as it may be while the list is being replaced).
            ''' </summary>
            Public ReadOnly Property CurrentItem As Object
                Get
                    If Me.Position < 0 OrElse Me.Position >= Me.Count Then Return Nothing
                    Return Me.List(Me.Position)
                End Get
            End Property

            Protected Overrides Sub OnPositionChanged(ByVal e As EventArgs)
                If Me.Position = Me._raisedPosition AndAlso Me.CurrentItem Is Me._raisedCurrent Then Return
                Me._raisedPosition = Me.Position
                Me._raisedCurrent = Me.CurrentItem
                MyBase.OnPositionChanged(e)
            End Sub

        End Class

#End Region

#Region "Properties"

        ''' <summary>
        ''' The family's data, handed in by the work item.
        ''' </summary>
        <ServiceDependency()>
        Public Property DataModuleService As IClinicServicesDataModuleService

        ''' <summary>
        ''' The participant picked in the header.
        ''' </summary>
        Public ReadOnly Property CurrentParticipant As cParticipant
            Get
                Return TryCast(DirectCast(Me.bsParticipant, ParticipantBindingSource).CurrentItem, cParticipant)
            End Get
        End Property

        ''' <summary>
        ''' The screen's title in the header.
        ''' </summary>
        Public Property HeaderText As String
            Get
                Return Me.lblHeaderText.Text
            End Get
            Set(ByVal value As String)
                Me.lblHeaderText.Text = value
            End Set
        End Property

#End Region

#Region "Participant header"

        ''' <summary>
        ''' Binds the header to the family's participants: the current ones, or all of them while
        ''' over-age and deceased participants are shown. The participant picked before stays
        ''' picked when still listed.
        ''' </summary>
        Public Sub BindParticipantData()
            Dim current As cParticipant = Me.CurrentParticipant
            Dim family As cBenefitFamily = If(Me.DataModuleService Is Nothing, Nothing, Me.DataModuleService.BenefitFamily)
            Dim participants As New ClientList(Of cParticipant)
            If family IsNot Nothing Then participants = If(Me._showOverAgeAndDeceased, family.AllParticipants, family.CurrentParticipants)
            Me.bsParticipant.DataSource = participants
            If current IsNot Nothing AndAlso participants.Exists(Function(p As cParticipant) p.ID = current.ID) Then
                Me.bsParticipant.Position = participants.FindIndex(Function(p As cParticipant) p.ID = current.ID)
            End If
        End Sub

        ''' <summary>
        ''' The shell shows, or stops showing, over-age and deceased participants.
        ''' </summary>
        <EventSubscription(EventTopicNames.ShowOverAgeAndDeceased, Thread:=ThreadOption.UserInterface)>
        Public Sub OnShowOverAgeAndDeceased(ByVal sender As Object, ByVal e As Infrastructure.Interface.EventArgs(Of Boolean))
            Me._showOverAgeAndDeceased = e.Data
            Me.BindParticipantData()
        End Sub

        ''' <summary>
        ''' Shows the current participant's birth date and type and withdraws the HIE button,
        ''' which screens offer again per participant.
        ''' </summary>
        Protected Overridable Sub ParticipantHeaderCurrentChanged()
            Dim participant As cParticipant = Me.CurrentParticipant
            Dim type As cParticipantType = If(participant Is Nothing, Nothing, participant.CurrentParticipantType)
            Me.lblBirthDateData.Text = If(participant IsNot Nothing AndAlso participant.BirthDtDate.HasValue, participant.BirthDtDate.Value.ToShortDateString(), String.Empty)
            Me.lblTypeData.Text = If(type Is Nothing, String.Empty, type.ParticipantTypeCD)
            Me.OverrideHIETask(False)
        End Sub

        ''' <summary>
        ''' Shows the messages in the message list at the bottom; an empty list clears it.
        ''' </summary>
        Public Sub DisplayErrorMessages(ByVal messages As ClientList(Of cErrorMessage))
            Me.lstMessages.Items.Clear()
            For Each message As cErrorMessage In messages
                Me.lstMessages.Items.Add(message.PublicErrorDc)
            Next
            Me.lstMessages.Visible = Me.lstMessages.Items.Count > 0
        End Sub

#End Region

#Region "Navigator actions"

        ''' <summary>
        ''' Adds a record through the navigator's binding source: its AddingNew handler builds the
        ''' record, which joins the list (unless the handler put it there) and becomes current.
        ''' AddingNew is raised here rather than through AddNew, which under Mono refuses a record
        ''' of another type than the list's first one (a child interview after infant ones).
        ''' </summary>
        Protected Overridable Sub OnAddNewItemClick()
            Dim source As BindingSource = Me.baseNavigatorUserControl.BindingSource
            Me._enableValidate = True
            Dim e As New AddingNewEventArgs()
            GetType(BindingSource).GetMethod("OnAddingNew", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(source, New Object() {e})
            If e.NewObject Is Nothing Then Return
            If Not source.List.Contains(e.NewObject) Then source.List.Add(e.NewObject)
            source.Position = source.IndexOf(e.NewObject)
        End Sub

        ''' <summary>
        ''' The screen makes the current record editable.
        ''' </summary>
        Protected Overridable Sub OnEditItemClick()
        End Sub

        ''' <summary>
        ''' Removes the current record; True when removed.
        ''' </summary>
        Protected Overridable Function DeleteItem() As Boolean
            If Me.baseNavigatorUserControl.BindingSource.Current Is Nothing Then Return False
            Me.baseNavigatorUserControl.BindingSource.RemoveCurrent()
            Return True
        End Function

        Protected Overridable Sub OnMovePreviousItemClick()
            Me.baseNavigatorUserControl.BindingSource.MovePrevious()
        End Sub

        Protected Overridable Sub OnMoveNextItemClick()
            Me.baseNavigatorUserControl.BindingSource.MoveNext()
        End Sub

        ''' <summary>
        ''' Moves to the record picked in the navigator's date combo.
        ''' </summary>
        Protected Overridable Sub OnCboNavigatorSelectedIndexChanged()
            Me.baseNavigatorUserControl.BindingSource.Position = Me.baseNavigatorUserControl.SelectedPosition
        End Sub

#End Region

#Region "Rights and editing"

        ''' <summary>
        ''' Screens make their data controls read-only (True) or editable.
        ''' </summary>
        Protected Overridable Overloads Sub MakeReadOnly(ByVal value As Boolean)
        End Sub

        ''' <summary>
        ''' Applies the rights fields to the navigator, then lets the screen adjust them.
        ''' </summary>
        Protected Overridable Overloads Sub SetSecurity()
            Me.baseNavigatorUserControl.SetSecurity(Me._canAdd, Me._canEdit, Me._canDelete)
            Me.OverrideSecurity()
        End Sub

        ''' <summary>
        ''' Runs after the rights are applied; screens adjust the navigator here.
        ''' </summary>
        Protected Overridable Sub OverrideSecurity()
        End Sub

#End Region

#Region "HIE"

        ''' <summary>
        ''' Offers (True) or withdraws the HIE button.
        ''' </summary>
        Protected Sub OverrideHIETask(ByVal value As Boolean)
            Me.btnHIE.Visible = value
        End Sub

        ''' <summary>
        ''' Asks the HIE service for the participant's records: the screen's code and the records
        ''' as XML, or Nothing.
        ''' </summary>
        Protected Overridable Function InvokeHIEService() As Tuple(Of Byte, String)
            Return Nothing
        End Function

        ''' <summary>
        ''' Takes the record the user picked (one row).
        ''' </summary>
        Protected Overridable Sub InvokeHIEDisplayPopup(ByVal data As DataTable)
        End Sub

        Protected Overridable Sub InvokeHIEDisplayPopup(ByVal data As Tuple(Of DataTable, DataTable, DataTable))
        End Sub

#End Region

#Region "Event Handlers"

        ''' <summary>
        ''' The participants are bound before the screen's own loading goes on.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Me.BindParticipantData()
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' The rights reach the navigator even where a screen overrides SetSecurity.
        ''' </summary>
        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyClass.SetSecurity()
            MyBase.OnShown(e)
        End Sub

        Private Sub bsParticipant_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles bsParticipant.CurrentChanged
            Me.ParticipantHeaderCurrentChanged()
        End Sub

        ''' <summary>
        ''' The HIE button: the screen's service call, then the records in a popup, then the pick.
        ''' </summary>
        Private Sub btnHIE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHIE.Click
            Dim response As Tuple(Of Byte, String) = Me.InvokeHIEService()
            If response Is Nothing OrElse String.IsNullOrEmpty(response.Item2) Then Return
            Dim records As New DataSet()
            records.ReadXml(New IO.StringReader(response.Item2))
            If records.Tables.Count = 0 OrElse records.Tables(0).Rows.Count = 0 Then
                MessageBox.Show("No HIE records were found for this participant.", "HIE", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim picked As DataTable = HIERecordPicker.Pick(records.Tables(0), Me.TopLevelControl)
            If picked IsNot Nothing Then Me.InvokeHIEDisplayPopup(picked)
        End Sub

        Private Sub baseNavigatorUserControl_AddItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.AddItemClick
            Me.OnAddNewItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_EditItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.EditItemClick
            Me.OnEditItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_DeleteItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.DeleteItemClick
            Me.DeleteItem()
        End Sub

        Private Sub baseNavigatorUserControl_MovePreviousItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.MovePreviousItemClick
            Me.OnMovePreviousItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_MoveNextItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.MoveNextItemClick
            Me.OnMoveNextItemClick()
        End Sub

        Private Sub baseNavigatorUserControl_NavigatorSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles baseNavigatorUserControl.NavigatorSelectedIndexChanged
            Me.OnCboNavigatorSelectedIndexChanged()
        End Sub

#End Region

    End Class

End Namespace
