''' <summary>
''' Tests the inventory screen's file view: export of the listed stock records as text, CSV or XML,
''' mailing, day and month totals, and a photo per record. Open writes four fixed records into
''' Stock\May.txt and lists that file. Search runs a text search on it. Export fills the export
''' panel and confirms it with the given replies. Attributes, Pink and MailLog read back the files,
''' images and mail calls the screen produced.
''' </summary>
<Collection("Screens")>
Public Class InventoryExportTests
    Private Shared Function Rec(ByVal No As String, ByVal Stamp As String, ByVal Quantity As String, ByVal Amount As String) As String
        ' Barcode is "B" plus the number and the price is 2.00, so each amount is twice its
        ' quantity.
        Return "^" & No & " ~" & Stamp & "~|B" & No & "~Name~pc~" & Quantity & "~2.00~" & Amount & "~Food~Shelf~"
    End Function

    ''' <summary>Four records: P1 and P2 on 5 January, P1 on 7 January, P1 on 1 February.</summary>
    Private Shared Function Open() As dalderixInventorySto
        Fresh()
        WriteRecords("Stock\May.txt", Rec("P1", "20240105101010", "2.00", "4.00"), Rec("P1", "20240107090000", "5.00", "10.00"),
                     Rec("P1", "20240201080000", "7.00", "14.00"), Rec("P2", "20240105111111", "3.00", "6.00"))
        Dim F As New dalderixInventorySto
        F.Show() : Application.DoEvents()
        F.TextBox10.Text = "May"
        Click(F.MenuItem15)
        Return F
    End Function

    ''' <summary>Searches the listed file for Text as MenuItem313 does after MenuItem9 (history file there).</summary>
    Private Shared Sub Search(ByVal F As dalderixInventorySto, ByVal Text As String)
        ' The search history file is set to two empty lines, so every search starts from the same
        ' history.
        File.WriteAllText(DataFile("Temp\InventorySearchtext.txt"), vbCrLf & vbCrLf)
        F.TextBox312.Text = Text
        Click(F.MenuItem313)
    End Sub

    ''' <summary>Saves the export as StockOut in the program folder; Columns Nothing clears the column boxes.</summary>
    Private Shared Sub Export(ByVal F As dalderixInventorySto, ByVal Format As CheckBox, ByVal Columns As CheckBox, ByVal ParamArray Replies() As MsgBoxResult)
        F.TextBox18.Text = "StockOut"
        ' A tap on a check box sets CheckState; on Mono only that raises CheckStateChanged.
        Format.CheckState = CheckState.Checked
        For Each Box In {F.CheckBox1, F.CheckBox2, F.CheckBox3, F.CheckBox4}
            ' Every column box is set each time, so a box left checked by an earlier export cannot
            ' carry over; Nothing leaves all four unchecked.
            If Box Is Columns Then Box.CheckState = CheckState.Checked Else Box.CheckState = CheckState.Unchecked
        Next
        ' Replies answer the message boxes in order: first the question every export asks, then
        ' the overwrite question when the file exists.
        Click(F.MenuItem108, Replies)
    End Sub

    Private Shared Function Attributes(ByVal Name As String) As String()
        ' Each element of the exported XML becomes one string of its attributes in document order.
        Return Xml.Linq.XDocument.Load(DataFile(Name)).Root.Elements.Select(Function(x) String.Join(" ", x.Attributes.Select(Function(a) a.ToString()))).ToArray()
    End Function

    Private Shared Function Pink(ByVal Image As Drawing.Image) As Boolean
        Dim B = CType(Image, Drawing.Bitmap)
        ' Only the top-left 41 by 14 pixels are searched; a pink pixel there marks a listed record
        ' that has a photo, as the image test shows.
        For X = 0 To 40
            For Y = 0 To 13
                If B.GetPixel(X, Y).ToArgb() = Drawing.Color.Pink.ToArgb() Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function MailLog(ByVal Log As String, ByVal Calls As Integer) As String()
        ' The mail command runs in another process, so the log is polled up to 50 times at 100 ms,
        ' about five seconds, until it has Calls lines. After that its lines are returned as they
        ' stand.
        For i = 1 To 50
            If File.ReadAllLines(Log).Length >= Calls Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllLines(Log)
    End Function

    <Fact>
    Public Sub ExportsTheStockFileInEachFormatAndRemembersTheChoice()
        Dim F = Open()
        For Each Ext In {"txt", "csv", "xml"}
            File.Delete(DataFile("StockOut." & Ext))
        Next
        Click(F.MenuItem8)
        Assert.True(F.Panel5.Visible)
        Assert.Equal(F.MnuBar8, F.Menu)
        ' CheckBox6 is the .txt format and CheckBox1 all columns: every field tab-separated, the
        ' empty description included, one line per record.
        Export(F, F.CheckBox6, F.CheckBox1, MsgBoxResult.Yes)
        Dim AllFields = String.Join(vbTab, {"P1", "20240105101010", "BP1", "Name", "pc", "2.00", "2.00", "4.00", "Food", "Shelf", ""})
        Assert.Equal(AllFields, File.ReadAllLines(DataFile("StockOut.txt"))(0))
        Assert.Equal(4, File.ReadAllLines(DataFile("StockOut.txt")).Length)
        ' Overwrite asks; No keeps the file.
        Export(F, F.CheckBox6, F.CheckBox2, MsgBoxResult.Yes, MsgBoxResult.No)
        Assert.Equal("Do you want to overwrite existing file?", Shown.Last)
        Assert.Equal(AllFields, File.ReadAllLines(DataFile("StockOut.txt"))(0))
        Export(F, F.CheckBox7, F.CheckBox3, MsgBoxResult.Yes)
        ' CheckBox3 with .csv gives barcode and quantity, each quoted, in the file's record order.
        Assert.Equal({"""BP1"",""2.00""", """BP1"",""5.00""", """BP1"",""7.00""", """BP2"",""3.00"""}, File.ReadAllLines(DataFile("StockOut.csv")))
        Export(F, F.CheckBox8, F.CheckBox1, MsgBoxResult.Yes)
        ' In .xml each field becomes an attribute; the empty description does not appear.
        Assert.Equal("ProductNo=""P2"" Date=""20240105111111"" Barcode=""BP2"" ProductName=""Name"" Unit=""pc"" Quantity=""3.00"" Price=""2.00"" Amount=""6.00"" Class=""Food"" Location=""Shelf""", Attributes("StockOut.xml")(3))
        ' The column boxes exclude each other.
        F.CheckBox4.CheckState = CheckState.Checked
        ' Checking CheckBox4 clears CheckBox1.
        Assert.False(F.CheckBox1.Checked)
        Click(F.MenuItem107)
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.True(F.Panelp2.Visible)
        Click(F.MenuItem8)
        ' Reopening shows the format and columns of the last export (.xml and CheckBox1), not the
        ' later CheckBox4 tick that was never exported.
        Assert.True(F.CheckBox8.Checked And F.CheckBox1.Checked And Not F.CheckBox6.Checked And Not F.CheckBox4.Checked)
        F.Close()
    End Sub

    <Fact>
    Public Sub ExportsOnlyTheSearchResultsAndGoesBackToThem()
        Dim F = Open()
        For Each Ext In {"txt", "csv", "xml"}
            File.Delete(DataFile("StockOut." & Ext))
        Next
        Search(F, "p2")
        Assert.Equal(F.MainMenu614, F.Menu)
        Click(F.MenuItem627)
        Assert.True(F.Panel5.Visible)
        Export(F, F.CheckBox6, F.CheckBox4, MsgBoxResult.Yes)
        ' Only P2's record is exported; CheckBox4 gives number, barcode and quantity, with a
        ' trailing tab.
        Assert.Equal({"P2" & vbTab & "BP2" & vbTab & "3.00" & vbTab}, File.ReadAllLines(DataFile("StockOut.txt")))
        Export(F, F.CheckBox7, F.CheckBox2, MsgBoxResult.Yes)
        Assert.Equal({"""P2"",""3.00"""}, File.ReadAllLines(DataFile("StockOut.csv")))
        ' No column box checked: the number alone.
        Export(F, F.CheckBox8, Nothing, MsgBoxResult.Yes)
        Assert.Equal({"ProductNo=""P2"""}, Attributes("StockOut.xml"))
        Click(F.MenuItem107)
        ' From search results MenuItem107 returns to the results; from the file view it returns to
        ' the file view's menu.
        Assert.Equal(F.MainMenu614, F.Menu)
        F.Close()
    End Sub

    <Fact>
    Public Sub BothMailCommandsAreRecorded()
        Dim Log = Path.GetTempFileName()
        ' Set before the form opens; the mail process the screen starts inherits this environment
        ' and writes each call's arguments to the log.
        Environment.SetEnvironmentVariable("TMAIL_LOG", Log)
        Dim F = Open()
        ' Three lines: the address, the subject and the body of the mail.
        File.WriteAllLines(DataFile("Data\MailAddressInv.txt"), {"shop@example.org", "Stock", "See file"})
        Click(F.MenuItem1)
        Click(F.MenuItem50)
        ' MenuItem50 mails the listed stock file as the attachment.
        Assert.Matches("^-service EMAIL -to shop@example.org -subject Stock -body See file -attach .*Stock\\May\.txt$", MailLog(Log, 1)(0))
        Click(F.MenuItem15)
        Click(F.MenuItem8)
        File.Delete(DataFile("StockOut.txt"))
        Export(F, F.CheckBox6, F.CheckBox1, MsgBoxResult.Yes)
        Click(F.MenuItem53)
        ' MenuItem53 mails the export just written, logged as the second call.
        Assert.Matches("-attach .*StockOut\.txt$", MailLog(Log, 2)(1))
        F.Close()
    End Sub

    <Fact>
    Public Sub TotalSumsTheSelectedRecordsDayAndMonthOverTheRecordsListed()
        Dim F = Open()
        Click(F.MenuItem23)
        ' Totals for the selected first record, P1 on 5 January. The day has quantity 2 + 3 =
        ' 5.00, amount 4 + 6 = 10.00, 2 records and 2.00 of P1. January has 10.00, 20.00, 3
        ' records and 2 + 5 = 7.00 of P1; the February record is left out.
        Assert.Equal("2024/1/5~5.00~10.00~2~2.00~2024/1~10.00~20.00~3~7.00~", DisplayText(100))
        Assert.Equal(F.MainMenu315, F.Menu)
        Assert.True(F.Panel4.Visible)
        Assert.Same(TotalBitmap, F.PictureBox2.Image)
        Click(F.MenuItem327)
        Assert.Equal(F.MainMenu1, F.Menu)
        ' Selects the second row, P1 of 7 January, whose day holds only that 5.00 record.
        Tap(F.PictureBox3, 10, 60)
        Click(F.MenuItem23)
        Assert.Equal("2024/1/7~5.00~10.00~1~5.00~2024/1~10.00~20.00~3~7.00~", DisplayText(100))
        Click(F.MenuItem328)
        Assert.True(F.Panel5.Visible And Not F.Panel4.Visible)
        Click(F.MenuItem107)
        ' On search results the total counts only the records found.
        Search(F, "p1")
        Click(F.MenuItem626)
        ' On the P1 results P2's record is left out: 5 January has one record of 2.00, and January
        ' has two, totalling 7.00 and 14.00.
        Assert.Equal("2024/1/5~2.00~4.00~1~2.00~2024/1~7.00~14.00~2~7.00~", DisplayText(100))
        Click(F.MenuItem327)
        Assert.Equal(F.MainMenu614, F.Menu)
        F.Close()
    End Sub

    <Fact>
    Public Sub ImageImportViewAndDelete()
        Dim F = Open()
        Using B As New Drawing.Bitmap(8, 8)
            B.Save(DataFile("Temp\shot.jpg"), Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' The photo is named after the record's number and time stamp.
        Dim Photo = DataFile("StockPhoto\P120240105101010.jpg")
        Assert.False(Pink(F.PictureBox3.Image))
        Click(F.MenuItem3)
        ' Viewing is off while the selected record has no photo.
        Assert.False(F.MenuItem41.Enabled)
        Click(F.MenuItem39)
        Assert.Equal(F.MainMenu4, F.Menu)
        F.TreeView2.SelectedNode = F.TreeView2.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Temp")
        F.ListView3.Items(0).Focused = True : F.ListView3.Items(0).Selected = True
        ' Selecting the file shows its size.
        Assert.Contains("Bytes", F.Label20.Text)
        ' MenuItem45 copies the picked file to the record's photo name.
        Click(F.MenuItem45)
        Assert.True(File.Exists(Photo))
        Assert.Equal(F.MainMenu7, F.Menu)
        Click(F.MenuItem41)
        Assert.Equal(F.MainMenu8, F.Menu)
        Assert.Equal("P120240105101010.jpg", F.Label23.Text)
        Assert.NotNull(F.PictureBox2.Image)
        Click(F.MenuItem46)
        Assert.Equal(F.MainMenu7, F.Menu)
        Click(F.MenuItem42, MsgBoxResult.Yes)
        Assert.False(File.Exists(Photo))
        ' After deleting, viewing is off again.
        Assert.False(F.MenuItem41.Enabled)
        ' A photo copied in outside the screen is found once the image menu is opened again.
        File.Copy(DataFile("Temp\shot.jpg"), Photo)
        Click(F.MenuItem76)
        Click(F.MenuItem3)
        Assert.True(F.MenuItem41.Enabled And F.MenuItem42.Enabled)
        Click(F.MenuItem76)
        ' The pink marker in the list now shows that this record has a photo.
        Assert.True(Pink(F.PictureBox3.Image))
        Click(F.MenuItem55)
        Assert.Equal(F.MainMenu8, F.Menu)
        Click(F.MenuItem46)
        Assert.Equal(F.MainMenu1, F.Menu)
        ' MenuItem57 deletes the photo from the main menu after a Yes.
        Click(F.MenuItem57, MsgBoxResult.Yes)
        Assert.False(File.Exists(Photo))
        Assert.False(Pink(F.PictureBox3.Image))
        Click(F.MenuItem55)
        ' Viewing a record without a photo only reports it.
        Assert.Equal("Image file not found.", Shown.Last)
        F.Close()
    End Sub
End Class
