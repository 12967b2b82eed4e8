Imports TALMEBEX.Infrastructure.Interface

Namespace Infrastructure.Control

    ''' <summary>
    ''' The question area of the interview screen. It reads a question file (QuestionSource) and
    ''' shows the section named by SectionName as rows of label and answer control, each answer named
    ''' after, and bound to, the property of DataSource.Current that the file names. It keeps the
    ''' registries the screen and its handlers walk, and asks the screen for code lists, risk texts
    ''' and display values through its events. "Current Summary" shows its own rows and then every
    ''' other section of the file that SectionsToIgnore does not name. The panel reaches the
    ''' interview only by property names.
    ''' </summary>
    ''' <remarks>
    ''' A question file is &lt;interview&gt; with &lt;section name="..."&gt; elements, each holding
    ''' &lt;question kind="..." property="..." text="..." list="..." code="..." group="..."/&gt;.
    ''' Kinds: yesno, text, memo, combo (list names the code list), date, week (a week number and the
    ''' date picker that fills it from the birth date), label (a value shown, from the interview or,
    ''' failing that, from the panel's display values), dtap (the DTaP status text) and risk (code is
    ''' the risk code, list the code list of its child combo, group MedConditions, Pregnancy or
    ''' Complications). prams="true" shows a question only while PramsDisplay is not No; {0} in a
    ''' text stands for the participant's name.
    ''' </remarks>
    Public Class EvaluationPanel
        Inherits Panel

        Private Const Summary As String = "Current Summary"
        Private Const AnswerLeft As Integer = 330

        Private _dataSource As BindingSource
        Private _questionSource As String
        Private _sectionName As String
        Private _questions As XDocument
        Private _builtFor As Object
        Private _risks As Dictionary(Of String, RiskData)
        Private _codes As Dictionary(Of String, RiskCode)
        Private _dtapLabel As Label
        ''' <summary>
        ''' True while the panel itself sets control values: such changes are no answers.
        ''' </summary>
        Private _quiet As Boolean
        ''' <summary>
        ''' True while a changed answer is reported, so the changes its handlers make are not reported
        ''' again.
        ''' </summary>
        Private _reporting As Boolean
        ''' <summary>
        ''' Whether the answers may be changed; a section shown again keeps it.
        ''' </summary>
        Private _editable As Boolean = True

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
            Me.AutoScroll = True
        End Sub

#Region "Events"

        ''' <summary>
        ''' A risk box was ticked or unticked: risk id, ticked, the current risk row (or Nothing; the
        ''' handler may hand back the row it made in Third) and the box.
        ''' </summary>
        Public Event AddRemoveRisk(ByVal sender As Object, ByVal e As EventArgs(Of Guid, Boolean, Object, ToggleCheckBox))
        ''' <summary>
        ''' Asks for the codes of each code list the file names (the keys).
        ''' </summary>
        Public Event ComboText(ByVal sender As Object, ByVal e As EventArgs(Of Dictionary(Of String, RiskCode)))
        ''' <summary>
        ''' A combo is about to take a new value: First False, Second the new code, Third the old one.
        ''' A handler that sets First to True keeps the old value.
        ''' </summary>
        Public Event ComboValueChanging(ByVal sender As Object, ByVal e As EventArgs(Of Boolean, Object, Object))
        Public Event DatasourceListChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event DisableRiskControls(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event GetDtapText(ByVal sender As Object, ByVal e As EventArgs(Of String))
        ''' <summary>
        ''' Asks the screen to set ParticipantName and BirthDate.
        ''' </summary>
        Public Event GetInfantName(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Asks whether the family was refreshed; the risk texts and code lists are then asked again.
        ''' </summary>
        Public Event IsFamilyRefreshed(ByVal sender As Object, ByVal e As EventArgs(Of Boolean))
        Public Event PrintSectionLabel(ByVal sender As Object, ByVal e As EventArgs(Of String))
        Public Event QuestionSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Public Event SectionNameChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Asks for the text of one risk code (Data) in NewData, for a risk left without a text.
        ''' </summary>
        Public Event TextRequested(ByVal sender As Object, ByVal e As EventArgs(Of String))
        ''' <summary>
        ''' Asks for the text, id and active state of each risk code the file names (the keys).
        ''' </summary>
        Public Event TextsRequested(ByVal sender As Object, ByVal e As EventArgs(Of Dictionary(Of String, RiskData)))

#End Region

#Region "Source, section and data"

        ''' <summary>
        ''' The question file; setting it loads the file and shows the section from it.
        ''' </summary>
        Public Property QuestionSource As String
            Get
                Return Me._questionSource
            End Get
            Set(ByVal value As String)
                Me._questionSource = value
                Me._questions = If(String.IsNullOrEmpty(value), Nothing, XDocument.Parse(IO.File.ReadAllText(value)))
                Me._risks = Nothing
                RaiseEvent QuestionSourceChanged(Me, System.EventArgs.Empty)
                Me.BuildSection()
            End Set
        End Property

        Public Property SectionName As String
            Get
                Return Me._sectionName
            End Get
            Set(ByVal value As String)
                Me._sectionName = value
                RaiseEvent SectionNameChanged(Me, System.EventArgs.Empty)
                Me.BuildSection()
            End Set
        End Property

        ''' <summary>
        ''' The interviews; the section is shown again whenever another interview becomes current.
        ''' </summary>
        Public Property DataSource As BindingSource
            Get
                Return Me._dataSource
            End Get
            Set(ByVal value As BindingSource)
                If Me._dataSource IsNot Nothing Then RemoveHandler Me._dataSource.CurrentChanged, AddressOf Me.OnCurrentChanged
                Me._dataSource = value
                If value IsNot Nothing Then AddHandler value.CurrentChanged, AddressOf Me.OnCurrentChanged
                Me.BuildSection()
            End Set
        End Property

        Public ReadOnly Property SectionsToIgnore As New List(Of String)

#End Region

#Region "Display values"

        Public Property BFPC As Boolean
        Public Property BFPCDesignated As Boolean
        Public Property BirthDate As Object
        Public Property CurrentHeightandWeight As String
        ''' <summary>
        ''' True while the screen validates: answer changes are then not reported.
        ''' </summary>
        Public Property ListChanged As Boolean
        Public Property ParticipantName As String
        Public Property PramsDisplay As String
        Public Property Risk335 As Guid
        Public Property SmokePerDay As String
        Public Property ValueAdded As Boolean

#End Region

#Region "Registries"

        ' The screen assigns these from resources that may give Nothing: the panel then keeps its own.
        Private _textBoxes As New Dictionary(Of String, List(Of TextBox))
        Private _multiLineTextBoxes As New Dictionary(Of String, List(Of TextBox))
        Private _comboBoxes As New Dictionary(Of String, List(Of WICComboBox))
        Private _yesNoControls As New Dictionary(Of String, YesNoType)
        Private _dateTimePickers As New Dictionary(Of String, WICDateTimePicker)
        Private _labels As New Dictionary(Of String, Label)
        Private _riskCheckBoxes As New Dictionary(Of Guid, List(Of ToggleCheckBox))
        Private _riskCheckBoxesMedConditions As New Dictionary(Of Guid, List(Of ToggleCheckBox))
        Private _riskCheckBoxesPregnancy As New Dictionary(Of Guid, List(Of ToggleCheckBox))
        Private _riskBfNbfComplications As New Dictionary(Of Guid, List(Of ToggleCheckBox))
        Private _supplementControls As New Dictionary(Of Windows.Forms.Control, Windows.Forms.Control)
        Private _reverseSupplementControls As New Dictionary(Of Windows.Forms.Control, Windows.Forms.Control)
        Private _riskCheckBoxControl As New Dictionary(Of String, String)

        ''' <summary>
        ''' Single-line text boxes by section name.
        ''' </summary>
        Public Property TextBoxes As Dictionary(Of String, List(Of TextBox))
            Get
                Return Me._textBoxes
            End Get
            Set(ByVal value As Dictionary(Of String, List(Of TextBox)))
                Me._textBoxes = If(value, Me._textBoxes)
            End Set
        End Property

        ''' <summary>
        ''' Multi-line text boxes by section name.
        ''' </summary>
        Public Property MultiLineTextBoxes As Dictionary(Of String, List(Of TextBox))
            Get
                Return Me._multiLineTextBoxes
            End Get
            Set(ByVal value As Dictionary(Of String, List(Of TextBox)))
                Me._multiLineTextBoxes = If(value, Me._multiLineTextBoxes)
            End Set
        End Property

        ''' <summary>
        ''' Answer combos by section name.
        ''' </summary>
        Public Property ComboBoxes As Dictionary(Of String, List(Of WICComboBox))
            Get
                Return Me._comboBoxes
            End Get
            Set(ByVal value As Dictionary(Of String, List(Of WICComboBox)))
                Me._comboBoxes = If(value, Me._comboBoxes)
            End Set
        End Property

        ''' <summary>
        ''' Yes / No answers by property name.
        ''' </summary>
        Public Property YesNoControls As Dictionary(Of String, YesNoType)
            Get
                Return Me._yesNoControls
            End Get
            Set(ByVal value As Dictionary(Of String, YesNoType))
                Me._yesNoControls = If(value, Me._yesNoControls)
            End Set
        End Property

        ''' <summary>
        ''' Date answers by property name.
        ''' </summary>
        Public Property DateTimePickers As Dictionary(Of String, WICDateTimePicker)
            Get
                Return Me._dateTimePickers
            End Get
            Set(ByVal value As Dictionary(Of String, WICDateTimePicker))
                Me._dateTimePickers = If(value, Me._dateTimePickers)
            End Set
        End Property

        ''' <summary>
        ''' Shown values by property name.
        ''' </summary>
        Public Property Labels As Dictionary(Of String, Label)
            Get
                Return Me._labels
            End Get
            Set(ByVal value As Dictionary(Of String, Label))
                Me._labels = If(value, Me._labels)
            End Set
        End Property

        ''' <summary>
        ''' Every risk box by risk id (the box's Tag).
        ''' </summary>
        Public Property RiskCheckBoxes As Dictionary(Of Guid, List(Of ToggleCheckBox))
            Get
                Return Me._riskCheckBoxes
            End Get
            Set(ByVal value As Dictionary(Of Guid, List(Of ToggleCheckBox)))
                Me._riskCheckBoxes = If(value, Me._riskCheckBoxes)
            End Set
        End Property

        ''' <summary>
        ''' The medical-condition risk boxes (group MedConditions).
        ''' </summary>
        Public Property RiskCheckBoxesMedConditions As Dictionary(Of Guid, List(Of ToggleCheckBox))
            Get
                Return Me._riskCheckBoxesMedConditions
            End Get
            Set(ByVal value As Dictionary(Of Guid, List(Of ToggleCheckBox)))
                Me._riskCheckBoxesMedConditions = If(value, Me._riskCheckBoxesMedConditions)
            End Set
        End Property

        ''' <summary>
        ''' The risk boxes about earlier pregnancies (group Pregnancy).
        ''' </summary>
        Public Property RiskCheckBoxesPregnancy As Dictionary(Of Guid, List(Of ToggleCheckBox))
            Get
                Return Me._riskCheckBoxesPregnancy
            End Get
            Set(ByVal value As Dictionary(Of Guid, List(Of ToggleCheckBox)))
                Me._riskCheckBoxesPregnancy = If(value, Me._riskCheckBoxesPregnancy)
            End Set
        End Property

        ''' <summary>
        ''' The complication risk boxes (group Complications).
        ''' </summary>
        Public Property RiskBfNbfComplications As Dictionary(Of Guid, List(Of ToggleCheckBox))
            Get
                Return Me._riskBfNbfComplications
            End Get
            Set(ByVal value As Dictionary(Of Guid, List(Of ToggleCheckBox)))
                Me._riskBfNbfComplications = If(value, Me._riskBfNbfComplications)
            End Set
        End Property

        ''' <summary>
        ''' Each week's date picker with the week-number text box it fills.
        ''' </summary>
        Public Property SupplementControls As Dictionary(Of Windows.Forms.Control, Windows.Forms.Control)
            Get
                Return Me._supplementControls
            End Get
            Set(ByVal value As Dictionary(Of Windows.Forms.Control, Windows.Forms.Control))
                Me._supplementControls = If(value, Me._supplementControls)
            End Set
        End Property

        ''' <summary>
        ''' Each week-number text box with its date picker.
        ''' </summary>
        Public Property ReverseSupplementControls As Dictionary(Of Windows.Forms.Control, Windows.Forms.Control)
            Get
                Return Me._reverseSupplementControls
            End Get
            Set(ByVal value As Dictionary(Of Windows.Forms.Control, Windows.Forms.Control))
                Me._reverseSupplementControls = If(value, Me._reverseSupplementControls)
            End Set
        End Property

        ''' <summary>
        ''' The text of each ticked risk box with the text of its code combo; the screen fills and
        ''' clears it, the panel keeps the combo text up to date.
        ''' </summary>
        Public Property RiskCheckBoxControl As Dictionary(Of String, String)
            Get
                Return Me._riskCheckBoxControl
            End Get
            Set(ByVal value As Dictionary(Of String, String))
                Me._riskCheckBoxControl = If(value, Me._riskCheckBoxControl)
            End Set
        End Property

#End Region

#Region "Group rules"

        Public Function CheckRiskInMedicalCondition(ByVal riskId As Guid) As Boolean
            Return Me.RiskCheckBoxesMedConditions.ContainsKey(riskId)
        End Function

        ''' <summary>
        ''' Enables the medical-condition risks; once answered, disabling unticks them.
        ''' </summary>
        Public Sub DisableMedicalConditionControls(ByVal enable As Boolean, ByVal answered As Boolean)
            EnableRisks(Me.RiskCheckBoxesMedConditions, enable, answered)
        End Sub

        Public Sub DisablePregnancyControls(ByVal enable As Boolean, ByVal answered As Boolean)
            EnableRisks(Me.RiskCheckBoxesPregnancy, enable, answered)
        End Sub

        Public Sub DisableBfNbfComplications(ByVal enable As Boolean, ByVal answered As Boolean)
            EnableRisks(Me.RiskBfNbfComplications, enable, answered)
        End Sub

        Public Sub DisableBFComplicationsControls(ByVal enable As Boolean, ByVal answered As Boolean)
            EnableRisks(Me.RiskBfNbfComplications, enable, answered)
        End Sub

        Public Sub DisableCareAfter13WeekIn(ByVal enable As Boolean)
            Me.EnableAnswer("CareAfter13WeekIn", enable)
        End Sub

        Public Sub DisableChildData(ByVal enable As Boolean)
            Me.EnableAnswer("ShotRecordViewIn", enable)
        End Sub

        Public Sub DisableMomEligible(ByVal enable As Boolean)
            Me.EnableAnswer("MomEligibleWICIn", enable)
        End Sub

        Public Sub DisableBingeDrinking(ByVal panel As EvaluationPanel, ByVal enable As Boolean)
            panel.EnableAnswer("BingeDrinkingIn", enable)
        End Sub

        ''' <summary>
        ''' Each week's date picker can be used only while its text box can.
        ''' </summary>
        Public Sub EnableSupplementControls()
            For Each pair As KeyValuePair(Of Windows.Forms.Control, Windows.Forms.Control) In Me.SupplementControls
                pair.Key.Enabled = pair.Value.Enabled AndAlso Not CType(pair.Value, TextBoxBase).ReadOnly
            Next
        End Sub

        ''' <summary>
        ''' Lets the answers of the panel be changed, or not; the combos and date pickers are enabled
        ''' with it (a risk's code combo only while its box is ticked). Sections shown later keep it.
        ''' </summary>
        Public Sub MakeReadonly(ByVal panel As EvaluationPanel, ByVal editable As Boolean)
            panel._editable = editable
            For Each answer As Windows.Forms.Control In panel.Controls
                If TypeOf answer Is TextBoxBase Then
                    CType(answer, TextBoxBase).ReadOnly = Not editable
                ElseIf TypeOf answer Is YesNoType Then
                    CType(answer, YesNoType).ReadOnly = Not editable
                ElseIf TypeOf answer Is ToggleCheckBox Then
                    CType(answer, ToggleCheckBox).ReadOnly = Not editable
                ElseIf TypeOf answer Is ComboBox OrElse TypeOf answer Is DateTimePicker Then
                    Dim box As ToggleCheckBox = TryCast(answer.Tag, ToggleCheckBox)
                    answer.Enabled = editable AndAlso (box Is Nothing OrElse box.Checked)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Shows the labels' values again, with the question file the record names.
        ''' </summary>
        Public Sub RebindLabelData()
            Me.FollowRecordFile()
            For Each pair As KeyValuePair(Of String, Label) In Me.Labels
                pair.Value.Text = Me.LabelText(pair.Key)
            Next
        End Sub

        Public Sub DTAPText(ByVal value As String)
            If Me._dtapLabel IsNot Nothing Then Me._dtapLabel.Text = value
        End Sub

        Private Shared Sub EnableRisks(ByVal group As Dictionary(Of Guid, List(Of ToggleCheckBox)), ByVal enable As Boolean, ByVal answered As Boolean)
            For Each boxes As List(Of ToggleCheckBox) In group.Values.ToList()
                For Each box As ToggleCheckBox In boxes
                    box.Enabled = enable
                    If answered AndAlso Not enable Then box.Selected = False
                Next
            Next
        End Sub

        ''' <summary>
        ''' Enables the answer named so and shows its value again (a handler may have cleared it).
        ''' </summary>
        Private Sub EnableAnswer(ByVal name As String, ByVal enable As Boolean)
            Me._quiet = True
            For Each answer As Windows.Forms.Control In Me.Controls.Find(name, False)
                answer.Enabled = enable
                For Each binding As Binding In answer.DataBindings
                    binding.ReadValue()
                Next
            Next
            Me._quiet = False
        End Sub

#End Region

#Region "Building"

        Private Sub OnCurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me._dataSource.Current IsNot Me._builtFor AndAlso Not Me.FollowRecordFile() Then Me.BuildSection()
        End Sub

        ''' <summary>
        ''' A record that names its question file (XMLFileName) is shown with that file, from the
        ''' current file's folder. True when that loaded another file.
        ''' </summary>
        Private Function FollowRecordFile() As Boolean
            Dim file As String = If(Me._dataSource Is Nothing OrElse Me._dataSource.Current Is Nothing, Nothing, TryCast(ValueOf(Me._dataSource.Current, "XMLFileName"), String))
            Dim folderEnd As Integer = If(Me._questionSource, String.Empty).LastIndexOfAny({"\"c, "/"c}) + 1
            If String.IsNullOrEmpty(file) OrElse folderEnd = 0 OrElse Me._questionSource.Substring(folderEnd).Equals(file, StringComparison.OrdinalIgnoreCase) Then Return False
            Me.QuestionSource = Me._questionSource.Substring(0, folderEnd) & file
            Return True
        End Function

        ''' <summary>
        ''' Shows the section for the current interview again and fills the registries from it.
        ''' </summary>
        Private Sub BuildSection()
            Me._quiet = True
            Me.SuspendLayout()
            Dim shown As Windows.Forms.Control() = Me.Controls.Cast(Of Windows.Forms.Control)().ToArray()
            Me.Controls.Clear()
            For Each old As Windows.Forms.Control In shown
                old.Dispose()
            Next
            For Each registry As IDictionary In New IDictionary() {Me._textBoxes, Me._multiLineTextBoxes, Me._comboBoxes, Me._yesNoControls, Me._dateTimePickers, Me._labels,
                                                                   Me._riskCheckBoxes, Me._riskCheckBoxesMedConditions, Me._riskCheckBoxesPregnancy, Me._riskBfNbfComplications,
                                                                   Me._supplementControls, Me._reverseSupplementControls}
                registry.Clear()
            Next
            Me._dtapLabel = Nothing
            Me._builtFor = If(Me._dataSource Is Nothing, Nothing, Me._dataSource.Current)
            Dim build As Boolean = Me._questions IsNot Nothing AndAlso Me._builtFor IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me._sectionName)
            If build Then
                RaiseEvent GetInfantName(Me, System.EventArgs.Empty)
                Me.AskForTexts()
                Dim top As Integer = 3
                For Each section As XElement In Me._questions.Root.Elements("section")
                    Dim name As String = section.@name
                    ' The named section shows; under the summary so do the others SectionsToIgnore does not name.
                    If name <> Me._sectionName AndAlso (Me._sectionName <> Summary OrElse Me.SectionsToIgnore.Contains(name)) Then Continue For
                    If name <> Me._sectionName Then
                        Dim title As New Label With {.Text = name, .AutoSize = True, .Location = New Point(3, top + 6), .Font = New Font(Me.Font, FontStyle.Bold)}
                        Me.Controls.Add(title)
                        top += 28
                    End If
                    For Each question As XElement In section.Elements("question")
                        top = Me.AddQuestion(question, name, top)
                    Next
                Next
            End If
            If Not Me._editable Then Me.MakeReadonly(Me, False)
            Me.ResumeLayout()
            Me._quiet = False
            If build Then RaiseEvent PrintSectionLabel(Me, New EventArgs(Of String)(Me._sectionName))
        End Sub

        ''' <summary>
        ''' Asks for the risk texts and code lists of the whole file once, and again after the family
        ''' was refreshed.
        ''' </summary>
        Private Sub AskForTexts()
            Dim refreshed As New EventArgs(Of Boolean)(False)
            RaiseEvent IsFamilyRefreshed(Me, refreshed)
            If Me._risks IsNot Nothing AndAlso Not refreshed.Data Then Return
            Me._risks = New Dictionary(Of String, RiskData)
            Me._codes = New Dictionary(Of String, RiskCode)
            For Each question As XElement In Me._questions.Descendants("question")
                If question.@code IsNot Nothing Then Me._risks(question.@code) = New RiskData
                If question.@list IsNot Nothing Then Me._codes(question.@list) = New RiskCode
            Next
            RaiseEvent TextsRequested(Me, New EventArgs(Of Dictionary(Of String, RiskData))(Me._risks))
            RaiseEvent ComboText(Me, New EventArgs(Of Dictionary(Of String, RiskCode))(Me._codes))
        End Sub

        ''' <summary>
        ''' Adds the row of one question below top and returns the top of the next row.
        ''' </summary>
        Private Function AddQuestion(ByVal question As XElement, ByVal section As String, ByVal top As Integer) As Integer
            If question.@prams = "true" AndAlso If(Me.PramsDisplay, String.Empty).Trim().StartsWith("N", StringComparison.OrdinalIgnoreCase) Then Return top
            If question.@kind = "risk" Then Return Me.AddRisk(question, top)
            Dim name As String = question.@property
            Dim answer As Windows.Forms.Control
            Select Case question.@kind
                Case "yesno"
                    Dim yesNo As New YesNoType
                    AddHandler yesNo.NullableValueChanged, AddressOf Me.OnAnswerChanged
                    Me.YesNoControls(name) = yesNo
                    answer = yesNo
                Case "combo"
                    Dim combo As WICComboBox = Me.NewCombo(question.@list, ValueOf(Me._builtFor, name))
                    AddTo(Me.ComboBoxes, section, combo)
                    answer = combo
                Case "date"
                    Dim picker As New WICDateTimePicker With {.Width = 110}
                    AddHandler picker.NullableValueChanged, AddressOf Me.OnAnswerChanged
                    Me.DateTimePickers(name) = picker
                    answer = picker
                Case "label", "dtap"
                    Dim shown As New Label With {.AutoSize = True}
                    If name IsNot Nothing Then
                        shown.Text = Me.LabelText(name)
                        Me.Labels(name) = shown
                    Else
                        Dim dtap As New EventArgs(Of String)(Nothing)
                        RaiseEvent GetDtapText(Me, dtap)
                        shown.Text = dtap.NewData
                        Me._dtapLabel = shown
                    End If
                    answer = shown
                Case Else
                    Dim box As New TextBox With {.Multiline = question.@kind = "memo", .Width = If(question.@kind = "week", 50, 250)}
                    AddHandler box.TextChanged, AddressOf Me.OnAnswerChanged
                    If box.Multiline Then
                        box.Height = 44
                        AddTo(Me.MultiLineTextBoxes, section, box)
                    Else
                        AddTo(Me.TextBoxes, section, box)
                    End If
                    answer = box
            End Select
            Dim text As String = String.Format(If(question.@text, String.Empty), Me.ParticipantName)
            Dim caption As New Label With {.Text = text, .Location = New Point(3, top + 3),
                                           .Size = TextRenderer.MeasureText(text, Me.Font, New Size(AnswerLeft - 10, 0), TextFormatFlags.WordBreak)}
            caption.Width = AnswerLeft - 10
            answer.Name = If(name, String.Empty)
            answer.Location = New Point(AnswerLeft, top)
            Me.Controls.Add(caption)
            Me.Controls.Add(answer)
            If question.@kind = "week" Then
                Dim picker As New WICDateTimePicker With {.Width = 110, .Location = New Point(AnswerLeft + 60, top)}
                AddHandler picker.NullableValueChanged, AddressOf Me.OnWeekPicked
                Me.SupplementControls(picker) = answer
                Me.ReverseSupplementControls(answer) = picker
                Me.Controls.Add(picker)
            End If
            If name IsNot Nothing AndAlso Not TypeOf answer Is Label Then Me.Bind(answer, If(TypeOf answer Is TextBox, "Text", "NullableValue"), Me._builtFor, name)
            Return top + Math.Max(answer.Height, caption.Height) + 6
        End Function

        ''' <summary>
        ''' Adds a risk box, ticked when the interview holds a row for the risk, with its code combo
        ''' bound to that row's RiskCd. A risk not active for the participant shows only where it
        ''' was recorded.
        ''' </summary>
        Private Function AddRisk(ByVal question As XElement, ByVal top As Integer) As Integer
            Dim code As String = question.@code
            Dim data As RiskData = Me._risks(code)
            Dim row As Object = Me.FindRiskRow(data.Id)
            If Not data.Active AndAlso row Is Nothing Then Return top
            If String.IsNullOrEmpty(data.Text) Then
                Dim text As New EventArgs(Of String)(code)
                RaiseEvent TextRequested(Me, text)
                data.Text = If(text.NewData, code)
            End If
            Dim box As New ToggleCheckBox With {.Name = "Risk" & code, .Text = data.Text, .Tag = data.Id, .ControlName = code, .ActiveControl = data.Active,
                                                .Checked = row IsNot Nothing, .Location = New Point(3, top), .Size = New Size(AnswerLeft - 10, 24)}
            AddTo(Me.RiskCheckBoxes, data.Id, box)
            Select Case question.@group
                Case "MedConditions"
                    AddTo(Me.RiskCheckBoxesMedConditions, data.Id, box)
                Case "Pregnancy"
                    AddTo(Me.RiskCheckBoxesPregnancy, data.Id, box)
                Case "Complications"
                    AddTo(Me.RiskBfNbfComplications, data.Id, box)
            End Select
            Me.Controls.Add(box)
            If question.@list IsNot Nothing Then
                Dim combo As WICComboBox = Me.NewCombo(question.@list, If(row Is Nothing, Nothing, row.RiskCd))
                combo.Name = question.@list
                combo.Tag = box
                combo.Location = New Point(AnswerLeft, top)
                Me.Controls.Add(combo)
                box.ChildControl = combo
                If row IsNot Nothing Then Me.Bind(combo, "NullableValue", row, "RiskCd")
            End If
            AddHandler box.CheckedChanged, AddressOf Me.OnRiskTicked
            Return top + 28
        End Function

        ''' <summary>
        ''' Binds the answer to the property of the item; a property the item lacks stays unbound.
        ''' A combo's answer is written by the panel once ComboValueChanging lets it.
        ''' </summary>
        Private Sub Bind(ByVal answer As Windows.Forms.Control, ByVal propertyName As String, ByVal item As Object, ByVal member As String)
            Dim field As PropertyDescriptor = TypeDescriptor.GetProperties(item).Find(member, False)
            If field Is Nothing Then Return
            Dim binding As New WicBinding(propertyName, item, member, True)
            If field.IsReadOnly OrElse TypeOf answer Is WICComboBox Then binding.DataSourceUpdateMode = DataSourceUpdateMode.Never
            answer.DataBindings.Add(binding)
        End Sub

        ''' <summary>
        ''' A combo of the list's codes showing the stored code. It offers the codes that may be
        ''' picked, or every code of the list when the stored code is no longer among them, and has a
        ''' binding context of its own, so combos of one list do not move together.
        ''' </summary>
        Private Function NewCombo(ByVal list As String, ByVal stored As Object) As WICComboBox
            Dim codes As RiskCode = Me._codes(list)
            Dim offered As Object = If(codes.Codes, codes.AllCodes)
            If stored IsNot Nothing AndAlso codes.Codes IsNot Nothing AndAlso codes.AllCodes IsNot Nothing AndAlso
                Not CType(codes.Codes, IEnumerable).Cast(Of Object)().Any(Function(code) CStr(code.Code).IsEqual(CStr(stored))) Then offered = codes.AllCodes
            Dim combo As New WICComboBox With {.Width = 250, .BindingContext = New BindingContext, .DataSource = offered}
            combo.NullableValue = stored
            AddHandler combo.NullableValueChanged, AddressOf Me.OnComboChanged
            Return combo
        End Function

        ''' <summary>
        ''' The current interview's risk row for the risk, from its property ending in
        ''' "InterviewRiskList"; Nothing when there is none.
        ''' </summary>
        Private Function FindRiskRow(ByVal riskId As Guid) As Object
            For Each field As PropertyDescriptor In TypeDescriptor.GetProperties(Me._builtFor)
                If field.Name.EndsWith("InterviewRiskList") Then
                    For Each row As Object In If(TryCast(field.GetValue(Me._builtFor), IEnumerable), New Object() {})
                        If riskId.Equals(row.PRC_ID) Then Return row
                    Next
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The text of a shown value: the interview's property, else the panel's display value.
        ''' </summary>
        Private Function LabelText(ByVal name As String) As String
            Dim value As Object = If(ValueOf(Me._builtFor, name), ValueOf(Me, name))
            Return If(TypeOf value Is Date, CDate(value).ToShortDateString(), Convert.ToString(value))
        End Function

        Private Shared Function ValueOf(ByVal item As Object, ByVal name As String) As Object
            Dim field As PropertyDescriptor = If(item Is Nothing, Nothing, TypeDescriptor.GetProperties(item).Find(name, False))
            Return If(field Is Nothing, Nothing, field.GetValue(item))
        End Function

        Private Shared Sub AddTo(Of TKey, TControl)(ByVal registry As Dictionary(Of TKey, List(Of TControl)), ByVal key As TKey, ByVal answer As TControl)
            If Not registry.ContainsKey(key) Then registry(key) = New List(Of TControl)
            registry(key).Add(answer)
        End Sub

#End Region

#Region "Answers"

        ''' <summary>
        ''' Writes the changed answer to the interview and reports it.
        ''' </summary>
        Private Sub OnAnswerChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me._quiet Then Return
            For Each binding As Binding In CType(sender, Windows.Forms.Control).DataBindings
                If binding.DataSourceUpdateMode <> DataSourceUpdateMode.Never Then binding.WriteValue()
            Next
            Me.ReportChange()
        End Sub

        ''' <summary>
        ''' A combo that no longer shows the stored code asks ComboValueChanging first: refused, it
        ''' shows the stored code again; let, the code is stored, and for a risk's code combo the
        ''' ticked box's entry in RiskCheckBoxControl takes the combo's text.
        ''' </summary>
        Private Sub OnComboChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me._quiet Then Return
            Dim combo As WICComboBox = CType(sender, WICComboBox)
            Dim binding As Binding = If(combo.DataBindings.Count > 0, combo.DataBindings(0), Nothing)
            Dim stored As Object = If(binding Is Nothing, Nothing, ValueOf(binding.DataSource, binding.BindingMemberInfo.BindingField))
            If CStr(stored).IsEqual(CStr(combo.NullableValue)) Then Return
            Dim changing As New EventArgs(Of Boolean, Object, Object)(False, combo.NullableValue, stored)
            RaiseEvent ComboValueChanging(Me, changing)
            Me._quiet = True
            If changing.First Then combo.NullableValue = stored
            Me._quiet = False
            If changing.First Then Return
            If binding IsNot Nothing Then binding.WriteValue()
            Dim box As ToggleCheckBox = TryCast(combo.Tag, ToggleCheckBox)
            If box IsNot Nothing AndAlso box.Checked Then Me.RiskCheckBoxControl(box.Text) = combo.Text
            Me.ReportChange()
        End Sub

        ''' <summary>
        ''' Raises AddRemoveRisk for a ticked or unticked box; a ticked box's code combo is then bound
        ''' to the risk row, which takes the combo's code list as its RiskList, and the box's entry in
        ''' RiskCheckBoxControl takes the code the row brings back.
        ''' </summary>
        Private Sub OnRiskTicked(ByVal sender As Object, ByVal e As System.EventArgs)
            If Me._quiet Then Return
            Dim box As ToggleCheckBox = CType(sender, ToggleCheckBox)
            Dim risk As New EventArgs(Of Guid, Boolean, Object, ToggleCheckBox)(CType(box.Tag, Guid), box.Checked, Me.FindRiskRow(CType(box.Tag, Guid)), box)
            RaiseEvent AddRemoveRisk(Me, risk)
            Dim combo As WICComboBox = TryCast(box.ChildControl, WICComboBox)
            If combo Is Nothing Then Return
            Me._quiet = True
            combo.DataBindings.Clear()
            If box.Checked AndAlso risk.Third IsNot Nothing Then
                Dim row As Object = risk.Third
                If String.IsNullOrEmpty(row.RiskList) Then row.RiskList = combo.Name
                Me.Bind(combo, "NullableValue", row, "RiskCd")
                If Me.RiskCheckBoxControl.ContainsKey(box.Text) Then Me.RiskCheckBoxControl(box.Text) = combo.Text
            Else
                combo.NullableValue = Nothing
            End If
            Me._quiet = False
        End Sub

        ''' <summary>
        ''' A picked date fills its text box with the participant's age in weeks on that date.
        ''' </summary>
        Private Sub OnWeekPicked(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim picked As Object = CType(sender, WICDateTimePicker).NullableValue
            If Me._quiet OrElse picked Is Nothing OrElse Me.BirthDate Is Nothing Then Return
            Me.SupplementControls(CType(sender, Windows.Forms.Control)).Text = (CInt((CDate(picked) - CDate(Me.BirthDate)).TotalDays) \ 7).ToString()
        End Sub

        ''' <summary>
        ''' Raises DatasourceListChanged and DisableRiskControls, unless the screen is validating.
        ''' </summary>
        Private Sub ReportChange()
            If Me.ListChanged OrElse Me._reporting Then Return
            Me._reporting = True
            Try
                RaiseEvent DatasourceListChanged(Me, System.EventArgs.Empty)
                RaiseEvent DisableRiskControls(Me, System.EventArgs.Empty)
            Finally
                Me._reporting = False
            End Try
        End Sub

#End Region

    End Class

End Namespace
