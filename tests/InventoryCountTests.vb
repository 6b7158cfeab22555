''' <summary>The inventory screen's count session: Menu -> New on the file list.</summary>
<Collection("Screens")>
Public Class InventoryCountTests
    ''' <summary>
    ''' Three products in the product file's layout: number, "|" and barcode, name, unit, sale
    ''' price, cost price, class, location, description.
    ''' </summary>
    Private Shared ReadOnly Products() As String = {"^P1 ~|B1~Pen~pc~2.50~1.00~C~L~~", "^P2 ~|B2~Ink~box~4.00~3.00~~~~", "^P3 ~|B3~Pencil~pc~0.50~0.20~~~~"}

    ''' <summary>Starts the screen and a count session into the stock file Name, as a user does.</summary>
    Private Shared Function Count(ByVal Name As String, Optional ByVal F As dalderixInventorySto = Nothing) As dalderixInventorySto
        If F Is Nothing Then F = Start()
        F.TextBox10.Text = Name
        Click(F.MenuItem14, MsgBoxResult.Yes)
        Return F
    End Function

    Private Shared Function Start() As dalderixInventorySto
        Dim F As New dalderixInventorySto
        F.Show() : Application.DoEvents()
        Return F
    End Function

    ''' <summary>Taps keys on a keypad, "&lt;" for the arrow: the cell of each key, as the stylus does.</summary>
    Private Shared Sub Keys(ByVal Pad As PictureBox, ByVal Typed As String)
        For Each Key In Typed
            ' The keypad is three cells wide and four high, laid out as this string. Key index K
            ' gives column K Mod 3 and row K \ 3, and the tap lands mid-cell at 33 by 18 pixel
            ' steps. "<" is index 9, tapped at (16, 63); "." is index 11, at (82, 63).
            Dim K As Integer = "123456789<0.".IndexOf(Key)
            ' OnMouseUp is protected, so it is reached by reflection on Control; this is how the
            ' picture box receives a stylus release.
            GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Pad, {New MouseEventArgs(MouseButtons.Left, 1, (K Mod 3) * 33 + 16, (K \ 3) * 18 + 9, 0)})
        Next
    End Sub

    Private Shared Sub NextSecond()
        ' Waits until the clock's HHmmss changes, so a save after the call carries a later time
        ' stamp than any save before it.
        Dim Now0 = Now.ToString("HHmmss")
        Do While Now.ToString("HHmmss") = Now0
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    <Fact>
    Public Sub CountsTheSelectedProductsWithTheKeypadsIntoANewFile()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Products)
        Dim F = Count("June")
        Assert.Equal(F.MainMenu31, F.Menu)
        ' The first product is current at once, with quantity 1 and its sale price 2.50.
        Assert.Equal({"1", "2.50"}, {F.Label15.Text, F.Label16.Text})
        ' The arrow removes the "1" before 3 is typed, so the quantity becomes 3.
        Keys(F.PictureBox4, "<3")
        Click(F.MenuItem26)
        Assert.Equal("successful", DisplayText(6))
        Assert.Equal("Save successful", DisplayText(7))
        ' A tap at y 60 picks the product on a lower row, here P2; the status from the last save
        ' is cleared.
        Tap(F.PictureBox1, 10, 60)
        Assert.Equal({"", "4.00"}, {DisplayText(6), F.Label16.Text})
        Keys(F.PictureBox4, "<2.5")
        Keys(F.PictureBox5, "<5")
        Assert.Equal({"2.5", "5"}, {F.Label15.Text, F.Label16.Text})
        Click(F.MenuItem26)
        NextSecond()
        ' Back to P1 on the top row: the quantity stays 2.5 from the last entry, and the price is
        ' P1's 2.50.
        Tap(F.PictureBox1, 10, 10)
        Click(F.MenuItem26)
        ' Only the message from starting the session was shown; none of the three saves asked
        ' anything.
        Assert.Equal({"The inventory data will be saved in the file(June)"}, Shown)
        Dim Day = Today.ToString("yyyyMMdd")
        Dim Lines = ReadRecords("Stock\June.txt")
        Assert.Equal(3, Lines.Length)
        ' A stock record puts a date-and-time stamp after the number, and quantity, price and
        ' amount before class and location; 3 × 2.50 = 7.50. Both P1 records come before P2.
        Assert.Matches("^\^P1 ~" & Day & "\d{6}~\|B1~Pen~pc~3\.00~2\.50~7\.50~C~L~$", Lines(0))
        Assert.Matches("^\^P1 ~" & Day & "\d{6}~\|B1~Pen~pc~2\.50~2\.50~6\.25~C~L~$", Lines(1))
        Assert.Matches("^\^P2 ~" & Day & "\d{6}~\|B2~Ink~box~2\.50~5\.00~12\.50~~~$", Lines(2))
        ' The stock file starts with the UTF-8 byte order mark.
        Assert.Equal({&HEF, &HBB, &HBF}, File.ReadAllBytes(DataFile("Stock\June.txt")).Take(3).Select(Function(b) CInt(b)))
        ' Done: back to the file list, which now lists the new file.
        Click(F.MenuItem29)
        Assert.Equal(F.MainMenu2, F.Menu)
        Assert.True(F.Panel2.Visible)
        Assert.Contains("June.txt", F.ListView2.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        F.Close()
    End Sub

    <Fact>
    Public Sub AlarmAsksBeforeCountingAProductAgainAtCostPrice()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Products)
        ' P1 is already counted in May.txt, so counting it again asks first.
        WriteRecords("Stock\May.txt", "^P1 ~20240105101010~|B1~Pen~pc~1.00~2.50~2.50~C~L~")
        Dim F = Start()
        ' MenuItem21 is the cost-price option, as the product look-up test shows; with MenuItem31
        ' the screen asks before saving a product already in the file.
        Click(F.MenuItem31) : Click(F.MenuItem21)
        Count("May", F)
        ' P1's cost price 1.00 replaces its sale price.
        Assert.Equal("1.00", F.Label16.Text)
        ' No to the question saves nothing and leaves the status line empty.
        Click(F.MenuItem26, MsgBoxResult.No)
        Assert.Equal("Do you want to Save?Find the same product in the data.", Shown.Last)
        Assert.Single(ReadRecords("Stock\May.txt"))
        Assert.Equal("", DisplayText(6))
        Click(F.MenuItem26, MsgBoxResult.Yes)
        Assert.Matches("~\|B1~Pen~pc~1\.00~1\.00~1\.00~C~L~$", ReadRecords("Stock\May.txt")(1))
        Assert.Equal("successful", DisplayText(6))
        ' Another product is not asked about.
        Tap(F.PictureBox1, 10, 60)
        Click(F.MenuItem26)
        ' Three messages in all: the start of the session and the two questions about P1; saving
        ' P2 asked nothing.
        Assert.Equal(3, Shown.Count)
        Assert.Equal(3, ReadRecords("Stock\May.txt").Length)
        F.Close()
    End Sub

    <Fact>
    Public Sub TrialRefusesThe31stCount()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Products)
        ' 29 records are already in the file, so one more save reaches 30.
        WriteRecords("Stock\May.txt", Enumerable.Range(10, 29).Select(Function(i) "^P" & i & " ~20240105101010~|B~N~pc~1.00~1.00~1.00~~~").ToArray())
        Dim F = Count("May")
        Click(F.MenuItem26)
        Assert.Equal(30, ReadRecords("Stock\May.txt").Length)
        ' The 31st save shows the limit message and writes nothing.
        Click(F.MenuItem26, MsgBoxResult.Ok)
        Assert.Equal("The trail version is limited to 30 records", Shown.Last)
        Assert.Equal(30, ReadRecords("Stock\May.txt").Length)
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchListsTheFoundProductsToCount()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Products)
        Dim F = Count("May")
        ' MenuItem28 opens the search menu; MenuItem513 leaves it without searching.
        Click(F.MenuItem28)
        Assert.Equal(F.MainMenu512, F.Menu)
        Click(F.MenuItem513)
        Assert.Equal(F.MainMenu31, F.Menu)
        Tap(F.PictureBox1, 10, 60)
        Assert.Equal("4.00", F.Label16.Text)
        Click(F.MenuItem28)
        F.TextBox312.Text = "PEN"
        Click(F.MenuItem514)
        Assert.Equal(F.MainMenu31, F.Menu)
        ' The search ignores case: "PEN" finds Pen and Pencil, so the count list has two products.
        Assert.Equal("Product1/2", F.Text)
        Tap(F.PictureBox1, 10, 60)
        Assert.Equal({"Product2/2", "0.50"}, {F.Text, F.Label16.Text})
        Click(F.MenuItem26)
        ' Only the product picked from the results, P3, was saved.
        Assert.StartsWith("^P3 ~", ReadRecords("Stock\May.txt").Single())
        Click(F.MenuItem28)
        F.TextBox312.Text = "none"
        Click(F.MenuItem514, MsgBoxResult.Ok)
        Assert.Equal("Search textnone Not found", Shown.Last)
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchListsOnlyTheProductsWithTheTextInALargeFile()
        Fresh()
        ' 1100 products of 100 bytes: the last 100000-byte window is short; all but the last hold "zebra".
        WriteRecords("Data\DalderixProductData.txt", Enumerable.Range(0, 1100).Select(Function(i) ("^A" & i.ToString("0000") & " ~|B~Item~pc~1.00~1.00~~~").PadRight(92, "x"c) & If(i < 1099, "zebra~", "horse~")).ToArray())
        Dim F = Count("May")
        Click(F.MenuItem28)
        F.TextBox312.Text = "Zebra"
        Click(F.MenuItem514)
        ' Every record but the last holds "zebra", and the case of "Zebra" does not matter: 1099
        ' found out of 1100.
        Assert.Equal("Product1/1099", F.Text)
        ' The found records are written to this file; the last record, alone in the final short
        ' window, must not appear there.
        Assert.DoesNotContain(ReadRecords("Data\DalderixProductDataTemp3.txt"), Function(L) L.Contains("horse"))
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchWithoutAProductFileFindsNothing()
        Fresh()
        ' Without a product file the search still runs and reports nothing found.
        Dim F = Count("May")
        Click(F.MenuItem28)
        F.TextBox312.Text = "pen"
        Click(F.MenuItem514, MsgBoxResult.Ok)
        Assert.Equal("Search textpen Not found", Shown.Last)
        F.Close()
    End Sub
End Class
