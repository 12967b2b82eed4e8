' Stand-in for the host's family data service, which reads and writes the family's records on the
' clinic database server (not to be had here): the family lives in one XML file instead.
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.ClinicServicesDataModule.Interface.Services

''' <summary>
''' Loads the family from its file and writes it back on save, new and changed records included
''' and deleted ones left out.
''' </summary>
Public Class FamilyDataService
    Implements IClinicServicesDataModuleService

#Region " Fields "

    Private ReadOnly _familyFile As String
    Private ReadOnly _serializer As New XmlSerializer(GetType(cBenefitFamily))
    Private _family As cBenefitFamily

#End Region

#Region " Constructors "

    Public Sub New(ByVal familyFile As String)
        Me._familyFile = familyFile
        Me.Reload()
    End Sub

#End Region

#Region " Members "

    Public ReadOnly Property BenefitFamily As cBenefitFamily Implements IClinicServicesDataModuleService.BenefitFamily
        Get
            Return Me._family
        End Get
    End Property

    ''' <summary>
    ''' Reads the family from its file again, dropping changes not saved.
    ''' </summary>
    Public Sub Reload()
        Using reader As New StreamReader(Me._familyFile)
            Me._family = DirectCast(Me._serializer.Deserialize(reader), cBenefitFamily)
        End Using
        Me._family.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Writes the family to its file; the deleted lists are not stored, so deleted records go.
    ''' </summary>
    Public Sub SaveBenefitFamily() Implements IClinicServicesDataModuleService.SaveBenefitFamily
        Using writer As New StreamWriter(Me._familyFile)
            Me._serializer.Serialize(writer, Me._family)
        End Using
        Me._family.AcceptChanges()
    End Sub

#End Region

End Class
