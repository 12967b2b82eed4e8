Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' A member of a benefit family with his or her records. Dated records are looked up by day:
    ''' the record in force at a date is the one with the latest date on or before that day;
    ''' the Current... records are those in force today; the Latest... records are those with
    ''' the latest date of all. Lists of records are kept newest first.
    ''' </summary>
    Public Class cParticipant
        Inherits cWICBusinessObject

#Region "Fields"

        Private Const DeceasedReasonCd As String = "DECD"
        Private Const OverAgeMonths As Integer = 60

#End Region

#Region "Stored data"

        Public Property FirstName As String
        Public Property BirthDtDate As Date?
        Public Property MomPart_ID As Guid?

        Public ReadOnly Property cParticipantTypeList As New ClientList(Of cParticipantType)
        Public ReadOnly Property cParticipantStatusList As New ClientList(Of cParticipantStatus)
        Public ReadOnly Property cParticipantIdentityList As New ClientList(Of cParticipantIdentity)
        Public ReadOnly Property cApplicationList As New ClientList(Of cApplication)
        Public ReadOnly Property cCertificationList As New ClientList(Of cCertification)
        Public ReadOnly Property cCertificationTerminationList As New ClientList(Of cCertificationTermination)
        Public ReadOnly Property cPregnancyList As New ClientList(Of cPregnancy)
        Public ReadOnly Property cAnthroList As New ClientList(Of cAnthro)
        Public ReadOnly Property cBloodWorkList As New ClientList(Of cBloodWork)
        Public ReadOnly Property cBreastfeedingList As New ClientList(Of cBreastfeeding)
        Public ReadOnly Property cInterviewPregnantList As New ClientList(Of cInterviewPregnant)
        Public ReadOnly Property cInterviewPPBFList As New ClientList(Of cInterviewPPBF)
        Public ReadOnly Property cInterviewInfantList As New ClientList(Of cInterviewInfant)
        Public ReadOnly Property cInterviewChildList As New ClientList(Of cInterviewChild)

        ''' <summary>
        ''' Saved interviews deleted on the screen, removed from the store at the next save.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property cInterviewPregnantDeletedList As New ClientList(Of cInterviewPregnant)
        <XmlIgnore()>
        Public ReadOnly Property cInterviewPPBFDeletedList As New ClientList(Of cInterviewPPBF)
        <XmlIgnore()>
        Public ReadOnly Property cInterviewInfantDeletedList As New ClientList(Of cInterviewInfant)
        <XmlIgnore()>
        Public ReadOnly Property cInterviewChildDeletedList As New ClientList(Of cInterviewChild)

#End Region

#Region "Ages"

        ''' <summary>
        ''' Whole weeks from the birth date to the date (today by default); 0 without a birth date.
        ''' </summary>
        Public Function AgeInWeeks(Optional ByVal onDate As Date? = Nothing) As Integer
            If Not Me.BirthDtDate.HasValue Then Return 0
            Return (If(onDate, Date.Today).Date - Me.BirthDtDate.Value.Date).Days \ 7
        End Function

        ''' <summary>
        ''' Whole months from the birth date (the participant's by default) to the date (today by
        ''' default). A month is complete on the same day of the month, or on the month's last day
        ''' when it is shorter (born 31 January: one month old on 28 or 29 February).
        ''' </summary>
        Public Function AgeInMonths(Optional ByVal birthDate As Date? = Nothing, Optional ByVal onDate As Date? = Nothing) As Integer
            Dim born As Date? = If(birthDate, Me.BirthDtDate)
            If Not born.HasValue Then Return 0
            Dim day As Date = If(onDate, Date.Today).Date
            Dim months As Integer = (day.Year - born.Value.Year) * 12 + day.Month - born.Value.Month
            If born.Value.Date.AddMonths(months) > day Then months -= 1
            Return months
        End Function

        ''' <summary>
        ''' Whole weeks of gestation today, counted from the LMP of the pregnancy in force; 0
        ''' without one.
        ''' </summary>
        Public ReadOnly Property WeeksGestation As Integer
            Get
                Dim pregnancy As cPregnancy = Me.GetPregnancyUsingLMP(Date.Today)
                If pregnancy Is Nothing Then Return 0
                Return (Date.Today - pregnancy.LMPDt.Value.Date).Days \ 7
            End Get
        End Property

