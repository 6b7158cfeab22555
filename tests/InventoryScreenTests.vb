Imports System.Text.RegularExpressions

''' <summary>
''' The Screens collection keeps xUnit from running these classes at the same time, since they write
''' the same files, such as the product data file.
''' </summary>
<Collection("Screens")>
Public Class InventoryScreenTests
    ''' <summary>
    ''' Rec("P1", "20240105101010") gives ^P1 ~20240105101010~|BP1~Name~pc~1.00~2.00~2.00~~~. The
    ''' last number is quantity times price, as the update test below shows when quantity 5.00 at
    ''' price 2.00 gives 10.00.
    ''' </summary>
    Private Shared Function Rec(ByVal No As String, ByVal Stamp As String) As String
        Return "^" & No & " ~" & Stamp & "~|B" & No & "~Name~pc~1.00~2.00~2.00~~~"
    End Function

    ''' <summary>Starts the screen and lists the stock file Name as a user does: name, Menu -> List.</summary>
    Private Shared Function Open(ByVal Name As String) As dalderixInventorySto
        Dim F As New dalderixInventorySto
        ' DoEvents lets the shown form finish loading before any control is set.
        F.Show() : Application.DoEvents()
        ' A name without an extension is enough: Open("June") later saves to Stock\June.txt.
        F.TextBox10.Text = Name
        Click(F.MenuItem15)
        Return F
    End Function

    ''' <summary>
    ''' Fills the add form with the given quantity and a price of 2.00, then saves with MenuItem68.
    ''' Replies answer the message boxes that save raises, in order.
    ''' </summary>
    Private Shared Sub SaveStock(ByVal F As dalderixInventorySto, ByVal No As String, ByVal Quantity As String, ByVal ParamArray Replies() As MsgBoxResult)
        Click(F.MenuItem11)
        F.TextBox1.Text = No : F.TextBox4.Text = "B" & No : F.TextBox2.Text = "Name" : F.TextBox3.Text = "pc"
        F.TextBox5.Text = Quantity : F.TextBox6.Text = "2.00"
        Click(F.MenuItem68, Replies)
    End Sub

    <Fact>
    Public Sub OpensAStockFileListsScrollsTapsAndGoesBack()
        Fresh()
        WriteRecords("Stock\May.txt", Enumerable.Range(1, 7).Select(Function(i) Rec("P" & i, "2024010" & i & "101010")).ToArray())
        Dim F As New dalderixInventorySto
        F.Show() : Application.DoEvents()
        ' Before a file is listed, the form is on MainMenu2 with the stock files, and selecting a
        ' row puts its name in TextBox10.
        Assert.Equal(F.MainMenu2, F.Menu)
        F.ListView2.Items(0).Focused = True : F.ListView2.Items(0).Selected = True
        Assert.Equal("May.txt", F.TextBox10.Text)
        Click(F.MenuItem15)
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.Contains("1/7", F.Text)
        ' DisplayText reads a display row: a prefix, B~ on the first row and W~ on the second,
        ' followed by the stored record.
        Assert.StartsWith("B~^P1 ~20240101101010~|BP1~", DisplayText(0))
        ' The scroll value is the zero-based index of the top row, so a value of 2 shows 3/7.
        F.VScrollBar1.Value = 2 : Application.DoEvents()
        Assert.Contains("3/7", F.Text)
        ' These taps imply 50-pixel rows, with y 10, 60, 110 and 210 landing on rows 0, 1, 2 and
        ' 4. Here row 2 under top index 2 selects record 5 without opening it.
        Tap(F.PictureBox3, 10, 110)
        Assert.Contains("5/7", F.Text)
        Assert.Equal(F.MainMenu1, F.Menu)
        ' A second tap on the row that is already selected opens it for editing.
        Tap(F.PictureBox3, 10, 110)
        Assert.Equal(F.MainMenu7, F.Menu)
        Assert.Equal("P5", F.TextBox1.Text)
        Click(F.MenuItem76)
        Assert.Equal(F.MainMenu1, F.Menu)
        ' Done on the add form goes back to the last page.
        Click(F.MenuItem11)
        Click(F.MenuItem16)
        Assert.Contains("7/7", F.Text)
        ' MenuItem1 returns to the file chooser, and MenuItem12 closes the form, which disposes
        ' it.
        Click(F.MenuItem1)
        Assert.True(F.Panel2.Visible)
        Click(F.MenuItem12)
        Assert.True(F.IsDisposed)
    End Sub

    <Fact>
    Public Sub SavesRecordsInKeyOrderIntoANewFile()
        Fresh()
        Dim F = Open("June")
        Assert.Contains("0/0", F.Text)
        SaveStock(F, "P2", "3", MsgBoxResult.Yes)
        ' P1 is saved second but written first, so saves insert by key.
        SaveStock(F, "P1", "1.5", MsgBoxResult.Yes)
        Dim Lines = ReadRecords("Stock\June.txt")
        Assert.Equal(2, Lines.Length)
        ' The stamp is today's date as yyyyMMdd followed by six digits. Quantity 1.5 is stored as
        ' 1.50, and the amount is 1.50 times 2.00, which is 3.00.
        Assert.Matches("^\^P1 ~" & Today.ToString("yyyyMMdd") & "\d{6}~\|BP1~Name~pc~1\.50~2\.00~3\.00~~~$", Lines(0))
        Assert.StartsWith("^P2 ~", Lines(1))
        Assert.StartsWith("B~" & Lines(0), DisplayText(0))
        Assert.StartsWith("W~" & Lines(1), DisplayText(1))
        ' The list stays on the record just saved, P1, at 1 of 2.
        Assert.Contains("1/2", F.Text)
        ' New(Protect) fills the form from the selected record; Done goes back to the list.
        Click(F.MenuItem6)
        Assert.Equal(F.MainMenu6, F.Menu)
        Assert.Equal("1.50", F.TextBox5.Text)
        Click(F.MenuItem16)
        Assert.Equal(F.MainMenu1, F.Menu)
        Click(F.MenuItem1)
        Assert.Contains("June.txt", F.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        F.Close()
    End Sub

    <Fact>
    Public Sub AlarmAsksBeforeCountingAProductAgain()
        Fresh()
        WriteRecords("Stock\May.txt", Rec("P1", "20240105101010"))
        Dim F = Open("May")
        ' MenuItem31 turns on the check for the same number already being in the stock file.
        Click(F.MenuItem31)
        SaveStock(F, "P1", "1", MsgBoxResult.No)
        Assert.Equal("Do you want to Save?Find the same product in the data.", Shown.Last)
        Assert.Single(ReadRecords("Stock\May.txt"))
        ' The form keeps the entered values, so saving again and answering Yes adds a second P1: a
        ' repeated number is stored once it is confirmed.
        Click(F.MenuItem68, MsgBoxResult.Yes)
        Assert.Equal(2, ReadRecords("Stock\May.txt").Length)
        F.Close()
    End Sub

    <Fact>
    Public Sub TrialRefusesThe31stRecordOfTheStockOrTheProductFile()
        Fresh()
        ' The product file starts at the limit of 30 records, P10 to P39, and the stock file
        ' starts at 29.
        WriteRecords("Data\DalderixProductData.txt", Enumerable.Range(10, 30).Select(Function(i) "^P" & i & " ~|B~N~pc~1.00~1.00~~~~").ToArray())
        WriteRecords("Stock\May.txt", Enumerable.Range(10, 29).Select(Function(i) Rec("P" & i, "20240105101010")).ToArray())
        Dim F = Open("May")
        ' P99 is not a product yet, so saving it would make a 31st product record. The save is
        ' refused and the stock file stays at 29.
        SaveStock(F, "P99", "1", MsgBoxResult.Ok)
        Assert.Equal("The trail version is limited to 30 records", Shown.Last)
        Assert.Equal(29, ReadRecords("Stock\May.txt").Length)
        SaveStock(F, "P10", "1", MsgBoxResult.Yes)
        Assert.Equal(30, ReadRecords("Stock\May.txt").Length)
        ' P11 would be the 31st stock record, so it is refused even though it is a known product.
        SaveStock(F, "P11", "1", MsgBoxResult.Ok)
        Assert.Equal("The trail version is limited to 30 records", Shown.Last)
        Assert.Equal(30, ReadRecords("Stock\May.txt").Length)
        Assert.Equal(30, ReadRecords("Data\DalderixProductData.txt").Length)
        F.Close()
    End Sub

    <Fact>
    Public Sub UpdatesInPlaceAndUnderAChangedNumberWithThePhoto()
        Fresh()
        WriteRecords("Stock\May.txt", Rec("P1", "20240105101010"), Rec("P2", "20240106111111"))
        ' Stock photos are named by number and then stamp, so this one belongs to P1.
        File.WriteAllText(DataFile("StockPhoto\P120240105101010.jpg"), "jpg")
        Dim F = Open("May")
        Click(F.MenuItem3)
        Assert.Equal(F.MainMenu7, F.Menu)
        F.TextBox5.Text = "5"
        Click(F.MenuItem4, MsgBoxResult.Yes)
        Assert.Equal({"^P1 ~20240105101010~|BP1~Name~pc~5.00~2.00~10.00~~~", Rec("P2", "20240106111111")}, ReadRecords("Stock\May.txt"))
        Click(F.MenuItem3)
        F.TextBox1.Text = "P3"
        ' Changing the number to P3 moves the record behind P2 and keeps its stamp. The list is
        ' left on it at 2 of 2, and the photo is renamed to match.
        Click(F.MenuItem4, MsgBoxResult.Yes)
        Assert.Equal({Rec("P2", "20240106111111"), "^P3 ~20240105101010~|BP1~Name~pc~5.00~2.00~10.00~~~"}, ReadRecords("Stock\May.txt"))
        Assert.Contains("2/2", F.Text)
        Assert.True(File.Exists(DataFile("StockPhoto\P320240105101010.jpg")))
        Assert.False(File.Exists(DataFile("StockPhoto\P120240105101010.jpg")))
        F.Close()
    End Sub

    <Fact>
    Public Sub DeleteAsksTwiceAndTakesThePhoto()
        Fresh()
        WriteRecords("Stock\May.txt", Rec("P1", "20240105101010"), Rec("P2", "20240106111111"), Rec("P3", "20240107121212"))
        File.WriteAllText(DataFile("StockPhoto\P220240106111111.jpg"), "jpg")
        Dim F = Open("May")
        Tap(F.PictureBox3, 10, 60)
        Assert.Contains("2/3", F.Text)
        Click(F.MenuItem25, MsgBoxResult.Yes, MsgBoxResult.Yes)
        Assert.Equal({"Do you want to delete?", "Do you want to delete again?"}, Shown)
        Assert.Equal({Rec("P1", "20240105101010"), Rec("P3", "20240107121212")}, ReadRecords("Stock\May.txt"))
        Assert.False(File.Exists(DataFile("StockPhoto\P220240106111111.jpg")))
        Assert.Contains("/2", F.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub ANewNumberIsAddedToTheProductFile()
        Fresh()
        Dim F = Open("May")
        ' A number missing from the product file is added to it with number, barcode, name and
        ' unit, the price 2.00 in both price fields, and no stamp.
        SaveStock(F, "P5", "1", MsgBoxResult.Yes)
        SaveStock(F, "P1", "1", MsgBoxResult.Yes)
        ' Saving P1 again under another name leaves P1 in the product file unchanged, so an
        ' existing number is not rewritten.
        Click(F.MenuItem6)
        F.TextBox2.Text = "Other"
        Click(F.MenuItem68, MsgBoxResult.Yes)
        Assert.Equal({"^P1 ~|BP1~Name~pc~2.00~2.00~~~~", "^P5 ~|BP5~Name~pc~2.00~2.00~~~~"}, ReadRecords("Data\DalderixProductData.txt"))
        F.Close()
    End Sub

    <Fact>
    Public Sub DeleteGoesBackToThePreviousRecordWhenTheLookBackStartsAtALineBreak()
        Fresh()
        Dim Records = Enumerable.Range(1, 7).Select(Function(i) Rec("P" & i, "2024010" & i & "101010")).ToArray()
        ' The second record and its CR LF take 2046 bytes, so the 2048 bytes looked at before the
        ' third begin with the first record's CR LF.
        Records(1) = Records(1).Replace("~Name~", "~" & New String("N"c, 2048 - Records(1).Length) & "~")
        ' Swapping the 4 characters of Name for 2048 minus the old length makes the second record
        ' exactly 2044 characters.
        WriteRecords("Stock\May.txt", Records)
        Dim F = Open("May")
        F.VScrollBar1.Value = 2 : Application.DoEvents()
        Assert.Contains("3/7", F.Text)
        ' Deleting P3, the top record, puts P2, the record before it, on top at 2 of 6, with P4
        ' next.
        Click(F.MenuItem25, MsgBoxResult.Yes, MsgBoxResult.Yes)
        Assert.Equal(6, ReadRecords("Stock\May.txt").Length)
        Assert.Contains("2/6", F.Text)
        Assert.StartsWith("B~^P2 ~", DisplayText(0))
        Assert.StartsWith("W~^P4 ~", DisplayText(1))
        F.Close()
    End Sub

    ''' <summary>
    ''' A tilde in the class box or a caret in the name stops the save, and no stock file is
    ''' created.
    ''' </summary>
    <Theory>
    <InlineData("Tools~Big", "Name")>
    <InlineData("Tools", "2^3 pack")>
    Public Sub SaveRefusesTheFieldSeparatorAndTheRecordMark(ByVal ClassText As String, ByVal Name As String)
        Fresh()
        Dim F = Open("May")
        Click(F.MenuItem11)
        F.TextBox1.Text = "P1" : F.TextBox2.Text = Name : F.TextBox5.Text = "1" : F.TextBox8.Text = ClassText
        Click(F.MenuItem68, MsgBoxResult.Ok)
        Assert.Equal("Don't including characters.(" & ControlChars.Quote & " and * and ~ and ^)", Shown.Last)
        Assert.False(File.Exists(DataFile("Stock\May.txt")))
        F.Close()
    End Sub

    <Fact>
    Public Sub SaveAndUpdateRefuseAQuantityOrPriceThatIsNoNumber()
        Fresh()
        WriteRecords("Stock\May.txt", Rec("P1", "20240105101010"))
        Dim F = Open("May")
        Click(F.MenuItem11)
        F.TextBox1.Text = "P2" : F.TextBox5.Text = "1..2" : F.TextBox6.Text = "2"
        Click(F.MenuItem68, MsgBoxResult.Ok)
        Assert.Equal("Only numeric character", Shown.Last)
        Click(F.MenuItem16)
        Click(F.MenuItem3)
        F.TextBox6.Text = "1 2"
        Click(F.MenuItem4, MsgBoxResult.Ok)
        Assert.Equal("Only numeric character", Shown.Last)
        F.TextBox6.Text = "2" : F.TextBox5.Text = "#"
        Click(F.MenuItem4, MsgBoxResult.Ok)
        Assert.Equal("Only numeric character", Shown.Last)
        Assert.Equal({Rec("P1", "20240105101010")}, ReadRecords("Stock\May.txt"))
        ' The refused save of the new number P2 did not add a product record either.
        Assert.False(File.Exists(DataFile("Data\DalderixProductData.txt")))
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchAndUpdatesOfALargeFileLeaveItClosed()
        Fresh()
        Dim Wide = New String("N"c, 4000)
        ' Rec gives 52 characters, so with 4000 N's in place of Name each record has 4048. The 28
        ' records after P10 therefore hold more than 100000 bytes.
        WriteRecords("Stock\May.txt", Enumerable.Range(10, 29).Select(Function(i) Rec("P" & i, "20240105101010").Replace("~Name~", "~" & Wide & "~")).ToArray())
        Dim F = Open("May")
        Click(F.MenuItem9)
        F.TextBox312.Text = "p12"
        Click(F.MenuItem313)
        Assert.Contains("1/1", F.Text)
        Assert.Equal(0, OpenHandles("Stock\May.txt"))
        Click(F.MenuItem616)
        ' The first record, with over 100000 bytes after it; the last, with over 100000 before it.
        F.VScrollBar1.Value = 0 : Application.DoEvents()
        Tap(F.PictureBox3, 10, 10)
        Click(F.MenuItem3)
        Assert.Equal("P10", F.TextBox1.Text)
        F.TextBox5.Text = "5"
        Click(F.MenuItem4, MsgBoxResult.Yes)
        Assert.Equal(0, OpenHandles("Stock\May.txt"))
        ' Top index 24 plus row 4 from the tap at y 210 gives index 28, which is P38.
        F.VScrollBar1.Value = 24 : Application.DoEvents()
        Tap(F.PictureBox3, 10, 210)
        Click(F.MenuItem3)
        Assert.Equal("P38", F.TextBox1.Text)
        F.TextBox5.Text = "6"
        Click(F.MenuItem4, MsgBoxResult.Yes)
        Assert.Equal(0, OpenHandles("Stock\May.txt"))
        Dim Lines = ReadRecords("Stock\May.txt")
        Assert.Contains("~pc~5.00~2.00~10.00~", Lines(0))
        Assert.Contains("~pc~6.00~2.00~12.00~", Lines(28))
        F.Close()
    End Sub
End Class
