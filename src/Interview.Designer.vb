Imports System.Resources
Imports System.Windows
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Layout
Imports TALMEBEX.ClinicServicesDataModule.ClinicServices
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports Microsoft.Practices.CompositeUI.SmartParts

Partial Public Class Interview
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form

    Friend WithEvents bsInterview As System.Windows.Forms.BindingSource
    Friend WithEvents bsInterviewPregnant As System.Windows.Forms.BindingSource
    Friend WithEvents bsBreastfeeding As System.Windows.Forms.BindingSource
    Friend WithEvents pnlInterviewstarters As System.Windows.Forms.Panel
    Friend WithEvents grpInterviewStarters As System.Windows.Forms.GroupBox
    Friend WithEvents pnlPreg As System.Windows.Forms.Panel
    Friend WithEvents btnSocialEnvironment As System.Windows.Forms.Button
    Friend WithEvents btnBfPreparation As System.Windows.Forms.Button
    Friend WithEvents btnNutPractices As System.Windows.Forms.Button
    Friend WithEvents btnCurrentsummary As System.Windows.Forms.Button
    Friend WithEvents btnHealthMedical As System.Windows.Forms.Button
    Friend WithEvents btnLifeStyle As System.Windows.Forms.Button
    Friend WithEvents txtStarterPromts As System.Windows.Forms.TextBox
    Friend WithEvents PnlInfant As System.Windows.Forms.Panel
    Friend WithEvents btnInfLifeStyle As System.Windows.Forms.Button
    Friend WithEvents btnInfOralHealth As System.Windows.Forms.Button
    Friend WithEvents btnInfChangeInfo As System.Windows.Forms.Button
    Friend WithEvents btnInfImmunization As System.Windows.Forms.Button
    Friend WithEvents btnInfHealthMedical As System.Windows.Forms.Button
    Friend WithEvents btnInfMom As System.Windows.Forms.Button
    Friend WithEvents btnInfCurrSummary As System.Windows.Forms.Button
    Friend WithEvents btnInfNutPractice As System.Windows.Forms.Button
    Friend WithEvents lblSectionHeader As System.Windows.Forms.Label
    Friend WithEvents pnlMain As TALMEBEX.Infrastructure.Control.EvaluationPanel
    Friend WithEvents PnlChild As System.Windows.Forms.Panel
    Friend WithEvents btnchildSocialEnvironment As System.Windows.Forms.Button
    Friend WithEvents btnchildNutPractice As System.Windows.Forms.Button
    Friend WithEvents btnchildLifeStyle As System.Windows.Forms.Button
    Friend WithEvents btnchildOralHealth As System.Windows.Forms.Button
    Friend WithEvents btnchildImmunization As System.Windows.Forms.Button
    Friend WithEvents btnchildHealthMedical As System.Windows.Forms.Button
    Friend WithEvents btnchildCurrSummary As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblHealthCare As System.Windows.Forms.Label
    Friend WithEvents lblCertificationCategory As System.Windows.Forms.Label
    Friend WithEvents pnlBf As System.Windows.Forms.Panel
    Friend WithEvents btnbfBreastfeedingSupport As System.Windows.Forms.Button
    Friend WithEvents btnbfLifeStyle As System.Windows.Forms.Button
    Friend WithEvents btnbfNutPractices As System.Windows.Forms.Button
    Friend WithEvents btnbfHealthMedical As System.Windows.Forms.Button
    Friend WithEvents btnbfSocialEnvironment As System.Windows.Forms.Button
    Friend WithEvents btnbfCurrentsummary As System.Windows.Forms.Button
    Friend WithEvents pnlNonBf As System.Windows.Forms.Panel
End Class
