Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

Namespace ClinicServicesDataModule.Interface.BusinessEntities

    ''' <summary>
    ''' A risk ticked on an interview: the risk code (PRC_ID) and, for a risk with its own code
    ''' list, the code picked (RiskCd) in the list named RiskList (e.g. "Risk341").
    ''' </summary>
    Public MustInherit Class InterviewRisk
        Inherits cWICBusinessObject

        ''' <summary>
        ''' Interview_ID and PRC_ID stay empty GUIDs and RiskCd and RiskList stay Nothing until they
        ''' are set.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Ties the risk to its interview through Interview_ID and to the risk code through PRC_ID;
        ''' RiskCd and RiskList are left for the caller to fill in.
        ''' </summary>
        Protected Sub New(ByVal isNew As Boolean, ByVal interviewId As Guid, ByVal riskId As Guid)
            MyBase.New(isNew)
            Me.Interview_ID = interviewId
            Me.PRC_ID = riskId
        End Sub

        Public Property Interview_ID As Guid
        Public Property PRC_ID As Guid
        Public Property RiskCd As String
        Public Property RiskList As String
    End Class

    ''' <summary>
    ''' Each interview kind has its own risk subclass, so each interview's risk lists are typed to
    ''' it; none of the four subclasses adds members.
    ''' </summary>
    Public Class cPregnantInterviewRisk
        Inherits InterviewRisk

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Only forwards to the base constructor; the same holds for the other three subclasses.
        ''' </summary>
        Public Sub New(ByVal isNew As Boolean, ByVal interviewId As Guid, ByVal riskId As Guid)
            MyBase.New(isNew, interviewId, riskId)
        End Sub
    End Class

    ''' <summary>
    ''' Risk of the postpartum interview, breastfeeding or not.
    ''' </summary>
    Public Class cPPBFInterviewRisk
        Inherits InterviewRisk

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal interviewId As Guid, ByVal riskId As Guid)
            MyBase.New(isNew, interviewId, riskId)
        End Sub
    End Class

    ''' <summary>
    ''' Risk of the infant interview.
    ''' </summary>
    Public Class cInfantInterviewRisk
        Inherits InterviewRisk

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal interviewId As Guid, ByVal riskId As Guid)
            MyBase.New(isNew, interviewId, riskId)
        End Sub
    End Class

    ''' <summary>
    ''' Risk of the child interview.
    ''' </summary>
    Public Class cChildInterviewRisk
        Inherits InterviewRisk

        Public Sub New()
        End Sub

        Public Sub New(ByVal isNew As Boolean, ByVal interviewId As Guid, ByVal riskId As Guid)
            MyBase.New(isNew, interviewId, riskId)
        End Sub
    End Class

End Namespace
