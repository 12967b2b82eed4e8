' Stand-in for the host's interview starter service, which reads the starter texts from the
' clinic database server (not to be had here): they are looked up by participant type and
' section in data\starters.xml.
Imports TALMEBEX.Infrastructure.Interface.WICExtensions
Imports TALMEBEX.InterviewStarterController.Interface.BusinessEntities
Imports TALMEBEX.InterviewStarterController.Interface.Services

''' <summary>
''' The starter texts, each a Starter element (ParticipantTypeCd, SectionCd; an empty SectionCd
''' is the Current Summary) holding its text.
''' </summary>
Public Class InterviewStarterService
    Implements IInterviewStarterService

    Private ReadOnly _starters As XElement

    Public Sub New(ByVal starterFile As String)
        Me._starters = XElement.Load(starterFile)
    End Sub

    ''' <summary>
    ''' The starter of the section for the participant type; Nothing when none is set up.
    ''' </summary>
    Public Function GetInterviewStarter(ByVal participantTypeCd As String, ByVal sectionCd As String) As cInterviewStarter Implements IInterviewStarterService.GetInterviewStarter
        Dim found As XElement = Me._starters.<Starter>.FirstOrDefault(
            Function(s As XElement) s.@ParticipantTypeCd.IsEqual(participantTypeCd) AndAlso s.@SectionCd.IsEqual(sectionCd))
        If found Is Nothing Then Return Nothing
        Return New cInterviewStarter With {.StarterText = found.Value.Trim()}
    End Function

End Class
