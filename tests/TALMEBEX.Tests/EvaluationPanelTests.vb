Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface

''' <summary>
''' The question panel's rules that the interview screen rests on: a section of a question file
''' bound to an interview, the registries and groups it fills, risk boxes and refused combo changes.
''' </summary>
Public Class EvaluationPanelTests
    Implements IDisposable

    ''' <summary>
    ''' A risk row the panel fills by property name: PRC_ID ties it to a risk box, RiskCd holds the
    ''' chosen code and RiskList receives the question's list name.
    ''' </summary>
    Public Class Risk
        Public Property PRC_ID As Guid
        Public Property RiskCd As String
        Public Property RiskList As String
    End Class

    ''' <summary>
    ''' The bound interview record: each question's property attribute names one of these
    ''' properties, and the risk list holds the rows behind the ticked boxes.
    ''' </summary>
    Public Class Answers
        Public Property MedicalConditionIn As Boolean?
        Public Property BabyNr As Integer?
        Public Property FeelingCd As String
        Public Property WeekNr As Integer?
        Public ReadOnly Property cTestInterviewRiskList As New List(Of Risk)
    End Class

    ''' <summary>
    ''' A code and its description, the shape the combo handler hands back for every list.
    ''' </summary>
    Public Class Code
        Public Property Code As String
        Public Property Description As String
    End Class

    Private ReadOnly _form As New Form
    Private ReadOnly _panel As New EvaluationPanel(Nothing)
    Private ReadOnly _answers As New Answers With {.MedicalConditionIn = True, .BabyNr = 2, .FeelingCd = "A"}
    ''' <summary>
    ''' Risk codes mapped to the IDs the text handler hands back, so tests can find a box by its
    ''' code through RiskCheckBoxes.
    ''' </summary>
    Private ReadOnly _ids As New Dictionary(Of String, Guid) From {{"341", Guid.NewGuid()}, {"335", Guid.NewGuid()}}
    ''' <summary>
    ''' Holds the question XML for the panel to read; Dispose deletes it.
    ''' </summary>
    Private ReadOnly _file As String = IO.Path.GetTempFileName()
    ''' <summary>
    ''' Counts DatasourceListChanged raises, that is the edits the panel reports.
    ''' </summary>
    Private _reported As Integer

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own form, panel, answers
    ''' and question file.
    ''' </summary>
    Public Sub New()
        ' Current Summary holds only a label; Health/Medical holds a yes/no, two risks that share
        ' one list but sit in different groups, a text and a combo; Life Style holds a week
        ' question.
        Dim questions = <interview>
                            <section name="Current Summary"><question kind="label" property="SmokePerDay" text="Packs a day"/></section>
                            <section name="Health/Medical">
                                <question kind="yesno" property="MedicalConditionIn" text="Medical condition?"/>
                                <question kind="risk" code="341" list="Risk341" group="MedConditions"/>
                                <question kind="risk" code="335" list="Risk341" group="Complications"/>
                                <question kind="text" property="BabyNr" text="Babies"/>
                                <question kind="combo" property="FeelingCd" list="Feeling" text="Feeling"/>
                            </section>
                            <section name="Life Style"><question kind="week" property="WeekNr" text="Weeks"/></section>
                        </interview>
        questions.Save(Me._file)
        ' Only risk 341 has a row, with code B, so after binding its box is ticked and 335's is
        ' not.
        Me._answers.cTestInterviewRiskList.Add(New Risk With {.PRC_ID = Me._ids("341"), .RiskCd = "B"})
        ' Answers each requested risk code with the display text "code - risk", its ID and an
        ' active flag; the boxes' Text and the keys of RiskCheckBoxControl come from this text.
        AddHandler Me._panel.TextsRequested, Sub(sender, e)
                                                 For Each key As String In e.Data.Keys
                                                     e.Data(key).Text = key & " - risk"
                                                     e.Data(key).Id = Me._ids(key)
                                                     e.Data(key).Active = True
                                                 Next
                                             End Sub
        ' Every combo asked for, including the code combos under the risk boxes, gets the same two
        ' codes.
        AddHandler Me._panel.ComboText, Sub(sender, e)
                                            For Each key As String In e.Data.Keys
                                                e.Data(key).Codes = New List(Of Code) From {New Code With {.Code = "A", .Description = "Alpha"}, New Code With {.Code = "B", .Description = "Beta"}}
                                            Next
                                        End Sub
        AddHandler Me._panel.DatasourceListChanged, Sub(sender, e) Me._reported += 1
        Me._form.Controls.Add(Me._panel)
        ' Shown so the controls get handles and their data bindings push values both ways.
        Me._form.Show()
        Me._panel.DataSource = New BindingSource With {.DataSource = New List(Of Answers) From {Me._answers}}
        Me._panel.QuestionSource = Me._file
        ' Setting the section last builds Health/Medical against answers and a question file that
        ' are already in place.
        Me._panel.SectionName = "Health/Medical"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me._form.Dispose()
        IO.File.Delete(Me._file)
    End Sub

    Private Function Box(ByVal code As String) As ToggleCheckBox
        ' RiskCheckBoxes maps a risk ID to its boxes; each test here uses the first.
        Return Me._panel.RiskCheckBoxes(Me._ids(code))(0)
    End Function

    <Fact>
    Public Sub ASectionBindsEachAnswerToTheInterviewAndFillsTheRegistries()
        ' TextBoxes and ComboBoxes are keyed by section, YesNoControls by property name.
        Dim babies As TextBox = Me._panel.TextBoxes("Health/Medical").Single()
        Assert.Equal("BabyNr", babies.Name)
        Assert.Equal("2", babies.Text)
        Assert.Equal(True, Me._panel.YesNoControls("MedicalConditionIn").NullableValue)
        Assert.Equal("A", Me._panel.ComboBoxes("Health/Medical").Single().NullableValue)
        Assert.True(Me.Box("341").Checked)
        Assert.False(Me.Box("335").Checked)
        Assert.Equal("B", CType(Me.Box("341").ChildControl, WICComboBox).NullableValue)
        ' Each risk lands in the registry named by its group attribute, even though both share one
        ' list.
        Assert.Equal({Me._ids("341")}, Me._panel.RiskCheckBoxesMedConditions.Keys)
        Assert.Equal({Me._ids("335")}, Me._panel.RiskBfNbfComplications.Keys)
        Assert.True(Me._panel.CheckRiskInMedicalCondition(Me._ids("341")))

        ' Both edits write through to the answers, and each raises DatasourceListChanged once,
        ' giving 2.
        babies.Text = "3"
        Me._panel.YesNoControls("MedicalConditionIn").NullableValue = Nothing
        Assert.Equal(3, Me._answers.BabyNr)
        Assert.Null(Me._answers.MedicalConditionIn)
        Assert.Equal(2, Me._reported)
        ' Once ListChanged is already True the panel still writes the value but reports no further
        ' change.
        Me._panel.ListChanged = True
        babies.Text = String.Empty
        Assert.Null(Me._answers.BabyNr)
        Assert.Equal(2, Me._reported)

        ' Setting the registry to Nothing does not drop the built controls: reading it again
        ' returns the same text box.
        Me._panel.TextBoxes = Nothing
        Assert.Same(babies, Me._panel.TextBoxes("Health/Medical").Single())
    End Sub

    <Fact>
    Public Sub TickingARiskRaisesAddRemoveRiskAndBindsItsCodeToTheRow()
        ' First is the risk ID, Second whether it is ticked, Third the risk row and Fourth the box
        ' itself.
        Dim raised As New List(Of EventArgs(Of Guid, Boolean, Object, ToggleCheckBox))
        AddHandler Me._panel.AddRemoveRisk, Sub(sender, e)
                                                raised.Add(e)
                                                If e.Second Then
                                                    ' As the screen's handlers do: a restored row, and the box's code text as it is now.
                                                    e.Third = New Risk With {.PRC_ID = e.First, .RiskCd = "B"}
                                                    Me._answers.cTestInterviewRiskList.Add(CType(e.Third, Risk))
                                                    ' RiskCheckBoxControl is keyed by the box's text and
                                                    ' holds the text of its code combo.
                                                    Me._panel.RiskCheckBoxControl(e.Fourth.Text) = e.Fourth.ChildControl.Text
                                                End If
                                            End Sub
        Dim multifetal As ToggleCheckBox = Me.Box("335")
        ' Ticking raises AddRemoveRisk once and enables the box's code combo.
        multifetal.Selected = True
        Assert.Equal(Me._ids("335"), raised.Single().First)
        Assert.True(raised.Single().Second)
        Assert.Same(multifetal, raised.Single().Fourth)
        Dim code As WICComboBox = CType(multifetal.ChildControl, WICComboBox)
        Assert.True(code.Enabled)
        Assert.Equal("Beta", Me._panel.RiskCheckBoxControl("335 - risk"))
        ' Choosing A writes the code into the row the handler supplied, fills RiskList from the
        ' question's list and updates the stored text to Alpha.
        code.NullableValue = "A"
        Dim row As Risk = Me._answers.cTestInterviewRiskList.Last()
        Assert.Equal("A", row.RiskCd)
        Assert.Equal("Risk341", row.RiskList)
        Assert.Equal("Alpha", Me._panel.RiskCheckBoxControl("335 - risk"))

        ' With these arguments the medical-condition box is unticked and disabled, and
        ' AddRemoveRisk reports the removal with the row that already existed as Third.
        Me._panel.DisableMedicalConditionControls(False, True)
        Assert.False(Me.Box("341").Checked)
        Assert.False(Me.Box("341").Enabled)
        Assert.False(raised.Last().Second)
        Assert.Same(Me._answers.cTestInterviewRiskList(0), raised.Last().Third)
    End Sub

    <Fact>
    Public Sub ARefusedComboChangeKeepsTheStoredCode()
        Dim refuse As Boolean = True
        Dim asked As EventArgs(Of Boolean, Object, Object) = Nothing
        ' First is set to refuse the change; Second carries the new code and Third the stored one.
        AddHandler Me._panel.ComboValueChanging, Sub(sender, e)
                                                     asked = e
                                                     e.First = refuse
                                                 End Sub
        Dim feeling As WICComboBox = Me._panel.ComboBoxes("Health/Medical").Single()
        ' A refused change sets the combo back to A, keeps A in the answers and reports nothing.
        feeling.NullableValue = "B"
        Assert.Equal("A", feeling.NullableValue)
        Assert.Equal("A", Me._answers.FeelingCd)
        Assert.Equal(0, Me._reported)

        refuse = False
        feeling.NullableValue = "B"
        Assert.Equal("B", asked.Second)
        Assert.Equal("A", asked.Third)
        Assert.Equal("B", Me._answers.FeelingCd)
        Assert.Equal(1, Me._reported)
    End Sub

    <Fact>
    Public Sub CurrentSummaryShowsEverySectionButTheIgnoredOnes()
        ' The label question shows the panel's SmokePerDay text.
        Me._panel.SmokePerDay = "Half a pack"
        ' Current Summary builds the controls of every other section too, so with Life Style
        ' ignored only Health/Medical has text boxes.
        Me._panel.SectionsToIgnore.Add("Life Style")
        Me._panel.SectionName = "Current Summary"
        Assert.Equal("Half a pack", Me._panel.Labels("SmokePerDay").Text)
        Assert.Equal({"Health/Medical"}, Me._panel.TextBoxes.Keys)

        Me._panel.SectionsToIgnore.Clear()
        ' With a birth date the week question gets a date picker; a day 21 days after birth gives
        ' week 3, shown in the box and stored in WeekNr.
        Me._panel.BirthDate = #1/1/2024#
        Me._panel.SectionName = "Current Summary"
        Dim weeks As TextBox = Me._panel.TextBoxes("Life Style").Single()
        CType(Me._panel.ReverseSupplementControls(weeks), WICDateTimePicker).NullableValue = #1/22/2024#
        Assert.Equal("3", weeks.Text)
        Assert.Equal(3, Me._answers.WeekNr)
    End Sub

End Class
