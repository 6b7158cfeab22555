Imports PPCDalderixInventory.MyDateTimePickerControl

''' <summary>The inventory form's helpers and the search of a stock file.</summary>
<Collection("Screens")>
Public Class InventoryHelperTests
    Private Shared Function Rec(ByVal No As String, ByVal Stamp As String) As String
        ' Quantity 1.00, price 2.00 and amount 2.00, with barcode "B" plus the number.
        Return "^" & No & " ~" & Stamp & "~|B" & No & "~Name~pc~1.00~2.00~2.00~~~"
    End Function

    ''' <summary>The screen on Stock\May.txt with the given records, its list shown.</summary>
    Private Shared Function Open(ByVal ParamArray Records() As String) As dalderixInventorySto
        ' With no records the stock file is not written, and the screen lists whatever Fresh left.
        If Records.Length > 0 Then WriteRecords("Stock\May.txt", Records)
        Dim F As New dalderixInventorySto
        F.Show() : Application.DoEvents()
        F.TextBox10.Text = "May"
        Click(F.MenuItem15)
        Return F
    End Function

    ''' <summary>Calls a control's protected On(Event) method, as the user's key or focus change does.</summary>
    Private Shared Sub Raise(ByVal Target As Control, ByVal Name As String, ByVal Args As EventArgs)
        ' Looks up the protected On method by name on Control, such as OnLostFocus or OnKeyDown,
        ' then lets queued messages run.
        GetType(Control).GetMethod("On" & Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {Args})
        Application.DoEvents()
    End Sub

    Private Shared Sub Calculate(ByVal Expression As String)
        ' Exactly one calculator form must be open; Single fails otherwise.
        Dim C = Application.OpenForms.OfType(Of SmartCalculate).Single()
        C.TextBox1.Text = Expression
        Click(C.MenuItem2)
    End Sub

    Private Shared Sub Pick(ByVal F As dalderixInventorySto, ByVal Row As Integer)
        ' Sets focus and selection together, as a tap on the row does.
        F.ListView1.Items(Row).Focused = True : F.ListView1.Items(Row).Selected = True
    End Sub

    ''' <summary>Leaves a box (its LostFocus) through Click, so a message box it shows is answered.</summary>
    Private Class Leave
        Public Box As Control
        ''' <summary>
        ''' Named PerformClick so that an instance can be passed to Click as a menu item is.
        ''' </summary>
        Public Sub PerformClick()
            Raise(Box, "LostFocus", EventArgs.Empty)
        End Sub
    End Class

    <Fact>
    Public Sub AmountIsQuantityTimesPriceOnLeavingEitherBox()
        Fresh()
        Dim F = Open()
        Click(F.MenuItem11)
        F.TextBox5.Text = "3" : F.TextBox6.Text = "2.5"
        ' Quantity 3 × price 2.5 gives 7.50; leaving either box formats all three to two decimals.
        Raise(F.TextBox5, "LostFocus", EventArgs.Empty)
        Assert.Equal({"3.00", "2.50", "7.50"}, {F.TextBox5.Text, F.TextBox6.Text, F.TextBox7.Text})
        F.TextBox6.Text = "" : F.TextBox5.Text = "4"
        Raise(F.TextBox6, "LostFocus", EventArgs.Empty)
        ' An empty price counts as 0, so the amount is 0.00.
        Assert.Equal({"4.00", "0.00", "0.00"}, {F.TextBox5.Text, F.TextBox6.Text, F.TextBox7.Text})
        F.Close()
    End Sub

    <Fact>
    Public Sub CalculatorResultComesBackIntoQuantityAndPrice()
        Fresh()
        Dim F = Open()
        Click(F.MenuItem11)
        ' Button6 opens the calculator for the quantity box, and 12*3 comes back as 36.00.
        Click(F.Button6)
        Calculate("12*3")
        Assert.Equal("36.00", F.TextBox5.Text)
        ' Enter in the price box opens the calculator for the price and leaves the quantity alone.
        Raise(F.TextBox6, "KeyDown", New KeyEventArgs(Keys.Enter))
        Calculate("1.5+1")
        Assert.Equal("2.50", F.TextBox6.Text)
        Assert.Equal("36.00", F.TextBox5.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub PickersCopyTheChosenEntryIntoUnitClassAndLocation()
        Fresh()
        ' The location list is read from this comma-separated file with its empty entries skipped,
        ' so it holds three names and row 1 is "Back room".
        File.WriteAllText(DataFile("Temp\ProductLocationData.txt"), ",Shelf,Back room,Yard," & vbCrLf)
        Dim F = Open()
        Click(F.MenuItem11)
        ' Each button opens a pick list; row 1 of the unit and class lists is "Kg" and "Food".
        For Each Case1 In {Tuple.Create(F.Button2, F.TextBox3, "Kg"), Tuple.Create(F.Button3, F.TextBox8, "Food"), Tuple.Create(F.Button4, F.TextBox9, "Back room")}
            Click(Case1.Item1)
            Assert.Equal(F.MainMenu313, F.Menu)
            Assert.True(F.ListView1.Visible And Not F.Panel1.Visible)
            Pick(F, 1)
            ' MenuItem315 copies the picked entry into its box and returns to the form.
            Click(F.MenuItem315)
            Assert.Equal(Case1.Item3, Case1.Item2.Text)
            Assert.Equal(F.MainMenu6, F.Menu)
            Assert.True(F.Panel1.Visible)
        Next
        ' Done goes back without copying.
        Click(F.Button4)
        Assert.Equal(3, F.ListView1.Items.Count)
        Pick(F, 2)
        ' MenuItem314 closes the list without copying, so "Yard" in row 2 is ignored.
        Click(F.MenuItem314)
        Assert.Equal("Back room", F.TextBox9.Text)
        Assert.Equal(F.MainMenu6, F.Menu)
        F.Close()
    End Sub

    <Fact>
    Public Sub ProductLookUpFillsTheFormWithSaleOrCostPrice()
        Fresh()
        ' Seven products A1 to A7: the barcode is 10 followed by the index, the sale price the
        ' index plus .50 and the cost price the index plus .25.
        WriteRecords("Data\DalderixProductData.txt", Enumerable.Range(1, 7).Select(Function(i) "^A" & i & " ~|10" & i & "~Item" & i & "~box~" & i & ".50~" & i & ".25~Tools~Shelf~~").ToArray())
        Dim F = Open()
        Click(F.MenuItem11)
        Click(F.Button1)
        Assert.True(F.PanelP3.Visible)
        Assert.Equal(F.MainMenu3, F.Menu)
        Assert.Contains("1/7", F.Text)
        ' The scroll bar's value is the zero-based row at the top, so 2 shows product 3.
        F.VScrollBar2.Value = 2 : Application.DoEvents()
        Assert.Contains("3/7", F.Text)
        ' The tap picks the row below the top one, product 4.
        Tap(F.PictureBox1, 10, 60)
        Assert.Contains("4/7", F.Text)
        Click(F.MenuItem18)
        ' Copying fills quantity 1.00 and the sale price 4.50, so the amount is 1.00 × 4.50 =
        ' 4.50.
        Assert.Equal({"A4", "104", "Item4", "box", "1.00", "4.50", "4.50", "Tools", "Shelf"}, {F.TextBox1, F.TextBox4, F.TextBox2, F.TextBox3, F.TextBox5, F.TextBox6, F.TextBox7, F.TextBox8, F.TextBox9}.Select(Function(T) T.Text))
        Assert.Equal(F.MainMenu6, F.Menu)
        ' With "Import Product CostPrice" Enter in ProductNo lists the matching products only.
        Click(F.MenuItem21)
        F.TextBox1.Text = "a6"
        ' The match ignores case: "a6" finds only A6, and with cost prices on, the price copied is
        ' 6.25.
        Raise(F.TextBox1, "KeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Contains("1/1", F.Text)
        Click(F.MenuItem18)
        Assert.Equal({"A6", "6.25"}, {F.TextBox1.Text, F.TextBox6.Text})
        ' Done goes back and leaves the form.
        F.TextBox1.Text = ""
        Click(F.Button1)
        ' MenuItem17 leaves the list without copying, so the form keeps its values.
        Click(F.MenuItem17)
        Assert.Equal(F.MainMenu6, F.Menu)
        Assert.Equal({"", "6.25"}, {F.TextBox1.Text, F.TextBox6.Text})
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchByTextByPeriodAndByBothThenBackToTheFile()
        Fresh()
        ' Seven records across four months; only Q4 and Q6 contain a "q".
        Dim F = Open(Rec("P1", "20240101101010"), Rec("P2", "20240203101010"), Rec("P3", "20240205101010"),
                     Rec("Q4", "20240207101010"), Rec("P5", "20240301101010"), Rec("Q6", "20240305101010"), Rec("P7", "20240401101010"))
        ' The search panel's two date pickers; the first is set to the start of the period and the
        ' second to its end below.
        Dim Pickers = F.Panel312.Controls.OfType(Of MyDateTimePicker)().ToArray()
        Click(F.MenuItem9)
        Assert.True(F.Panel312.Visible And F.CheckBox5.Visible And Pickers.All(Function(P) P.Visible))
        Assert.Equal(F.MainMenu312, F.Menu)
        F.TextBox312.Text = "q"
        Click(F.MenuItem313)
        Assert.Equal(F.MainMenu614, F.Menu)
        Assert.Contains("1/2", F.Text)
        ' The results keep the file's order: Q4 first, Q6 in row 1.
        Assert.StartsWith("W~^Q6 ~", DisplayText(1))
        Tap(F.PictureBox3, 10, 60)
        ' MenuItem616 goes back to the whole file at the record picked in the results, Q6, the
        ' sixth of seven.
        Click(F.MenuItem616)
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.Contains("6/7", F.Text)
        Assert.StartsWith("B~^Q6 ~", DisplayText(3))
        ' Period only, then period and text.
        Click(F.MenuItem9)
        Assert.Equal("q", F.TextBox312.Text)
        F.TextBox312.Text = "" : F.CheckBox5.Checked = True
        ' Both ends count: P2 on 3 February and P5 at 10:10 on 1 March are included, so the whole
        ' end day belongs to the period.
        Pickers(0).Value = New Date(2024, 2, 3) : Pickers(1).Value = New Date(2024, 3, 1)
        Click(F.MenuItem313)
        Assert.Contains("1/4", F.Text)
        Assert.Equal({"P2", "P3", "Q4", "P5"}, DisplayText.Take(4).Select(Function(D) D.Substring(3, 2)))
        Click(F.MenuItem616)
        Click(F.MenuItem9)
        ' The period is still ticked, so "bp" narrows it further: Q4's barcode BQ4 drops out.
        F.TextBox312.Text = "bp"
        Click(F.MenuItem313)
        Assert.Equal({"P2", "P3", "P5"}, DisplayText.Take(3).Select(Function(D) D.Substring(3, 2)))
        Assert.Equal("", DisplayText(3))
        Click(F.MenuItem616)
        ' With the first result selected, the file opens at P2, record 2.
        Assert.Contains("2/7", F.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub HistoryKeepsTheTermsAndNotFoundLeavesTheList()
        Fresh()
        Dim F = Open(Rec("P1", "20240101101010"), Rec("P2", "20240203101010"))
        Click(F.MenuItem9)
        F.TextBox312.Text = "p2"
        Click(F.MenuItem313)
        Click(F.MenuItem616)
        Click(F.MenuItem9)
        F.TextBox312.Text = "zz"
        ' No match keeps the search menu open.
        Click(F.MenuItem313, MsgBoxResult.Ok)
        Assert.Equal("Search textzz Not found", Shown.Last)
        Assert.Equal(F.MainMenu312, F.Menu)
        Click(F.Button5)
        Assert.Equal(F.MainMenu313, F.Menu)
        ' The history lists the newest term first; "Search" and "text" follow the terms typed in
        ' this test.
        Assert.Equal({"zz", "p2", "Search", "text"}, F.ListView1.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
        Pick(F, 1)
        Click(F.MenuItem315)
        ' Picking a history row puts the term back into the search box.
        Assert.Equal("p2", F.TextBox312.Text)
        Assert.Equal(F.MainMenu312, F.Menu)
        Click(F.MenuItem312)
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.True(F.Panelp2.Visible And Not F.Panel312.Visible)
        ' Leaving the search shows the file at record 2 of 2, where the earlier search left it,
        ' with P1 on the top row.
        Assert.Contains("2/2", F.Text)
        Assert.StartsWith("W~^P1 ~", DisplayText(0))
        F.Close()
    End Sub

    <Fact>
    Public Sub PriceBoxesSayOnlyNumbersForOtherText()
        Fresh()
        Dim F = Open()
        Click(F.MenuItem11)
        F.TextBox5.Text = "1.2.3" : F.TextBox6.Text = "2"
        ' "1.2.3" is not a number, so leaving the box shows the message and keeps the text.
        Click(New Leave With {.Box = F.TextBox5}, MsgBoxResult.Ok)
        Assert.Equal("Only numeric character", Shown.Last)
        Assert.Equal("1.2.3", F.TextBox5.Text)
        F.TextBox5.Text = "3" : F.TextBox6.Text = "#4"
        Click(New Leave With {.Box = F.TextBox6}, MsgBoxResult.Ok)
        ' The bad price shows the message once, the second message in all.
        Assert.Equal(2, Shown.Count)
        Assert.Equal("#4", F.TextBox6.Text)
        F.TextBox6.Text = "4"
        Raise(F.TextBox6, "LostFocus", EventArgs.Empty)
        ' Once both boxes hold numbers, the amount is 3 × 4 = 12.00.
        Assert.Equal({"3.00", "4.00", "12.00"}, {F.TextBox5.Text, F.TextBox6.Text, F.TextBox7.Text})
        F.Close()
    End Sub

    <Fact>
    Public Sub ProductLookUpWithoutAProductFileFindsNothing()
        Fresh()
        Dim F = Open()
        Click(F.MenuItem11)
        F.TextBox1.Text = "pen"
        ' Without a product file the look-up reports nothing found and stays on the form.
        Click(F.Button1, MsgBoxResult.Ok)
        Assert.Equal("Search textpen Not found", Shown.Last)
        Assert.Equal(F.MainMenu6, F.Menu)
        F.Close()
    End Sub

    <Fact>
    Public Sub ProductLookUpScrollsAProductFileOverAMillionBytes()
        Fresh()
        ' 21000 records make a file over a million bytes; scroll position 15000 must land on the
        ' 15001st product.
        WriteRecords("Data\DalderixProductData.txt", Enumerable.Range(1, 21000).Select(Function(i) "^A" & i.ToString("00000") & " ~|10" & i & "~Item" & i & "~box~1.50~1.25~Tools~Shelf~~").ToArray())
        Dim F = Open()
        Click(F.MenuItem11)
        Click(F.Button1)
        F.VScrollBar2.Value = 15000 : Application.DoEvents()
        Assert.Contains("15001/21000", F.Text)
        Assert.StartsWith("B~^A15001 ~", DisplayText(0))
        F.Close()
    End Sub

    <Fact>
    Public Sub DoneOnResultsFindsTheRecordInAStockFileOverHalfAMillionBytes()
        Fresh()
        ' 10000 P records, then one record numbered with 50 Z's, the only one containing "zzzz".
        Dim Records = Enumerable.Range(1, 10000).Select(Function(i) Rec("P" & i.ToString("00000"), "20240101101010")).ToList()
        Records.Add(Rec(New String("Z"c, 50), "20240301101010"))
        Dim F = Open(Records.ToArray())
        Click(F.MenuItem9)
        F.TextBox312.Text = "zzzz"
        ' The search ignores case, so "zzzz" finds the upper-case number.
        Click(F.MenuItem313)
        Assert.Contains("1/1", F.Text)
        ' Counts the handles open on the stock file, so the test can show that going back leaves
        ' no extra one open.
        Dim Before = OpenHandles("Stock\May.txt")
        Click(F.MenuItem616)
        ' Going back finds the record as the last of 10001, far into a file over half a million
        ' bytes.
        Assert.Contains("10001/10001", F.Text)
        Assert.StartsWith("B~^ZZZZ", DisplayText(4))
        Assert.Equal(Before, OpenHandles("Stock\May.txt"))
        F.Close()
    End Sub
End Class
