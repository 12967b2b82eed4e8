' Declares the controls, presenter and data fields of the Interview form, a view that implements
' IInterviewView on top of the participant-header base form, and releases the form's component
' container when it is disposed.
Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface
Imports Microsoft.Practices.CompositeUI

Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports Microsoft.Practices.EnterpriseLibrary.Validation.Validators
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<SmartParts.SmartPart()>
Partial Public Class Interview : Inherits BaseClass_ParticipantHeader_HIE_Navigator_Form
    Implements IInterviewView

    ''' <summary>
    ''' Container for designer-created components; Dispose releases it only when it has been
    ''' assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents btnNbfLifeStyle As System.Windows.Forms.Button
    Friend WithEvents btnNbfNutPractices As System.Windows.Forms.Button
    Friend WithEvents btnNbfHealthMedical As System.Windows.Forms.Button
    Friend WithEvents btnNbfSocialEnvironment As System.Windows.Forms.Button
    Friend WithEvents btnNbfCurrentsummary As System.Windows.Forms.Button
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents txtHealthCareProvider As System.Windows.Forms.TextBox
    Friend WithEvents lblHealthPermission As System.Windows.Forms.Label
    Friend WithEvents yntHealthPersmission As TALMEBEX.Infrastructure.Control.YesNoType
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents chkNoHCP As TALMEBEX.Infrastructure.Control.ToggleCheckBox

    Private _presenter As InterviewViewPresenter
    Private _dtsource As InterviewEvaluation

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose, not from a finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so that base-class cleanup still runs if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
