Imports System.IO
Imports System.Text

''' <summary>
''' The stock file's list and records: a stock record is
''' "^No ~yyyymmddHHmmss~|Barcode~Name~Unit~Quantity~Price~Amount~Class~Location~" and its key the
''' text up to the second "~". RecordFile is the stock file, TempRecordFile the temp file,
''' OpenTextDir2 the product file.
''' </summary>
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
    Private TabA As Integer
    Private TitlePrefix As String
    Private ChunkCounts As String
    Private LastTapKey As String
    Private LastTapTime As Integer

    Private Sub dalderixInventorySto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Point1 As New Point
        Tab9 = 0 : Tab21 = 0 : ButtomRecord = -1
        RecordLine = "" : SelectedKey = "" : SelectedRecord = ""
        TempRecordFile = OpenDataDirData & "\TempProductData.txt"
        Panel2.Location = Point1 : Panel2.Visible = True
        MenuItem20.Checked = True
        Label11.Text = Translate("File", LanguageMark)
        Label21.Text = Translate("Create or open inventory file", LanguageMark)
        MenuItem12.Text = Translate("Done", LanguageMark)
        MenuItem13.Text = Translate("Menu", LanguageMark)
        MenuItem14.Text = Translate("New", LanguageMark)
        MenuItem15.Text = Translate("List", LanguageMark)
        MenuItem50.Text = Translate("EMail this file", LanguageMark)
        MenuItem20.Text = Translate("Import Product Saleprice", LanguageMark)
        MenuItem21.Text = Translate("Import Product CostPrice", LanguageMark)
        MenuItem31.Text = Translate("Alarm(ProductNo repeat)", LanguageMark)
        MenuItem1.Text = Translate("Done", LanguageMark)
        MenuItem2.Text = Translate("Menu", LanguageMark)
        MenuItem11.Text = Translate("New", LanguageMark)
        MenuItem6.Text = Translate("New(protect)", LanguageMark)
        MenuItem3.Text = Translate("Edit", LanguageMark)
        MenuItem37.Text = Translate("Image", LanguageMark)
        MenuItem55.Text = Translate("View image", LanguageMark)
        MenuItem56.Text = Translate("Import photograph", LanguageMark)
        MenuItem57.Text = Translate("Delete image", LanguageMark)
        MenuItem58.Text = Translate("MMS to", LanguageMark)
        MenuItem9.Text = Translate("Search", LanguageMark)
        MenuItem25.Text = Translate("Delete", LanguageMark)
        MenuItem8.Text = Translate("Export", LanguageMark)
        MenuItem23.Text = Translate("Total", LanguageMark)
        Label9.Text = Translate("ProductNo", LanguageMark)
        Label1.Text = Translate("ProductName", LanguageMark)
        Label2.Text = Translate("Unit", LanguageMark)
        Label7.Text = Translate("Barcode", LanguageMark)
        Label5.Text = Translate("Quantity", LanguageMark)
        Label3.Text = Translate("Price", LanguageMark)
        Label4.Text = Translate("Amount", LanguageMark)
        Label8.Text = Translate("Class", LanguageMark)
        Label6.Text = Translate("Location", LanguageMark)
        Label10.Text = Translate("Date", LanguageMark)
        FillerS7 = Translate("Inventory", LanguageMark)
        Me.Text = FillerS7
        ReadOpen()
        Menu = MainMenu2
        TextBox10.Focus()
    End Sub

    ''' <summary>
    ''' Lists the files of Stock\ in ListView2; picking one names it in TextBox10.
    ''' </summary>
    Public Function ReadOpen()
        ListView2.Columns.Clear()
        ListView2.Items.Clear()
        ListView2.Font = New Font("Arial", 10, FontStyle.Regular)
        ListView2.FullRowSelect = True
        ListView2.Columns.Add(New ColHeader(Translate("File", LanguageMark), 236, HorizontalAlignment.Left, True))
        For Each StockFile As FileInfo In New DirectoryInfo(OpenDataDirStock).GetFiles()
            ListView2.Items.Add(New ListViewItem(StockFile.Name))
        Next
        ListView2.Columns(0).Text = Translate("File", LanguageMark) & ":" & ListView2.Items.Count
    End Function

    ''' <summary>
    ''' List: opens the stock file named in TextBox10 (".txt" added to a name without a dot); a file
    ''' not there yet is created by the first save.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        Dim Point1 As New Point
        If Trim(TextBox10.Text) = "" Then Exit Sub
        If TextBox10.Text.IndexOf(".") < 0 Then
            RecordFile = OpenDataDirStock & "\" & Trim(TextBox10.Text) & ".txt"
        Else
            RecordFile = OpenDataDirStock & "\" & Trim(TextBox10.Text)
        End If
        OpenTextDir1c = RecordFile
        TempRecordFile = OpenDataDirData & "\TempProductData.txt"
        TitlePrefix = Trim(TextBox10.Text) & " "
        RecordLine = "" : SelectedKey = "" : SelectedRecord = ""
        SelectedRow = 0 : TopIndex = 0 : DataSeqNo = 0 : DataLong = 0 : ButtomRecord = -1 : TopOffset = 3
        If File.Exists(RecordFile) Then
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            Dim FileLength As Integer = StockReader.BaseStream.Length : StockReader.Close()
            ' Only the byte order mark: no record, so the file goes.
            If FileLength > 3 Then
                CountRecordLines()
                StockReader = New StreamReader(RecordFile, Encoding.UTF8)
                StockReader.BaseStream.Position = 3 : RecordLine = Trim(StockReader.ReadLine())
            Else
                File.Delete(RecordFile)
            End If
        End If
        Panel2.Visible = False
        Panelp2.Location = Point1 : Panelp2.Visible = True
        PictureBox3.Location = Point1
        ListBitmap = New Bitmap(480, 264)
        Menu = MainMenu1
        If ButtomRecord >= 0 Then
            InitDraw3()
        Else
            PictureBox3.Image = MakeWhiteBitmap(Color.White, 10, 30)
            Me.Text = TitlePrefix & "0/0"
        End If
        Label22.Focus()
    End Sub

    ''' <summary>
    ''' Done on the list: back to the file list, which shows a file the saves created.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ReadOpen()
        Panelp2.Visible = False
        Panel2.Visible = True
        Me.Text = FillerS7
        Menu = MainMenu2
        TextBox10.Focus()
    End Sub

    ''' <summary>
    ''' Done on the file list closes the screen; the search result files go first.
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        If File.Exists(OpenDataDirData & "\DalderixProductDataTemp.txt") Then File.Delete(OpenDataDirData & "\DalderixProductDataTemp.txt")
        If File.Exists(OpenDataDirData & "\DalderixProductDataTemp3.txt") Then File.Delete(OpenDataDirData & "\DalderixProductDataTemp3.txt")
        Me.Close()
    End Sub

    ''' <summary>
    ''' Counts records as CR bytes from offset 3, as the product screen's CountRecordLines: DataLong,
    ''' ButtomRecord and ButtomRecord6, RecordFileLength the file length; above 1,000,000 bytes ChunkCounts keeps
    ''' the running count at the end of each 100000-byte chunk in 7 digits.
    ''' </summary>
    Public Function CountRecordLines()
        RecordFileLength = CountRecords(RecordFile, ChunkCounts)
        ButtomRecord = DataLong : ButtomRecord6 = DataLong + 1
    End Function

    ''' <summary>
    ''' The product list's counts, as CountRecordLines counts the stock file: ADataLong, AButtomRecord,
    ''' AButtomRecord6, ALGrid1 and FillerPos1 of OpenTextDir2. DataLong is borrowed as the counter.
    ''' </summary>
    Public Function ComputeLengthA()
        Dim KeepDataLong As Integer = DataLong
        ALGrid1 = CountRecords(OpenTextDir2, FillerPos1)
        ADataLong = DataLong : AButtomRecord = DataLong : AButtomRecord6 = DataLong + 1
        DataLong = KeepDataLong
    End Function

    ''' <summary>
    ''' Counts the CR bytes of FileName from offset 3 into DataLong in 100000-byte chunks; Pos gets
    ''' the running count after each chunk when the file is over 1,000,000 bytes. Returns the length.
    ''' </summary>
    Private Function CountRecords(ByVal FileName As String, ByRef Pos As String) As Integer
        Dim FileLength, StartFindRec, tcount As Integer
        Dim FindArea(100000) As Byte
        DataLong = 0 : Pos = ""
        StockReader = New StreamReader(FileName, Encoding.UTF8)
        FileLength = StockReader.BaseStream.Length : StockReader.Close()
        StartFindRec = 3
        Do
            StockReader = New StreamReader(FileName, Encoding.UTF8)
            StockReader.BaseStream.Seek(StartFindRec, SeekOrigin.Begin)
            tcount = 100000
            If StartFindRec + 100000 > FileLength Then
                tcount = FileLength - StartFindRec : ReDim FindArea(tcount)
            End If
            StockReader.BaseStream.Read(FindArea, 0, tcount) : StockReader.Close()
            CountLineEnds(FindArea)
            If FileLength > 1000000 Then Pos = Pos & DataLong.ToString("0000000")
            StartFindRec = StartFindRec + 100000
        Loop Until StartFindRec >= FileLength
        Return FileLength
    End Function

    ''' <summary>
    ''' Adds the CR bytes of list to DataLong and returns the running total.
    ''' </summary>
    Function CountLineEnds(ByVal list() As Byte) As Integer
        Dim Index As Integer
        For Index = 0 To list.Length - 1
            If list(Index) = 13 Then DataLong = DataLong + 1
        Next
        Return DataLong
    End Function


    ''' <summary>
    ''' Returns the byte offset of the (Posin + 1)-th Marker after the byte order mark of Sfn, or -1.
    ''' DataLong is borrowed as the counter and put back.
    ''' </summary>
    Public Function RecordOffset(ByVal Sfn As String, ByVal Posin As Integer, ByVal Marker As String)
        Dim Find1, ReadTot, linew, getchar, tempvar As Integer
        Dim list(100000) As Byte
        tempvar = DataLong
        DataLong = -1
        Dim read1 As New StreamReader(Sfn, Encoding.UTF8)
        ReadTot = read1.BaseStream.Length : read1.Close()
        linew = 3
        Do
            Dim finfo1 As New StreamReader(Sfn, Encoding.UTF8)
            finfo1.BaseStream.Seek(linew, 0)
            getchar = 100000
            If linew + 100000 > ReadTot Then
                getchar = ReadTot - linew : ReDim list(getchar)
            End If
            finfo1.BaseStream.Read(list, 0, getchar) : finfo1.Close()
            Find1 = FindRecordMark(list, Posin, Marker)
            If Find1 < 0 Then linew = linew + 100000
        Loop Until linew >= ReadTot Or Find1 >= 0
        DataLong = tempvar
        If Find1 >= 0 Then Return linew + Find1
        Return -1
    End Function

    ''' <summary>
    ''' As RecordOffset, from byte ComePos with the count preset to ComeBefore.
    ''' </summary>
    Public Function RecordOffsetFrom(ByVal Sfn As String, ByVal Posin As Integer, ByVal ComePos As Integer, ByVal ComeBefore As Integer)
        Dim Find1, ReadTot, linew, getchar, tempvar As Integer
        Dim list(100000) As Byte
        tempvar = DataLong
        DataLong = ComeBefore
        Dim read1 As New StreamReader(Sfn, Encoding.UTF8)
        ReadTot = read1.BaseStream.Length : read1.Close()
        linew = ComePos
        Do
            Dim finfo1 As New StreamReader(Sfn, Encoding.UTF8)
            finfo1.BaseStream.Seek(linew, 0)
            getchar = 100000
            If linew + 100000 > ReadTot Then
                getchar = ReadTot - linew : ReDim list(getchar)
            End If
            finfo1.BaseStream.Read(list, 0, getchar) : finfo1.Close()
            Find1 = FindRecordMark(list, Posin, "^")
            If Find1 < 0 Then linew = linew + 100000
        Loop Until linew >= ReadTot Or Find1 >= 0
        DataLong = tempvar
        If Find1 >= 0 Then Return linew + Find1
        Return -1
    End Function

    ''' <summary>
    ''' Counts Marker bytes of list into DataLong; returns the index where DataLong reaches Posin1, or -1.
    ''' </summary>
    Public Function FindRecordMark(ByVal list() As Byte, ByVal Posin1 As Integer, ByVal Marker As String) As Int32
        Dim lin23 As Integer
        Dim str1() As Byte = Encoding.UTF8.GetBytes(Marker)
        For lin23 = 0 To list.Length - 1
            If list(lin23) = str1(0) Then
                DataLong = DataLong + 1
                If Posin1 = DataLong Then Return lin23
            End If
        Next lin23
        Return -1
    End Function

    ''' <summary>
    ''' As the product screen's: the index of value in list, or -1; when DirS0 holds a character from
    ''' 65 to 255 each byte may also be the byte of DirS0 upper-cased.
    ''' </summary>
    Function FindSequence(ByVal list() As Byte, ByVal value() As Byte) As Integer
        Dim index, index2, startIndex, pos, nextStart As Integer
        Dim ToFind() As Byte = value
        For index = 0 To DirS0.Length - 1
            If AscW(DirS0.Substring(index, 1)) > 64 And AscW(DirS0.Substring(index, 1)) < 256 Then
                ToFind = Encoding.UTF8.GetBytes(DirS0.ToUpper()) : Exit For
            End If
        Next
        startIndex = -1
        For index = 0 To list.Length - 1
            If list(index) = value(0) Or list(index) = ToFind(0) Then startIndex = index : Exit For
        Next
        While startIndex <> -1 AndAlso list.Length - startIndex >= value.Length
            pos = 0
            For index2 = 0 To value.Length - 1
                If value(index2) <> list(startIndex + index2) And ToFind(index2) <> list(startIndex + index2) Then Exit For
                pos = pos + 1
            Next
            If pos = value.Length Then Return startIndex
            nextStart = startIndex + 1 : startIndex = -1
            For index = nextStart To list.Length - 1
                If list(index) = value(0) Or list(index) = ToFind(0) Then startIndex = index : Exit For
            Next
        End While
        Return -1
    End Function

    ''' <summary>
    ''' The insert point of key value: the first "^" whose key's first differing byte is greater, or -1.
    ''' </summary>
    Function FindSequence1(ByVal list() As Byte, ByVal value() As Byte) As Integer
        Dim index, index2, startIndex, nextStart As Integer
        startIndex = -1
        For index = 0 To list.Length - 1
            If list(index) = value(0) Then startIndex = index : Exit For
        Next
        While startIndex <> -1 AndAlso list.Length - startIndex >= value.Length
            For index2 = 0 To value.Length - 1
                If value(index2) <> list(startIndex + index2) Then Exit For
            Next
            If index2 < value.Length AndAlso value(index2) < list(startIndex + index2) Then Return startIndex
            nextStart = startIndex + 1 : startIndex = -1
            For index = nextStart To list.Length - 1
                If list(index) = value(0) Then startIndex = index : Exit For
            Next
        End While
        Return -1
    End Function
    ''' <summary>
    ''' Fills DisplayText with one page of up to five stock records and draws it with DataDraw's stock
    ''' layout (DrawMode 0). RecordLine holds the top record and StockReader stands just past it; this reads
    ''' the next four lines and closes StockReader. The selected row ("B~", the others "W~") is row SelectedRow,
    ''' or with SelectByKey the row whose key is SelectedRecord; its key goes to SelectedKey and its
    ''' line to SelectedRecord.
    ''' </summary>
    Private Sub InitDraw3()
        Dim i As Integer
        Dim p As Graphics
        Dim aa1, dd1 As String
        For i = 0 To 5
            DisplayText(i) = ""
        Next
        DisplayText(5) = CStr(0)
        DrawMode = 0
        OverSeqGameNo = 1 : QuantityNO = 1
        TileWidth = 480 : TileHeight = 264
        IgnoreScroll = 1
        VScrollBar1.Maximum = ButtomRecord - 5 + 4
        VScrollBar1.Value = TopIndex
        IgnoreScroll = 0
        VScrollBar1.BringToFront()
        aa1 = RecordLine
        For i = 0 To 4
            If i > 0 Then
                If TopIndex + i >= DataLong Then Exit For
                aa1 = StockReader.ReadLine()
            End If
            dd1 = Trim(aa1.Substring(0, aa1.IndexOf("~", aa1.IndexOf("~") + 1) + 1))
            If (SelectByKey = 0 And i = SelectedRow) Or (SelectByKey <> 0 And dd1 = SelectedRecord) Then
                SelectedRow = i
                DisplayText(i) = "B~" & aa1 & "~"
                SelectedKey = dd1
                SelectedRecord = aa1
                Me.Text = TitlePrefix & CStr(TopIndex + 1 + i) & "/" & CStr(DataLong)
            Else
                DisplayText(i) = "W~" & aa1 & "~"
            End If
        Next i
        SelectByKey = 0
        StockReader.Close()
        Dim Draw1 As New DataDraw(0)
        Draw1.setLocation(0)
        p = Graphics.FromImage(ListBitmap)
        Draw1.draw(p)
        PictureBox3.Image = ListBitmap
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Moves to the last page, as AEndPos for the product list: TopOffset ends at the page's first record.
    ''' </summary>
    Public Function EndPos()
        Dim xPos1, CountLF, OldPoint, NewPoint As Int32
        SelectedRow = 0
        TopIndex = 0
        TopOffset = 3
        If ButtomRecord > 4 Then
            TopIndex = ButtomRecord - 5
            SelectedRow = 4
            xPos1 = RecordFileLength
            NewPoint = xPos1 - 4096
            OldPoint = 4096
            If NewPoint < 0 Then
                OldPoint = 4096 + NewPoint
                NewPoint = 0
            End If
            Dim WindowBytes(OldPoint) As Byte
            Dim WindowText As String
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            StockReader.BaseStream.Seek(NewPoint, SeekOrigin.Begin)
            StockReader.BaseStream.Read(WindowBytes, 0, OldPoint)
            StockReader.Close()
            WindowText = Encoding.UTF8.GetString(WindowBytes, 0, OldPoint)
            NewPoint = WindowText.Length - 1
            CountLF = 0
            ' The sixth CR LF from the end stands before the fifth record from the end; with fewer in
            ' the window the page starts at the first record.
            Do
                OldPoint = WindowText.LastIndexOf(vbCrLf, NewPoint)
                If OldPoint >= 0 Then
                    CountLF = CountLF + 1
                    NewPoint = OldPoint - 1
                End If
            Loop Until CountLF >= 6 Or OldPoint <= 0
            If CountLF < 6 Then
                TopIndex = 0
            Else
                OldPoint = Encoding.UTF8.GetBytes(WindowText.Substring(OldPoint + 2)).Length
                TopOffset = xPos1 - OldPoint
            End If
        End If
        StockReader = New StreamReader(RecordFile, Encoding.UTF8)
        StockReader.BaseStream.Position = TopOffset
        RecordLine = StockReader.ReadLine()
        InitDraw3()
    End Function

    ''' <summary>
    ''' Loads the page at the scroll position, as the product screen's; nothing while IgnoreScroll is set.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Dim V, Vtemp1, ComePos, ComeBefore, LastSeekPos As Integer
        If IgnoreScroll <> 0 Then Exit Sub
        TopIndex = VScrollBar1.Value
        If ChunkCounts = "" Then
            TopOffset = RecordOffset(RecordFile, TopIndex, "^")
        Else
            ' ChunkCounts holds the count at the end of each 100000-byte chunk: the scan starts at the
            ' chunk before the first count above the position.
            For V = 0 To ChunkCounts.Length - 1 Step 7
                Vtemp1 = ChunkCounts.Substring(V, 7)
                If Vtemp1 > TopIndex Then
                    ComeBefore = ComePos * 100000 + 3
                    Exit For
                End If
                LastSeekPos = Vtemp1
                ComePos = ComePos + 1
            Next V
            If ComePos = 0 Then
                TopOffset = RecordOffsetFrom(RecordFile, TopIndex + 1, ComeBefore, LastSeekPos)
            Else
                TopOffset = RecordOffsetFrom(RecordFile, TopIndex, ComeBefore, LastSeekPos)
            End If
        End If
        If TopOffset < 3 Then TopOffset = 3
        StockReader = New StreamReader(RecordFile, Encoding.UTF8)
        StockReader.BaseStream.Position = TopOffset
        RecordLine = StockReader.ReadLine()
        InitDraw3()
    End Sub

    ''' <summary>
    ''' A tap selects the row; a second tap within 2 s that selects the record the first one selected
    ''' opens Edit, as on the product screen.
    ''' </summary>
    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseDown
        Dim Row, TapTime As Integer
        Dim Again As Boolean
        TapTime = Now.Hour * 3600 + Now.Minute * 60 + Now.Second
        Again = LastTapTime + 2 >= TapTime
        LastTapTime = TapTime
        Row = Int(e.Y * 1.06 / 51)
        If Row >= 5 Then Row = 4
        If Row < ButtomRecord Then
            SelectedRow = Row
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            StockReader.BaseStream.Position = TopOffset
            RecordLine = StockReader.ReadLine()
            InitDraw3()
            If Again And LastTapKey = SelectedKey And Tab9 = 0 Then EditMode()
            LastTapKey = SelectedKey
        End If
    End Sub

    ''' <summary>
    ''' Shows the add form (Panel6 with Panel1) with MainMenu6: Done (MenuItem16), Save (MenuItem68).
    ''' </summary>
    Private Sub ShowAddForm()
        Dim Point1 As New Point
        Panel6.Location = Point1 : Panel1.Location = Point1
        Panel6.Visible = True : Panel1.Visible = True : Panelp2.Visible = False
        Tab5 = 6
        MenuItem16.Text = Translate("Done", LanguageMark)
        MenuItem68.Text = Translate("Save", LanguageMark)
        NewTitle = Translate("New", LanguageMark)
        Me.Text = NewTitle : Menu = MainMenu6
        TextBox1.Focus()
    End Sub

    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        TextBox1.Text = "" : TextBox2.Text = "" : TextBox3.Text = ""
        TextBox4.Text = "" : TextBox5.Text = "" : TextBox6.Text = ""
        TextBox7.Text = "" : TextBox8.Text = "" : TextBox9.Text = ""
        ShowAddForm()
    End Sub

    ''' <summary>
    ''' New(Protect): the add form filled from the selected record, its date too.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle) : Label22.Focus() : Exit Sub
        End If
        ReadData(SelectedRecord)
        ShowAddForm()
    End Sub

    ''' <summary>
    ''' Done on the add form: the list at its last page.
    ''' </summary>
    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Dim Point1 As New Point
        ListBitmap = New Bitmap(480, 264)
        Panelp2.Location = Point1 : Panelp2.Visible = True
        If ButtomRecord > 0 Then
            EndPos()
        Else
            PictureBox3.Image = MakeWhiteBitmap(Color.White, 10, 30)
            Me.Text = TitlePrefix & "0/0"
        End If
        Panel1.Visible = False : Panel6.Visible = False
        Menu = MainMenu1
        Label22.Focus()
    End Sub

    ''' <summary>
    ''' Edit: the selected record in the form with MainMenu7: Cancel (MenuItem76) and the menu
    ''' (MenuItem77) with Update (MenuItem4) and the image items.
    ''' </summary>
    Public Function EditMode()
        Dim Point1 As New Point
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Label22.Focus() : Exit Function
        End If
        ReadData(SelectedRecord)
        FillerMeText = Me.Text
        Panelp2.Visible = False
        Panel6.Location = Point1 : Panel1.Location = Point1
        Panel6.Visible = True : Panel1.Visible = True
        Menu = MainMenu7
        MenuItem76.Text = Translate("Cancel", LanguageMark)
        MenuItem77.Text = Translate("Menu", LanguageMark)
        MenuItem4.Text = Translate("Update", LanguageMark)
        MenuItem10.Text = Translate("Import photograph", LanguageMark)
        MenuItem39.Text = Translate("Import image file", LanguageMark)
        MenuItem41.Text = Translate("View image", LanguageMark)
        MenuItem42.Text = Translate("Delete image", LanguageMark)
        ' The photo is named by the key without "^", spaces and "~".
        Filler = OpenDataDirStockPhoto & "\" & SelectedKey.Replace("~", "").Replace(" ", "").Substring(1) & ".jpg"
        MenuItem41.Enabled = File.Exists(Filler) : MenuItem42.Enabled = File.Exists(Filler)
        Tab5 = 7
        TextBox1.Focus()
    End Function

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        EditMode()
    End Sub

    ''' <summary>
    ''' Cancel in Edit: the list again at its page, as the product screen's Cancel.
    ''' </summary>
    Private Sub MenuItem76_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem76.Click
        Dim Point1 As New Point
        ListBitmap = New Bitmap(480, 264)
        Panelp2.Location = Point1 : Panelp2.Visible = True
        If TopIndex < 1 Then
            SelectedRow = 0 : TopIndex = 0 : DataSeqNo = 0 : TopOffset = 3
        End If
        StockReader = New StreamReader(RecordFile, Encoding.UTF8)
        StockReader.BaseStream.Position = TopOffset
        RecordLine = StockReader.ReadLine()
        InitDraw3()
        Panel1.Visible = False : Panel6.Visible = False
        Menu = MainMenu1
        Label22.Focus()
    End Sub
End Class
