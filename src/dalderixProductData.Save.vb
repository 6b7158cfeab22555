' Saves the product entered on the form into one UTF-8 data file in which each record is a line
' starting with "^", then the key, " ~" and fields separated by "~". The save handler checks the
' boxes and has BuildRecordAndFindPlace build the record into DirS0 and the search key into
' SelectedKey while looking for a repeat. It passes the found offset on to InsertRecordInTemp, and
' after confirmation moves TempRecordFile over RecordFile and positions the view on the new
' record. FindNextRecordStart must run before ReplaceRecordInTemp, because it sets the
' NextRecordOffset the copy depends on. Data-file access is by raw byte offset in windows of
' 100000 bytes, and searches start at byte 3.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Drawing.Point
Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Searches for the key in SelectedKey and keeps SelectedRecord as the record. The FSno
    ''' argument is overwritten, and the return values match BuildRecordAndFindPlace.
    ''' </summary>
    Function FindSelectedRecord(ByVal FSno As String) As Integer
        Dim A31(1) As Byte
        A31 = System.Text.Encoding.UTF8.GetBytes(Chr(13))
        Dim A32(1) As Byte
        A32 = System.Text.Encoding.UTF8.GetBytes(Chr(10))
        Dim A121(1) As Byte
        ' The argument is replaced by SelectedKey, so the caller's value never matters; DirS0
        ' takes SelectedRecord as the record text.
        FSno = SelectedKey
        DirS0 = SelectedRecord
        Dim LSno As Object
        LSno = System.Text.Encoding.UTF8.GetBytes(FSno).Length
        Dim A120((LSno)) As Byte
        ' GetBytes assigns a new array, so A120 ends up exactly the key's byte length, not the
        ' LSno + 1 elements declared above.
        A120 = System.Text.Encoding.UTF8.GetBytes(FSno)
        ' One buffer of 100001 bytes serves every window; each Read fills at most its first 100000
        ' bytes.
        Dim B5(100000) As Byte
        Dim I1 As Integer
        Dim FileLen As Integer
        Dim ZSt As Integer
        Dim FindPosData As Object
        Dim ComExamNo As Integer
        ShowWaitCursor()
        ZSt = 0
        FileLen = 0
        ComExamNo = -1
        ' With ButtomRecord below 0 or no file, no search runs and the result stays -1.
        If ButtomRecord >= 0 And File.Exists(RecordFile) Then
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            FileLen = RecordReader.BaseStream.Length
            RecordReader.Close()
            ' The first record starts at byte 3 (see TopOffset = 3 below), so the bytes ahead of it
            ' are never searched.
            FindPosData = 3
            ComExamNo = -1
            ' Each pass reads 100000 bytes but advances only 99950, so neighbouring windows
            ' overlap by 50 bytes and a key of up to 50 bytes lying across a boundary is still
            ' wholly inside the next window.
            Do
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Seek(CType(FindPosData, System.Int64), System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B5, 0, 100000)
                RecordReader.Close()
                ComExamNo = FindSequence(B5, A120)
                FindPosData = FindPosData + 99950
            Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
            If ComExamNo >= 0 Then
                ' FindPosData was already advanced past the matching window, so 99950 is taken
                ' back to get its start. Example: a hit at index 120 of the second window leaves
                ' FindPosData at 200003, and 200003 - 99950 + 120 = 100123.
                FoundKeyOffset = FindPosData - 99950 + ComExamNo
                ' -2 signals a FindSequence hit; the position itself is passed back through
                ' FoundKeyOffset, not the return value.
                FindSelectedRecord = -2
                Exit Function
            Else
                ' Only when FindSequence finds nothing is the file scanned again with
                ' FindSequence1, whose hit becomes the returned byte offset.
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                FileLen = RecordReader.BaseStream.Length
                RecordReader.Close()
                FindPosData = 3
                ComExamNo = -1
                Do
                    RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    RecordReader.BaseStream.Seek(CType(FindPosData, System.Int64), System.IO.SeekOrigin.Begin)
                    RecordReader.BaseStream.Read(B5, 0, 100000)
                    RecordReader.Close()
                    ComExamNo = FindSequence1(B5, A120)
                    FindPosData = FindPosData + 99950
                Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
                If ComExamNo >= 0 Then
                    ComExamNo = FindPosData - 99950 + ComExamNo
                    FindSelectedRecord = ComExamNo
                    Exit Function
                End If
            End If
        End If
        ' Reached with -1 when no search ran or neither pass found anything.
        FindSelectedRecord = ComExamNo
    End Function
    ''' <summary>
    ''' Builds the record into DirS0 and its key into SelectedKey, then searches the data file
    ''' by raw byte offset. It returns -2 for a duplicate key (FoundKeyOffset gets its offset), the offset
    ''' found by FindSequence1, or -1 when nothing is found or the file is missing.
    ''' </summary>
    Function BuildRecordAndFindPlace(ByVal FSno As String) As Integer
        Dim A31(1) As Byte
        A31 = System.Text.Encoding.UTF8.GetBytes(Chr(13))
        Dim A32(1) As Byte
        A32 = System.Text.Encoding.UTF8.GetBytes(Chr(10))
        Dim A121(1) As Byte
        Dim ValueData As Single
        Dim StrtC As String
        ' Line breaks in TextBox9 become "!!" so the whole record stays on one line of the file.
        StrtC = TextBox9.Text.Replace(Chr(13) & Chr(10), "!!")
        Dim StrtF As String
        StrtF = ""
        ' After the key come TextBox4, TextBox2, TextBox3, the two prices, TextBox7, TextBox8 and
        ' the TextBox9 text, each closed by "~"; "|" opens this field part.
        StrtF = StrtF & "|" & Trim(TextBox4.Text) & "~"
        StrtF = StrtF & Trim(TextBox2.Text) & "~"
        StrtF = StrtF & Trim(TextBox3.Text) & "~"
        Dim Str10 As String
        ' An empty price is stored as "0.00" whatever Module1.DecimalPlaces is.
        If TextBox5.Text = "" Then
            Str10 = "0.00"
        Else
            ' CType throws InvalidCastException for text that is no number. This happens before
            ' ShowWaitCursor, so the caller has no wait cursor to reset.
            ValueData = CType(TextBox5.Text, Single)
            ' Module1.DecimalPlaces sets the decimal places. The TriState arguments force a leading zero,
            ' show negatives in parentheses and group digits.
            Str10 = FormatNumber(ValueData, Module1.DecimalPlaces, TriState.True, TriState.True, TriState.True)
        End If
        ' Example with two decimal places: 1234.5 gives "1,234.50" and -3 gives "(3.00)", with
        ' separators following the current culture.
        StrtF = StrtF & Str10 & "~"
        If TextBox6.Text = "" Then
            Str10 = "0.00"
        Else
            ValueData = CType(TextBox6.Text, Single)
            Str10 = FormatNumber(ValueData, Module1.DecimalPlaces, TriState.True, TriState.True, TriState.True)
        End If
        StrtF = StrtF & Str10 & "~"
        StrtF = StrtF & Trim(TextBox7.Text) & "~"
        StrtF = StrtF & Trim(TextBox8.Text) & "~"
        TextBox1.Text = Trim(TextBox1.Text)
        ' The key pattern is "^", the trimmed product number and " ~", so product "A1" searches
        ' for "^A1 ~" and cannot match a record keyed "A12", whose bytes continue with "2".
        FSno = "^" & TextBox1.Text & " ~"
        SelectedKey = FSno
        ' Example: product "A1", TextBox4 "x" and every other box empty give "^A1
        ' ~|x~~~0.00~0.00~~~~".
        DirS0 = FSno & StrtF & StrtC & "~"
        Dim LSno As Object
        LSno = System.Text.Encoding.UTF8.GetBytes(FSno).Length
        Dim A120((LSno)) As Byte
        A120 = System.Text.Encoding.UTF8.GetBytes(FSno)
        Dim B5(100000) As Byte
        Dim I1 As Integer
        Dim FileLen As Integer
        Dim ZSt As Integer
        Dim FindPosData As Object
        Dim ComExamNo As Integer
        ShowWaitCursor()
        ZSt = 0
        FileLen = 0
        ComExamNo = -1
        ' Same two-pass window scan as FindSelectedRecord, with the same overlap and offset
        ' arithmetic.
        If ButtomRecord >= 0 And File.Exists(RecordFile) Then
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            FileLen = RecordReader.BaseStream.Length
            RecordReader.Close()
            FindPosData = 3
            ComExamNo = -1
            Do
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Seek(CType(FindPosData, System.Int64), System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B5, 0, 100000)
                RecordReader.Close()
                ComExamNo = FindSequence(B5, A120)
                FindPosData = FindPosData + 99950
            Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
            If ComExamNo >= 0 Then
                FoundKeyOffset = FindPosData - 99950 + ComExamNo
                ' A FindSequence hit means the key already exists; the caller reports a repeat and
                ' writes nothing.
                BuildRecordAndFindPlace = -2
                Exit Function
            Else
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                FileLen = RecordReader.BaseStream.Length
                RecordReader.Close()
                FindPosData = 3
                ComExamNo = -1
                Do
                    RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    RecordReader.BaseStream.Seek(CType(FindPosData, System.Int64), System.IO.SeekOrigin.Begin)
                    RecordReader.BaseStream.Read(B5, 0, 100000)
                    RecordReader.Close()
                    ComExamNo = FindSequence1(B5, A120)
                    FindPosData = FindPosData + 99950
                Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
                If ComExamNo >= 0 Then
                    ComExamNo = FindPosData - 99950 + ComExamNo
                End If
            End If
        End If
        BuildRecordAndFindPlace = ComExamNo
    End Function
    ''' <summary>
    ''' Sets NextRecordOffset to the offset of the next "^" after pg3, looking at no more than 100000 bytes.
    ''' </summary>
    Function FindNextRecordStart(ByVal pg3 As Integer) As String
        Dim ArrayX As String
        Dim A31(1) As Byte
        ' This reader only supplies the file length and is closed at once; every later read opens
        ' its own reader.
        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        Dim FileLen As Integer
        FileLen = RecordReader.BaseStream.Length
        RecordReader.Close()
        ' In UTF-8, "^" is one byte and no byte of a multi-byte character can equal it, so a plain
        ' byte scan finds only real "^" characters.
        A31 = System.Text.Encoding.UTF8.GetBytes("^")
        Dim B3(100000) As Byte
        ' Starting one byte past pg3 skips the "^" of the record at pg3 itself, so the scan finds
        ' the next record.
        pg3 = pg3 + 1
        Dim FindPos As Integer
        FindPos = pg3
        Dim CountA As Integer
        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        RecordReader.BaseStream.Seek(FindPos, System.IO.SeekOrigin.Begin)
        CountA = FileLen - FindPos
        If CountA > 100000 Then CountA = 100000
        ' B4 has CountA + 1 elements; Read never fills the last one, which stays zero and cannot
        ' match "^".
        Dim B4(CountA) As Byte
        RecordReader.BaseStream.Read(B4, 0, CountA)
        RecordReader.Close()
        Dim kn As Integer
        kn = 0
        Dim I1 As Integer
        For I1 = 0 To B4.Length - 1
            If B4(I1) = A31(0) Then
                kn = 1
                ' Example: pg3 = 400 and a "^" at index 57 of the window give 401 + 57 = 458.
                FindPos = FindPos + I1
                Exit For
            End If
        Next I1
        ' After a full For loop, I1 is one past the last index. When the rest of the file fit in
        ' the window, this puts NextRecordOffset beyond the file end, so ReplaceRecordInTemp copies no tail.
        If kn = 0 Then
            ' Example: a 500-byte file with pg3 = 400 starts the window at 401 with CountA 99. B4
            ' has 100 elements, I1 ends at 100, and the result is 401 + 1 + 100 = 502.
            FindPos = FindPos + 1
            FindPos = FindPos + I1
        End If
        NextRecordOffset = FindPos
    End Function
    ''' <summary>
    ''' Rebuilds the file into TempRecordFile in file order: bytes [0, pg3) of the original, then the
    ''' new record if LView2 is 1, then bytes from NextRecordOffset to the end. NextRecordOffset must already be set.
    ''' When pg3 is negative, only the old copy is deleted and nothing is written.
    ''' </summary>
    Function ReplaceRecordInTemp(ByVal pg3 As Integer) As String
        Dim I As Integer
        Dim lr As Integer
        Dim CountA As Integer

        Dim SNT As String
        SNT = DirS0
        ' Deleting first lets FileMode.CreateNew below succeed, since CreateNew throws when the
        ' file exists.
        If File.Exists(TempRecordFile) Then
            File.Delete(TempRecordFile)
        End If
        If pg3 >= 0 Then
            SNT = SNT & Chr(13) & Chr(10)
            Dim LSno As Integer
            LSno = System.Text.Encoding.UTF8.GetBytes(SNT).Length
            ' The array is reassigned by GetBytes, so exactly LSno bytes, the record and its CRLF,
            ' are written below.
            Dim A2((LSno)) As Byte
            A2 = System.Text.Encoding.UTF8.GetBytes(SNT)

            ' The prefix is copied as the first 100000 bytes, then whole chunks, then a last
            ' partial chunk ending at pg3. Example: pg3 = 250000 copies [0, 100000), then [100000,
            ' 200000) at lr1 = 200000, then at lr1 = 300000 lr = 250000 - 300000 + 100000 = 50000
            ' bytes from 200000.
            If pg3 > 100000 Then
                I = 0
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                Dim B1(100000) As Byte
                RecordReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B1, 0, 100000)
                RecordReader.Close()
                Dim Fs As FileStream
                Fs = New FileStream(TempRecordFile, FileMode.CreateNew, FileAccess.Write)
                Fs.Write(B1, 0, 100000)
                Fs.Close()
                Dim lr1 As Integer
                lr1 = 100000
                Do
                    lr1 = lr1 + 100000
                    ' When pg3 is a multiple of 100000, the last step computes lr = 0 and writes
                    ' nothing.
                    If lr1 > pg3 Then
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        RecordReader.BaseStream.Seek(lr1 - 100000, System.IO.SeekOrigin.Begin)
                        lr = pg3 - lr1 + 100000
                        ReDim B1(lr)
                        RecordReader.BaseStream.Read(B1, 0, lr)
                        Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        Fs.Write(B1, 0, lr)
                        Fs.Close()
                        RecordReader.Close()
                    Else
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        RecordReader.BaseStream.Seek(lr1 - 100000, System.IO.SeekOrigin.Begin)
                        ReDim B1(100000)
                        RecordReader.BaseStream.Read(B1, 0, 100000)
                        Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        Fs.Write(B1, 0, 100000)
                        Fs.Close()
                        RecordReader.Close()
                    End If
                Loop Until lr1 > pg3
            Else
                ' One read covers a prefix of up to 100000 bytes; pg3 = 0 creates an empty temp
                ' file.
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                Dim B1(pg3) As Byte
                RecordReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B1, 0, pg3)
                RecordReader.Close()
                Dim Fs As FileStream
                Fs = New FileStream(TempRecordFile, FileMode.CreateNew, FileAccess.Write)
                Fs.Write(B1, 0, pg3)
                Fs.Close()
            End If

            ' With any other LView2 value, the bytes from pg3 to NextRecordOffset are simply left out.
            If Me.LView2 = 1 Then
                Dim Fs As FileStream
                Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                Fs.Write(A2, 0, LSno)
                Fs.Close()
            End If

            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            Dim FileLen As Integer
            FileLen = RecordReader.BaseStream.Length
            RecordReader.Close()
            ' The tail starts at NextRecordOffset, not pg3. When that offset comes from
            ' FindNextRecordStart with the same pg3, the old record's bytes up to the next "^" are
            ' left out.
            pg3 = NextRecordOffset
            CountA = FileLen - pg3
            ' The tail uses the same chunking, counted from pg3. Example: pg3 = 1000 and FileLen =
            ' 251000 give CountA 250000 and copy [1000, 101000), then [101000, 201000), then at
            ' lr1 = 301000 lr = 50000 bytes from 201000.
            If CountA > 100000 Then
                I = 0
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                Dim B1(100000) As Byte
                RecordReader.BaseStream.Seek(pg3, System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B1, 0, 100000)
                RecordReader.Close()
                Dim Fs As FileStream
                Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                Fs.Write(B1, 0, 100000)
                Fs.Close()
                Dim lr1 As Integer
                lr1 = pg3 + 100000
                Do
                    lr1 = lr1 + 100000
                    If lr1 > FileLen Then
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        RecordReader.BaseStream.Seek(lr1 - 100000, System.IO.SeekOrigin.Begin)
                        lr = FileLen - lr1 + 100000
                        ReDim B1(lr)
                        RecordReader.BaseStream.Read(B1, 0, lr)
                        Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        Fs.Write(B1, 0, lr)
                        Fs.Close()
                        RecordReader.Close()
                    Else
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        RecordReader.BaseStream.Seek(lr1 - 100000, System.IO.SeekOrigin.Begin)
                        ReDim B1(100000)
                        RecordReader.BaseStream.Read(B1, 0, 100000)
                        Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        Fs.Write(B1, 0, 100000)
                        Fs.Close()
                        RecordReader.Close()
                    End If
                Loop Until lr1 > FileLen
            ElseIf CountA > 0 Then
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                Dim B1(CountA) As Byte
                RecordReader.BaseStream.Seek(pg3, System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B1, 0, CountA)
                RecordReader.Close()
                Dim Fs As FileStream
                Fs = New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                Fs.Write(B1, 0, CountA)
                Fs.Close()
            End If
        End If
    End Function
    ''' <summary>
    ''' Checks the input, builds the record, refuses repeats, asks for confirmation, replaces the
    ''' data file, then positions the view on the saved record and updates the recent-value lists.
    ''' </summary>
    Private Sub MenuItem68_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem68.Click
        ' With NoReg at 1, saving stops once DataLong reaches 30.
        If NoReg = 1 And DataLong >= 30 Then
            Filler = Translate("The trail version is limited to 30 records", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        ' Line breaks are stripped before the price fields reach CType in BuildRecordAndFindPlace.
        TextBox5.Text = TextBox5.Text.Replace(Chr(13) & Chr(10), "")
        TextBox6.Text = TextBox6.Text.Replace(Chr(13) & Chr(10), "")
        Dim MstrCode1 As String
        Dim MstrCodeLast As Integer
        Dim ExamNo As Integer
        Dim HistFSNo2 As Integer
        Dim ExamNo3 As Integer
        Dim DummyStr As String
        Dim I2 As Integer
        Dim PnlP As System.Drawing.Point
        MstrCode1 = Trim(TextBox1.Text)
        If MstrCode1.Length > 16 Then
            Filler = Translate("ProductNo", LanguageMark)
            Filler = Filler & " " & Translate("Up to 16 characters", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub

        ElseIf MstrCode1.IndexOf(".") >= 0 Or MstrCode1.IndexOf("\") >= 0 Or MstrCode1.IndexOf("/") >= 0 Or MstrCode1.IndexOf("*") >= 0 Or MstrCode1.IndexOf("&") >= 0 Then
            Filler = Translate("ProductNo", LanguageMark)
            Filler = Filler & " " & Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(. and \ and / and * and &)", 0, MessageTitle)
            Exit Sub
        End If
        ' The untrimmed text of all nine boxes is checked together, so a forbidden character in
        ' any one of them blocks the save.
        MstrCode1 = TextBox1.Text & TextBox2.Text & TextBox3.Text & TextBox4.Text
        MstrCode1 = MstrCode1 & TextBox9.Text & TextBox5.Text & TextBox6.Text & TextBox7.Text & TextBox8.Text
        ' "~" and "|" are the field separators written by BuildRecordAndFindPlace, and "^" opens each
        ' record, so no field may contain them.
        If MstrCode1.IndexOf(""""c) >= 0 Or MstrCode1.IndexOf("*"c) >= 0 Or MstrCode1.IndexOf("~"c) >= 0 Or MstrCode1.IndexOf("|"c) >= 0 Or MstrCode1.IndexOf("^"c) >= 0 Then
            Filler = Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(" & """" & " and " & "*" & " and " & "|" & " and " & "~" & " and " & "^" & ")", 0, MessageTitle)
        Else
            MstrCode1 = ""
            ' BuildRecordAndFindPlace overwrites its argument, so the empty string passed here is never
            ' used. A price that is no number (such as "1..2") fails its conversion there and is
            ' refused, as the price boxes refuse it on leaving.
            Try
                HistFSNo2 = BuildRecordAndFindPlace(MstrCode1)
            Catch ex As InvalidCastException
                Filler = Translate("Only numeric character", LanguageMark)
                MsgBox(Filler, 0, MessageTitle)
                Exit Sub
            End Try
            ' The wait cursor that BuildRecordAndFindPlace showed is hidden before the repeat
            ' message.
            If HistFSNo2 = -2 Then
                HideWaitCursor()
                Filler = Translate("Data repeat", LanguageMark)
                ExamNo3 = MsgBox(Filler, 0, MessageTitle)
                Exit Sub
            Else
                ' Any other result, -1 included, is passed on as the place offset for the new
                ' record.
                InsertRecordInTemp(HistFSNo2)
                HideWaitCursor()
                Filler = Translate("Do you want to save?", LanguageMark)
                ' Style 4 is Yes/No and 7 is No. RecordFile is replaced only after Yes.
                ExamNo3 = MsgBox(Filler, 4, MessageTitle)
            End If
            ' No leaves RecordFile untouched; TempRecordFile is not removed here.
            If ExamNo3 = 7 Then Exit Sub
            ShowWaitCursor()
            ' File.Move throws if the target exists, so the old file is deleted first. Between
            ' these two lines, no data file exists under RecordFile.
            File.Delete(RecordFile)
            File.Move(TempRecordFile, RecordFile)

            CountRecordLines()
            PnlP.X = 0
            PnlP.Y = 0
            Panelp2.Location = PnlP
            Me.Panelp2.Visible = True
            Me.SelectedRow = 0

            ' The saved record is found again in the new file by its key, using the same
            ' overlapping-window FindSequence scan, and its byte offset becomes ZSt.
            DirS0 = SelectedKey
            Dim LSno As Object
            LSno = System.Text.Encoding.UTF8.GetBytes(SelectedKey).Length
            Dim A120((LSno)) As Byte
            A120 = System.Text.Encoding.UTF8.GetBytes(SelectedKey)
            Dim B5(100000) As Byte
            Dim I1 As Integer
            Dim FileLen As Integer
            Dim ZSt As Integer
            Dim FindPosData As Object
            Dim ComExamNo As Integer
            Dim ComExamNo2 As Integer
            Dim Drw1 As Boolean
            ZSt = 0
            FileLen = 0
            ComExamNo = -1
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            FileLen = RecordReader.BaseStream.Length
            RecordReader.Close()
            ' RecordFileLength is updated to the length of the file just moved into place.
            RecordFileLength = FileLen
            FindPosData = 3
            ComExamNo = -1
            Do
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Seek(CType(FindPosData, System.Int64), System.IO.SeekOrigin.Begin)
                RecordReader.BaseStream.Read(B5, 0, 100000)
                RecordReader.Close()
                ComExamNo = FindSequence(B5, A120)
                FindPosData = FindPosData + 99950
            Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
            ComExamNo2 = 0
            If ComExamNo >= 0 Then
                ZSt = FindPosData - 99950 + ComExamNo
                ' The view starts at the saved record unless it is among the first five, where the
                ' top of the file is shown, or the last five. Example: with DataLong 40, TopIndex
                ' 36 or more goes to EndPos.
                TopIndex = RecordIndexAt(ZSt)
                If TopIndex >= 5 Then
                    ' EndPos is used only when TopIndex falls within the last five of DataLong.
                    If DataLong - 5 < TopIndex Then
                        TopOffset = ZSt
                        ' ComExamNo2 = 1 keeps InitDraw3 below from being called.
                        ComExamNo2 = 1
                        SelectByKey = 1
                        SelectedRecord = SelectedKey
                        EndPos()
                    Else
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        ' Position is set before any read, so the reader has nothing buffered and
                        ' ReadLine starts exactly at ZSt.
                        RecordReader.BaseStream.Position = ZSt
                        RecordLine = RecordReader.ReadLine.ToString
                        TopOffset = ZSt
                    End If
                Else
                    TopIndex = 0
                    DataSeqNo = 0
                    RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    RecordReader.BaseStream.Position = 3
                    TopOffset = 3 'Save first record seek position 
                    RecordLine = RecordReader.ReadLine.ToString
                End If
            End If
            ' Each non-empty unit, class or location value is moved to the front of its recent
            ' list.
            If Trim(TextBox3.Text) <> "" Then
                WriteUnitData(OpenDataDirTemp & "\ProductUnitData.txt", Trim(TextBox3.Text))
            End If
            If Trim(TextBox7.Text) <> "" Then
                WriteUnitData(OpenDataDirTemp & "\ProductClassData.txt", Trim(TextBox7.Text))
            End If
            If Trim(TextBox8.Text) <> "" Then
                WriteUnitData(OpenDataDirTemp & "\ProductLocationData.txt", Trim(TextBox8.Text))
            End If
            ' Also reached when the saved key was not found again, with TopIndex and TopOffset
            ' left as they were.
            If ComExamNo2 = 0 Then
                SelectByKey = 1
                SelectedRecord = SelectedKey
                InitDraw3()
            End If
            Me.Panel1.Visible = False
            Me.Panel4.Visible = False
            Menu = MainMenu1
            Label22.Focus()

            Tab21 = 0
            ' An exception while hiding the wait cursor leads to a second attempt and a message
            ' instead of escaping the handler.
            Try
                HideWaitCursor()
            Catch excp As Exception
                HideWaitCursor()
                MsgBox(excp.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps a one-line list of recent values framed by commas, newest first, such as ",c,a,b,".
    ''' </summary>
    Function WriteUnitData(ByVal ListFile As String, ByVal ListEntry As String)
        Dim X0 As String
        Dim F1 As StreamWriter

        Dim Str2 As String
        Dim I5 As Integer
        ' Framing the entry with commas makes "a" match only a whole entry, never part of "ab".
        Str2 = "," & ListEntry & ","
        If Not File.Exists(ListFile) Then
            F1 = New StreamWriter(ListFile, False, System.Text.Encoding.UTF8)
            F1.WriteLine(Str2)
            F1.Close()
        Else
            Dim ListReader As StreamReader
            ' Only the first line of the list file is read.
            ListReader = New StreamReader(ListFile, System.Text.Encoding.Default)
            Filler = ListReader.ReadLine.ToString
            ListReader.Close()
            ' An entry not yet in the list goes in front: ",a,b," with "c" becomes ",c,a,b,".
            If Filler.IndexOf(Str2) < 0 Then
                Filler = "," & ListEntry & Filler
                If Filler.Length > 300 Then
                    ' Above 300 characters, the last entry is cut. LastIndexOf starts at Length -
                    ' 2 to skip the closing comma, so ",c,a,b," gives index 4 and keeps ",c,a,".
                    I5 = Filler.LastIndexOf(",", Filler.Length - 2)
                    Filler = Filler.Substring(0, I5 + 1)
                End If
                F1 = New StreamWriter(ListFile, False, System.Text.Encoding.UTF8)
                F1.WriteLine(Filler)
                F1.Close()
            ElseIf Filler.IndexOf(Str2) > 0 Then
                Filler = Filler.Replace(Str2, ",")
                Filler = "," & ListEntry & Filler
                F1 = New StreamWriter(ListFile, False, System.Text.Encoding.UTF8)
                F1.WriteLine(Filler)
                F1.Close()
            End If
        End If

    End Function
End Class