#End Region

#Region "Type and status"

        Public ReadOnly Property CurrentParticipantType As cParticipantType
            Get
                Return InForce(Me.cParticipantTypeList, Function(t As cParticipantType) t.EffectiveDt, Date.Today)
            End Get
        End Property

        Public ReadOnly Property IsInfant As Boolean
            Get
                Return Me.CurrentTypeIs("I")
            End Get
        End Property

        Public ReadOnly Property IsChild As Boolean
            Get
                Return Me.CurrentTypeIs("C")
            End Get
        End Property

        Public ReadOnly Property IsBreastfeeding As Boolean
            Get
                Return Me.CurrentTypeIs("B")
            End Get
        End Property

        Public ReadOnly Property IsActiveStatus As Boolean
            Get
                Dim status As cParticipantStatus = Me.CurrentStatus()
                Return status IsNot Nothing AndAlso status.StatusCd.IsEqual("A")
            End Get
        End Property

        Public ReadOnly Property IsPendingStatus As Boolean
            Get
                Dim status As cParticipantStatus = Me.CurrentStatus()
                Return status IsNot Nothing AndAlso status.StatusCd.IsEqual("P")
            End Get
        End Property

        ''' <summary>
        ''' An infant or child 60 months old or older.
        ''' </summary>
        Friend ReadOnly Property IsOverAge As Boolean
            Get
                Return (Me.IsInfant OrElse Me.IsChild) AndAlso Me.AgeInMonths() >= OverAgeMonths
            End Get
        End Property

        ''' <summary>
        ''' The status in force has the reason "DECD" (deceased).
        ''' </summary>
        Friend ReadOnly Property IsDeceased As Boolean
            Get
                Dim status As cParticipantStatus = Me.CurrentStatus()
                Return status IsNot Nothing AndAlso status.StatusReasonCd.IsEqual(DeceasedReasonCd)
            End Get
        End Property

        ''' <summary>
        ''' Puts a new participant type in force today.
        ''' </summary>
        Public Sub CreateParticipantType(ByVal participant As cParticipant, ByVal participantTypeCd As String, ByVal staffId As Guid)
            participant.cParticipantTypeList.Insert(0, New cParticipantType(True) With {
                .ParticipantTypeCD = participantTypeCd, .EffectiveDt = Date.Today, .Stfp_ID = staffId})
        End Sub

        ''' <summary>
        ''' Puts a new status in force from effectiveDt.
        ''' </summary>
        Public Sub CreateParticipantStatus(ByVal participant As cParticipant, ByVal statusCd As String, ByVal reasonCd As String, ByVal effectiveDt As Date, ByVal staffId As Guid)
            participant.cParticipantStatusList.Insert(0, New cParticipantStatus(True) With {
                .StatusCd = statusCd, .StatusReasonCd = reasonCd, .EffectiveDt = effectiveDt, .Stfp_ID = staffId})
        End Sub

        ''' <summary>
        ''' Puts a new status in force from effectiveDt that names its certification termination.
        ''' </summary>
        Public Sub CreateParticipantStatus(ByVal participant As cParticipant, ByVal statusCd As String, ByVal reasonCd As String, ByVal effectiveDt As Date, ByVal terminationId As Guid, ByVal staffId As Guid)
            Me.CreateParticipantStatus(participant, statusCd, reasonCd, effectiveDt, staffId)
            participant.cParticipantStatusList(0).CertTerm_ID = terminationId
        End Sub

        ''' <summary>
        ''' Ends the participant's latest certification from effectiveDt.
        ''' </summary>
        Public Function CreateTermination(ByVal participant As cParticipant, ByVal reasonCd As String, ByVal effectiveDt As Date, ByVal staffId As Guid) As cCertificationTermination
            Dim termination As New cCertificationTermination(True) With {
                .TerminationReasonCd = reasonCd, .EffectiveDt = effectiveDt, .Stfp_ID = staffId}
            Dim certification As cCertification = participant.LatestCertification
            If certification IsNot Nothing Then termination.Cert_ID = certification.ID
            participant.cCertificationTerminationList.Insert(0, termination)
            Return termination
        End Function

