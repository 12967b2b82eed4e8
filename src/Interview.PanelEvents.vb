' Handles the events raised by the interview panel pnlMain and by the infant and child tab-header
' buttons of the Interview form. The tab buttons forward to the shared section handlers, so each
' section is loaded by one routine whichever tab strip is used. Panel events pull risk-code names
' and lists, DTaP status text, infant name data and starter prompts from _presenter and hand them
' back through the event arguments. After edits, ListChanged revalidates the current evaluation
' and decides whether navigation stays enabled. Shared state ties the handlers together:
' CreateStarterText sets sectioncode, which btnInfChangeInfo_Click reads, and _validate must be
' true before ListChanged or ComboValueChanging do any work.
Imports System.Text
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.Interview.Handlers
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.ProgramParticipationController.Interface.BusinessEntities
Imports TALMEBEX.RiskController.Interface.BusinessEntities

Partial Public Class Interview
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form


#Region " Declarations "

#End Region

#Region "TabHeader control"

    ''' <summary>
    ''' Each infant tab button only forwards to the general section handler with the same sender and
    ''' arguments, so both entry points behave the same.
    ''' </summary>
    Private Sub btnInfCurrSummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnInfCurrSummary.Click
        btnCurrentsummary_Click(sender, e)
    End Sub
    Private Sub btnInfNutPractice_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnInfNutPractice.Click
        btnNutPractices_Click(sender, e)
    End Sub
    Private Sub btnInfHealthMedical_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnInfHealthMedical.Click
        btnHealthMedical_Click(sender, e)
    End Sub
    Private Sub btnInfLifeStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnInfLifeStyle.Click
        btnLifeStyle_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Runs the toggle only when _presenter.GetChangeBFInfo returns True; the focus move at the end
    ''' still runs when it returns False, provided _enablededit is set.
    ''' </summary>
    Private Sub btnInfChangeInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnInfChangeInfo.Click
        If _presenter.GetChangeBFInfo = True Then
            ' The current panel row is treated as an infant interview, so this handler relies on
            ' the panel showing an infant evaluation.
            Dim infantInterview As cInterviewInfant = CType(pnlMain.DataSource.Current, InterviewEvaluation)
            If infantInterview IsNot Nothing Then
                ' A CategoryType of "N" becomes "B". Any other value, including Nothing, takes the
                ' Else branch and becomes "N". Each branch clears the fields that belong to the
                ' category being left, so values from the old category do not stay on the record.
                If infantInterview.CategoryType IsNot Nothing AndAlso infantInterview.CategoryType.IsEqual("N") Then
                    infantInterview.CategoryType = "B".AssignCode
                    infantInterview.BFActionCd = String.Empty
                    infantInterview.BFTermWeekNr = Nothing
                    infantInterview.BFTermRsnCd = String.Empty
                    infantInterview.OtherFormulaWeekNrSup = Nothing
                    infantInterview.OtherIntroducedWeekNrSup = Nothing
                Else
                    ' Leaving any category other than "N" clears BreastMilkOtherCd and the second
                    ' nutrition practices textbox instead of the termination week and reason.
                    infantInterview.CategoryType = "N".AssignCode
                    infantInterview.BFActionCd = String.Empty
                    infantInterview.BreastMilkOtherCd = Nothing
                    infantInterview.OtherFormulaWeekNrSup = Nothing
                    infantInterview.OtherIntroducedWeekNrSup = Nothing
                    infantInterview.NutritionPracticesTextbox2 = String.Empty
                End If
            End If
            ' sectioncode holds the section last chosen in CreateStarterText. When that is
            ' Nutrition Practices, its handler is run again so the open section matches the new
            ' category.
            If sectioncode.Equals("NUTP") Then

                btnNutPractices_Click(sender, e)

            End If
            ' Revalidates the evaluation after the fields were cleared, which also refreshes the
            ' labels and the navigation state.
            ListChanged()
        End If
        ' Focus goes to the health care provider textbox when it accepts input, otherwise to the
        ' no-provider checkbox.
        If _enablededit Then
            If txtHealthCareProvider.Enabled Then
                txtHealthCareProvider.Focus()
            Else
                chkNoHCP.Focus()
            End If
        End If
    End Sub


#End Region

