Imports AccWin.AccReports
Imports AccWin.AccTools
Imports AccWin.AccTools.DefinitionTools
Imports Xunit

<Collection("UI")>
Public Class LayoutStoreTests

    Public Sub New()
        FreshDatabase()
        AddInvoice(1, 3)
    End Sub

    ''' <summary>
    ''' Returns the live layout object, so a change made here shows up in what the form draws and
    ''' saves.
    ''' </summary>
    Private Shared Function Layout(f As FactorPrintM) As FactorDefinitionType
        Return CType(Member(f, "ActiveFactor"), FactorDefinitionType)
    End Function

    Private Shared Sub Open(Show As Func(Of FactorPrintM, DialogResult), Test As Action(Of FactorPrintM))
        Using f As New FactorPrintM
            ShowAndRun(f, Show, Test)
        End Using
    End Sub

    ''' <summary>Stores the default layout as Type 20 and, with TitleLoc.X 40, as Type Other.</summary>
    Private Shared Sub StoreLayouts(Other As Integer)
        ' The default text comes from a form that is never shown. The second row differs only in
        ' the title box, where X 83 is replaced by 40.
        Dim def As String
        Using f As New FactorPrintM
            def = CType(Member(f, "DefaultDef"), String())(0)
        End Using
        Exec("Insert into SmallLists (ID, Type, Title, Description) values (1, 20, 'one', @A), (2, @T, 'two', @B)", "@A", def, "@T", Other, "@B", def.Replace(",83;0;103;8,", ",40;0;103;8,"))
    End Sub

    <Fact>
    Public Sub SavedLayoutOpensAgain()
        Open(Function(x) x.ShowDialog(Nothing, True), Sub(x)
                                                       ' The layout is saved twice, with X 40 and then X
                                                       ' 50.
                                                       For Each pos In {40, 50}
                                                           Layout(x).TitleLoc.X = pos
                                                           x.btnSave.PerformClick()
                                                       Next
                                                   End Sub)
        Dim rows As New DataTable
        SharedData.NewAdapter(SharedData.NewCommand("Select Type from SmallLists")).Fill(rows)
        ' Both saves leave a single stored row of Type 20, so the second save overwrites the first
        ' rather than adding a row.
        Assert.Equal(20, CInt(rows.Rows.Cast(Of DataRow).Single()(0)))
        ' The saved layout is used both when designing and when printing an invoice.
        Open(Function(x) x.ShowDialog(Nothing, True), Sub(x) Assert.Equal(50, Layout(x).TitleLoc.X))
        Open(Function(x) x.ShowDialog(LoadInvoices(1)), Sub(x) Assert.Equal(50, Layout(x).TitleLoc.X))
    End Sub

    <Fact>
    Public Sub SeriesTwoTakesItsOwnLayout()
        StoreLayouts(26)
        ' Number:=2 picks the stored row of type 26, whose title box sits at X 40.
        Open(Function(x) x.ShowDialog(LoadInvoices(1), Number:=2), Sub(x) Assert.Equal(40, Layout(x).TitleLoc.X))
    End Sub

    <Fact>
    Public Sub LayoutFileIsWrittenAndReadBack()
        Open(Function(x) x.ShowDialog(Nothing, True), Sub(x)
            ' Files go to a folder of the test's own, not beside the test runner.
            Dim folder = IO.Path.GetFullPath("FactorPrint"), boxes = CloseBoxes(), saved = CStr(Member(x, "FormDefinition"))
            ' DefFilePath sends saved and loaded files to this folder.
            SetMember(x, "DefFilePath", folder)
            Try
                x.txtFileName.Text = "layout1"
                x.btnSaveFile.PerformClick()
                Layout(x).TitleLoc.X = 5
                x.btnLoadFile.PerformClick()
                ' Loading the file undoes the move to X 5 and restores the saved text.
                Assert.Equal(saved, Member(x, "FormDefinition"))
                ' Without a name nothing is written or read.
                x.txtFileName.Text = ""
                x.btnSaveFile.PerformClick()
                ' An empty name would give the file name ".pdef", and no such file may appear.
                Assert.False(IO.File.Exists(IO.Path.Combine(folder, ".pdef")))
                Layout(x).TitleLoc.X = 5
                x.btnLoadFile.PerformClick()
                Assert.Equal(5, Layout(x).TitleLoc.X)
            Finally
                boxes.Stop()
                ' The folder is removed even when an assertion fails.
                IO.Directory.Delete(folder, True)
            End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub OptionsMenuListsStoredLayouts()
        StoreLayouts(23)
        Open(Function(x) x.ShowDialog(Nothing, True), Sub(x)
            ' Each opening lists them again, once.
            For i = 1 To 2
                ' Showing the drop-down is what fills it with the stored layouts. The list is
                ' filled twice to prove the entries are not added twice.
                x.miOptions.ShowDropDown()
                x.miOptions.HideDropDown()
            Next
            ' The first six entries are fixed menu items, and the stored layouts follow them.
            Dim items = x.miOptions.DropDownItems.Cast(Of ToolStripItem).Skip(6)
            Assert.Equal({"one", "two"}, items.Select(Function(i) i.Text))
            ' Clicking "two" loads that row's layout, which has its title box at X 40.
            items(1).PerformClick()
            Assert.Equal(40, Layout(x).TitleLoc.X)
        End Sub)
    End Sub

End Class
