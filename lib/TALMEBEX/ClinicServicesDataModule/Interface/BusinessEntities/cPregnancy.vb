Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' A pregnancy of a participant, dated by when it was recorded and by its last menstrual
    ''' period (LMP).
    ''' </summary>
    Public Class cPregnancy
        Inherits cWICBusinessObject

        Public Property RecordedDt As Date
        Public Property LMPDt As Date?
        Public Property MultifetalIn As Boolean
        Public Property PrepregnancyWtLB As Decimal?

        <XmlIgnore()>
        Public Property ActualDeliveryDt As DateTimeOffset?

        ''' <summary>
        ''' ActualDeliveryDt as stored in XML.
        ''' </summary>
        <XmlElement("ActualDeliveryDt"), Browsable(False)>
        Public Property ActualDeliveryDtText As String
            Get
                Return DateText(Me.ActualDeliveryDt)
            End Get
            Set(ByVal value As String)
                Me.ActualDeliveryDt = TextDate(value)
            End Set
        End Property

        ''' <summary>
        ''' The actual delivery date as last saved, without edits not yet saved.
        ''' </summary>
        Public ReadOnly Property ActualDeliveryDtAsSaved As DateTimeOffset?
            Get
                Return TextDate(CStr(Me.OriginalValues("ActualDeliveryDtText")))
            End Get
        End Property

    End Class

End Namespace
