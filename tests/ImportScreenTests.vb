''' <summary>
''' Drives the product import screen the way a user does and checks the product file it writes. Each
''' test lays down one source file with Prepare. Open then selects that folder and its only file.
''' The test picks a format from the menu, may edit the mapping or options, and runs the import. The
''' product records are read back and compared whole: sorted by product number, prices at two
''' decimals, missing fields empty.
''' </summary>
<Collection("Screens")>
Public Class ImportScreenTests
    ''' <summary>
    ''' Prepare deletes this folder with its contents before each test, so ListView1.Items(0) in
    ''' Open is the file just written.
    ''' </summary>
    Private Const Folder As String = "/My Documents/importtest"
    Private Const Products As String = "Data\DalderixProductData.txt"

    ''' <summary>Fresh data folders and one file, the only one in this test's \My Documents folder.</summary>
    Private Sub Prepare(ByVal Name As String, ByVal Content As String)
        Fresh()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, Name), Content)
    End Sub

    ''' <summary>Opens the import screen and picks the folder and its file as a user does.</summary>
    Private Function Open() As smartsaleproimport
        Dim F As New smartsaleproimport
        F.Show() : Application.DoEvents()
        ' Nodes(1) is the My Documents root, the second root node as the first test checks; the
        ' folder under it is found by its text.
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(1).Nodes.Cast(Of TreeNode).First(Function(N) N.Text = "importtest")
        ' Both flags are set together, as a tap on the row leaves them.
        F.ListView1.Items(0).Focused = True : F.ListView1.Items(0).Selected = True
        ' Lets the selection handlers run, so the date and size label is filled before a test
        ' reads it.
        Application.DoEvents()
        Return F
    End Function

    <Fact>
    Public Sub OpensWithFolderTreeAndFileDateAndSize()
        Prepare("a.csv", "P1,Pad" & vbCrLf)
        Dim F = Open()
        Assert.Equal({Path.GetFileName(Dir), "My Documents"}, F.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(N) N.Text))
        Assert.Equal("a.csv", F.ListView1.Items(0).Text)
        ' The label shows the date as year/month/day without padding, three spaces and the size:
        ' "P1,Pad" plus CR LF is 8 bytes.
        Assert.Equal(Now.Year & "/" & Now.Month & "/" & Now.Day & "   8Bytes", F.Label2.Text)
        F.Close()
    End Sub

    <Fact>
    Public Sub CsvRowsWithQuotedCommasBecomeProductsInKeyOrder()
        ' P2 comes first in the file but last in the result, and its quoted fields keep their
        ' commas.
        Prepare("a.csv", "P2,""Pen, blue"",pcs,222,""1,234.50"",1,Blue ink,Office,Shelf" & vbCrLf & "P1,Pad,pcs,111,2,1.5,A5,Office,Shelf" & vbCrLf)
        Dim F = Open()
        Click(F.MenuItem12)
        Assert.True(F.Panel3.Visible)
        ' The preview joins the parsed fields with "~", so the comma inside quotes survives and
        ' the quotes are gone.
        Assert.Equal("W~P2~Pen, blue~pcs~222~1,234.50~1~Blue ink~Office~Shelf~", DisplayText(0))
        Click(F.MenuItem19)
        Assert.Equal("Successful", Shown.Last)
        ' A .csv row maps onto the record in its own order: the seventh column (Blue ink) becomes
        ' the description, last in the record after class and location. The cost price 1 becomes
        ' 1.00, while "1,234.50" is kept as written.
        Assert.Equal({"^P1 ~|111~Pad~pcs~2.00~1.50~Office~Shelf~A5~", "^P2 ~|222~Pen, blue~pcs~1,234.50~1.00~Office~Shelf~Blue ink~"}, ReadRecords(Products))
        F.Close()
    End Sub

    ''' <summary>A .csv whose first record's quoted field runs over two lines; an .xml row without Unit.</summary>
    <Theory>
    <InlineData("a.csv", "M1,""Mug|large"",pc,701|M2,Cup,pc,702|", "^M1 ~|701~Mug large~pc~0.00~0.00~~~~")>
    <InlineData("a.xml", "<P><I><No>M1</No><N>Mug</N><U>pc</U><B>701</B></I><I><No>M2</No><N>Cup</N><B>702</B></I></P>", "^M1 ~|701~Mug~pc~0.00~0.00~~~~")>
    Public Sub CsvLineBreakInFirstRecordAndXmlMissingElementImport(ByVal Name As String, ByVal Content As String, ByVal First As String)
        ' Each "|" becomes CR LF, so in the .csv case "Mug" and "large" fall on two lines inside
        ' one quoted field; the record joins them with a space.
        Prepare(Name, Content.Replace("|", vbCrLf))
        Dim F = Open()
        Click(F.MenuItem12)
        Assert.True(F.Panel3.Visible)
        Click(F.MenuItem19)
        ' Rows of four columns get 0.00 for both prices and empty class, location and description;
        ' the .xml row without its U element gets an empty unit.
        Assert.Equal({First, "^M2 ~|702~Cup~" & If(Name = "a.csv", "pc", "") & "~0.00~0.00~~~~"}, ReadRecords(Products))
        F.Close()
    End Sub

    ''' <summary>Menu position: 2 is "Import(.txt, Tab)", 3 "Import(.txt, ,)", 4 the quoted .txt.</summary>
    <Theory>
    <InlineData(3, "T2,Tea,box,902|T1,Milk,l,901", "Milk")>
    <InlineData(2, "T2\tTea, hot\tbox\t902|T1\tMilk, cold\tl\t901", "Milk, cold")>
    <InlineData(3, "T2~Tea, hot~box~902|T1~Milk, cold~l~901|T3~Salt~kg~903", "Milk, cold")>
    <InlineData(4, """T2"",""Tea, hot"",""box"",""902""|""T1"",""Milk, cold"",""l"",""901""", "Milk, cold")>
    Public Sub TextFileRowsBecomeProducts(ByVal Item As Integer, ByVal Lines As String, ByVal Name As String)
        ' The data writes \t for a tab and | for a line break; a final CR LF ends the last row.
        Prepare("a.txt", Lines.Replace("\t", vbTab).Replace("|", vbCrLf) & vbCrLf)
        Dim F = Open()
        Click(F.MenuItem2.MenuItems(Item))
        Click(F.MenuItem19)
        Dim Records = ReadRecords(Products)
        ' One record per source line, none dropped or doubled: three lines in the "~" case, two in
        ' the others.
        Assert.Equal(Lines.Split("|"c).Length, Records.Length)
        ' T1 sorts before T2 whatever the line order. The tab and quoted formats keep the comma in
        ' "Milk, cold", and the three-line case splits on "~" rather than the comma.
        Assert.Equal("^T1 ~|901~" & Name & "~l~0.00~0.00~~~~", Records(0))
        F.Close()
    End Sub

    <Fact>
    Public Sub XmlExportImportsWithTheRememberedMapping()
        Prepare("a.xml", "<?xml version=""1.0""?><ProductData>" &
            "<ProductData ProductNo=""X2"" Barcode=""502"" ProductName=""Fork"" Unit=""pc"" SalePrice=""1"" CostPrice=""0.5"" Class=""Cutlery"" Location=""Drawer"" Description=""Steel"" />" &
            "<ProductData ProductNo=""X1"" Barcode=""501"" ProductName=""Knife"" Unit=""pc"" SalePrice=""2"" CostPrice=""1"" Class=""Cutlery"" Location=""Drawer"" Description=""Sharp"" /></ProductData>")
        Dim F = Open()
        Click(F.MenuItem12)
        ' Each box holds the source column of one field. The .xml attributes run ProductNo,
        ' Barcode, ProductName, Unit, SalePrice, CostPrice, Class, Location, Description. So name
        ' takes 3, unit 4, barcode 2, description 9, class 7 and location 8.
        F.TextBox2.Text = "3" : F.TextBox3.Text = "4" : F.TextBox4.Text = "2" : F.TextBox7.Text = "9" : F.TextBox8.Text = "7" : F.TextBox9.Text = "8"
        Click(F.MenuItem19)
        Assert.Equal({"^X1 ~|501~Knife~pc~2.00~1.00~Cutlery~Drawer~Sharp~", "^X2 ~|502~Fork~pc~1.00~0.50~Cutlery~Drawer~Steel~"}, ReadRecords(Products))
        F.Close()
        ' A second opening shows that the mapping typed before the import was stored and reloads
        ' into the boxes.
        F = Open()
        Click(F.MenuItem12)
        Assert.Equal({"1", "3", "4", "2", "5", "6", "9", "7", "8"}, {F.TextBox1, F.TextBox2, F.TextBox3, F.TextBox4, F.TextBox5, F.TextBox6, F.TextBox7, F.TextBox8, F.TextBox9}.Select(Function(T) T.Text))
        F.Close()
    End Sub

    ''' <summary>A ticked "First row is field name" leaves the header out; item 0 reads .csv, 3 comma .txt.</summary>
    <Theory>
    <InlineData(0, "a.csv")>
    <InlineData(3, "a.txt")>
    Public Sub TickedFirstRowIsNotImported(ByVal Item As Integer, ByVal Name As String)
        ' Without the tick the header line would be read as a product numbered "No"; with it only
        ' the three data rows remain.
        Prepare(Name, "No,Name,Unit,Barcode" & vbCrLf & "T2,Tea,box,902" & vbCrLf & "T1,Milk,l,901" & vbCrLf & "T3,Salt,kg,903" & vbCrLf)
        Dim F = Open()
        Click(F.MenuItem2.MenuItems(Item))
        F.CheckBox1.Checked = True
        Click(F.MenuItem19)
        Assert.Equal({"^T1 ~|901~Milk~l~0.00~0.00~~~~", "^T2 ~|902~Tea~box~0.00~0.00~~~~", "^T3 ~|903~Salt~kg~0.00~0.00~~~~"}, ReadRecords(Products))
        F.Close()
    End Sub

    <Theory>
    <InlineData(False, "New")>
    <InlineData(True, "Old")>
    Public Sub RepeatedNumberIsOverwrittenOrSkipped(ByVal Uncheck As Boolean, ByVal Name As String)
        Prepare("a.csv", "P1,New,pc,1" & vbCrLf & "P2,Tea,pc,2" & vbCrLf)
        ' The product file already holds P1 and P3; the import brings P1 again and a new P2.
        WriteRecords(Products, "^P1 ~|1~Old~pc~0.00~0.00~~~~", "^P3 ~|3~Salt~kg~0.00~0.00~~~~")
        Dim F = Open()
        Click(F.MenuItem12)
        ' With MenuItem3 as the screen opens, a repeated number takes the imported row; one click
        ' on it keeps the existing row instead.
        If Uncheck Then Click(F.MenuItem3)
        Click(F.MenuItem19)
        ' P3, absent from the source, survives either way, and the merged records are sorted.
        Assert.Equal({"^P1 ~|1~" & Name & "~pc~0.00~0.00~~~~", "^P2 ~|2~Tea~pc~0.00~0.00~~~~", "^P3 ~|3~Salt~kg~0.00~0.00~~~~"}, ReadRecords(Products))
        F.Close()
    End Sub

    <Fact>
    Public Sub MappingWithLettersSaysDataError()
        Prepare("a.csv", "P1,Pad" & vbCrLf)
        Dim F = Open()
        Click(F.MenuItem12)
        ' A mapping box must hold a number; "5a" stops the import before anything is written.
        F.TextBox5.Text = "5a"
        Click(F.MenuItem19)
        Assert.Equal("Data error", Shown.Last)
        ' No product file is created, so a bad mapping leaves the data as it was.
        Assert.False(File.Exists(DataFile(Products)))
        F.Close()
    End Sub

    ''' <summary>ReadSep: "~" separates when the third line holds two "~", else ",".</summary>
    <Theory>
    <InlineData("T3~Salt~kg", "W~T1~Milk, cold~l~")>
    <InlineData("T3,Salt kg", "W~T1~Milk~ cold~l~")>
    Public Sub ThirdLineChoosesTildeOrComma(ByVal Third As String, ByVal Preview As String)
        ' The first two lines contain both "~" and ",", so only the third line decides the
        ' separator.
        Prepare("a.txt", "T1~Milk, cold~l" & vbCrLf & "T2~Tea, hot~box" & vbCrLf & Third & vbCrLf)
        Dim F = Open()
        Click(F.MenuItem4)
        ' With "," as separator the first line splits into "T1~Milk" and " cold~l", and the
        ' preview joins them with "~", giving "W~T1~Milk~ cold~l~".
        Assert.Equal(Preview, DisplayText(0))
        F.Close()
    End Sub

    <Fact>
    Public Sub DoneGoesBackToTheFilesThenCloses()
        Prepare("a.csv", "P1,Pad" & vbCrLf)
        Dim F = Open()
        ' Done must leave the title as it was on the file list.
        Dim Title = F.Text
        Click(F.MenuItem12)
        Click(F.MenuItem14)
        Assert.Equal(F.MainMenu1, F.Menu)
        Assert.True(F.Panel1.Visible And Not F.Panel3.Visible)
        Assert.Equal(Title, F.Text)
        ' From the file list, MenuItem1 closes the form and disposes it.
        Click(F.MenuItem1)
        Assert.True(F.IsDisposed)
    End Sub
End Class
