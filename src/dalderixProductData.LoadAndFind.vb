' Manages the product form's record file, a UTF-8 text file with a 3-byte byte order mark and then
' records written as lines ending in CR LF. On load, CountRecordLines and CountLineEnds count the
' lines into the shared DataLong and set ButtomRecord, and then the first record is read. The menu
' handlers switch panels and menus between browsing, new entry and edit. MenuItem6 finds a
' selected key in the file with FindSequence over overlapping byte windows and loads that line as
' the start of a new record. FindSequence1 finds the first key-prefixed position whose bytes
' compare greater than a key, and InsertRecordInTemp writes a copy of the file with one record
' spliced in at a byte offset. File access reopens RecordReader on RecordFile for each chunk, and
' offsets are counted in bytes from the start of the file.
Imports System
Imports System.Threading
Imports System.Text
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports tom = Microsoft.VisualBasic

Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form

    Private Sub SmartDalderixProductData_Activated(ByVal sender As Object, _
                         ByVal e As System.EventArgs) Handles Me.Activated
        ' CalculatorTarget picks which box receives CalculatorResult: TextBox5 for 1, TextBox6 for 2. Both are reset so
        ' the value is applied once. A zero CalculatorResult leaves the box and CalculatorTarget unchanged.
        If CalculatorTarget = 1 And CalculatorResult <> 0 Then
            ' FormatNumber here keeps a leading zero, puts negative results in parentheses and
            ' groups thousands, with DecimalPlaces digits after the point.
            TextBox5.Text = FormatNumber(CalculatorResult, DecimalPlaces, TriState.True, TriState.True, TriState.True)
            CalculatorTarget = 0 : CalculatorResult = 0
            TextBox5.Focus()
        End If
        If CalculatorTarget = 2 And CalculatorResult <> 0 Then
            TextBox6.Text = FormatNumber(CalculatorResult, DecimalPlaces, TriState.True, TriState.True, TriState.True)
            CalculatorTarget = 0 : CalculatorResult = 0
            TextBox6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Resets the browsing state, opens the product file, lays out the panels and translates the
    ''' captions before drawing the list. An exception in any of these steps goes to the catch
    ''' block, which reports it as missing data.
    ''' </summary>
    Private Sub smartpcountin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowWaitCursor() : Tab8 = 0 : Tab9 = 0 : Tab21 = 0
        RecordLine = "" : SelectedKey = "" : ImportPhotoPath = ""
        SelectedRecord = ""
        Try
            SelectedRow = 0 : TopIndex = 0
            DataSeqNo = 0 : ButtomRecord = -1
            HideWaitCursor()
            RecordFile = OpenDataDirData & "\DalderixProductData.txt"
            TempRecordFile = OpenDataDirData & "\TempProductData.txt"
            If File.Exists(RecordFile) = True Then
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                Dim tlen As Integer = RecordReader.BaseStream.Length : RecordReader.Close()
                ' A file of 3 bytes or fewer holds no more than the byte order mark, so it is
                ' deleted rather than counted, and ButtomRecord stays at -1.
                If tlen > 3 Then
                    ' CountRecordLines opens and closes RecordReader for each chunk itself, so the
                    ' reader for the first line is created only after it returns.
                    CountRecordLines()
                    RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                    ' Position 3 skips the byte order mark, and RecordLine gets the first record
                    ' line, trimmed.
                    RecordReader.BaseStream.Position = 3 : RecordLine = Trim(RecordReader.ReadLine().ToString())
                Else
                    File.Delete(RecordFile)
                End If
            End If
            ' TopOffset 3 is the byte offset of the first record, just past the byte order mark;
            ' MenuItem6 later moves it to the offset of a found key.
            Dim tpoint1 As New Point : TopOffset = 3
            tpoint1.X = 0 : tpoint1.Y = 0
            Panel1.Location = tpoint1 : Panel1.Visible = False
            Panel4.Visible = False
            Panelp2.Location = tpoint1 : Panelp2.Visible = True
            tpoint1.X = 0 : tpoint1.Y = 0
            PictureBox3.Location = tpoint1
            ListBitmap = Nothing : ListBitmap = New Bitmap(480, 276)

            MenuItem11.Text = Translate("New", LanguageMark)
            MenuItem2.Text = Translate("Menu", LanguageMark)
            MenuItem3.Text = Translate("Edit", LanguageMark)
            MenuItem1.Text = Translate("Done", LanguageMark)
            MenuItem25.Text = Translate("Delete", LanguageMark)
            MenuItem6.Text = Translate("New(protect)", LanguageMark)
            MenuItem8.Text = Translate("Export", LanguageMark)
            MenuItem9.Text = Translate("Search", LanguageMark)
            MenuItem15.Text = Translate("Image", LanguageMark)
            MenuItem26.Text = Translate("View image", LanguageMark)
            MenuItem27.Text = Translate("Import photograph", LanguageMark)
            MenuItem29.Text = Translate("Delete image", LanguageMark)
            MenuItem30.Text = Translate("MMS to", LanguageMark)
            Label9.Text = Translate("ProductNo", LanguageMark)
            Label1.Text = Translate("ProductName", LanguageMark)
            Label2.Text = Translate("Unit", LanguageMark)
            Label3.Text = Translate("CostPrice", LanguageMark)
            Label7.Text = Translate("Barcode", LanguageMark)
            Label5.Text = Translate("SalePrice", LanguageMark)
            Label4.Text = Translate("Description", LanguageMark)
            Label8.Text = Translate("Class", LanguageMark)
            Label6.Text = Translate("Location", LanguageMark)
            Me.Text = Translate("Product Data", LanguageMark)
            TitlePrefix = Translate("Product", LanguageMark)
            Menu = MainMenu1
            ' ButtomRecord stays at -1 unless CountRecordLines counted a non-empty file, so nothing
            ' is drawn without data.
            If ButtomRecord >= 0 Then
                InitDraw3()
            End If
            Label22.Focus()
        Catch ex As Exception
            ' A failure while opening or reading the file is reported with the exception text
            ' appended to the translated message, and the handler does not close the form.
            HideWaitCursor() : Filler = Translate("Create data before run this program", LanguageMark)
            MsgBox(Filler & ex.ToString, MsgBoxStyle.OkOnly, MessageTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Hides TextBox9 and shows Label10, lets pending window messages run and waits 100 ms, then
    ''' restores both, so the swapped state is drawn before input goes on. It is called after
    ''' switching to new or edit mode.
    ''' </summary>
    Public Sub ScrCls()
        TextBox9.Visible = False : Label10.Visible = True
        Application.DoEvents() : System.Threading.Thread.Sleep(100)
        TextBox9.Visible = True : Label10.Visible = False
        Label1.SendToBack()
    End Sub

    ''' <summary>
    ''' Counts records by scanning the file from offset 3 in 100000-byte chunks and counting CR
    ''' bytes. DataLong is zeroed first because CountLineEnds adds to it across chunks; ButtomRecord
    ''' gets the total and ButtomRecord6 one more. Example: a 250003-byte file is read as 100000,
    ''' 100000 and 50000 bytes from offsets 3, 100003 and 200003.
    ''' </summary>
    Public Function CountRecordLines()
        Dim FileLength As Integer, FindCount As Integer = 0, tcount As Integer
        Dim StartFindRec As Integer, tempseq As String
        ' FindArea holds one byte more than a full read fills; that spare byte stays 0 and is
        ' never a CR, so it does not change the count.
        Dim FindArea() As Byte : ReDim FindArea(100000)
        tempseq = "000000000" : DataLong = 0
        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
        FileLength = RecordReader.BaseStream.Length : RecordReader.Close()
        RecordFileLength = FileLength : StartFindRec = 3
        ' Above 1,000,000 bytes, ChunkCounts also gets the running record count at the end of each
        ' chunk as 7 zero-padded digits. For example, totals 850 and 1700 give "00008500001700".
        ' The count must fit in 7 digits for the padding to work.
        If FileLength > 1000000 Then
            ChunkCounts = ""
            Do
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(StartFindRec, SeekOrigin.Begin)
                tcount = 100000
                ' The last chunk is cut to the bytes left, and ReDim gives FindArea that new size
                ' with cleared contents, so bytes from the previous chunk are not counted again.
                If StartFindRec + 100000 > FileLength Then
                    tcount = FileLength - StartFindRec : ReDim FindArea(tcount)
                End If
                RecordReader.BaseStream.Read(FindArea, 0, tcount) : RecordReader.Close()
                FindCount = CountLineEnds(FindArea)
                ChunkCounts = ChunkCounts & tempseq.Substring(0, 7 - DataLong.ToString.Length) & DataLong.ToString
                StartFindRec = StartFindRec + 100000
            Loop Until StartFindRec >= FileLength
            ButtomRecord = DataLong : ButtomRecord6 = DataLong + 1
        Else
            ' Files up to 1000000 bytes are counted the same way but leave ChunkCounts empty.
            ChunkCounts = ""
            Do
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(StartFindRec, SeekOrigin.Begin)
                tcount = 100000
                If StartFindRec + 100000 > FileLength Then
                    tcount = FileLength - StartFindRec : ReDim FindArea(tcount)
                End If
                RecordReader.BaseStream.Read(FindArea, 0, tcount) : RecordReader.Close()
                FindCount = CountLineEnds(FindArea)
                StartFindRec = StartFindRec + 100000
            Loop Until StartFindRec >= FileLength
            ButtomRecord = DataLong : ButtomRecord6 = DataLong + 1
        End If

    End Function

    ''' <summary>
    ''' Adds one to DataLong for each byte equal to the first byte Encoding.Default gives for vbCr,
    ''' and returns the running DataLong rather than the count for this chunk alone. CR is byte 13,
    ''' and in UTF-8 no byte of a multi-byte character is below 128, so each counted byte is a real
    ''' line end.
    ''' </summary>
    Function CountLineEnds(ByVal list() As Byte) As Integer
        Dim ToFind2(0) As Byte, Index As Integer
        ToFind2 = Encoding.Default.GetBytes(vbCr)
        For Index = 0 To list.Length - 1
            If list(Index) = ToFind2(0) Then
                DataLong = DataLong + 1
            End If
        Next
        CountLineEnds = DataLong
    End Function

    ''' <summary>
    ''' Returns the index in list where the bytes of value begin, or -1 when they do not occur with
    ''' all of value inside list. DirS0 must hold the text whose UTF-8 bytes are value, because the
    ''' upper-case pattern is built from DirS0 and not from value; MenuItem6 sets DirS0 to
    ''' SelectedKey before calling.
    ''' </summary>
    Function FindSequence(ByVal list() As Byte, ByVal value() As Byte) As Integer
        Dim valueLength As Integer = value.Length
        Dim index As Integer, index2 As Integer, startIndex, pos As Integer
        Dim ToFind() As Byte, inFileAscii As Integer, upperString As String, nextStart As Integer
        ReDim ToFind(valueLength) : inFileAscii = 0
        ' Case folding is used only if DirS0 has a character with code 65 to 255, such as a Latin
        ' letter; a key made only of digits and punctuation takes the exact-byte branch.
        For index = 0 To DirS0.Length - 1
            If AscW(DirS0.Substring(index, 1)) > 64 And AscW(DirS0.Substring(index, 1)) < 256 Then
                inFileAscii = 1 : Exit For
            End If
        Next
        ' Each position may match either value's byte or the upper-case byte at the same index, so
        ' the upper-cased key must encode to as many bytes as value. Example: value ab is 97 98
        ' and ToFind AB is 65 66; in list bytes x A b the check at index 1 passes with 65 from
        ' ToFind and 98 from value, so 1 is returned. A lower-case list matches only a lower-case
        ' key.
        If inFileAscii = 1 Then
            upperString = DirS0.ToUpper()
            ToFind = Encoding.UTF8.GetBytes(upperString)
            For index = 0 To list.Length - 1
                If list(index) = value(0) Or list(index) = ToFind(0) Then startIndex = index : Exit For
            Next
            ' The walk stops once fewer than value.Length bytes remain from startIndex, so a key
            ' cut off at the end of list is not reported; after a failed comparison the scan
            ' resumes one byte past the candidate.
            While startIndex <> -1 AndAlso list.Length - startIndex >= value.Length
                pos = 0
                For index2 = 0 To value.Length - 1
                    If value(index2) <> list(startIndex + index2) And ToFind(index2) _
                       <> list(startIndex + index2) Then Exit For
                    pos = pos + 1
                Next
                If pos = value.Length Then Return startIndex
                nextStart = startIndex + 1 : startIndex = -1
                For index = nextStart To list.Length - 1
                    If list(index) = value(0) Or list(index) = ToFind(0) Then startIndex = index : Exit For
                Next
            End While
            Return -1
        Else
            For index = 0 To list.Length - 1
                If list(index) = value(0) Then startIndex = index : Exit For
            Next
            ' Same walk as above, comparing only the exact bytes of value.
            While startIndex <> -1 AndAlso list.Length - startIndex >= value.Length
                pos = 0
                For index2 = 0 To value.Length - 1
                    If value(index2) <> list(startIndex + index2) Then
                        Exit For
                    End If
                    pos = pos + 1
                Next
                If pos = value.Length Then Return startIndex
                nextStart = startIndex + 1 : startIndex = -1
                For index = nextStart To list.Length - 1
                    If list(index) = value(0) Then startIndex = index : Exit For
                Next
            End While
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the first position where a run starting with value's first byte is greater than
    ''' value at the first byte that differs, or -1 if there is none. Runs that begin with another
    ''' byte are never candidates. Example: value ab (97 98) against list aa ac: indexes 0 and 1
    ''' fail because 98 is not below 97 or 32, and at index 3 98 is below 99, so 3 is returned.
    ''' </summary>
    Function FindSequence1(ByVal list() As Byte, ByVal value() As Byte) As Integer
        Dim valueLength As Integer = value.Length
        Dim index As Integer, index2 As Integer, startIndex, pos As Integer
        Dim ToFind(valueLength) As Byte, nextStart As Integer
        startIndex = -1
        For index = 0 To list.Length - 1
            If list(index) = value(0) Then startIndex = index : Exit For
        Next
        While startIndex <> -1 AndAlso list.Length - startIndex >= value.Length
            pos = 0
            For index2 = 0 To value.Length - 1
                If value(index2) <> list(startIndex + index2) Then Exit For
                pos = pos + 1
            Next
            ' An equal key (all of it matched) is not greater, so the walk goes on.
            If pos < value.Length AndAlso value(index2) < list(startIndex + index2) Then
                Return startIndex
            End If

            nextStart = startIndex + 1 : startIndex = -1
            For index = nextStart To list.Length - 1
                If list(index) = value(0) Then
                    startIndex = index : Exit For
                End If
            Next
        End While
        Return -1
    End Function

    ''' <summary>
    ''' Opens the entry panel empty for a new product, hides the list panel and switches to
    ''' MainMenu6; Tab5 = 6 is the value MenuItem6 also sets, while EditMode sets 7.
    ''' </summary>
    Private Sub MenuItem1_Click_11(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim tpoint1 As New Point
        tpoint1.X = 0 : tpoint1.Y = 0
        Panel1.Location = tpoint1 : Panel1.Visible = True
        Panel4.Visible = True : Panelp2.Visible = False
        TextBox1.Text = "" : TextBox2.Text = ""
        TextBox3.Text = "" : TextBox4.Text = ""
        TextBox5.Text = "" : TextBox6.Text = ""
        TextBox7.Text = "" : TextBox8.Text = ""
        TextBox9.Text = ""
        Tab5 = 6 : MenuItem16.Text = Translate("Done", LanguageMark)
        MenuItem68.Text = Translate("Save", LanguageMark) : ScrCls()
        NewTitle = Translate("New", LanguageMark)
        Me.Text = NewTitle : Menu = MainMenu6
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Deletes the two temporary files in OpenDataDirData if they exist, then closes and disposes
    ''' the form.
    ''' </summary>
    Private Sub MenuItem1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        FillerSt3 = "" : Filler = OpenDataDirData & "\DalderixProductDataTemp.txt"
        If File.Exists(Filler) = True Then
            File.Delete(Filler)
        End If
        Filler = OpenDataDirData & "\DalderixProductDataTemp1.txt"
        If File.Exists(Filler) = True Then
            File.Delete(Filler)
        End If
        Me.Close() : Me.Dispose()
    End Sub

    ''' <summary>
    ''' Needs a selected record: with SelectedKey empty it shows a message and returns before any
    ''' panel changes. Otherwise it loads SelectedRecord through ReadData, shows the entry panel
    ''' with MainMenu7 and sets Tab5 to 7.
    ''' </summary>
    Public Function EditMode()
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Label22.Focus() : Exit Function
        End If
        Call ReadData(SelectedRecord) : HideWaitCursor()
        TextBox1.Focus() : Panelp2.Visible = False
        Dim tpoint1 As New Point
        tpoint1.X = 0 : tpoint1.Y = 0
        Panel1.Location = tpoint1 : Panel1.Visible = True
        Panel4.Visible = True : Menu = MainMenu7
        MenuItem77.Text = Translate("Cancel", LanguageMark)
        MenuItem12.Text = Translate("Menu", LanguageMark)
        MenuItem76.Text = Translate("Update", LanguageMark)
        MenuItem13.Text = Translate("Import photograph", LanguageMark)
        MenuItem14.Text = Translate("Import image file", LanguageMark)
        MenuItem22.Text = Translate("View image", LanguageMark)
        MenuItem23.Text = Translate("Delete image", LanguageMark)

        ' The photo name is SelectedKey without its first character and last two characters,
        ' trimmed. Example: a 10-character key gives Substring(1, 7), its 2nd to 8th characters. A
        ' key shorter than 3 characters makes Substring throw.
        Filler = SelectedKey.Substring(1, SelectedKey.Length - 3)
        Filler = OpenDataDirPhoto & "\" & Trim(Filler) & ".jpg"
        ' View image and delete image are enabled only when that photo file exists.
        If File.Exists(Filler) Then MenuItem22.Enabled = True : MenuItem23.Enabled = True Else MenuItem22.Enabled = False : MenuItem23.Enabled = False
        Tab5 = 7 : ScrCls()
        TextBox1.Focus()
    End Function

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        EditMode()
    End Sub

    ''' <summary>
    ''' Starts a new record filled from the selected one. It finds SelectedKey in the file, reads
    ''' the line from there and loads it with ReadData, then opens the entry panel in new mode with
    ''' MainMenu6 and Tab5 = 6.
    ''' </summary>
    Private Sub MenuItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle) : Label22.Focus() : Exit Sub
        End If
        Dim NewData1(1) As Byte : NewData1 = Encoding.UTF8.GetBytes(vbCr)
        Dim NewData2(1) As Byte : NewData2 = Encoding.UTF8.GetBytes(vbLf)
        ' DirS0 is set to SelectedKey because FindSequence builds its upper-case pattern from
        ' DirS0.
        Dim NewData3(1) As Byte : DirS0 = SelectedKey
        Dim ToFindLength As Integer = Encoding.UTF8.GetBytes(SelectedKey).Length
        Dim ToFind(ToFindLength) As Byte : ToFind = Encoding.UTF8.GetBytes(SelectedKey)
        Dim FileData(100000) As Byte, FindCount As Integer = 0
        Dim FileLength As Integer = 0, Index As Integer, FindPos As Integer
        ShowWaitCursor()
        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
        FileLength = RecordReader.BaseStream.Length : RecordReader.Close()
        ' The search starts at offset 3, past the byte order mark.
        Dim FoundPos As Integer = 3, FoundPos1 As Integer = -1
        Do
            RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
            RecordReader.BaseStream.Seek(FoundPos, SeekOrigin.Begin)
            RecordReader.BaseStream.Read(FileData, 0, 100000) : RecordReader.Close()
            FoundPos1 = FindSequence(FileData, ToFind)
            ' Windows move by 99950 bytes but read 100000, so neighbouring windows overlap by 50
            ' bytes and a key of up to 51 bytes that crosses a window edge still lies whole in one
            ' window.
            FoundPos = FoundPos + 99950
        Loop Until FoundPos1 >= 0 Or FoundPos >= FileLength
        ' The loop also ends when the windows pass the end of the file; a key that was never found
        ' shows the message and leaves the panels as they were.
        If FoundPos1 < 0 Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Label22.Focus() : Exit Sub
        End If
        ' FoundPos was advanced after the matching window was searched, so subtracting 99950 gives
        ' that window's start. Example: a hit at index 20 in the second window, which starts at
        ' 99953, leaves FoundPos at 199903 and gives 199903 - 99950 + 20 = 99973.
        FoundPos1 = FoundPos - 99950 + FoundPos1
        If FoundPos1 >= 0 Then
            RecordReader.Close() : RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
            ' TopOffset keeps the byte offset where the matching key starts, and ReadLine returns the
            ' text from there to the line end.
            RecordReader.BaseStream.Position = FoundPos1 : TopOffset = FoundPos1
            RecordLine = RecordReader.ReadLine().ToString() : RecordReader.Close()
        End If
        Call ReadData(RecordLine)
        HideWaitCursor() : Panelp2.Visible = False
        Dim tpoint1 As New Point
        tpoint1.X = 0 : tpoint1.Y = 0
        Panel1.Location = tpoint1 : Panel1.Visible = True
        Panel4.Visible = True
        MenuItem16.Text = Translate("Done", LanguageMark)
        MenuItem68.Text = Translate("Save", LanguageMark) : Menu = MainMenu6
        NewTitle = Translate("New", LanguageMark) : Me.Text = NewTitle
        Tab5 = 6 : ScrCls() : TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Builds TempRecordFile as the first pg3 bytes of the product file, then DirS0 with CRLF, then
    ''' the rest of the file from pg3 on. A negative pg3 appends the record at the end instead. The
    ''' product file itself is only read here. pg3 must be a line start at or after offset 3, so
    ''' that neither a record nor the byte order mark is split.
    ''' </summary>
    Public Function InsertRecordInTemp(ByVal pg3 As Integer) As String
        Dim FileLength As Integer, FindCount As Integer
        Dim StartFindRec As Integer, FillerData As String = ""
        Dim FillerData1 As String, FileLength1 As Integer
        Dim NewData1() As Byte, StartFindRec1 As Integer
        FillerData = DirS0
        ' An old temp file is removed first because the first write below opens it with
        ' FileMode.CreateNew, which fails if the file is present.
        If File.Exists(TempRecordFile) = True Then
            File.Delete(TempRecordFile)
        End If
        If pg3 >= 0 Then
            ' NewData1 holds the record and CR LF as UTF-8 bytes with no byte order mark, so it
            ' can be written in the middle of the file.
            FillerData = FillerData & vbNewLine
            FileLength1 = Encoding.UTF8.GetBytes(FillerData).Length
            ReDim NewData1(FileLength1) : NewData1 = Encoding.UTF8.GetBytes(FillerData)
            ' Offsets above 100000 are copied in 100000-byte chunks, and the chunk that would pass
            ' pg3 is cut to the bytes left before it. Example: pg3 = 250000 copies 100000 bytes,
            ' then 100000 from offset 100000, then 50000 from offset 200000.
            If pg3 > 100000 Then
                FindCount = 0 : RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim FileOut(100000) As Byte
                RecordReader.BaseStream.Read(FileOut, 0, 100000) : RecordReader.Close()
                Dim fs As New FileStream(TempRecordFile, FileMode.CreateNew, FileAccess.Write)
                fs.Write(FileOut, 0, 100000) : fs.Close() : StartFindRec = 100000
                Do
                    StartFindRec = StartFindRec + 100000
                    If StartFindRec > pg3 Then
                        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                        RecordReader.BaseStream.Seek(StartFindRec - 100000, SeekOrigin.Begin)
                        FileLength = pg3 - StartFindRec + 100000
                        ReDim FileOut(FileLength) : RecordReader.BaseStream.Read(FileOut, 0, FileLength) : RecordReader.Close()
                        Dim fs1 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        fs1.Write(FileOut, 0, FileLength) : fs1.Close()
                    Else
                        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                        RecordReader.BaseStream.Seek(StartFindRec - 100000, SeekOrigin.Begin)
                        ReDim FileOut(100000)
                        RecordReader.BaseStream.Read(FileOut, 0, 100000) : RecordReader.Close()
                        Dim fs1 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        fs1.Write(FileOut, 0, 100000) : fs1.Close()
                    End If
                Loop Until StartFindRec > pg3
            Else
                ' For pg3 up to 100000 the head is copied in one read of pg3 bytes.
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim Aa(pg3) As Byte
                RecordReader.BaseStream.Read(Aa, 0, pg3) : RecordReader.Close()
                Dim fs As New FileStream(TempRecordFile, FileMode.CreateNew, FileAccess.Write)
                fs.Write(Aa, 0, pg3) : fs.Close()
            End If
            Dim fs3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
            fs3.Write(NewData1, 0, FileLength1) : fs3.Close()
            ' The rest of the file, from pg3 to its end, follows the new record. The tail is
            ' copied as a first chunk at pg3 and then in 100000-byte steps, with the same cut at
            ' the end. Example: with 230000 bytes after pg3 it copies 100000, 100000 and 30000
            ' bytes.
            RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
            FileLength = RecordReader.BaseStream.Length : RecordReader.Close()
            FileLength1 = FileLength - pg3
            If FileLength1 > 100000 Then
                FindCount = 0 : RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(pg3, SeekOrigin.Begin)
                Dim FileOut(100000) As Byte
                RecordReader.BaseStream.Read(FileOut, 0, 100000) : RecordReader.Close()
                Dim fs As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                fs.Write(FileOut, 0, 100000) : fs.Close()
                StartFindRec = pg3 + 100000
                Do
                    StartFindRec = StartFindRec + 100000
                    If StartFindRec > FileLength Then
                        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                        RecordReader.BaseStream.Seek(StartFindRec - 100000, SeekOrigin.Begin)
                        FileLength1 = FileLength - StartFindRec + 100000
                        ReDim FileOut(FileLength1)
                        RecordReader.BaseStream.Read(FileOut, 0, FileLength1) : RecordReader.Close()
                        Dim fs1 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        fs1.Write(FileOut, 0, FileLength1) : fs1.Close()
                    Else
                        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                        RecordReader.BaseStream.Seek(StartFindRec - 100000, SeekOrigin.Begin)
                        ReDim FileOut(100000)
                        RecordReader.BaseStream.Read(FileOut, 0, 100000) : RecordReader.Close()
                        Dim fs1 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        fs1.Write(FileOut, 0, 100000) : fs1.Close()
                    End If
                Loop Until StartFindRec > FileLength
            Else
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(pg3, SeekOrigin.Begin)
                Dim FileOut(FileLength1) As Byte
                RecordReader.BaseStream.Read(FileOut, 0, FileLength1) : RecordReader.Close()
                Dim fs As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                fs.Write(FileOut, 0, FileLength1) : fs.Close()
            End If
        Else
            ' For an append, pg3 becomes the current file length when DataLong, the running CR
            ' count, is above 0 and the file exists; otherwise pg3 is 0 and the temp file holds
            ' only the new record.
            If DataLong > 0 And File.Exists(RecordFile) = True Then
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                pg3 = RecordReader.BaseStream.Length : RecordReader.Close()
            Else
                pg3 = 0
            End If
            FillerData = FillerData & vbNewLine
            FileLength1 = Encoding.UTF8.GetBytes(FillerData).Length
            ReDim NewData1(FileLength1) : NewData1 = Encoding.UTF8.GetBytes(FillerData)
            ' The whole file, byte order mark included, is copied with the same chunking as above
            ' before the record is appended.
            If pg3 > 100000 Then
                FindCount = 0 : RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim FileOut(100000) As Byte
                RecordReader.BaseStream.Read(FileOut, 0, 100000) : RecordReader.Close()
                Dim fs As New FileStream(TempRecordFile, FileMode.CreateNew, FileAccess.Write)
                fs.Write(FileOut, 0, 100000) : fs.Close() : StartFindRec = 100000
                Do
                    StartFindRec = StartFindRec + 100000
                    If StartFindRec > pg3 Then
                        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                        RecordReader.BaseStream.Seek(StartFindRec - 100000, SeekOrigin.Begin)
                        FileLength = pg3 - StartFindRec + 100000
                        ReDim FileOut(FileLength)
                        RecordReader.BaseStream.Read(FileOut, 0, FileLength) : RecordReader.Close()
                        Dim fs1 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        fs1.Write(FileOut, 0, FileLength) : fs1.Close()
                    Else
                        RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                        RecordReader.BaseStream.Seek(StartFindRec - 100000, SeekOrigin.Begin)
                        ReDim FileOut(100000)
                        RecordReader.BaseStream.Read(FileOut, 0, 100000) : RecordReader.Close()
                        Dim fs1 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        fs1.Write(FileOut, 0, 100000) : fs1.Close()
                    End If
                Loop Until StartFindRec > pg3
            ElseIf pg3 > 0 Then
                RecordReader = New StreamReader(RecordFile, Encoding.UTF8)
                RecordReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim Aa(pg3) As Byte
                RecordReader.BaseStream.Read(Aa, 0, pg3) : RecordReader.Close()
                Dim fs As New FileStream(TempRecordFile, FileMode.CreateNew, FileAccess.Write)
                fs.Write(Aa, 0, pg3) : fs.Close()
            End If
            ' When nothing was copied, a StreamWriter with Encoding.UTF8 writes a byte order mark
            ' before the record, so the new file has the same 3-byte prefix that the reading code
            ' skips.
            If pg3 = 0 Then
                Dim Sw2 As New StreamWriter(TempRecordFile, False, Encoding.UTF8)
                Sw2.NewLine = vbCrLf
                Sw2.WriteLine(DirS0) : Sw2.Close()
            Else
                Dim fs3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                fs3.Write(NewData1, 0, FileLength1) : fs3.Close()
            End If
        End If
    End Function

End Class