#Region "Life Event Chldl"
    ''' <summary>
    ''' The child tab buttons forward to the same section handlers. Immunization and oral health
    ''' reuse the infant handlers because no separate child handlers are called.
    ''' </summary>
    Private Sub btnchildCurrSummary_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildCurrSummary.Click
        btnCurrentsummary_Click(sender, e)
    End Sub
    Private Sub btnchildHealthMedical_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildHealthMedical.Click
        btnHealthMedical_Click(sender, e)
    End Sub
    Private Sub btnchildImmunization_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildImmunization.Click
        btnInfImmunization_Click(sender, e)
    End Sub
    Private Sub btnchildOralHealth_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildOralHealth.Click
        btnInfOralHealth_Click(sender, e)
    End Sub
    Private Sub btnchildLifeStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildLifeStyle.Click
        btnLifeStyle_Click(sender, e)
    End Sub
    Private Sub btnchildNutPractice_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildNutPractice.Click
        btnNutPractices_Click(sender, e)
    End Sub
    Private Sub btnchildSocialEnvironment_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnchildSocialEnvironment.Click
        btnSocialEnvironment_Click(sender, e)
    End Sub

#End Region

#Region "Main Control "

    ''' <summary>
    ''' e.First is the risk id, e.Second says whether to add or remove it, e.Third is passed through
    ''' unchanged and e.Fourth is the checkbox clicked. The risk is handled only when poschanged is
    ''' set, by the handler _handleParticipantType returns for the evaluation's category.
    ''' </summary>
    Private Sub pnlMain_AddRemoveRisk(ByVal sender As Object, ByVal e As EventArgs(Of Guid, Boolean, Object, ToggleCheckBox)) Handles pnlMain.AddRemoveRisk
        If poschanged Then
            Dim id As Guid = e.First
            Dim add As Boolean = e.Second
            Dim chk As ToggleCheckBox = e.Fourth
            ' Reads the evaluation from bsInterview at its current position, not from
            ' pnlMain.DataSource.Current as the other handlers do.
            Dim eval As InterviewEvaluation = bsInterview(bsInterview.Position)
            Dim participant As cParticipant = CurrentParticipant()
            _handleParticipantType(eval.Category).AddRemoveRisk(add, eval, id, e.Third, chk, participant, _presenter, pnlMain)

        End If
        ' Runs whether or not the risk was handled, so the evaluation is revalidated after every
        ' risk toggle.
        pnlMain_DatasourceListChanged(sender, e)

    End Sub

    ''' <summary>
    ''' Fills each RiskCode the panel asks for. Codes comes from _presenter.RiskList and AllCodes
    ''' from _presenter.AllRiskList for the same key. Keys with no RiskList entry are left as they
    ''' were.
    ''' </summary>
    Private Sub pnlMain_ComboText(ByVal sender As Object, ByVal e As EventArgs(Of Dictionary(Of String, RiskCode))) Handles pnlMain.ComboText

        Dim rc As Dictionary(Of String, RiskCode) = e.Data

        For Each t As String In rc.Keys
            Dim lcode As cCodeType = _presenter.RiskList(t)
            Dim acode As cCodeType = _presenter.AllRiskList(t)
            If lcode IsNot Nothing Then
                rc(t).Codes = lcode.cCodeList
                rc(t).AllCodes = acode.cCodeList
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only the "Current Summary" label, compared after trimming, appears in the section header.
    ''' Any other label clears the header. Panels are then enabled or disabled for the current
    ''' bsInterview position.
    ''' </summary>
    Private Sub pnlMain_PrintSectionLabel(ByVal sender As Object, ByVal e As EventArgs(Of String)) Handles pnlMain.PrintSectionLabel
        If e.Data.Trim.Equals("Current Summary") Then
            CreateSectionHeader(e.Data)
        Else
            CreateSectionHeader(String.Empty)
        End If

        EnableDisablePanels(bsInterview.Position)
    End Sub

    ''' <summary>
    ''' "Moms WIC Participation" is shown with an apostrophe. Any other name, including an empty
    ''' one, is shown as passed. Color and bold font are set on every call, and each call creates a
    ''' new Font from the form's font.
    ''' </summary>
    Private Sub CreateSectionHeader(ByVal sectionname As String)
        If sectionname.Equals("Moms WIC Participation") Then
            Me.lblSectionHeader.Text = "Mom's WIC Participation"
        Else
            Me.lblSectionHeader.Text = sectionname
        End If

        Me.lblSectionHeader.ForeColor = Color.MediumBlue
        Me.lblSectionHeader.Font = New Font(Me.Font, FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' Does nothing when bsInterview is empty, so sectioncode and the prompt text keep their
    ''' previous values.
    ''' </summary>
    Private Sub CreateStarterText(ByVal textval As String)
        If bsInterview.List.Count > 0 Then
            txtFocus.Focus()
            Dim evaluation As InterviewEvaluation = CType(bsInterview.List.Item(bsInterview.Position), InterviewEvaluation)
            ' sectioncode is cleared first, so text that matches no button Tag leaves it empty and
            ' the presenter is asked for prompts with an empty section code.
            sectioncode = String.Empty
            Dim tval As String = textval.Trim
            ' The trimmed text is compared with each button's Tag in turn, and the first match
            ' decides the code.
            If tval = btnHealthMedical.Tag Then
                sectioncode = "HLMD"
            ElseIf tval = btnNutPractices.Tag Then
                sectioncode = "NUTP"
            ElseIf tval = btnLifeStyle.Tag Then
                sectioncode = "LIFE"
            ElseIf tval = btnBfPreparation.Tag Then
                sectioncode = "BFPP"
            ElseIf tval = btnSocialEnvironment.Tag Then
                sectioncode = "SOCL"
            ElseIf tval = btnbfBreastfeedingSupport.Tag Then
                sectioncode = "BFSP"
            ElseIf tval = btnInfImmunization.Tag Then
                sectioncode = "IMMZ"
            ElseIf tval = btnInfOralHealth.Tag Then
                sectioncode = "ORAL"
            ElseIf tval = btnInfMom.Tag Then
                sectioncode = "MOM"
            End If
            ' The three Nutrition Practices titles always map to "NUTP", even when no button Tag
            ' matched them.
            Select Case textval.Trim
                Case "Nutrition Practices", "Nutrition Practices (Breastfeeding)", "Nutrition Practices (Not Breastfeeding)"
                    sectioncode = "NUTP"
            End Select
            ' For Nutrition Practices, the prompt starts with a line naming the participant's
            ' nutrition programs, followed by the usual starter prompts.
            If sectioncode.Equals("NUTP") Then
                Dim s As New StringBuilder

                Dim identity As cParticipantIdentity = CurrentParticipant.CurrentParticipantIdentity

                Dim pplist As ClientList(Of cProgramType) = _presenter.ProgramParticipationList
                Dim selectedlist As New ClientList(Of cProgramType)

                Dim pt As cProgramType = Nothing

                ' With no current identity the program list stays empty and only the starter
                ' prompts are shown.
                If identity IsNot Nothing Then
                    For Each item As cParticipantProgram In identity.cParticipantProgramList
                        ' A program is listed when _presenter.ProgramParticipationList has an
                        ' entry whose ID equals the enrolled program's Prog_ID and whose
                        ' NutritionIn is True, and that entry's Status is "A".
                        Dim criteria As New Hashtable
                        criteria.Add("ID", item.Prog_ID)
                        criteria.Add("NutritionIn", True)
                        pt = pplist.FindFirstInTheList(criteria)
                        If pt IsNot Nothing Then
                            If pt.Status = "A" Then
                                selectedlist.Add(pt)
                            End If

                        End If
                    Next
                End If

                ' Programs are listed by Name in ascending order, not in enrollment order.
                selectedlist.SortList("Name", System.ComponentModel.ListSortDirection.Ascending)


                ' The lead-in is added only when at least one program was selected, so an empty
                ' builder means no programs.
                If selectedlist.Count > 0 Then
                    s.Append("Participates in the following nutrition programs: ")
                End If

                For Each x As cProgramType In selectedlist
                    s.Append(x.Name + ", ")

                Next
                ' Drops the trailing ", " after the last name before the line break. For example,
                ' programs A and B give "Participates in the following nutrition programs: A, B"
                ' on its own line.
                If s.Length > 0 Then
                    s.Remove(s.Length - 2, 2)
                    s.AppendLine()

                End If


                s.Append(_presenter.InterviewStarterPromts(evaluation.Category, sectioncode))
                Me.txtStarterPromts.Text = s.ToString

            Else
                Me.txtStarterPromts.Text = _presenter.InterviewStarterPromts(evaluation.Category, sectioncode)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns "id - name" for a known risk code. An id the presenter does not know is shown as "id
    ''' - id", for example "X - X".
    ''' </summary>
    Private Sub pnlMain_TextRequested1(ByVal sender As Object, ByVal e As EventArgs(Of String)) Handles pnlMain.TextRequested

        Dim id As String = e.Data

        Dim rc As cParticipantRiskCode = _presenter.RiskCode(id)

        If rc IsNot Nothing Then
            e.NewData = id + " - " + rc.Name
        Else
            e.NewData = id + " - " + id
        End If
    End Sub
    ''' <summary>
    ''' Fills Text, Id and Active for each requested risk key. A key counts as active when its risk
    ''' code status is "A" and either it has no priority row for the participant's type or that
    ''' row's status is also "A".
    ''' </summary>
    Private Sub OnTextRequested(ByVal sender As Object, ByVal e As EventArgs(Of Dictionary(Of String, RiskData))) Handles pnlMain.TextsRequested
        Dim partype As cParticipantType = CurrentParticipant.CurrentParticipantType
        For Each key As String In e.Data.Keys
            Dim rc As cParticipantRiskCode = _presenter.RiskCode(key)
            If rc IsNot Nothing Then

                e.Data(key).Text = key + " - " + rc.Name
                e.Data(key).Id = rc.ID
                If rc.Status.Equals("A") Then
                    ' Looks up the priority row that matches the current participant's
                    ' ParticipantTypeCD. A missing row does not make the code inactive.
                    Dim cri As New Hashtable
                    cri.Add("ParticipantTypeCd", partype.ParticipantTypeCD)
                    Dim prt As cParticipantRiskCodePriority = Nothing
                    prt = rc.cParticipantRiskCodePriorityList.FindFirstInTheList(cri)
                    If prt IsNot Nothing Then
                        If prt.Status.Equals("A") Then
                            e.Data(key).Active = True
                        Else
                            e.Data(key).Active = False
                        End If
                    Else
                        e.Data(key).Active = True
                    End If
                Else
                    e.Data(key).Active = False
                End If
            Else
                e.Data(key).Text = key + " - " + key
                e.Data(key).Id = Guid.NewGuid
                e.Data(key).Active = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Gives the panel the current participant's first name and birth date.
    ''' </summary>
    Private Sub pnlMain_GetInfantName(ByVal sender As Object, ByVal e As EventArgs) Handles pnlMain.GetInfantName
        pnlMain.ParticipantName = CurrentParticipant.FirstName

        pnlMain.BirthDate = CurrentParticipant.BirthDtDate
    End Sub

    ''' <summary>
    ''' Sets the DTaP status text from the dose count and the participant's age in months, using the
    ''' presenter's four completion ages as band limits. The text is left unset when the panel has
    ''' no data source, when the category is not "I" or "C", when there is no dose count, or when
    ''' the age is below the first completion age.
    ''' </summary>
    Private Sub pnlMain_GetDtapText(ByVal sender As Object, ByVal e As EventArgs(Of String)) Handles pnlMain.GetDtapText
        Dim inter As InterviewEvaluation
        Dim age As Integer = 0
        Dim nr As Byte? = Nothing
        If pnlMain.DataSource IsNot Nothing Then
            inter = pnlMain.DataSource.Current
            age = CurrentParticipant.AgeInMonths

            Select Case inter.Category
                Case "I"
                    Dim inf As cInterviewInfant = inter
                    If inf.DTapNrValue IsNot Nothing Then
                        nr = inf.DTapNrValue
                    End If
                Case "C"
                    Dim child As cInterviewChild = inter
                    If child.DTapNrValue IsNot Nothing Then
                        nr = child.DTapNrValue
                    End If
            End Select



            ' A count equal to _presenter.DTapTotal is "Series is Complete" at any age. Otherwise
            ' the minimum count for "Up to Date" is 1 in the first band, 2 in the second and 3 in
            ' the third, and in the last band only a count of exactly 4 is up to date. For
            ' example, at an age in the second band a count of 1 needs more shots and a count of 2
            ' is up to date.
            If nr IsNot Nothing Then

                If nr = _presenter.DTapTotal Then
                    e.NewData = "Series is Complete"
                ElseIf age >= _presenter.DTapCompletionAge1 And age < _presenter.DTapCompletionAge2 Then

                    ' nr is a nullable Byte compared with string literals, so these comparisons
                    ' rely on implicit conversion.
                    If nr = "0" Then
                        e.NewData = "Needs additional shots"
                    Else
                        e.NewData = "Up to Date"
                    End If
                ElseIf age >= _presenter.DTapCompletionAge2 And age < _presenter.DTapCompletionAge3 Then
                    Select Case nr
                        Case "0", "1"
                            e.NewData = "Needs additional shots"
                        Case Else
                            e.NewData = "Up to Date"
                    End Select
                ElseIf age >= _presenter.DTapCompletionAge3 And age < _presenter.DTapCompletionAge4 Then
                    Select Case nr
                        Case "0", "1", "2"
                            e.NewData = "Needs additional shots"
                        Case Else
                            e.NewData = "Up to Date"
                    End Select
                ElseIf age >= _presenter.DTapCompletionAge4 Then

                    If nr = "4" Then
                        e.NewData = "Up to Date"
                    Else
                        e.NewData = "Needs additional shots"
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' e.Second is the new reason code. The change is examined only for category "I" when _validate
    ''' is set. e.First is set False when the user confirms a change to the mother and True when
    ''' they decline. Every other path leaves it unchanged.
    ''' </summary>
    Private Sub pnlMain_ComboValueChanging(ByVal sender As Object, ByVal e As EventArgs(Of Boolean, Object, Object)) Handles pnlMain.ComboValueChanging
        Dim eval As InterviewEvaluation = pnlMain.DataSource.Current
        If eval IsNot Nothing AndAlso _validate Then
            Select Case eval.Category
                Case "I" 'Infant
                    Dim reasoncode As String = e.Second
                    Dim inf As cInterviewInfant = eval
                    Dim breastfeedingstopped As Boolean = True
                    Dim reasonisbfterm As Boolean = False
                    Dim momPregnancy As cPregnancy = Nothing
                    Dim momid As Guid
                    ' The sibling check and the later mother updates run only when the infant's
                    ' category is "N" and the reason is "TERM". On any other path reasonisbfterm
                    ' stays False, so nothing is changed.
                    If inf.CategoryType.IsEqual("N") Then
                        If Not String.IsNullOrEmpty(reasoncode) AndAlso reasoncode.Equals("TERM") Then
                            reasonisbfterm = True
                            ' The mother id falls back to Guid.Empty when the current participant
                            ' has no MomPart_ID.
                            If CurrentParticipant.MomPart_ID.HasValue Then
                                momid = CurrentParticipant.MomPart_ID
                            Else
                                momid = Guid.Empty
                            End If

                            ' Checks the other infants of the same mother. A sibling whose latest
                            ' interview up to now has a BFActionCd other than "TERM" or "NEVR"
                            ' counts as still breastfeeding, and the loop stops at the first such
                            ' sibling.
                            For Each par As cParticipant In _presenter.Data.CurrentParticipants
                                If par.IsInfant Then
                                    If Not par.ID.Equals(inf.Part_ID) Then
                                        If par.MomPart_ID.Equals(momid) Then
                                            Dim siblingInterview As InterviewEvaluation = par.GetLatestInterviewForInfant(Date.Now)
                                            If siblingInterview IsNot Nothing Then
                                                If TypeOf siblingInterview Is cInterviewChild Then
                                                    Dim inc As cInterviewChild = CType(siblingInterview, cInterviewChild)
                                                    If inc.BFActionCd.Equals("TERM") OrElse inc.BFActionCd.Equals("NEVR") Then
                                                    Else
                                                        breastfeedingstopped = False
                                                    End If
                                                Else
                                                    Dim infc As cInterviewInfant = CType(siblingInterview, cInterviewInfant)
                                                    If infc.BFActionCd.Equals("TERM") OrElse infc.BFActionCd.Equals("NEVR") Then
                                                    Else
                                                        breastfeedingstopped = False
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                If Not breastfeedingstopped Then Exit For
                            Next

                        End If
                    End If

                    ' The mother is looked up by id among the presenter's current participants.
                    ' She must be breastfeeding and have a latest pregnancy with an actual
                    ' delivery date before anything changes.
                    If breastfeedingstopped Then
                        If reasonisbfterm Then
                            Dim pa As Hashtable = New Hashtable
                            pa.Add("ID", momid)
                            Dim part As cParticipant = _presenter.Data.CurrentParticipants.FindFirstInTheList(pa)
                            If part IsNot Nothing Then
                                If part.IsBreastfeeding Then
                                    momPregnancy = part.LatestPregnancyRecord
                                    If momPregnancy IsNot Nothing Then
                                        If momPregnancy.ActualDeliveryDt.HasValue Then
                                            ' Six months after delivery is the dividing line. For
                                            ' a delivery on the 15th of a month, from the 15th six
                                            ' months later the mother is terminated or made
                                            ' inactive. Before that day her type is changed
                                            ' instead.
                                            If Date.Now.Date >= momPregnancy.ActualDeliveryDt.Value.AddMonths(6).Date Then
                                                ' An active mother gets, after confirmation "10055",
                                                ' a termination record and a status "T" that uses
                                                ' the termination's effective date and id. A pending
                                                ' mother gets, after confirmation "10123", a status
                                                ' "I" dated now. A mother who is neither active nor
                                                ' pending falls through with no change and e.First
                                                ' untouched.
                                                If part.IsActiveStatus Then
                                                    If _presenter.GetConfirmation("10055") Then
                                                        ' terminate mom
                                                        Dim newparterm As cCertificationTermination = part.CreateTermination(part, "NBF ", _presenter.GetLatestDate(part.LatestCertification), _presenter.GetStaffPersonId)
                                                        part.CreateParticipantStatus(part, "T", "NBF", newparterm.EffectiveDt, newparterm.ID, _presenter.GetStaffPersonId)
                                                        e.First = False
                                                    Else
                                                        e.First = True
                                                    End If

                                                    Exit Sub
                                                ElseIf part.IsPendingStatus Then
                                                    If _presenter.GetConfirmation("10123") Then
                                                        ' terminate mom
                                                        part.CreateParticipantStatus(part, "I", "NBF", Date.Now, _presenter.GetStaffPersonId)
                                                        e.First = False
                                                    Else
                                                        e.First = True

                                                    End If
                                                    Exit Sub
                                                End If

                                            Else
                                                ' Before the six-month mark, confirmation "10056"
                                                ' changes the mother's participant type to the
                                                ' padded code "N   " and may shorten her latest
                                                ' certification.
                                                If _presenter.GetConfirmation("10056") Then
                                                    '    update mom to NPP- cat
                                                    part.CreateParticipantType(part, "N   ", _presenter.GetStaffPersonId)

                                                    Dim ncert As cCertification = part.LatestCertification
                                                    ' Certification dates change only for an active
                                                    ' mother with a certification, and only while the
                                                    ' infant's birth date plus six months has not
                                                    ' passed.
                                                    If part.IsActiveStatus AndAlso ncert IsNot Nothing Then
                                                        Dim infdob As Date
                                                        infdob = _presenter.InfantBirthDate(part)
                                                        Dim termdate As Date

                                                        If DateAdd(DateInterval.Month, 6, infdob) >= Today Then
                                                            termdate = DateAdd(DateInterval.Month, 6, infdob)

                                                            ' With a CALENDAR cycle, both end dates move to the
                                                            ' last day of the month of the six-month date. With
                                                            ' ROLLING, they move to the day before it. For an
                                                            ' infant born on the 10th, that is the 9th six
                                                            ' months later. Any other cycle value leaves the
                                                            ' dates as they were.
                                                            If _presenter.FoodIssuanceCycle.Trim.ToUpper.Equals("CALENDAR") Then
                                                                ncert.CertificationEndDt = ncert.GetMonthLastDay(termdate).ToShortDateString
                                                                ncert.CategoricalEligibilityEndDt = ncert.GetMonthLastDay(termdate).ToShortDateString
                                                            ElseIf _presenter.FoodIssuanceCycle.Trim.ToUpper.Equals("ROLLING") Then
                                                                ncert.CertificationEndDt = termdate.AddDays(-1).ToShortDateString
                                                                ncert.CategoricalEligibilityEndDt = termdate.AddDays(-1).ToShortDateString
                                                            End If

                                                        End If
                                                    End If


                                                    ' Set once the type change is confirmed, whether or
                                                    ' not any certification dates changed.
                                                    e.First = False
                                                Else

                                                    e.First = True
                                                End If


                                            End If
                                        End If
                                    End If

                                End If
                            End If
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The panel's list-changed event goes straight to ListChanged, as do the risk toggle and the
    ''' category change.
    ''' </summary>
    Private Sub pnlMain_DatasourceListChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMain.DatasourceListChanged
        ListChanged()


    End Sub
    ''' <summary>
    ''' Sets _listChanged even when there is no current evaluation or _validate is off. Otherwise it
    ''' refreshes and validates by category, and the presenter's validation result decides whether
    ''' baseNavigatorUserControl allows navigation. Categories other than I, C, P, B and N are not
    ''' validated.
    ''' </summary>
    Private Sub ListChanged()

        _listChanged = True

        Dim evaluation As InterviewEvaluation = pnlMain.DataSource.Current
        Dim rct As Dictionary(Of String, String) = pnlMain.RiskCheckBoxControl
        Dim txtb As Dictionary(Of String, List(Of TextBox)) = pnlMain.TextBoxes
        If evaluation IsNot Nothing AndAlso _validate Then
            Select Case evaluation.Category
                Case "I" 'Infant
                    ' pnlMain.ListChanged is False while labels are refreshed and risk controls
                    ' are disabled, True while access is set and validation runs, and False again
                    ' afterwards. The same order is kept in every case.
                    pnlMain.ListChanged = False
                    Dim infevaluation As cInterviewInfant = evaluation
                    ' Rereads the breastfeeding description label's first binding from its source.
                    ' The form's "Last4BFDecriptions" binding is reread only when the form has any
                    ' bindings.
                    lblBFDescriptionData.DataBindings(0).ReadValue()
                    If DataBindings.Count > 0 Then
                        DataBindings("Last4BFDecriptions").ReadValue()
                    End If

                    DisableRiskControl()
                    BindInfantLabelControls()

                    pnlMain.ListChanged = True

                    SetAccess(True)
                    ' Infant validation also receives the infant's CategoryType, so the result
                    ' depends on the category set by the change-info toggle.
                    baseNavigatorUserControl.EnableNavigation = _presenter.ValidateInfant(infevaluation, CurrentParticipant, infevaluation.CategoryType, rct)
                    pnlMain.ListChanged = False
                    ' Label data is rebound after validation only for infants and children. The
                    ' pregnant and B or N branches skip it.
                    pnlMain.RebindLabelData()


                Case "C" 'Child
                    pnlMain.ListChanged = False
                    Dim chevaluation As cInterviewChild = evaluation
                    lblBFDescriptionData.DataBindings(0).ReadValue()
                    If DataBindings.Count > 0 Then
                        DataBindings("Last4BFDecriptions").ReadValue()
                    End If
                    DisableRiskControl()
                    BindChildLabelControls()

                    pnlMain.ListChanged = True

                    SetAccess(True)
                    _presenter.ValidateChild(chevaluation, CurrentParticipant, rct)
                    baseNavigatorUserControl.EnableNavigation = _presenter.ValidateChild(chevaluation, CurrentParticipant, rct)
                    pnlMain.ListChanged = False
                    pnlMain.RebindLabelData()


                Case "P" 'Pregnant
                    pnlMain.ListChanged = False
                    Dim preevaluation As cInterviewPregnant = evaluation

                    DisableRiskControl()

                    pnlMain.ListChanged = True
                    SetAccess(True)
                    ' Pregnant validation also receives the panel's text box map along with the
                    ' risk checkbox map.
                    baseNavigatorUserControl.EnableNavigation = _presenter.ValidatePregnant(preevaluation, CurrentParticipant, rct, txtb)
                    pnlMain.ListChanged = False

                ' "B" and "N" evaluations share the cInterviewPPBF type and are validated only
                ' through their supplement controls and the risk checkbox map.
                Case "B", "N" 'BP, NBP 
                    pnlMain.ListChanged = False
                    Dim ppbf As cInterviewPPBF = evaluation
                    DisableRiskControl()
                    pnlMain.ListChanged = True
                    SetAccess(True)

                    baseNavigatorUserControl.EnableNavigation = _presenter.ValidateSupplementControls(ppbf, rct)

                    pnlMain.ListChanged = False

            End Select

        End If


    End Sub


#End Region


End Class
