Imports Microsoft.Practices.EnterpriseLibrary.Validation
Imports TALMEBEX.Infrastructure.Control
Imports TALMEBEX.Infrastructure.Interface
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities
Imports TALMEBEX.SecurityController.Interface.Services

''' <summary>The lookups and helpers that screens get from their base presenters.</summary>
Public Class PresenterServicesTests

    ''' <summary>
    ''' These IDs match entries in Data.xml: a food category and two agencies used by the access
    ''' checks.
    ''' </summary>
    Private Shared ReadOnly Dairy As New Guid("fc000000-0000-4000-8000-000000000001")
    Private Shared ReadOnly Agency1 As New Guid("1a000000-0000-4000-8000-000000000001")
    Private Shared ReadOnly Agency2 As New Guid("1a000000-0000-4000-8000-000000000002")

    <Fact>
    Public Sub CodeListsPassActiveOnlyAndWithBlankInTheServicesOrder()
        Using shell As New TestShell()
            Dim p = TestScreen.Open(shell).Presenter
            ' The first flag keeps active codes only and the second adds a blank entry.
            ' Active-only without a blank gives 2, and all codes with a blank give 4.
            Assert.Equal(2, p.YesNo(True, False).Count)
            Assert.Equal(4, p.YesNo(False, True).Count)
            ' The description is found by code type and code value together.
            Assert.Equal("Version 5010", p.GetCodeDescription(p.X993VersionCodeType, "5010"))
            ' VendorStatusList takes a single flag, which changes the count from 3 to 2 on this
            ' data.
            Assert.Equal(3, p.VendorStatusList(True).Count)
            Assert.Equal(2, p.VendorStatusList(False).Count)
        End Using
    End Sub

    <Fact>
    Public Sub FoodLookupsSortCacheAndFormatAsDocumented()
        Using shell As New TestShell()
            Dim p = TestScreen.Open(shell).Presenter
            ' Containers come back ordered by code.
            Assert.Equal({"BOX", "GAL"}, p.GetFoodContainers(False, False).Select(Function(c) c.FIDc))
            ' With the blank requested, a nameless entry leads the list. The list is cached, so a
            ' later call with other flags still returns the same object.
            Dim categories = p.FoodCategories(True, True)
            Assert.Equal({Nothing, "Dairy"}, categories.Select(Function(c) c.Name))
            Assert.Same(categories, p.FoodCategories(False, False))
            ' The no-blank list is cached as well, so two calls give one instance.
            Assert.Same(p.AllFoodCategoriesNoBlank(), p.AllFoodCategoriesNoBlank())
            ' Subcategories of a category start with a blank even with both flags False, and keep
            ' the order Milk, Cheese rather than alphabetical.
            Assert.Equal({Nothing, "Milk", "Cheese"}, p.FoodSubcategories(Dairy, False, False).Select(Function(s) s.Name))
            ' Guid.Empty with both flags True still yields three entries.
            Assert.Equal(3, p.FoodSubcategories(Guid.Empty, True, True).Count)
            ' Each UPC entry joins the code and the description with one space. An empty category
            ' ID gives an empty list, not a blank entry.
            Assert.Equal({"011110 Whole milk", "011120 Skim milk"}, p.UPCListWithBlank(Dairy, False, False).Select(Function(d) d.UPCWithDescription))
            Assert.Empty(p.UPCListWithBlank(Guid.Empty, False, False))
            ' The number is padded to two digits, and the description is appended only when one
            ' exists. Category 7 has none, so it prints "07".
            Assert.Equal({"01 Dairy", "07"}, {p.FormattedFoodCategoryDescription(1), p.FormattedFoodCategoryDescription(7)})
            ' The first argument is padded to three digits: (1, 2) gives "001 Hot Cereal" and (5,
            ' 1) has no description, giving "005".
            Assert.Equal({"001 Hot Cereal", "005"}, {p.FormattedFoodSubcategoryDescription(1, 2), p.FormattedFoodSubcategoryDescription(5, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub VendorLookupsSortByNameAndTheDefaultAreaCodeIsTrimmedAndKept()
        Using shell As New TestShell()
            Dim p = TestScreen.Open(shell).Presenter
            ' Wholesalers are sorted by name.
            Assert.Equal({"Acme Distributors", "Northern Supply"}, p.Wholesalers(False, False).Select(Function(w) w.Name))
            ' As with the code lists, True keeps active chains only, while False with a blank
            ' gives all chains after a nameless entry.
            Assert.Equal({"Valley Foods"}, p.VendorChains(True, False).Select(Function(c) c.Name))
            Assert.Equal({Nothing, "Bright Mart", "Valley Foods"}, p.VendorChains(False, True).Select(Function(c) c.Name))
            ' An unknown violation ID gives Nothing rather than an exception.
            Assert.NotNull(p.GetVendorViolation(New Guid("d0000000-0000-4000-8000-000000000002")))
            Assert.Null(p.GetVendorViolation(Guid.NewGuid()))
            ' The address type passed in is the one found on the returned chain address.
            Assert.Equal("M", p.GetChainAddress(New Guid("ca000000-0000-4000-8000-000000000001"), "M").AddressTypeCd)

            ' AddNew builds the presenter inside the root WorkItem, so its dependencies are
            ' injected as for a real screen.
            Dim area = shell.Root.Items.AddNew(Of TestAreaPresenter)()
            ' The default area code is read once and kept: changing the parameter afterwards still
            ' returns "612".
            Assert.Equal("612", area.AreaCode())
            TestShell.SetParameter(shell.Server, "System.DefaultAreaCode", "218")
            Assert.Equal("612", area.AreaCode())
        End Using
    End Sub

    <Fact>
    Public Sub OnlyMessagesWithoutABoxTypeOrWithType16Block()
        Using shell As New TestShell()
            Dim p = TestScreen.Open(shell).Presenter
            Dim results As New ValidationResults()
            Dim valid = True
            Dim high As New TestRecord With {.Name = "A", .Sales = 200000D}
            Dim unnamed As New TestRecord()
            ' All three calls add to the same results object. They return True, True and False,
            ' and the window then lists all three messages in call order. ShowResults answers
            ' False because the results hold blocking messages.
            Assert.True(p.Validate(results, high, high, valid))
            Assert.True(p.Validate(results, unnamed, high, valid))
            Assert.False(p.Validate(results, unnamed, unnamed, valid))
            Assert.False(p.ShowResults(results))
            Assert.Equal({"Sales of 200000 look high.", "Name is required.", "Name is required."}, shell.Window.Messages.Items.Cast(Of String)())

            Dim warnings As New ValidationResults()
            ' Box type 5 is neither absent nor 16, so this message does not block and ShowResults
            ' returns True.
            warnings.AddResult(New WICValidationResult("9101", 5))
            Assert.True(p.ShowResults(warnings))
            ' An unknown error number gives an empty message rather than an exception.
            Assert.Equal("", p.GetErrorMessage(9999))
        End Using
    End Sub

    <Fact>
    Public Sub SecurityUserStatusAndDeleteHelpersAnswerForTheClinicAndTheUser()
        Using shell As New TestShell()
            Dim p = TestScreen.Open(shell).Presenter
            ' Access comes from the clinic's security data. Risks is refused. Collections is
            ' refused for Agency2 but allowed through GetAccessACH for Agency1.
            Assert.False(p.GetAccess("Risks").CanAccess)
            Assert.False(p.GetAccess("Collections", Agency2).CanAccess)
            Assert.True(p.GetAccessACH("Collections", Agency1).CanAccess)
            Assert.Equal(Level.LocalAgency, p.GetUpdatePermissionLevel("Collections"))
            Assert.Equal(Level.LocalAgency, p.GetExecutePermissionLevel("MN Document Scan"))
            ' The user's display name comes from the data.
            Assert.Equal("Pat Morgan", p.CurrentUserName())

            ' The text goes to the window's status label. WaitCursor turns the application-wide
            ' wait cursor on, and Default turns it off.
            p.DisplayStatusMessage("Loading ...", Cursors.WaitCursor)
            Assert.Equal("Loading ...", shell.Window.StatusLabel.Text)
            Assert.True(Application.UseWaitCursor)
            p.DisplayStatusMessage("Ready", Cursors.Default)
            Assert.False(Application.UseWaitCursor)

            ' UserAnswers replies to message boxes in the given order and records each prompt. The
            ' first delete prompt gets Yes and the second No, and the item name is placed into the
            ' question.
            Using answers As New UserAnswers("Yes", "No")
                Assert.True(p.GetDeleteConfirmation("contact"))
                Assert.False(p.GetDeleteConfirmation("contact"))
                Assert.Equal("Delete Confirmation: Do you want to delete this contact? [Yes/No]", answers.Seen(0))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ListHelpersFindTheCurrentItemTheChildAndTheParentToValidate()
        Using shell As New TestShell()
            Dim screen = TestScreen.Open(shell)
            Dim p = screen.Presenter
            Dim categories = p.AllFoodCategoriesNoBlank()
            Dim source As New BindingSource With {.DataSource = categories}
            ' MakeCurrent moves the binding source to the item with that ID. An unknown ID leaves
            ' the position unchanged at 1.
            p.MakeCurrent(source, categories(1).ID)
            p.MakeCurrent(source, Guid.NewGuid())
            Assert.Equal(1, source.Position)

            Dim records As New List(Of TestRecord) From {New TestRecord With {.Name = "A"}, New TestRecord With {.Name = "B"}}
            Dim grid As New WICDataGridView With {.DataSource = records}
            screen.Controls.Add(grid)
            Dim other As New TestRecord()
            ' With one type argument the record is returned only if the grid holds it; otherwise
            ' the result is Nothing.
            Assert.Same(records(0), p.GetChildToValidate(Of TestRecord)(records(0), grid))
            Assert.Null(p.GetChildToValidate(Of TestRecord)(other, grid))
            ' With two type arguments the row being edited is returned, unless the grid reports
            ' that row valid.
            grid.RowEditing = 1
            Assert.Same(records(1), p.GetChildToValidate(Of TestRecord, TestRecord)(other, grid))
            grid.RowValid = True
            Assert.Null(p.GetChildToValidate(Of TestRecord, TestRecord)(other, grid))

            ' The type argument decides which object comes back: TestRecord gives the first
            ' argument, cWICBusinessObject gives the second.
            Assert.Same(other, p.GetParentToValidate(Of TestRecord)(other, records(0)))
            Assert.Same(records(0), p.GetParentToValidate(Of cWICBusinessObject)(other, records(0)))

            Dim active As New StatusItem With {.Status = "A"}
            Dim combo As New ComboBox With {.DataSource = New ClientList(Of StatusItem) From {New StatusItem(), active}}
            screen.Controls.Add(combo)
            ' The combo is rebound to a new list holding the same active item, and its selection
            ' survives the rebinding.
            combo.SelectedItem = active
            p.OnShowGridCboColumn(combo, New ClientList(Of StatusItem) From {New StatusItem(), active})
            Assert.Same(active, combo.SelectedItem)
            ' A combo box with nothing selected is rebound too.
            Dim unselected As New ComboBox()
            screen.Controls.Add(unselected)
            Dim statuses As New ClientList(Of StatusItem) From {active}
            p.OnShowGridCboColumn(unselected, statuses)
            ' The list passed in becomes the combo's DataSource itself.
            Assert.Same(statuses, unselected.DataSource)
        End Using
    End Sub

End Class
