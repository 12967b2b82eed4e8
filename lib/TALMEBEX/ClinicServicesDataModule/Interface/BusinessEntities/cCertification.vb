Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' A certification period of a participant and the category certified.
    ''' </summary>
    Public Class cCertification
        Inherits cWICBusinessObject

        Public Property CertificationStartDt As Date
        Public Property CertificationEndDt As Date
        Public Property CategoricalEligibilityEndDt As Date
        Public Property CertificationCategory As String

        ''' <summary>
        ''' The last day of the date's month.
        ''' </summary>
        Public Function GetMonthLastDay(ByVal value As Date) As Date
            Return New Date(value.Year, value.Month, Date.DaysInMonth(value.Year, value.Month))
        End Function

    End Class

End Namespace