#End Region

#Region "Records"

        Public ReadOnly Property CurrentParticipantIdentity As cParticipantIdentity
            Get
                Return InForce(Me.cParticipantIdentityList, Function(i As cParticipantIdentity) i.EffectiveDt, Date.Today)
            End Get
        End Property

        Public Function GetApplication(ByVal onDate As Date) As cApplication
            Return InForce(Me.cApplicationList, Function(a As cApplication) a.ApplicationDt.DateTime, onDate)
        End Function

        Public ReadOnly Property CurrentApplication As cApplication
            Get
                Return Me.GetApplication(Date.Today)
            End Get
        End Property

        Public ReadOnly Property LatestCertification As cCertification
            Get
                Return Me.cCertificationList.OrderByDescending(Function(c As cCertification) c.CertificationStartDt).FirstOrDefault()
            End Get
        End Property

        ''' <summary>
        ''' The category of the certification whose period holds the date; Nothing when none does.
        ''' </summary>
        Public Function DisplayCertificationCategory(ByVal onDate As Date) As String
            Dim certification As cCertification = Me.cCertificationList.Where(
                Function(c As cCertification) c.CertificationStartDt.Date <= onDate.Date AndAlso onDate.Date <= c.CertificationEndDt.Date).
                OrderByDescending(Function(c As cCertification) c.CertificationStartDt).FirstOrDefault()
            Return If(certification Is Nothing, Nothing, certification.CertificationCategory)
        End Function

        Public ReadOnly Property CurrentAnthro As cAnthro
            Get
                Return InForce(Me.cAnthroList, Function(a As cAnthro) a.RecordedDt, Date.Today)
            End Get
        End Property

        ''' <summary>
        ''' The blood work records, newest first.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property LatestRiskRecord As List(Of cBloodWork)
            Get
                Return Me.cBloodWorkList.OrderByDescending(Function(b As cBloodWork) b.RecordedDt).ToList()
            End Get
        End Property

#End Region

#Region "Pregnancies"

        ''' <summary>
        ''' The pregnancy recorded latest on or before the date.
        ''' </summary>
        Public Function GetLatestPregnancy(ByVal onDate As Date) As cPregnancy
            Return InForce(Me.cPregnancyList, Function(p As cPregnancy) p.RecordedDt, onDate)
        End Function

        ''' <summary>
        ''' The pregnancy recorded latest on or after the date.
        ''' </summary>
        Public Function GetLatestPregnancyAfterADate(ByVal fromDate As Date) As cPregnancy
            Return Me.cPregnancyList.Where(Function(p As cPregnancy) p.RecordedDt.Date >= fromDate.Date).
                OrderByDescending(Function(p As cPregnancy) p.RecordedDt).FirstOrDefault()
        End Function

        ''' <summary>
        ''' The pregnancy with the latest LMP on or before the date (delivered or not).
        ''' </summary>
        Public Function GetPregnancyUsingLMP(ByVal onDate As Date) As cPregnancy
            Return Me.cPregnancyList.Where(Function(p As cPregnancy) p.LMPDt.HasValue AndAlso p.LMPDt.Value.Date <= onDate.Date).
                OrderByDescending(Function(p As cPregnancy) p.LMPDt).FirstOrDefault()
        End Function

        Public ReadOnly Property LatestPregnancyRecord As cPregnancy
            Get
                Return Me.cPregnancyList.OrderByDescending(Function(p As cPregnancy) p.RecordedDt).FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property MostRecentPregnancy As cPregnancy
            Get
                Return Me.LatestPregnancyRecord
            End Get
        End Property

