Imports Microsoft.Practices.CompositeUI
Imports TALMEBEX.ClinicServicesDataModule
Imports TALMEBEX.ClinicServicesDataModule.Interface.BusinessEntities
Imports TALMEBEX.CSViewModule
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.Infrastructure.Interface.Constants

''' <summary>
''' The presenter base and the base form: the interview a new record of an infant gets, the order
''' in which the shell's Save and Close run the presenter's steps, adding a record through the
''' navigator and the participant header while a screen is built.
''' </summary>
Public Class ClinicServicePresenterTests

    ''' <summary>
    ''' A presenter that records its steps.
    ''' </summary>
    Public Class StepPresenter
        Inherits ClinicServicePresenter(Of BaseClass_ParticipantHeader_HIE_Navigator_Form)

        ''' <summary>
        ''' Names of the overridden steps in the order the base class calls them; the tests compare
        ''' the whole list, so an extra, missing or reordered call fails them.
        ''' </summary>
        Public ReadOnly Steps As New List(Of String)
        ''' <summary>
        ''' What Save reports back to the base class; each test sets it before firing the Save
        ''' topic.
        ''' </summary>
        Public SaveResult As Boolean

        Protected Overrides Function Save() As Boolean
            Me.Steps.Add("Save")
            Return Me.SaveResult
        End Function

        ''' <summary>
        ''' Records the flag it was given, so the test can see that EndSave receives Save's own
        ''' result.
        ''' </summary>
        Protected Overrides Sub EndSave(ByVal isDone As Boolean)
            Me.Steps.Add("EndSave " & isDone)
        End Sub

        Protected Overrides Sub ProcessPreClose()
            Me.Steps.Add("ProcessPreClose")
        End Sub

        Protected Overrides Sub PrepareToClose()
            Me.Steps.Add("PrepareToClose")
        End Sub

        ''' <summary>
        ''' Calls the base after recording, so the base close still runs; the close test relies on
        ''' it to dispose the view.
        ''' </summary>
        Public Overrides Sub OnCloseView()
            Me.Steps.Add("OnCloseView")
            MyBase.OnCloseView()
        End Sub
    End Class

    ''' <summary>
    ''' A screen that counts the header's position changes and adds through the navigator.
    ''' </summary>
    Public Class RecordForm
        Inherits BaseClass_ParticipantHeader_HIE_Navigator_Form

        ''' <summary>
        ''' Counts PositionChanged raises of the participant binding source; the header test expects
        ''' exactly one for a single participant.
        ''' </summary>
        Public PositionChanges As Integer

        ''' <summary>
        ''' Runs the participant source through ISupportInitialize's BeginInit and EndInit before
        ''' giving it its data, so a position change raised during initialization would show up in
        ''' the count.
        ''' </summary>
        Public Sub Build(ByVal participants As ClientList(Of cParticipant))
            CType(Me.bsParticipant, ISupportInitialize).BeginInit()
            CType(Me.bsParticipant, ISupportInitialize).EndInit()
            Me.bsParticipant.DataSource = participants
        End Sub

        ''' <summary>
        ''' Points the navigator at the given records and runs its add entry, the same path a click
        ''' on Add takes in the base form.
        ''' </summary>
        Public Sub Add(ByVal records As BindingSource)
            Me.baseNavigatorUserControl.BindingSource = records
            Me.OnAddNewItemClick()
        End Sub

        Private Sub bsParticipant_PositionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles bsParticipant.PositionChanged
            Me.PositionChanges += 1
        End Sub
    End Class

    ''' <summary>
    ''' Each row gives the infant's age in months, its latest interview's category and breastfeeding
    ''' action, and the expected type: at 10 months, category B with EXCL gives 0, category N or
    ''' action TERM gives 1, and at 11 months the age alone gives 2.
    ''' </summary>
    <Theory>
    <InlineData(10, "B", "EXCL", 0)>
    <InlineData(10, "N", Nothing, 1)>
    <InlineData(10, "B", "TERM", 1)>
    <InlineData(11, "B", "EXCL", 2)>
    Public Sub NewInterviewOfAnInfantFollowsItsAgeAndLatestInterview(ByVal months As Integer, ByVal categoryType As String, ByVal bfActionCd As String, ByVal expected As Byte)
        ' A fixed reference day keeps the age in whole months exact: birth lies that many months
        ' before it and the latest interview 20 days before it.
        Dim theDate As Date = #6/15/2025#
        Dim infant As New cParticipant With {.ID = Guid.NewGuid(), .BirthDtDate = theDate.AddMonths(-months)}
        infant.cInterviewInfantList.Add(New cInterviewInfant(False, infant.ID) With {
            .RecordedDt = New DateTimeOffset(theDate.AddDays(-20)), .CategoryType = categoryType, .BFActionCd = bfActionCd})
        Assert.Equal(expected, New StepPresenter().DetermineInterviewType11MonthOld(theDate, infant))
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub SaveEndsWithItsResultSoARefusedSaveIsNotEndedAsDone(ByVal saved As Boolean)
        ' Created through the WorkItem's items so that the builder wires the presenter's
        ' subscriptions to the Save and Close topics.
        Dim presenter As StepPresenter = New WorkItem().Items.AddNew(Of StepPresenter)()
        presenter.SaveResult = saved
        ' Firing the Save topic must run exactly Save and then EndSave with Save's result, so a
        ' refused save is ended with False and never reported as done.
        presenter.WorkItem.EventTopics(EventTopicNames.Save).Fire(Nothing, EventArgs.Empty)
        Assert.Equal({"Save", "EndSave " & saved}, presenter.Steps)
    End Sub

    <Fact>
    Public Sub CloseTakesTheLastEditsPreparesThenClosesTheViewAndEndsTheSubscriptions()
        Using view As New BaseClass_ParticipantHeader_HIE_Navigator_Form()
            Dim presenter As StepPresenter = New WorkItem().Items.AddNew(Of StepPresenter)()
            presenter.View = view
            ' Close runs ProcessPreClose, PrepareToClose and OnCloseView in that order; the Save
            ' fired afterwards adds no step, which shows the subscriptions ended with the close.
            presenter.WorkItem.EventTopics(EventTopicNames.Close).Fire(Nothing, EventArgs.Empty)
            presenter.WorkItem.EventTopics(EventTopicNames.Save).Fire(Nothing, EventArgs.Empty)
            Assert.Equal({"ProcessPreClose", "PrepareToClose", "OnCloseView"}, presenter.Steps)
            ' The base OnCloseView disposes the view it was given.
            Assert.True(view.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub AddingThroughTheNavigatorKeepsOneEntryAndMovesToIt()
        Using form As New RecordForm()
            ' The records list starts empty, so the first add is taken by the handler's own Add
            ' below.
            Dim records As New BindingSource With {.DataSource = New ClientList(Of InterviewEvaluation)}
            ' As the interview screen does, the handler adds the record itself when the list is empty.
            AddHandler records.AddingNew, Sub(sender As Object, e As AddingNewEventArgs)
                                              e.NewObject = New cInterviewPregnant(True, Guid.Empty)
                                              If records.Count = 0 Then records.Add(e.NewObject)
                                          End Sub
            ' On the first add the handler puts the record in itself because the list is empty; on
            ' the second the binding source adds it, and a count of 2 shows the first record was
            ' not added twice.
            form.Add(records)
            form.Add(records)
            Assert.Equal(2, records.Count)
            ' Each add gets its own new object, and position 1 is the second entry, so the
            ' navigator moved to the record just added.
            Assert.NotSame(records(0), records(1))
            Assert.Equal(1, records.Position)
        End Using
    End Sub

    <Fact>
    Public Sub TheHeaderMovesOnlyWhenTheParticipantChanges()
        Using form As New RecordForm()
            Dim participants As New ClientList(Of cParticipant) From {New cParticipant With {.FirstName = "Ann"}}
            ' Across BeginInit, EndInit and the data source assignment the header sees exactly one
            ' position change, after which CurrentParticipant reads the single participant.
            form.Build(participants)
            Assert.Equal(1, form.PositionChanges)
            Assert.Equal("Ann", form.CurrentParticipant.FirstName)
        End Using
    End Sub

End Class
