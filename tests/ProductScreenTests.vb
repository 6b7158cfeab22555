''' <summary>
''' Drives the product form through its menus, boxes and taps as a user would. It then checks the
''' product data file, the message texts in Shown, the active menu and the position and count in the
''' title. Each test calls Fresh and writes the data it needs before opening the form. Rec and
''' LongRec build records in the file's caret-and-tilde layout, and Photo writes a small JPEG.
''' SaveProduct and Export fill a screen and press its action, passing Replies to answer the message
''' boxes that action raises.
''' </summary>
<Collection("Screens")>
Public Class ProductScreenTests
    Private Function Open() As dalderixProductData
        Dim F As New dalderixProductData
        F.Show() : Application.DoEvents()
        Return F
    End Function

    ''' <summary>
    ''' Fills the add form with the number, a barcode of B plus the number, the given name, unit pc
    ''' and prices 2.50 and 1.00, then saves.
    ''' </summary>
    Private Sub SaveProduct(ByVal F As dalderixProductData, ByVal No As String, ByVal Name As String, ByVal ParamArray Replies() As MsgBoxResult)
        Click(F.MenuItem11)
        F.TextBox1.Text = No : F.TextBox4.Text = "B" & No : F.TextBox2.Text = Name
        F.TextBox3.Text = "pc" : F.TextBox5.Text = "2.50" : F.TextBox6.Text = "1.00"
        Click(F.MenuItem68, Replies)
    End Sub

    ''' <summary>
    ''' Product records carry no stamp: Rec("P1", "Milk") gives ^P1 ~|BP1~Milk~pc~2.50~1.00~~~~,
    ''' which is 31 characters.
    ''' </summary>
    Private Function Rec(ByVal No As String, ByVal Name As String) As String
        Return "^" & No & " ~|B" & No & "~" & Name & "~pc~2.50~1.00~~~~"
    End Function

    ''' <summary>A record of Length characters, its description filled with "x".</summary>
    Private Function LongRec(ByVal No As String, ByVal Length As Integer) As String
        ' Puts the run of x before the last tilde so the result has exactly Length characters.
        ' LongRec("P2", 2044) keeps 27 of the 28 characters of Rec("P2", "N"), then adds 2016 x
        ' and the tilde. A Length below the plain record's length makes New String throw.
        Dim R = Rec(No, "N")
        Return R.Substring(0, R.Length - 1) & New String("x"c, Length - R.Length) & "~"
    End Function

    Private Sub Photo(ByVal Name As String)
        ' Writes a real 8 by 8 JPEG so the form can load it when the photo is viewed.
        Using B As New Drawing.Bitmap(8, 8)
            B.Save(DataFile(Name), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    Private Function SevenProducts() As dalderixProductData
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"), Rec("P2", "Salt"), Rec("P3", "Rice"), Rec("P4", "Oil"),
                     Rec("P5", "Soap"), Rec("P6", "Green TEA"), Rec("P7", "Tea pot"))
        Return Open()
    End Function

    Private Sub Export(ByVal F As dalderixProductData, ByVal Format As CheckBox, ByVal Columns As CheckBox, ByVal ParamArray Replies() As MsgBoxResult)
        ' TextBox18 names the output file. The format box sets the extension (CheckBox7 gives csv,
        ' CheckBox6 txt and CheckBox8 xml), and the column box picks the fields, as the tests
        ' below check.
        F.TextBox18.Text = "ProductOut"
        ' A tap on a check box sets CheckState; on Mono only that raises CheckStateChanged.
        Format.CheckState = CheckState.Checked : Columns.CheckState = CheckState.Checked
        Click(F.MenuItem108, Replies)
    End Sub

    <Fact>
    Public Sub OpensOnEmptyDataFolder()
        Fresh()
        Dim F = Open()
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.True(F.Panelp2.Visible)
        F.Close()
    End Sub

    <Fact>
    Public Sub NewThenSaveListsProductsInKeyOrder()
        Fresh()
        Dim F = Open()
        SaveProduct(F, "P2", "Tea", MsgBoxResult.Yes)
        Assert.Contains("1/1", F.Text)
        SaveProduct(F, "P1", "Milk", MsgBoxResult.Yes)
        ' P1 sorts ahead of the earlier P2, so the record just saved is now 1 of 2.
        Assert.Contains("1/2", F.Text)
        Dim Lines = ReadRecords("Data\DalderixProductData.txt")
        Assert.Equal(2, Lines.Length)
        Assert.StartsWith("^P1", Lines(0))
        Assert.StartsWith("^P2", Lines(1))
        F.Close()
    End Sub

    <Fact>
    Public Sub RepeatedNumberSaysDataRepeat()
        Fresh()
        Dim F = Open()
        SaveProduct(F, "P1", "Tea", MsgBoxResult.Yes)
        SaveProduct(F, "P1", "Milk", MsgBoxResult.Ok)
        Assert.Equal("Data repeat", Shown.Last)
        Assert.Single(ReadRecords("Data\DalderixProductData.txt"))
        F.Close()
    End Sub

    <Fact>
    Public Sub TrialRefusesThe31stRecord()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Enumerable.Range(10, 30).Select(Function(i) Rec("P" & i, "N")).ToArray())
        Dim F = Open()
        SaveProduct(F, "P99", "Tea", MsgBoxResult.Ok)
        Assert.Equal("The trail version is limited to 30 records", Shown.Last)
        Assert.Equal(30, ReadRecords("Data\DalderixProductData.txt").Length)
        F.Close()
    End Sub

    <Fact>
    Public Sub PickersCopyTheChosenRowIntoTheBox()
        Fresh()
        Dim F = Open()
        Click(F.MenuItem11)
        ' Button1 opens the unit picker, which lists Pcs and Kg under MainMenu313.
        Click(F.Button1)
        Assert.Equal(F.MainMenu313, F.Menu)
        Assert.Equal({"Pcs", "Kg"}, F.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
        F.ListView1.Items(1).Focused = True : F.ListView1.Items(1).Selected = True
        Click(F.MenuItem315)
        Assert.Equal("Kg", F.TextBox3.Text)
        Assert.Equal(F.MainMenu6, F.Menu)
        Click(F.Button3)
        ' MenuItem314 leaves the picker opened by Button3 without copying anything, so TextBox8
        ' stays empty and Panel4 is shown.
        Click(F.MenuItem314)
        Assert.Equal("", F.TextBox8.Text)
        Assert.True(F.Panel4.Visible)
        F.Close()
    End Sub

    <Fact>
    Public Sub CalculatorResultLandsInThePriceBox()
        Fresh()
        Dim F = Open()
        Click(F.MenuItem11)
        Click(F.Button5)
        Dim C = Application.OpenForms.OfType(Of SmartCalculate).Single()
        C.TextBox1.Text = "2*3.5"
        Click(C.MenuItem2)
        ' DoEvents lets the result reach the product form: 2 times 3.5 lands in the second price
        ' box as 7.00.
        Application.DoEvents()
        Assert.Equal("7.00", F.TextBox6.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub ScrollTapSelectsAndSecondTapOpensEdit()
        Dim F = SevenProducts()
        F.VScrollBar1.Value = 2 : Application.DoEvents()
        Assert.Contains("3/7", F.Text)
        ' A tap at y 110 is row 2 of the 50-pixel rows, so under top index 2 it selects record 5.
        ' A second tap opens that record.
        Tap(F.PictureBox3, 10, 110)
        Assert.Contains("5/7", F.Text)
        Assert.Equal(F.MainMenu1, F.Menu)
        Tap(F.PictureBox3, 10, 110)
        Assert.Equal(F.MainMenu7, F.Menu)
        Assert.Equal("P5", F.TextBox1.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchFindsAnyCaseDoneReturnsToTheProductAndExportsOnlyResults()
        Dim F = SevenProducts()
        File.Delete(DataFile("ProductOut.csv"))
        Click(F.MenuItem9)
        F.TextBox312.Text = "tEa"
        Click(F.MenuItem313)
        Assert.Equal(F.MainMenu314, F.Menu)
        Assert.Contains("1/2", F.Text)
        ' MenuItem326 opens export from the results, so the CSV holds only P6 and P7, with each
        ' value quoted.
        Click(F.MenuItem326)
        Export(F, F.CheckBox7, F.CheckBox2, MsgBoxResult.Yes)
        Assert.Equal({"""P6"",""Green TEA"",""2.50""", """P7"",""Tea pot"",""2.50"""}, File.ReadAllLines(DataFile("ProductOut.csv")))
        Click(F.MenuItem107)
        Assert.Equal(F.MainMenu314, F.Menu)
        Click(F.MenuItem316)
        Assert.Equal(F.MainMenu1, F.Menu)
        ' Done returns to the full list on the first result, P6, at 6 of 7.
        Assert.Contains("6/7", F.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub SearchHistoryReturnsATerm()
        Dim F = SevenProducts()
        Click(F.MenuItem9)
        F.TextBox312.Text = "Rice"
        Click(F.MenuItem313)
        Click(F.MenuItem316)
        Click(F.MenuItem9)
        F.TextBox312.Text = ""
        ' With an empty term, Button6 shows the search history in the same picker used for units.
        Click(F.Button6)
        Assert.Equal(F.MainMenu313, F.Menu)
        Assert.Equal("Rice", F.ListView1.Items(0).Text)
        Click(F.MenuItem315)
        ' Picking a history row fills the search box and returns to the search menu.
        Assert.Equal("Rice", F.TextBox312.Text)
        Assert.Equal(F.MainMenu312, F.Menu)
        F.Close()
    End Sub

    <Fact>
    Public Sub ExportWritesEachFormatAndColumnChoiceAndRemembersIt()
        Dim F = SevenProducts()
        For Each Ext In {"txt", "xml"}
            File.Delete(DataFile("ProductOut." & Ext))
        Next
        Click(F.MenuItem8)
        Export(F, F.CheckBox6, F.CheckBox1, MsgBoxResult.Yes)
        ' All fields of P1 in file order, separated by tabs, with the last four empty.
        Dim AllFields = "P1" & vbTab & "BP1" & vbTab & "Milk" & vbTab & "pc" & vbTab & "2.50" & vbTab & "1.00" & vbTab & vbTab & vbTab & vbTab
        Assert.Equal(AllFields, File.ReadAllLines(DataFile("ProductOut.txt"))(0))
        ' The last reply, No, declines the overwrite, so the file keeps the all-fields line.
        Export(F, F.CheckBox6, F.CheckBox3, MsgBoxResult.Yes, MsgBoxResult.No)
        Assert.Equal("Do you want to overwrite existing file?", Shown.Last)
        Assert.Equal(AllFields, File.ReadAllLines(DataFile("ProductOut.txt"))(0))
        Export(F, F.CheckBox8, F.CheckBox3, MsgBoxResult.Yes)
        Dim X = Xml.Linq.XDocument.Load(DataFile("ProductOut.xml"))
        Dim P = X.Root.Elements.First()
        ' The CheckBox3 column choice gives number, barcode, name and sale price as attributes.
        Assert.Equal({"ProductNo=""P1""", "Barcode=""BP1""", "ProductName=""Milk""", "SalePrice=""2.50"""}, P.Attributes.Select(Function(a) a.ToString()))
        Click(F.MenuItem107)
        Click(F.MenuItem8)
        Assert.True(F.CheckBox8.Checked And F.CheckBox3.Checked And Not F.CheckBox1.Checked)
        F.Close()
    End Sub

    <Fact>
    Public Sub EmailRecordsTheMailCommandForTheExportedFile()
        Dim Log = Path.GetTempFileName()
        ' The mail command line is expected in the temporary file named by TMAIL_LOG.
        Environment.SetEnvironmentVariable("TMAIL_LOG", Log)
        Dim F = SevenProducts()
        File.WriteAllLines(DataFile("Data\MailAddressPro.txt"), {"shop@example.org", "Products", "See file"})
        File.Delete(DataFile("ProductOut.txt"))
        Click(F.MenuItem8)
        Export(F, F.CheckBox6, F.CheckBox1, MsgBoxResult.Yes)
        Click(F.MenuItem53)
        ' The log may fill only after the click returns, so the test polls every 100 ms up to 50
        ' times, five seconds in all.
        For i = 1 To 50
            If File.ReadAllText(Log) <> "" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Matches("^-service EMAIL -to shop@example.org -subject Products -body See file -attach .*ProductOut\.txt$", File.ReadAllText(Log).Trim())
        F.Close()
    End Sub

    <Fact>
    Public Sub ImageImportViewAndDelete()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"))
        Photo("Temp\shot.jpg")
        Dim F = Open()
        Click(F.MenuItem3)
        Assert.False(F.MenuItem22.Enabled)
        Click(F.MenuItem14)
        Assert.Equal(F.MainMenu3, F.Menu)
        ' Folders are children of the first tree node. Choosing Temp lists shot.jpg, and selecting
        ' it puts a byte count in Label12.
        F.TreeView2.SelectedNode = F.TreeView2.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Temp")
        F.ListView2.Items(0).Focused = True : F.ListView2.Items(0).Selected = True
        Assert.Contains("Bytes", F.Label12.Text)
        ' MenuItem20 copies the photo into Photos under the product number, enables view and
        ' delete, and returns to editing.
        Click(F.MenuItem20)
        Assert.True(File.Exists(DataFile("Photos\P1.jpg")))
        Assert.True(F.MenuItem22.Enabled And F.MenuItem23.Enabled)
        Assert.Equal(F.MainMenu7, F.Menu)
        Click(F.MenuItem22)
        Assert.Equal(F.MainMenu2, F.Menu)
        Assert.Equal("P1.jpg", F.Label16.Text)
        Assert.NotNull(F.PictureBox1.Image)
        Click(F.MenuItem18)
        Assert.Equal(F.MainMenu7, F.Menu)
        ' MenuItem77 goes back to the list, where MenuItem26 views the photo of the selected
        ' record.
        Click(F.MenuItem77)
        Click(F.MenuItem26)
        Assert.Equal(F.MainMenu2, F.Menu)
        Click(F.MenuItem18)
        Click(F.MenuItem29, MsgBoxResult.Yes)
        Assert.False(File.Exists(DataFile("Photos\P1.jpg")))
        ' Once the photo is deleted, viewing it shows a message and stays on the list menu.
        Click(F.MenuItem26)
        Assert.Equal("Image file not found.", Shown.Last)
        Assert.Equal(F.MainMenu1, F.Menu)
        F.Close()
    End Sub

    <Fact>
    Public Sub UpdateWithAChangedNumberMovesThePhoto()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"), Rec("P2", "Salt"))
        Photo("Photos\P1.jpg")
        Dim F = Open()
        Click(F.MenuItem3)
        F.TextBox1.Text = "P3"
        ' In this form MenuItem76 saves the update: P1 becomes P3 and moves after P2, and its
        ' photo is renamed from P1.jpg to P3.jpg.
        Click(F.MenuItem76, MsgBoxResult.Yes)
        Assert.Equal({Rec("P2", "Salt"), Rec("P1", "Milk").Replace("^P1", "^P3")}, ReadRecords("Data\DalderixProductData.txt"))
        Assert.False(File.Exists(DataFile("Photos\P1.jpg")))
        Assert.True(File.Exists(DataFile("Photos\P3.jpg")))
        F.Close()
    End Sub

    <Fact>
    Public Sub ALineBreakAtTheStartOfTheWindowBackDoesNotHang()
        ' Delete: the 2048 bytes before the page's top record begin with the CR LF ahead of P2.
        Fresh()
        ' LongRec P2 plus its CR LF is 2046 bytes, so the last two of the 2048 bytes reach back
        ' into the line break after P1.
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"), LongRec("P2", 2044), Rec("P3", "Rice"), Rec("P4", "Oil"),
                     Rec("P5", "Soap"), Rec("P6", "Tea"), Rec("P7", "Salt"))
        Dim F = Open()
        F.VScrollBar1.Value = 2 : Application.DoEvents()
        ' Deleting P3 at top index 2 leaves P2 on top at 2 of 6.
        Click(F.MenuItem25, MsgBoxResult.Yes, MsgBoxResult.Yes)
        Assert.Equal(6, ReadRecords("Data\DalderixProductData.txt").Length)
        Assert.Contains("2/6", F.Text)
        F.Close()
        ' Done on the add form: the last 4096 bytes begin with a CR LF and hold five of them.
        Fresh()
        ' P5 with its CR LF is 1025 bytes and P2 to P4 are 1023 bytes each, 4094 in all. The last
        ' 4096 bytes therefore begin with the CR LF that ends P1.
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"), LongRec("P2", 1021), LongRec("P3", 1021), LongRec("P4", 1021), LongRec("P5", 1023))
        F = Open()
        Click(F.MenuItem11)
        Click(F.MenuItem16)
        Assert.Contains("5/5", F.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub PriceThatIsNoNumberIsRefusedOnSaveAndUpdate()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"))
        Dim F = Open()
        Click(F.MenuItem11)
        F.TextBox1.Text = "P2" : F.TextBox2.Text = "Tea" : F.TextBox5.Text = "1..2"
        Click(F.MenuItem68)
        Assert.Equal("Only numeric character", Shown.Last)
        Click(F.MenuItem16)
        Click(F.MenuItem3)
        F.TextBox6.Text = "1-2"
        ' Here MenuItem76 updates, and a price of 1-2 is refused as well.
        Click(F.MenuItem76)
        Assert.Equal("Only numeric character", Shown.Last)
        Assert.Equal({Rec("P1", "Milk")}, ReadRecords("Data\DalderixProductData.txt"))
        F.Close()
    End Sub

    <Fact>
    Public Sub CaretThatOpensRecordsIsRefusedOnSave()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"), Rec("P3", "Salt"))
        Dim F = Open()
        Click(F.MenuItem11)
        ' Every record begins with a caret, so one in TextBox9 is refused and P1 and P3 stay
        ' unchanged.
        F.TextBox1.Text = "P2" : F.TextBox2.Text = "Tea" : F.TextBox9.Text = "2^3 pack"
        Click(F.MenuItem68, MsgBoxResult.Yes)
        Assert.StartsWith("Don't including characters.", Shown.Last)
        Assert.Equal({Rec("P1", "Milk"), Rec("P3", "Salt")}, ReadRecords("Data\DalderixProductData.txt"))
        F.Close()
    End Sub

    <Fact>
    Public Sub ScrollInAFileOverAMillionBytesLoadsTheRecordAtEachChunkStart()
        ' 80-byte lines: the 100000-byte chunks from byte 3 start at P1250's "^", at the LF
        ' before P2500 and inside P3749.
        Fresh()
        ' Lines are 78 characters plus CR LF, 80 bytes each, except 81 bytes for P01300 and 82 for
        ' P02600. Those extra bytes move the second and third chunk starts off the record starts.
        WriteRecords("Data\DalderixProductData.txt", Enumerable.Range(0, 12600).Select(
            Function(i) LongRec("P" & i.ToString("00000"), If(i = 1300, 79, If(i = 2600, 80, 78)))).ToArray())
        Dim F = Open()
        ' Each group of three checks the records before, at and after a chunk start, and 12599 is
        ' the last record. Scrolling to V puts record V on top.
        For Each V In {1249, 1250, 1251, 2499, 2500, 2501, 3749, 3750, 12599}
            F.VScrollBar1.Value = V : Application.DoEvents()
            Click(F.MenuItem3)
            Assert.Equal("P" & V.ToString("00000"), F.TextBox1.Text)
            Click(F.MenuItem77)
        Next
        F.Close()
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheRecordAndItsPhoto()
        Fresh()
        WriteRecords("Data\DalderixProductData.txt", Rec("P1", "Milk"), Rec("P2", "Salt"))
        Photo("Photos\P1.jpg")
        Dim F = Open()
        ' The first record, P1, is the one deleted along with its photo, which leaves 1 of 1.
        Click(F.MenuItem25, MsgBoxResult.Yes, MsgBoxResult.Yes)
        Assert.Equal({Rec("P2", "Salt")}, ReadRecords("Data\DalderixProductData.txt"))
        Assert.False(File.Exists(DataFile("Photos\P1.jpg")))
        Assert.Contains("1/1", F.Text)
        F.Close()
    End Sub
End Class
