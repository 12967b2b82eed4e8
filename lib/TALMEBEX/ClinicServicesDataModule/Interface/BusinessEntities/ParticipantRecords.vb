Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' A participant type ("P", "B", "N", "I", "C") in force from EffectiveDt.
    ''' </summary>
    Public Class cParticipantType
        Inherits cWICBusinessObject

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean)
            MyBase.New(isNew)
        End Sub

        Public Property ParticipantTypeCD As String
        Public Property EffectiveDt As Date
        Public Property Stfp_ID As Guid
    End Class

    ''' <summary>
    ''' A participant status ("A" active, "P" pending, "I" inactive, "T" terminated) with its
    ''' reason, in force from EffectiveDt; a termination status names its termination record.
    ''' </summary>
    Public Class cParticipantStatus
        Inherits cWICBusinessObject

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean)
            MyBase.New(isNew)
        End Sub

        Public Property StatusCd As String
        Public Property StatusReasonCd As String
        Public Property EffectiveDt As Date
        Public Property CertTerm_ID As Guid?
        Public Property Stfp_ID As Guid
    End Class

    ''' <summary>
    ''' The end of a certification before its term, effective from EffectiveDt.
    ''' </summary>
    Public Class cCertificationTermination
        Inherits cWICBusinessObject

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean)
            MyBase.New(isNew)
        End Sub

        Public Property Cert_ID As Guid
        Public Property TerminationReasonCd As String
        Public Property EffectiveDt As Date
        Public Property Stfp_ID As Guid
    End Class

    ''' <summary>
    ''' An application for the program, made on ApplicationDt.
    ''' </summary>
    Public Class cApplication
        Inherits cWICBusinessObject

        <XmlIgnore()>
        Public Property ApplicationDt As DateTimeOffset

        ''' <summary>
        ''' ApplicationDt as stored in XML.
        ''' </summary>
        <XmlElement("ApplicationDt"), Browsable(False)>
        Public Property ApplicationDtText As String
            Get
                Return DateText(Me.ApplicationDt)
            End Get
            Set(ByVal value As String)
                Me.ApplicationDt = TextDate(value).GetValueOrDefault()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Height and weight measured on RecordedDt.
    ''' </summary>
    Public Class cAnthro
        Inherits cWICBusinessObject

        Public Property RecordedDt As Date
        Public Property HeightInches As Decimal?
        Public Property WeightLBS As Decimal?
    End Class

    ''' <summary>
    ''' Blood work taken on RecordedDt, with the smoking answer (packs per day code).
    ''' </summary>
    Public Class cBloodWork
        Inherits cWICBusinessObject

        Public Property RecordedDt As Date
        Public Property PacksPerDayCd As String
    End Class

    ''' <summary>
    ''' The participant's identity record in force from EffectiveDt, with the programs he or she
    ''' takes part in.
    ''' </summary>
    Public Class cParticipantIdentity
        Inherits cWICBusinessObject

        Public Property EffectiveDt As Date
        Public ReadOnly Property cParticipantProgramList As New ClientList(Of cParticipantProgram)
    End Class

    ''' <summary>
    ''' A program (reference data program type Prog_ID) the participant takes part in.
    ''' </summary>
    Public Class cParticipantProgram
        Inherits cWICBusinessObject

        Public Property Prog_ID As Guid
    End Class

End Namespace
