' Part of the interview form that sets add, edit and delete rights from the presenter's unit
' access for a record date, and picks the help topic from the interview's category or else the
' participant's type code. It finds the mother's cAnthro and pregnancy records among the family's
' current participants and passes HIE data through the presenter with code 5 for infant interviews
' and 6 for all others. SetAccess writes the _canAdd, _canEdit and _canDelete flags that
' EnableChangeInfoButton reads. SetAccess therefore has to run before the button state means
' anything.
Partial Public Class Interview
    Inherits ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form
    Implements IInterviewView

    ''' <summary>
    ''' Each right needs both the access grant and a current participant; if there is no access
    ''' object, all three are cleared. SetSecurity runs first so that ChangeSetSecurity can then
    ''' override navigator edit, and the info button is updated last, from the new _canEdit.
    ''' </summary>
    Private Sub SetAccess(ByVal dataDate As Date)
        Dim access As Infrastructure.Interface.IUnitAccess
        access = _presenter.GetAccess("AS Nutrition Interview", dataDate)
        If Not access Is Nothing Then
            _canAdd = access.CanAdd AndAlso Not CurrentParticipant Is Nothing
            _canEdit = access.CanEdit AndAlso Not CurrentParticipant Is Nothing
            _canDelete = access.CanDelete AndAlso Not CurrentParticipant Is Nothing
        Else
            _canAdd = False
            _canEdit = False
            _canDelete = False
        End If
        SetSecurity()
        ChangeSetSecurity()
        EnableChangeInfoButton()
    End Sub

    Private Sub EnableChangeInfoButton() Implements IInterviewView.EnableChangeInfoButton
        ' Enabled only when both _enablededit and the _canEdit flag set by SetAccess are true.
        btnInfChangeInfo.Enabled = _enablededit AndAlso _canEdit
    End Sub

	Private Sub ChangeSetSecurity()
		' This can only turn navigator edit off, never back on. At binding position 0 it overrides
		' whatever SetSecurity just set.
		If Me.bsInterview.Position = 0 Then Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
	End Sub

    Public Sub BindDtaPtext(ByVal value As String) Implements IInterviewView.BindDtaPtext
        pnlMain.DTAPText(value)
    End Sub

    Public Function IsBFPCDesignated() As Boolean
        Dim family As ClinicServicesDataModule.Interface.BusinessEntities.cBenefitFamily = _presenter.Data
        Dim bfpc As Boolean = False
        If Not family Is Nothing Then
            ' Designated only when family data exists and its BFPC_ID is not Guid.Empty; if there
            ' is no family data, the result is False.
            If Not family.BFPC_ID.Equals(Guid.Empty) AndAlso Not family.BFPC_ID.ToString.Equals(String.Empty) Then
                bfpc = True
            End If
        End If
        Return bfpc
    End Function

    Public Function IsBFPCChecked() As Boolean
        Return _presenter.GetBFPCChecked()
    End Function

    Private Function CurrentAnthroRecord() As ClinicServicesDataModule.Interface.BusinessEntities.cAnthro
        ' The result stays Nothing when there is no current participant or when no current
        ' participant in the family data has the mother's ID.
        Dim mompartid As Guid = Guid.Empty
        Dim anthro As ClinicServicesDataModule.Interface.BusinessEntities.cAnthro = Nothing
        If Not CurrentParticipant Is Nothing Then
            If CurrentParticipant.MomPart_ID.HasValue Then
                mompartid = CurrentParticipant.MomPart_ID.Value
            End If
            ' Takes the first participant whose ID matches and returns its CurrentAnthro.
            For Each cur As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In _presenter.Data.CurrentParticipants
                If cur.ID = mompartid Then
                    anthro = cur.CurrentAnthro
                    Exit For
                End If
            Next
        End If
        Return anthro
    End Function

    ''' <summary>
    ''' Same lookup as CurrentAnthroRecord, but returns the matching participant's
    ''' LatestPregnancyRecord.
    ''' </summary>
    Private Function CurrentPregnancyRecord() As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy
        Dim mompartid As Guid = Guid.Empty
        Dim pregnancy As ClinicServicesDataModule.Interface.BusinessEntities.cPregnancy = Nothing
        If Not CurrentParticipant Is Nothing Then
            If CurrentParticipant.MomPart_ID.HasValue Then
                mompartid = CurrentParticipant.MomPart_ID.Value
            End If
            For Each cur As ClinicServicesDataModule.Interface.BusinessEntities.cParticipant In _presenter.Data.CurrentParticipants
                If cur.ID = mompartid Then
                    pregnancy = cur.LatestPregnancyRecord
                    Exit For
                End If
            Next
        End If
        Return pregnancy
    End Function

    Private Sub pnlMain_DisableRiskControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.DisableRiskControls
        DisableRiskControl()

        ' Risk controls are always disabled, but the form is made read-only only when the position
        ' has not changed.
        If Not poschanged Then
            MakeReadOnly(True)
        End If
    End Sub

	Private Sub GetSmokeData()
		If Not Me.Currentinterview Is Nothing Then
			' The blood work list comes from the participant's LatestRiskRecord and is matched to
			' the interview by calendar date only.
			Dim BloodworkList As System.Collections.Generic.List(Of ClinicServicesDataModule.Interface.BusinessEntities.cBloodWork) = Me.CurrentParticipant.LatestRiskRecord
			' The first entry recorded on the interview date sets SmokePerDay and stops the loop.
			' Each earlier entry that does not match clears the field, so a list with no match
			' leaves it empty. An empty list leaves the old value in place.
			For Each bloodWork As ClinicServicesDataModule.Interface.BusinessEntities.cBloodWork In BloodworkList
				If bloodWork.RecordedDt.Date.Equals(Me.Currentinterview.RecordDtDate.Date) Then
					Me.pnlMain.SmokePerDay = _presenter.GetBloodSmokePackPerDay(bloodWork.PacksPerDayCd)
					Exit Sub
				Else
					Me.pnlMain.SmokePerDay = String.Empty
				End If
			Next
		End If
	End Sub

    Private Sub SetupHelp()
        If Not Currentinterview Is Nothing Then
            ' The interview's category takes precedence; it is trimmed but not upper-cased.
            Select Case Currentinterview.Category.Trim
                Case "P" 'Pregnant Interview
                    hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Pregnancy_Interview_Panel.htm")
                Case "B" 'Breastfeeding
                    hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Breastfeeding_Interview_Panel.htm")
                Case "N" '"Non BreastFeeding-PostPartum
                    hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Not_Breastfeeding_Interview_Panel.htm")
                Case "I" 'Infant 
                    hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Infant_Interview_Panel.htm")
                Case "C" 'Children
                    hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Child_Interview_Panel.htm")
            End Select
        Else
            If Not CurrentParticipant Is Nothing Then
                If Not CurrentParticipant.CurrentParticipantType Is Nothing Then
                    Select Case CurrentParticipant.CurrentParticipantType.ParticipantTypeCD.Trim.ToUpper
                        Case "P" 'Pregnant Interview
                            hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Pregnancy_Interview_Panel.htm")
                        Case "B" 'Breastfeeding
                            hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Breastfeeding_Interview_Panel.htm")
                        Case "N" '"Non BreastFeeding-PostPartum
                            hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Not_Breastfeeding_Interview_Panel.htm")
                        Case "I" 'Infant 
                            hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Infant_Interview_Panel.htm")
                        Case "C" 'Children
                            hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Child_Interview_Panel.htm")
                    End Select
                End If
            End If
        End If
    End Sub

    Private Sub pnlMain_IsFamilyRefreshed(ByVal sender As Object, ByVal e As Infrastructure.Interface.EventArgs(Of Boolean)) Handles pnlMain.IsFamilyRefreshed
		' Answers the panel's query by writing the presenter's result into e.Data.
		e.Data = Me._presenter.IsFamilyRefreshed()
	End Sub

	Private Sub DisplayCertificationCategory()
		If Not Me.CurrentParticipant Is Nothing AndAlso Not Me.Currentinterview Is Nothing Then
			' The label is filled only for infants and children whose category for the interview's
			' record date is not empty; in every other case it is cleared.
			If Me.CurrentParticipant.IsInfant OrElse Me.CurrentParticipant.IsChild Then
				If String.IsNullOrEmpty(Me.CurrentParticipant.DisplayCertificationCategory(Me.Currentinterview.RecordDtDate)) Then
					Me.lblCertificationCategory.Text = String.Empty
				Else
					Me.lblCertificationCategory.Text = "Certification Category: " & Me.CurrentParticipant.DisplayCertificationCategory(Me.Currentinterview.RecordDtDate)
				End If
			Else
				Me.lblCertificationCategory.Text = String.Empty
			End If
		Else
			Me.lblCertificationCategory.Text = String.Empty
		End If
	End Sub

	Protected Overrides Function InvokeHIEService() As System.Tuple(Of Byte, String)
		' The presenter is called before the interview check, so it runs even when the method then
		' returns Nothing because there is no interview.
		Dim response As String = _presenter.GetParticipantHIEData()
		Dim result As System.Tuple(Of Byte, String) = Nothing
		If Not Currentinterview Is Nothing Then
			' Code 5 marks an infant interview and 6 any other interview type;
			' InvokeHIEDisplayPopup uses the same pair.
			If TypeOf Currentinterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant Then
				result = New System.Tuple(Of Byte, String)(5, response)
			Else
				result = New System.Tuple(Of Byte, String)(6, response)
			End If
		End If

		Return result
	End Function

	Protected Overrides Sub InvokeHIEDisplayPopup(ByVal data As System.Tuple(Of System.Data.DataTable, System.Data.DataTable, System.Data.DataTable))
	End Sub

	Protected Overrides Sub InvokeHIEDisplayPopup(ByVal data As System.Data.DataTable)
		If Not Currentinterview Is Nothing Then
			If TypeOf Currentinterview Is ClinicServicesDataModule.Interface.BusinessEntities.cInterviewInfant Then
				_presenter.DisplayHIEData(5, data)
			Else
				_presenter.DisplayHIEData(6, data)
			End If
		End If
		' After the presenter shows the data, the provider list is refreshed. ResetCurrentItem
		' then makes the bound controls read the current item again before ListChanged runs.
		SetHealthCareProviders()
		bsInterview.ResetCurrentItem()
		ListChanged()
		txtHealthCareProvider.Focus()
		' Sets focus with no text selected, so the next keystroke doesn't overwrite the provider
		' name.
		txtHealthCareProvider.SelectionLength = 0
	End Sub

End Class
