Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' Base of the four nutrition interviews: the record date the navigator shows, the health care
    ''' provider answers and the category ("P" pregnant, "B"/"N" breastfeeding or not
    ''' breastfeeding postpartum, "I" infant, "C" child) that picks the screen's panel.
    ''' </summary>
    Public MustInherit Class InterviewEvaluation
        Inherits cWICBusinessObject

#Region "Construction"

        Protected Sub New(ByVal category As String)
            Me.Category = category
        End Sub

        ''' <summary>
        ''' A new interview is stamped with its insert time (UTC).
        ''' </summary>
        Protected Sub New(ByVal isNew As Boolean, ByVal participantId As Guid, ByVal category As String)
            MyBase.New(isNew)
            Me.Part_ID = participantId
            Me.Category = category
            If isNew Then Me.InsertDt = Date.UtcNow
        End Sub

#End Region

#Region "Record"

        Public Property Category As String
        Public Property Part_ID As Guid

        <XmlIgnore()>
        Public Property RecordedDt As DateTimeOffset

        ''' <summary>
        ''' RecordedDt as stored in XML.
        ''' </summary>
        <XmlElement("RecordedDt"), Browsable(False)>
        Public Property RecordedDtText As String
            Get
                Return DateText(Me.RecordedDt)
            End Get
            Set(ByVal value As String)
                Me.RecordedDt = TextDate(value).GetValueOrDefault()
            End Set
        End Property

        Public ReadOnly Property RecordDtDate As Date
            Get
                Return Me.RecordedDt.DateTime.Date
            End Get
        End Property

        ''' <summary>
        ''' The record date as the navigator lists it (short date).
        ''' </summary>
        Public ReadOnly Property RecordDtString As String
            Get
                Return Me.RecordDtDate.ToShortDateString()
            End Get
        End Property

        Public ReadOnly Property RecordId As Guid
            Get
                Return Me.ID
            End Get
        End Property

        ''' <summary>
        ''' When the record was first saved (UTC); access rights depend on it.
        ''' </summary>
        Public Property InsertDt As Date
        Public Property LocalModifiedDate As Date?
        Public Property ModifiedUserName As String

#End Region

#Region "Answers"

        Public Property HealthCareProvider As String
        Public Property HealthCareProviderIn As Boolean?
        Public Property NoHCPIn As Boolean?
        Public Property MedicalConditionIn As Boolean?

#End Region

#Region "Methods"

        ''' <summary>
        ''' A new interview is dated now unless a date was given; the no-provider box starts
        ''' unticked.
        ''' </summary>
        Public Overrides Sub SetDefaultValues()
            If Me.RecordedDt = DateTimeOffset.MinValue Then Me.RecordedDt = DateTimeOffset.Now
            If Not Me.NoHCPIn.HasValue Then Me.NoHCPIn = False
        End Sub

#End Region

    End Class

End Namespace