#End Region

#Region "Interviews"

        ''' <summary>
        ''' All the participant's interviews, newest first: position 0 is the current interview.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property InterviewList As ClientList(Of InterviewEvaluation)
            Get
                Dim all As IEnumerable(Of InterviewEvaluation) = Me.cInterviewPregnantList.Cast(Of InterviewEvaluation)().
                    Concat(Me.cInterviewPPBFList).Concat(Me.InfantChildInterviews())
                Return New ClientList(Of InterviewEvaluation)(all.OrderByDescending(Function(i As InterviewEvaluation) i.RecordedDt))
            End Get
        End Property

        Public ReadOnly Property CurrentInterviewPregnant As cInterviewPregnant
            Get
                Return Me.cInterviewPregnantList.OrderByDescending(Function(i As cInterviewPregnant) i.RecordedDt).FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property CurrentInterviewPPBF As cInterviewPPBF
            Get
                Return Me.cInterviewPPBFList.OrderByDescending(Function(i As cInterviewPPBF) i.RecordedDt).FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property CurrentInterviewInfant As cInterviewInfant
            Get
                Return Me.cInterviewInfantList.OrderByDescending(Function(i As cInterviewInfant) i.RecordedDt).FirstOrDefault()
            End Get
        End Property

        Public ReadOnly Property CurrentInterviewChild As cInterviewChild
            Get
                Return Me.cInterviewChildList.OrderByDescending(Function(i As cInterviewChild) i.RecordedDt).FirstOrDefault()
            End Get
        End Property

        ''' <summary>
        ''' The infant or child interview recorded latest on or before the date.
        ''' </summary>
        Public Function GetLatestInterviewForInfant(ByVal onDate As Date) As InterviewEvaluation
            Return Me.InfantChildInterviews().FirstOrDefault(Function(i As InfantChildEvaluation) i.RecordDtDate <= onDate.Date)
        End Function

        ''' <summary>
        ''' How the participant is fed: the BFActionCd of the latest infant or child interview.
        ''' </summary>
        Public ReadOnly Property BFDescription As String
            Get
                Dim latest As InfantChildEvaluation = Me.InfantChildInterviews().FirstOrDefault()
                Return If(latest Is Nothing, Nothing, latest.BFActionCd)
            End Get
        End Property

#End Region

#Region "Helpers"

        Private Function CurrentTypeIs(ByVal participantTypeCd As String) As Boolean
            Dim current As cParticipantType = Me.CurrentParticipantType
            Return current IsNot Nothing AndAlso current.ParticipantTypeCD.IsEqual(participantTypeCd)
        End Function

        Private Function CurrentStatus() As cParticipantStatus
            Return InForce(Me.cParticipantStatusList, Function(s As cParticipantStatus) s.EffectiveDt, Date.Today)
        End Function

        Private Function InfantChildInterviews() As IEnumerable(Of InfantChildEvaluation)
            Return Me.cInterviewInfantList.Cast(Of InfantChildEvaluation)().Concat(Me.cInterviewChildList).
                OrderByDescending(Function(i As InfantChildEvaluation) i.RecordedDt)
        End Function

        ''' <summary>
        ''' The record with the latest date on or before the day; Nothing when none.
        ''' </summary>
        Private Shared Function InForce(Of T As Class)(ByVal records As IEnumerable(Of T), ByVal dateOf As Func(Of T, Date), ByVal onDate As Date) As T
            Return records.Where(Function(r As T) dateOf(r).Date <= onDate.Date).OrderByDescending(dateOf).FirstOrDefault()
        End Function

#End Region

    End Class

End Namespace
