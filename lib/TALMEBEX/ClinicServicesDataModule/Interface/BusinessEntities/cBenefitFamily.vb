Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' A family served together: its participants, its local agency and its breastfeeding peer
    ''' counselor (BFPC).
    ''' </summary>
    Public Class cBenefitFamily
        Inherits cWICBusinessObject

        Public Property LocalAgencyId As Guid
        Public Property BFPC_ID As Guid
        Public ReadOnly Property AllParticipants As New ClientList(Of cParticipant)

        ''' <summary>
        ''' The participants shown by default: all but the over-age (an infant or child 60 months
        ''' old or older) and the deceased (status in force with reason "DECD").
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property CurrentParticipants As ClientList(Of cParticipant)
            Get
                Return New ClientList(Of cParticipant)(Me.AllParticipants.Where(Function(p As cParticipant) Not p.IsOverAge AndAlso Not p.IsDeceased))
            End Get
        End Property

    End Class

End Namespace
