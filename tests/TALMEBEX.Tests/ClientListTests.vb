Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

''' <summary>
''' The list and code rules that the screens' lookups rest on.
''' </summary>
Public Class ClientListTests

    ''' <summary>
    ''' A plain row whose Code values differ only in case and blanks, so the lookups below can show
    ''' that codes are compared loosely while IDs pick between rows.
    ''' </summary>
    Public Class Row
        Public Property ID As Integer
        Public Property Code As String
        Public Property Name As String
    End Class

    ''' <summary>
    ''' Builds a fresh three-row list for each test, so that sorting or replacing in one test never
    ''' reaches another; rows 2 and 3 share a code once case and blanks are ignored.
    ''' </summary>
    Private Shared Function Rows() As ClientList(Of Row)
        Return New ClientList(Of Row)({New Row With {.ID = 1, .Code = "P   ", .Name = "b"},
                                       New Row With {.ID = 2, .Code = "B", .Name = "c"},
                                       New Row With {.ID = 3, .Code = "b ", .Name = "a"}})
    End Function

    <Fact>
    Public Sub FindFirstInTheListMatchesEveryCriterionAndCodesLoosely()
        ' The key "code" differs in case from the property Code and still resolves to it, and "b"
        ' matches rows 2 and 3 alike, so only the ID criterion singles out row 3: every criterion
        ' must hold.
        Dim criteria As New Hashtable From {{"code", "b"}, {"ID", 3}}
        Assert.Equal(3, Rows().FindFirstInTheList(criteria).ID)
        ' With a single criterion the first match in list order wins, so row 2 is returned
        ' although row 3's code matches as well.
        Assert.Equal(2, Rows().FindFirstInTheList(New Hashtable From {{"Code", "B"}}).ID)
        ' Row 1's code is "P", so no row meets both criteria and the result is Nothing rather than
        ' a partial match.
        Assert.Null(Rows().FindFirstInTheList(New Hashtable From {{"Code", "B"}, {"ID", 1}}))
        ' A key that names no property matches no row, and the lookup returns Nothing instead of
        ' throwing.
        Assert.Null(Rows().FindFirstInTheList(New Hashtable From {{"Missing", 1}}))
    End Sub

    <Fact>
    Public Sub SortListOrdersByThePropertyInBothDirections()
        Dim list As ClientList(Of Row) = Rows()
        list.SortList("Name", ListSortDirection.Ascending)
        ' Names b, c, a sort ascending to a, b, c, which is IDs 3, 1, 2; descending gives the
        ' reverse, 2, 1, 3.
        Assert.Equal({3, 1, 2}, list.Select(Function(r) r.ID))
        list.SortList("Name", ListSortDirection.Descending)
        Assert.Equal({2, 1, 3}, list.Select(Function(r) r.ID))
    End Sub

    <Fact>
    Public Sub ReplaceTargetTakesTheOldPlaceOrAddsWhenTheOldIsMissing()
        Dim list As ClientList(Of Row) = Rows()
        Dim replacement As New Row With {.ID = 9}
        ' The replacement takes the old row's index, 1, rather than going to the end of the list.
        list.ReplaceTarget(list(1), replacement)
        Assert.Equal({1, 9, 3}, list.Select(Function(r) r.ID))
        ' With Nothing as the old row there is no place to take over, so the new row is appended.
        list.ReplaceTarget(Nothing, New Row With {.ID = 10})
        Assert.Equal({1, 9, 3, 10}, list.Select(Function(r) r.ID))
    End Sub

    <Fact>
    Public Sub IsEqualIgnoresBlanksAndCaseAndTakesNothingAsEmpty()
        ' The trailing blank and the case are both ignored, but a value that is only a prefix of
        ' the other is not equal.
        Assert.True("NBF ".IsEqual("nbf"))
        Assert.False("N".IsEqual("NBF"))
        ' Nothing is compared as an empty string: unequal to "N" but equal to String.Empty.
        Assert.False(CStr(Nothing).IsEqual("N"))
        Assert.True(CStr(Nothing).IsEqual(String.Empty))
        ' AssignCode drops the leading blank and upper-cases the rest.
        Assert.Equal("RARE", " rare".AssignCode())
    End Sub

End Class
