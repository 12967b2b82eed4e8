Partial Public Class Interview
    Inherits TALMEBEX.ClinicServicesDataModule.BaseClass_ParticipantHeader_HIE_Navigator_Form
    Implements IInterviewView


#Region "Designer"

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Interview))
        Me.bsInterview = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsInterviewPregnant = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsBreastfeeding = New System.Windows.Forms.BindingSource(Me.components)
        Me.btnNutPractices = New System.Windows.Forms.Button
        Me.btnBfPreparation = New System.Windows.Forms.Button
        Me.btnSocialEnvironment = New System.Windows.Forms.Button
        Me.btnCurrentsummary = New System.Windows.Forms.Button
        Me.pnlInterviewstarters = New System.Windows.Forms.Panel
        Me.grpInterviewStarters = New System.Windows.Forms.GroupBox
        Me.txtStarterPromts = New System.Windows.Forms.TextBox
        Me.pnlPreg = New System.Windows.Forms.Panel
        Me.btnLifeStyle = New System.Windows.Forms.Button
        Me.btnHealthMedical = New System.Windows.Forms.Button
        Me.pnlBf = New System.Windows.Forms.Panel
        Me.btnbfBreastfeedingSupport = New System.Windows.Forms.Button
        Me.btnbfLifeStyle = New System.Windows.Forms.Button
        Me.btnbfNutPractices = New System.Windows.Forms.Button
        Me.btnbfHealthMedical = New System.Windows.Forms.Button
        Me.btnbfSocialEnvironment = New System.Windows.Forms.Button
        Me.btnbfCurrentsummary = New System.Windows.Forms.Button
        Me.pnlNonBf = New System.Windows.Forms.Panel
        Me.btnNbfLifeStyle = New System.Windows.Forms.Button
        Me.btnNbfNutPractices = New System.Windows.Forms.Button
        Me.btnNbfHealthMedical = New System.Windows.Forms.Button
        Me.btnNbfSocialEnvironment = New System.Windows.Forms.Button
        Me.btnNbfCurrentsummary = New System.Windows.Forms.Button
        Me.PnlInfant = New System.Windows.Forms.Panel
        Me.btnInfLifeStyle = New System.Windows.Forms.Button
        Me.btnInfNutPractice = New System.Windows.Forms.Button
        Me.btnInfOralHealth = New System.Windows.Forms.Button
        Me.btnInfChangeInfo = New System.Windows.Forms.Button
        Me.btnInfImmunization = New System.Windows.Forms.Button
        Me.btnInfHealthMedical = New System.Windows.Forms.Button
        Me.btnInfMom = New System.Windows.Forms.Button
        Me.btnInfCurrSummary = New System.Windows.Forms.Button
        Me.PnlChild = New System.Windows.Forms.Panel
        Me.btnchildSocialEnvironment = New System.Windows.Forms.Button
        Me.btnchildNutPractice = New System.Windows.Forms.Button
        Me.btnchildLifeStyle = New System.Windows.Forms.Button
        Me.btnchildOralHealth = New System.Windows.Forms.Button
        Me.btnchildImmunization = New System.Windows.Forms.Button
        Me.btnchildHealthMedical = New System.Windows.Forms.Button
        Me.btnchildCurrSummary = New System.Windows.Forms.Button
        Me.lblSectionHeader = New System.Windows.Forms.Label
        Me.hpHelp = New System.Windows.Forms.HelpProvider
        Me.pnlMain = New TALMEBEX.Infrastructure.Control.EvaluationPanel(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblHealthCare = New System.Windows.Forms.Label
        Me.lblCertificationCategory = New System.Windows.Forms.Label
        Me.txtHealthCareProvider = New System.Windows.Forms.TextBox
        Me.lblHealthPermission = New System.Windows.Forms.Label
        Me.yntHealthPersmission = New TALMEBEX.Infrastructure.Control.YesNoType
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.chkNoHCP = New TALMEBEX.Infrastructure.Control.ToggleCheckBox
        CType(Me.bsParticipant, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.bsInterview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsInterviewPregnant, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsBreastfeeding, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlInterviewstarters.SuspendLayout()
        Me.grpInterviewStarters.SuspendLayout()
        Me.pnlPreg.SuspendLayout()
        Me.pnlBf.SuspendLayout()
        Me.pnlNonBf.SuspendLayout()
        Me.PnlInfant.SuspendLayout()
        Me.PnlChild.SuspendLayout()
        Me.SuspendLayout()
        '
        'ttpLabels
        '
        Me.ttpLabels.SetToolTip(Me.lblFMInd, "Farmers' Market Eligible")
        Me.ttpLabels.SetToolTip(Me.lblFosterInd, "Foster Child")
        Me.ttpLabels.SetToolTip(Me.lblHighRiskInd, "High Risk")
        Me.ttpLabels.SetToolTip(Me.lblSpecialNeedsInd, "Special Needs")
        Me.ttpLabels.SetToolTip(Me.lblInterpreterInd, "Interpreter Needed")
        Me.ttpLabels.SetToolTip(Me.lblMiscarriageInd, "Miscarriage")
        '
        'baseNavigatorUserControl
        '
        Me.baseNavigatorUserControl.BindingSource = Me.bsInterview
        Me.baseNavigatorUserControl.NavigatorAddIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorAddIsUsed = True
        Me.baseNavigatorUserControl.NavigatorDeleteIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorDeleteIsUsed = True
        Me.baseNavigatorUserControl.NavigatorEditIsEnabled = False
        Me.baseNavigatorUserControl.NavigatorEditIsUsed = True
        Me.baseNavigatorUserControl.NavigatorLabelText = "Record Dates"
        '
        'lblmodifiedDate
        '
        Me.lblmodifiedDate.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsInterview, "LocalModifiedDate", True))
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.DataBindings.Add(New TALMEBEX.Infrastructure.Control.WicBinding("Text", Me.bsInterview, "ModifiedUserName", True))
        '
        'bsInterview
        '
        Me.bsInterview.AllowNew = False
        Me.bsInterview.DataMember = "InterviewList"
        Me.bsInterview.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cParticipant)
        '
        'bsInterviewPregnant
        '
        Me.bsInterviewPregnant.AllowNew = True
        Me.bsInterviewPregnant.DataMember = "cInterviewPregnantList"
        Me.bsInterviewPregnant.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cParticipant)
        '
        'bsBreastfeeding
        '
        Me.bsBreastfeeding.AllowNew = True
        Me.bsBreastfeeding.DataMember = "cInterviewPPBFList"
        Me.bsBreastfeeding.DataSource = GetType(TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities.cParticipant)
        '
        'btnNutPractices
        '
        Me.btnNutPractices.Location = New System.Drawing.Point(0, 76)
        Me.btnNutPractices.Name = "btnNutPractices"
        Me.btnNutPractices.Size = New System.Drawing.Size(88, 38)
        Me.btnNutPractices.TabIndex = 405
        Me.btnNutPractices.Tag = "Nutrition Practices"
        Me.btnNutPractices.Text = "N&utrition Practices"
        Me.btnNutPractices.UseVisualStyleBackColor = True
        '
        'btnBfPreparation
        '
        Me.btnBfPreparation.Location = New System.Drawing.Point(0, 150)
        Me.btnBfPreparation.Name = "btnBfPreparation"
        Me.btnBfPreparation.Size = New System.Drawing.Size(88, 38)
        Me.btnBfPreparation.TabIndex = 407
        Me.btnBfPreparation.Tag = "BF Preparation"
        Me.btnBfPreparation.Text = "&BF Preparation"
        Me.btnBfPreparation.UseVisualStyleBackColor = True
        '
        'btnSocialEnvironment
        '
        Me.btnSocialEnvironment.Location = New System.Drawing.Point(0, 187)
        Me.btnSocialEnvironment.Name = "btnSocialEnvironment"
        Me.btnSocialEnvironment.Size = New System.Drawing.Size(88, 38)
        Me.btnSocialEnvironment.TabIndex = 408
        Me.btnSocialEnvironment.Tag = "Social Environment"
        Me.btnSocialEnvironment.Text = "Socia&l Environment"
        Me.btnSocialEnvironment.UseVisualStyleBackColor = True
        '
        'btnCurrentsummary
        '
        Me.btnCurrentsummary.Enabled = False
        Me.btnCurrentsummary.Location = New System.Drawing.Point(0, 2)
        Me.btnCurrentsummary.Name = "btnCurrentsummary"
        Me.btnCurrentsummary.Size = New System.Drawing.Size(88, 38)
        Me.btnCurrentsummary.TabIndex = 403
        Me.btnCurrentsummary.Tag = "Current Summary"
        Me.btnCurrentsummary.Text = "Cu&rrent Summary"
        Me.btnCurrentsummary.UseVisualStyleBackColor = True
        '
        'pnlInterviewstarters
        '
        Me.pnlInterviewstarters.Controls.Add(Me.grpInterviewStarters)
        Me.pnlInterviewstarters.Location = New System.Drawing.Point(118, 401)
        Me.pnlInterviewstarters.Name = "pnlInterviewstarters"
        Me.pnlInterviewstarters.Size = New System.Drawing.Size(669, 69)
        Me.pnlInterviewstarters.TabIndex = 411
        '
        'grpInterviewStarters
        '
        Me.grpInterviewStarters.Controls.Add(Me.txtStarterPromts)
        Me.grpInterviewStarters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpInterviewStarters.Location = New System.Drawing.Point(0, 0)
        Me.grpInterviewStarters.Name = "grpInterviewStarters"
        Me.grpInterviewStarters.Size = New System.Drawing.Size(669, 69)
        Me.grpInterviewStarters.TabIndex = 0
        Me.grpInterviewStarters.TabStop = False
        Me.grpInterviewStarters.Text = "Starters/Prompts"
        '
        'txtStarterPromts
        '
        Me.txtStarterPromts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStarterPromts.Location = New System.Drawing.Point(3, 16)
        Me.txtStarterPromts.Multiline = True
        Me.txtStarterPromts.Name = "txtStarterPromts"
        Me.txtStarterPromts.ReadOnly = True
        Me.txtStarterPromts.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtStarterPromts.Size = New System.Drawing.Size(663, 50)
        Me.txtStarterPromts.TabIndex = 500
        Me.txtStarterPromts.TabStop = False
        '
        'pnlPreg
        '
        Me.pnlPreg.Controls.Add(Me.btnBfPreparation)
        Me.pnlPreg.Controls.Add(Me.btnLifeStyle)
        Me.pnlPreg.Controls.Add(Me.btnNutPractices)
        Me.pnlPreg.Controls.Add(Me.btnHealthMedical)
        Me.pnlPreg.Controls.Add(Me.btnSocialEnvironment)
        Me.pnlPreg.Controls.Add(Me.btnCurrentsummary)
        Me.pnlPreg.Location = New System.Drawing.Point(12, 143)
        Me.pnlPreg.Name = "pnlPreg"
        Me.pnlPreg.Size = New System.Drawing.Size(88, 227)
        Me.pnlPreg.TabIndex = 412
        '
        'btnLifeStyle
        '
        Me.btnLifeStyle.Location = New System.Drawing.Point(0, 113)
        Me.btnLifeStyle.Name = "btnLifeStyle"
        Me.btnLifeStyle.Size = New System.Drawing.Size(88, 38)
        Me.btnLifeStyle.TabIndex = 406
        Me.btnLifeStyle.Tag = "Life Style"
        Me.btnLifeStyle.Text = "L&ife Style"
        Me.btnLifeStyle.UseVisualStyleBackColor = True
        '
        'btnHealthMedical
        '
        Me.btnHealthMedical.Location = New System.Drawing.Point(0, 39)
        Me.btnHealthMedical.Name = "btnHealthMedical"
        Me.btnHealthMedical.Size = New System.Drawing.Size(88, 38)
        Me.btnHealthMedical.TabIndex = 404
        Me.btnHealthMedical.Tag = "Health/Medical"
        Me.btnHealthMedical.Text = "Health/&Medical"
        Me.btnHealthMedical.UseVisualStyleBackColor = True
        '
        'pnlBf
        '
        Me.pnlBf.Controls.Add(Me.btnbfBreastfeedingSupport)
        Me.pnlBf.Controls.Add(Me.btnbfLifeStyle)
        Me.pnlBf.Controls.Add(Me.btnbfNutPractices)
        Me.pnlBf.Controls.Add(Me.btnbfHealthMedical)
        Me.pnlBf.Controls.Add(Me.btnbfSocialEnvironment)
        Me.pnlBf.Controls.Add(Me.btnbfCurrentsummary)
        Me.pnlBf.Location = New System.Drawing.Point(4, 164)
        Me.pnlBf.Name = "pnlBf"
        Me.pnlBf.Size = New System.Drawing.Size(88, 225)
        Me.pnlBf.TabIndex = 419
        '
        'btnbfBreastfeedingSupport
        '
        Me.btnbfBreastfeedingSupport.Location = New System.Drawing.Point(0, 39)
        Me.btnbfBreastfeedingSupport.Name = "btnbfBreastfeedingSupport"
        Me.btnbfBreastfeedingSupport.Size = New System.Drawing.Size(88, 38)
        Me.btnbfBreastfeedingSupport.TabIndex = 404
        Me.btnbfBreastfeedingSupport.Tag = "Breastfeeding Support"
        Me.btnbfBreastfeedingSupport.Text = "&Breastfeeding Support"
        Me.btnbfBreastfeedingSupport.UseVisualStyleBackColor = True
        '
        'btnbfLifeStyle
        '
        Me.btnbfLifeStyle.Location = New System.Drawing.Point(0, 150)
        Me.btnbfLifeStyle.Name = "btnbfLifeStyle"
        Me.btnbfLifeStyle.Size = New System.Drawing.Size(88, 38)
        Me.btnbfLifeStyle.TabIndex = 407
        Me.btnbfLifeStyle.Tag = "Life Style"
        Me.btnbfLifeStyle.Text = "L&ife Style"
        Me.btnbfLifeStyle.UseVisualStyleBackColor = True
        '
        'btnbfNutPractices
        '
        Me.btnbfNutPractices.Location = New System.Drawing.Point(0, 113)
        Me.btnbfNutPractices.Name = "btnbfNutPractices"
        Me.btnbfNutPractices.Size = New System.Drawing.Size(88, 38)
        Me.btnbfNutPractices.TabIndex = 406
        Me.btnbfNutPractices.Tag = "Nutrition Practices"
        Me.btnbfNutPractices.Text = "N&utrition Practices"
        Me.btnbfNutPractices.UseVisualStyleBackColor = True
        '
        'btnbfHealthMedical
        '
        Me.btnbfHealthMedical.Location = New System.Drawing.Point(0, 76)
        Me.btnbfHealthMedical.Name = "btnbfHealthMedical"
        Me.btnbfHealthMedical.Size = New System.Drawing.Size(88, 38)
        Me.btnbfHealthMedical.TabIndex = 405
        Me.btnbfHealthMedical.Tag = "Health/Medical"
        Me.btnbfHealthMedical.Text = "Health/&Medical"
        Me.btnbfHealthMedical.UseVisualStyleBackColor = True
        '
        'btnbfSocialEnvironment
        '
        Me.btnbfSocialEnvironment.Location = New System.Drawing.Point(0, 187)
        Me.btnbfSocialEnvironment.Name = "btnbfSocialEnvironment"
        Me.btnbfSocialEnvironment.Size = New System.Drawing.Size(88, 38)
        Me.btnbfSocialEnvironment.TabIndex = 408
        Me.btnbfSocialEnvironment.Tag = "Social Environment"
        Me.btnbfSocialEnvironment.Text = "Socia&l Environment"
        Me.btnbfSocialEnvironment.UseVisualStyleBackColor = True
        '
        'btnbfCurrentsummary
        '
        Me.btnbfCurrentsummary.Enabled = False
        Me.btnbfCurrentsummary.Location = New System.Drawing.Point(0, 2)
        Me.btnbfCurrentsummary.Name = "btnbfCurrentsummary"
        Me.btnbfCurrentsummary.Size = New System.Drawing.Size(88, 38)
        Me.btnbfCurrentsummary.TabIndex = 403
        Me.btnbfCurrentsummary.Tag = "Current Summary"
        Me.btnbfCurrentsummary.Text = "Cu&rrent Summary"
        Me.btnbfCurrentsummary.UseVisualStyleBackColor = True
        '
        'pnlNonBf
        '
        Me.pnlNonBf.Controls.Add(Me.btnNbfLifeStyle)
        Me.pnlNonBf.Controls.Add(Me.btnNbfNutPractices)
        Me.pnlNonBf.Controls.Add(Me.btnNbfHealthMedical)
        Me.pnlNonBf.Controls.Add(Me.btnNbfSocialEnvironment)
        Me.pnlNonBf.Controls.Add(Me.btnNbfCurrentsummary)
        Me.pnlNonBf.Location = New System.Drawing.Point(12, 161)
        Me.pnlNonBf.Name = "pnlNonBf"
        Me.pnlNonBf.Size = New System.Drawing.Size(88, 188)
        Me.pnlNonBf.TabIndex = 419
        '
        'btnNbfLifeStyle
        '
        Me.btnNbfLifeStyle.Location = New System.Drawing.Point(0, 113)
        Me.btnNbfLifeStyle.Name = "btnNbfLifeStyle"
        Me.btnNbfLifeStyle.Size = New System.Drawing.Size(88, 38)
        Me.btnNbfLifeStyle.TabIndex = 406
        Me.btnNbfLifeStyle.Tag = "Life Style"
        Me.btnNbfLifeStyle.Text = "L&ife Style"
        Me.btnNbfLifeStyle.UseVisualStyleBackColor = True
        '
        'btnNbfNutPractices
        '
        Me.btnNbfNutPractices.Location = New System.Drawing.Point(0, 76)
        Me.btnNbfNutPractices.Name = "btnNbfNutPractices"
        Me.btnNbfNutPractices.Size = New System.Drawing.Size(88, 38)
        Me.btnNbfNutPractices.TabIndex = 405
        Me.btnNbfNutPractices.Tag = "Nutrition Practices"
        Me.btnNbfNutPractices.Text = "N&utrition Practices"
        Me.btnNbfNutPractices.UseVisualStyleBackColor = True
        '
        'btnNbfHealthMedical
        '
        Me.btnNbfHealthMedical.Location = New System.Drawing.Point(0, 39)
        Me.btnNbfHealthMedical.Name = "btnNbfHealthMedical"
        Me.btnNbfHealthMedical.Size = New System.Drawing.Size(88, 38)
        Me.btnNbfHealthMedical.TabIndex = 404
        Me.btnNbfHealthMedical.Tag = "Health/Medical"
        Me.btnNbfHealthMedical.Text = "Health/&Medical"
        Me.btnNbfHealthMedical.UseVisualStyleBackColor = True
        '
        'btnNbfSocialEnvironment
        '
        Me.btnNbfSocialEnvironment.Location = New System.Drawing.Point(0, 150)
        Me.btnNbfSocialEnvironment.Name = "btnNbfSocialEnvironment"
        Me.btnNbfSocialEnvironment.Size = New System.Drawing.Size(88, 38)
        Me.btnNbfSocialEnvironment.TabIndex = 407
        Me.btnNbfSocialEnvironment.Tag = "Social Environment"
        Me.btnNbfSocialEnvironment.Text = "Socia&l Environment"
        Me.btnNbfSocialEnvironment.UseVisualStyleBackColor = True
        '
        'btnNbfCurrentsummary
        '
        Me.btnNbfCurrentsummary.Enabled = False
        Me.btnNbfCurrentsummary.Location = New System.Drawing.Point(0, 2)
        Me.btnNbfCurrentsummary.Name = "btnNbfCurrentsummary"
        Me.btnNbfCurrentsummary.Size = New System.Drawing.Size(88, 38)
        Me.btnNbfCurrentsummary.TabIndex = 403
        Me.btnNbfCurrentsummary.Tag = "Current Summary"
        Me.btnNbfCurrentsummary.Text = "Cu&rrent Summary"
        Me.btnNbfCurrentsummary.UseVisualStyleBackColor = True
        '
        'PnlInfant
        '
        Me.PnlInfant.Controls.Add(Me.btnInfLifeStyle)
        Me.PnlInfant.Controls.Add(Me.btnInfNutPractice)
        Me.PnlInfant.Controls.Add(Me.btnInfOralHealth)
        Me.PnlInfant.Controls.Add(Me.btnInfChangeInfo)
        Me.PnlInfant.Controls.Add(Me.btnInfImmunization)
        Me.PnlInfant.Controls.Add(Me.btnInfHealthMedical)
        Me.PnlInfant.Controls.Add(Me.btnInfMom)
        Me.PnlInfant.Controls.Add(Me.btnInfCurrSummary)
        Me.PnlInfant.Location = New System.Drawing.Point(8, 143)
        Me.PnlInfant.Name = "PnlInfant"
        Me.PnlInfant.Size = New System.Drawing.Size(88, 301)
        Me.PnlInfant.TabIndex = 413
        '
        'btnInfLifeStyle
        '
        Me.btnInfLifeStyle.Location = New System.Drawing.Point(0, 187)
        Me.btnInfLifeStyle.Name = "btnInfLifeStyle"
        Me.btnInfLifeStyle.Size = New System.Drawing.Size(88, 38)
        Me.btnInfLifeStyle.TabIndex = 408
        Me.btnInfLifeStyle.Tag = "Life Style"
        Me.btnInfLifeStyle.Text = "L&ife Style"
        Me.btnInfLifeStyle.UseVisualStyleBackColor = True
        '
        'btnInfNutPractice
        '
        Me.btnInfNutPractice.Location = New System.Drawing.Point(0, 39)
        Me.btnInfNutPractice.Name = "btnInfNutPractice"
        Me.btnInfNutPractice.Size = New System.Drawing.Size(88, 38)
        Me.btnInfNutPractice.TabIndex = 404
        Me.btnInfNutPractice.Tag = "Nutrition Practices"
        Me.btnInfNutPractice.Text = "N&utrition Practices"
        Me.btnInfNutPractice.UseVisualStyleBackColor = True
        '
        'btnInfOralHealth
        '
        Me.btnInfOralHealth.Location = New System.Drawing.Point(0, 150)
        Me.btnInfOralHealth.Name = "btnInfOralHealth"
        Me.btnInfOralHealth.Size = New System.Drawing.Size(88, 38)
        Me.btnInfOralHealth.TabIndex = 407
        Me.btnInfOralHealth.Tag = "Oral Health"
        Me.btnInfOralHealth.Text = "Ora&l Health"
        Me.btnInfOralHealth.UseVisualStyleBackColor = True
        '
        'btnInfChangeInfo
        '
        Me.btnInfChangeInfo.Location = New System.Drawing.Point(0, 261)
        Me.btnInfChangeInfo.Name = "btnInfChangeInfo"
        Me.btnInfChangeInfo.Size = New System.Drawing.Size(88, 38)
        Me.btnInfChangeInfo.TabIndex = 410
        Me.btnInfChangeInfo.Tag = "Change BF Info"
        Me.btnInfChangeInfo.Text = "Ch&ange BF Info"
        Me.btnInfChangeInfo.UseVisualStyleBackColor = True
        '
        'btnInfImmunization
        '
        Me.btnInfImmunization.Location = New System.Drawing.Point(0, 113)
        Me.btnInfImmunization.Name = "btnInfImmunization"
        Me.btnInfImmunization.Size = New System.Drawing.Size(88, 38)
        Me.btnInfImmunization.TabIndex = 406
        Me.btnInfImmunization.Tag = "Immunizations"
        Me.btnInfImmunization.Text = "Immuni&zations"
        Me.btnInfImmunization.UseVisualStyleBackColor = True
        '
        'btnInfHealthMedical
        '
        Me.btnInfHealthMedical.Location = New System.Drawing.Point(0, 76)
        Me.btnInfHealthMedical.Name = "btnInfHealthMedical"
        Me.btnInfHealthMedical.Size = New System.Drawing.Size(88, 38)
        Me.btnInfHealthMedical.TabIndex = 405
        Me.btnInfHealthMedical.Tag = "Health/Medical"
        Me.btnInfHealthMedical.Text = "Health/&Medical"
        Me.btnInfHealthMedical.UseVisualStyleBackColor = True
        '
        'btnInfMom
        '
        Me.btnInfMom.Location = New System.Drawing.Point(0, 224)
        Me.btnInfMom.Name = "btnInfMom"
        Me.btnInfMom.Size = New System.Drawing.Size(88, 38)
        Me.btnInfMom.TabIndex = 409
        Me.btnInfMom.Tag = "Moms WIC Participation"
        Me.btnInfMom.Text = "Mom's &WIC Participation"
        Me.btnInfMom.UseVisualStyleBackColor = True
        '
        'btnInfCurrSummary
        '
        Me.btnInfCurrSummary.Enabled = False
        Me.btnInfCurrSummary.Location = New System.Drawing.Point(0, 2)
        Me.btnInfCurrSummary.Name = "btnInfCurrSummary"
        Me.btnInfCurrSummary.Size = New System.Drawing.Size(88, 38)
        Me.btnInfCurrSummary.TabIndex = 403
        Me.btnInfCurrSummary.Tag = "Current Summary"
        Me.btnInfCurrSummary.Text = "Cu&rrent Summary"
        Me.btnInfCurrSummary.UseVisualStyleBackColor = True
        '
        'PnlChild
        '
        Me.PnlChild.Controls.Add(Me.btnchildSocialEnvironment)
        Me.PnlChild.Controls.Add(Me.btnchildNutPractice)
        Me.PnlChild.Controls.Add(Me.btnchildLifeStyle)
        Me.PnlChild.Controls.Add(Me.btnchildOralHealth)
        Me.PnlChild.Controls.Add(Me.btnchildImmunization)
        Me.PnlChild.Controls.Add(Me.btnchildHealthMedical)
        Me.PnlChild.Controls.Add(Me.btnchildCurrSummary)
        Me.PnlChild.Location = New System.Drawing.Point(8, 146)
        Me.PnlChild.Name = "PnlChild"
        Me.PnlChild.Size = New System.Drawing.Size(88, 264)
        Me.PnlChild.TabIndex = 415
        '
        'btnchildSocialEnvironment
        '
        Me.btnchildSocialEnvironment.Location = New System.Drawing.Point(0, 226)
        Me.btnchildSocialEnvironment.Name = "btnchildSocialEnvironment"
        Me.btnchildSocialEnvironment.Size = New System.Drawing.Size(88, 38)
        Me.btnchildSocialEnvironment.TabIndex = 409
        Me.btnchildSocialEnvironment.Tag = "Social Environment"
        Me.btnchildSocialEnvironment.Text = "Social Environment"
        Me.btnchildSocialEnvironment.UseVisualStyleBackColor = True
        '
        'btnchildNutPractice
        '
        Me.btnchildNutPractice.Location = New System.Drawing.Point(0, 188)
        Me.btnchildNutPractice.Name = "btnchildNutPractice"
        Me.btnchildNutPractice.Size = New System.Drawing.Size(88, 38)
        Me.btnchildNutPractice.TabIndex = 408
        Me.btnchildNutPractice.Tag = "Nutrition Practices"
        Me.btnchildNutPractice.Text = "N&utrition Practices"
        Me.btnchildNutPractice.UseVisualStyleBackColor = True
        '
        'btnchildLifeStyle
        '
        Me.btnchildLifeStyle.Location = New System.Drawing.Point(0, 150)
        Me.btnchildLifeStyle.Name = "btnchildLifeStyle"
        Me.btnchildLifeStyle.Size = New System.Drawing.Size(88, 38)
        Me.btnchildLifeStyle.TabIndex = 407
        Me.btnchildLifeStyle.Tag = "Life Style"
        Me.btnchildLifeStyle.Text = "L&ife Style"
        Me.btnchildLifeStyle.UseVisualStyleBackColor = True
        '
        'btnchildOralHealth
        '
        Me.btnchildOralHealth.Location = New System.Drawing.Point(0, 113)
        Me.btnchildOralHealth.Name = "btnchildOralHealth"
        Me.btnchildOralHealth.Size = New System.Drawing.Size(88, 38)
        Me.btnchildOralHealth.TabIndex = 406
        Me.btnchildOralHealth.Tag = "Oral Health"
        Me.btnchildOralHealth.Text = "Ora&l Health"
        Me.btnchildOralHealth.UseVisualStyleBackColor = True
        '
        'btnchildImmunization
        '
        Me.btnchildImmunization.Location = New System.Drawing.Point(0, 76)
        Me.btnchildImmunization.Name = "btnchildImmunization"
        Me.btnchildImmunization.Size = New System.Drawing.Size(88, 38)
        Me.btnchildImmunization.TabIndex = 405
        Me.btnchildImmunization.Tag = "Immunizations"
        Me.btnchildImmunization.Text = "Immuni&zations"
        Me.btnchildImmunization.UseVisualStyleBackColor = True
        '
        'btnchildHealthMedical
        '
        Me.btnchildHealthMedical.Location = New System.Drawing.Point(0, 39)
        Me.btnchildHealthMedical.Name = "btnchildHealthMedical"
        Me.btnchildHealthMedical.Size = New System.Drawing.Size(88, 38)
        Me.btnchildHealthMedical.TabIndex = 404
        Me.btnchildHealthMedical.Tag = "Health/Medical"
        Me.btnchildHealthMedical.Text = "Health/&Medical"
        Me.btnchildHealthMedical.UseVisualStyleBackColor = True
        '
        'btnchildCurrSummary
        '
        Me.btnchildCurrSummary.Enabled = False
        Me.btnchildCurrSummary.Location = New System.Drawing.Point(0, 2)
        Me.btnchildCurrSummary.Name = "btnchildCurrSummary"
        Me.btnchildCurrSummary.Size = New System.Drawing.Size(88, 38)
        Me.btnchildCurrSummary.TabIndex = 403
        Me.btnchildCurrSummary.Tag = "Current Summary"
        Me.btnchildCurrSummary.Text = "Cu&rrent Summary"
        Me.btnchildCurrSummary.UseVisualStyleBackColor = True
        '
        'lblSectionHeader
        '
        Me.lblSectionHeader.AutoSize = True
        Me.lblSectionHeader.Location = New System.Drawing.Point(150, 174)
        Me.lblSectionHeader.Name = "lblSectionHeader"
        Me.lblSectionHeader.Size = New System.Drawing.Size(38, 13)
        Me.lblSectionHeader.TabIndex = 410
        Me.lblSectionHeader.Text = "Label1"
        Me.lblSectionHeader.UseMnemonic = False
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'pnlMain
        '
        Me.pnlMain.AutoScroll = True
        Me.pnlMain.BFPC = False
        Me.pnlMain.BFPCDesignated = False
        Me.pnlMain.BirthDate = Nothing
        Me.pnlMain.ComboBoxes = CType(resources.GetObject("pnlMain.ComboBoxes"), System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of TALMEBEX.Infrastructure.Control.WICComboBox)))
        Me.pnlMain.CurrentHeightandWeight = Nothing
        Me.pnlMain.DataSource = Nothing
        Me.pnlMain.DateTimePickers = CType(resources.GetObject("pnlMain.DateTimePickers"), System.Collections.Generic.Dictionary(Of String, TALMEBEX.Infrastructure.Control.WICDateTimePicker))
        Me.pnlMain.Labels = CType(resources.GetObject("pnlMain.Labels"), System.Collections.Generic.Dictionary(Of String, System.Windows.Forms.Label))
        Me.pnlMain.ListChanged = False
        Me.pnlMain.Location = New System.Drawing.Point(118, 190)
        Me.pnlMain.MultiLineTextBoxes = CType(resources.GetObject("pnlMain.MultiLineTextBoxes"), System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of System.Windows.Forms.TextBox)))
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.ParticipantName = Nothing
        Me.pnlMain.PramsDisplay = Nothing
        Me.pnlMain.QuestionSource = Nothing
        Me.pnlMain.ReverseSupplementControls = CType(resources.GetObject("pnlMain.ReverseSupplementControls"), System.Collections.Generic.Dictionary(Of System.Windows.Forms.Control, System.Windows.Forms.Control))
        Me.pnlMain.Risk335 = New System.Guid("00000000-0000-0000-0000-000000000000")
        Me.pnlMain.RiskBfNbfComplications = CType(resources.GetObject("pnlMain.RiskBfNbfComplications"), System.Collections.Generic.Dictionary(Of System.Guid, System.Collections.Generic.List(Of TALMEBEX.Infrastructure.Control.ToggleCheckBox)))
        Me.pnlMain.RiskCheckBoxControl = CType(resources.GetObject("pnlMain.RiskCheckBoxControl"), System.Collections.Generic.Dictionary(Of String, String))
        Me.pnlMain.RiskCheckBoxes = CType(resources.GetObject("pnlMain.RiskCheckBoxes"), System.Collections.Generic.Dictionary(Of System.Guid, System.Collections.Generic.List(Of TALMEBEX.Infrastructure.Control.ToggleCheckBox)))
        Me.pnlMain.RiskCheckBoxesMedConditions = CType(resources.GetObject("pnlMain.RiskCheckBoxesMedConditions"), System.Collections.Generic.Dictionary(Of System.Guid, System.Collections.Generic.List(Of TALMEBEX.Infrastructure.Control.ToggleCheckBox)))
        Me.pnlMain.RiskCheckBoxesPregnancy = CType(resources.GetObject("pnlMain.RiskCheckBoxesPregnancy"), System.Collections.Generic.Dictionary(Of System.Guid, System.Collections.Generic.List(Of TALMEBEX.Infrastructure.Control.ToggleCheckBox)))
        Me.pnlMain.SectionName = Nothing
        Me.pnlMain.Size = New System.Drawing.Size(669, 207)
        Me.pnlMain.SmokePerDay = Nothing
        Me.pnlMain.SupplementControls = CType(resources.GetObject("pnlMain.SupplementControls"), System.Collections.Generic.Dictionary(Of System.Windows.Forms.Control, System.Windows.Forms.Control))
        Me.pnlMain.TabIndex = 6
        Me.pnlMain.TextBoxes = CType(resources.GetObject("pnlMain.TextBoxes"), System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of System.Windows.Forms.TextBox)))
        Me.pnlMain.ValueAdded = False
        Me.pnlMain.YesNoControls = CType(resources.GetObject("pnlMain.YesNoControls"), System.Collections.Generic.Dictionary(Of String, TALMEBEX.Infrastructure.Control.YesNoType))
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(114, 131)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 13)
        Me.Label1.TabIndex = 416
        Me.Label1.Text = "Health Care Provider"
        Me.Label1.UseMnemonic = False
        '
        'lblHealthCare
        '
        Me.lblHealthCare.AutoSize = True
        Me.lblHealthCare.Location = New System.Drawing.Point(360, 131)
        Me.lblHealthCare.Name = "lblHealthCare"
        Me.lblHealthCare.Size = New System.Drawing.Size(0, 13)
        Me.lblHealthCare.TabIndex = 417
        Me.lblHealthCare.UseMnemonic = False
        '
        'lblCertificationCategory
        '
        Me.lblCertificationCategory.AutoSize = True
        Me.lblCertificationCategory.Location = New System.Drawing.Point(634, 131)
        Me.lblCertificationCategory.Name = "lblCertificationCategory"
        Me.lblCertificationCategory.Size = New System.Drawing.Size(52, 13)
        Me.lblCertificationCategory.TabIndex = 418
        Me.lblCertificationCategory.Text = ""
        Me.lblCertificationCategory.UseMnemonic = False
        '
        'txtHealthCareProvider
        '
        Me.txtHealthCareProvider.Location = New System.Drawing.Point(238, 128)
        Me.txtHealthCareProvider.MaxLength = 65
        Me.txtHealthCareProvider.Name = "txtHealthCareProvider"
        Me.txtHealthCareProvider.Size = New System.Drawing.Size(237, 20)
        Me.txtHealthCareProvider.TabIndex = 3
        '
        'lblHealthPermission
        '
        Me.lblHealthPermission.AutoEllipsis = True
        Me.lblHealthPermission.AutoSize = True
        Me.lblHealthPermission.Location = New System.Drawing.Point(115, 153)
        Me.lblHealthPermission.Name = "lblHealthPermission"
        Me.lblHealthPermission.Size = New System.Drawing.Size(200, 13)
        Me.lblHealthPermission.TabIndex = 421
        Me.lblHealthPermission.Text = "Do not change in here, change it in View"
        Me.lblHealthPermission.UseMnemonic = False
        '
        'yntHealthPersmission
        '
        Me.yntHealthPersmission.CanBeNull = True
        Me.yntHealthPersmission.Location = New System.Drawing.Point(696, 153)
        Me.yntHealthPersmission.Name = "yntHealthPersmission"
        Me.yntHealthPersmission.NoText = "No"
        Me.yntHealthPersmission.NoToggle = False
        Me.yntHealthPersmission.ReadOnly = False
        Me.yntHealthPersmission.Size = New System.Drawing.Size(89, 17)
        Me.yntHealthPersmission.TabIndex = 5
        Me.yntHealthPersmission.YesText = "Yes"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(260, 128)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(237, 20)
        Me.TextBox1.TabIndex = 420
        '
        'chkNoHCP
        '
        Me.chkNoHCP.ActiveControl = False
        Me.chkNoHCP.AllowNull = True
        Me.chkNoHCP.AutoSize = True
        Me.chkNoHCP.ChildControl = Me.txtHealthCareProvider
        Me.chkNoHCP.ControlName = Nothing
        Me.chkNoHCP.IsReadOnly = False
        Me.chkNoHCP.Location = New System.Drawing.Point(486, 130)
        Me.chkNoHCP.Name = "chkNoHCP"
        Me.chkNoHCP.ReadOnly = False
        Me.chkNoHCP.Reverse = True
        Me.chkNoHCP.Size = New System.Drawing.Size(142, 17)
        Me.chkNoHCP.TabIndex = 4
        Me.chkNoHCP.Text = "No Health Care Provider"
        Me.chkNoHCP.UseVisualStyleBackColor = True
        '
        'Interview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.chkNoHCP)
        Me.Controls.Add(Me.PnlInfant)
        Me.Controls.Add(Me.PnlChild)
        Me.Controls.Add(Me.pnlPreg)
        Me.Controls.Add(Me.pnlNonBf)
        Me.Controls.Add(Me.lblCertificationCategory)
        Me.Controls.Add(Me.yntHealthPersmission)
        Me.Controls.Add(Me.lblHealthPermission)
        Me.Controls.Add(Me.txtHealthCareProvider)
        Me.Controls.Add(Me.lblHealthCare)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlBf)
        Me.Controls.Add(Me.lblSectionHeader)
        Me.Controls.Add(Me.pnlInterviewstarters)
        Me.Controls.Add(Me.pnlMain)
        Me.HeaderText = "Nutrition Interview"
        Me.hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Assessment_Panels/Nutrition_Interview_-_Breastfeeding_Inte" & _
                "rview_Panel.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "Interview"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.Text = "Pregnant"
        Me.Controls.SetChildIndex(Me.pnlMain, 0)
        Me.Controls.SetChildIndex(Me.pnlInterviewstarters, 0)
        Me.Controls.SetChildIndex(Me.lblSectionHeader, 0)
        Me.Controls.SetChildIndex(Me.pnlBf, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblHealthCare, 0)
        Me.Controls.SetChildIndex(Me.txtHealthCareProvider, 0)
        Me.Controls.SetChildIndex(Me.lblHealthPermission, 0)
        Me.Controls.SetChildIndex(Me.yntHealthPersmission, 0)
        Me.Controls.SetChildIndex(Me.lblCertificationCategory, 0)
        Me.Controls.SetChildIndex(Me.pnlNonBf, 0)
        Me.Controls.SetChildIndex(Me.pnlPreg, 0)
        Me.Controls.SetChildIndex(Me.PnlChild, 0)
        Me.Controls.SetChildIndex(Me.PnlInfant, 0)
        Me.Controls.SetChildIndex(Me.chkNoHCP, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.lblmodifiedDate, 0)
        Me.Controls.SetChildIndex(Me.baseNavigatorUserControl, 0)
        Me.Controls.SetChildIndex(Me.pnlHeader, 0)
        Me.Controls.SetChildIndex(Me.txtFocus, 0)
        CType(Me.bsParticipant, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.bsInterview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsInterviewPregnant, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsBreastfeeding, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlInterviewstarters.ResumeLayout(False)
        Me.grpInterviewStarters.ResumeLayout(False)
        Me.grpInterviewStarters.PerformLayout()
        Me.pnlPreg.ResumeLayout(False)
        Me.pnlBf.ResumeLayout(False)
        Me.pnlNonBf.ResumeLayout(False)
        Me.PnlInfant.ResumeLayout(False)
        Me.PnlChild.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
