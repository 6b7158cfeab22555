' Saves edits to product records, and deletes them, in a text data file where each record is a
' line that opens with "^" and a key of product number and date, followed by "~"-separated fields.
' The save and delete handlers copy the data file into a temp file through the shared search and
' temp-writing helpers. They ask for confirmation, replace the data file with the copy, and then
' recompute which record tops the list view. When a save changes the key, it makes two passes: the
' first writes into TempProductData1, and the second inserts the new record from that file into
' TempProductData, renaming the photo named after the key to match. RecordFile and TempRecordFile
' are shared with those helpers and are pointed back at the main file and TempProductData.txt
' after each operation. Non-empty unit, class and location values are kept in short comma lists
' with the latest first.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Text
Imports PPCDalderixInventory.MyDateTimePickerControl
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nonzero while the list holds records. The delete handler refuses to run when it is zero, and
    ''' sets it to zero after removing the last record.
    ''' </summary>
    Private ButtomRecord As Integer

    ''' <summary>
    ''' Path of the main product data file. RecordFile is set back to it after every save and delete
    ''' path, so the shared helpers work on it by default.
    ''' </summary>
    Private OpenTextDir1c As String
    ''' <summary>
    ''' Shows the computed total, quantity times price, after a save.
    ''' </summary>
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Keeps a one-line list of recent entries with the newest first. A first write gives
    ''' ",entry,", so every entry, the first and last included, is wrapped in commas and can be
    ''' matched exactly by searching for ",entry,".
    ''' </summary>
    Public Function WriteUnitData(ByVal ListFile As String, ByVal ListEntry As String)
        Dim Strt3 As String = "," & ListEntry & ","
        Dim Sw1 As StreamWriter
        If File.Exists(ListFile) = False Then
            Sw1 = New StreamWriter(ListFile, False, System.Text.Encoding.UTF8)
            Sw1.WriteLine(Strt3)
            Sw1.Close()
        Else
            Dim Sr1 As New StreamReader(ListFile, System.Text.Encoding.Default)
            Filler = Sr1.ReadLine.ToString
            Sr1.Close()
            ' Found at index 0 means the entry is already first, so nothing is written. Found
            ' elsewhere, it is moved to the front: ",kg,box," with "box" becomes ",kg," and then
            ' ",box,kg,".
            Dim Fp4 As Integer = Filler.IndexOf(Strt3)
            If Fp4 < 0 Then
                ' The line already starts with a comma, so adding "pcs" to ",kg,box," gives
                ' ",pcs,kg,box,".
                Filler = "," & ListEntry & Filler
                ' Past 300 characters, the search starts before the trailing comma and finds the
                ' comma ahead of the last entry; cutting just after it drops only that one entry
                ' per call.
                If Filler.Length > 300 Then
                    Dim Fp1 As Integer = Filler.LastIndexOf(",", Filler.Length - 2)
                    Filler = Filler.Substring(0, Fp1 + 1)
                End If
                Sw1 = New StreamWriter(ListFile, False, System.Text.Encoding.UTF8)
                Sw1.WriteLine(Filler)
                Sw1.Close()
            Else
                If Fp4 > 0 Then
                    Filler = Filler.Replace(Strt3, ",")
                    Filler = "," & ListEntry & Filler
                    Sw1 = New StreamWriter(ListFile, False, System.Text.Encoding.UTF8)
                    Sw1.WriteLine(Filler)
                    Sw1.Close()
                End If
            End If
        End If
    End Function

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        'Save
        Dim Pnt As New System.Drawing.Point
        Dim TempNumeric As Double
        Dim R1 As Integer
        Dim Rmsg As Integer

        ' DataLong, which is zeroed when the file is emptied, is checked against the 30-record
        ' limit while NoReg is 1.
        If NoReg = 1 And DataLong >= 30 Then
            Filler = Translate("The trail version is limited to 30 records", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        ' Records are single lines, so newlines pasted into quantity or price are removed before
        ' they can split a record.
        TextBox5.Text = TextBox5.Text.Replace(ControlChars.NewLine, "")
        TextBox6.Text = TextBox6.Text.Replace(ControlChars.NewLine, "")

        Dim dtmDate As DateTime
        ' Reading the picker value can throw; the save stops before any file is touched.
        Try
            dtmDate = m_picker.Value
        Catch ex As Exception
            Filler = Translate("Date error", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End Try




        If Trim(TextBox1.Text) = "" Then Exit Sub
        Dim TempField As String

        TempField = TextBox1.Text
        ' The product number becomes part of the key and, with "~" and spaces removed, the photo
        ' file name, so these path and wildcard characters are refused in it.
        If TempField.IndexOf(".") >= 0 Or TempField.IndexOf("\") >= 0 Or TempField.IndexOf("/") >= 0 Or TempField.IndexOf("*") >= 0 Or TempField.IndexOf("&") >= 0 Then
            Filler = Translate("ProductNo", LanguageMark)
            Filler = Filler & " " & Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(. and \ and / and * and &)", MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If

        TempField = TextBox1.Text & TextBox2.Text & TextBox3.Text & TextBox4.Text

        TempField = TempField & TextBox9.Text & TextBox5.Text & TextBox6.Text & TextBox7.Text & TextBox8.Text

        ' "~" separates the record's fields and "^" opens each record, so neither can appear in
        ' any field.
        If TempField.IndexOf(ControlChars.Quote) >= 0 Or TempField.IndexOf("*") >= 0 Or TempField.IndexOf("~") >= 0 Or TempField.IndexOf("^") >= 0 Then
            Filler = Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(" & ControlChars.Quote & " and " & "*" & " and " & "~" & " and " & "^" & ")", MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        ' Quantity and price that are no number ("1..2", "#") are refused before any file is
        ' touched.
        Try
            ' The converted values are discarded; only whether CDbl throws matters here.
            If TextBox5.Text <> "" Then TempNumeric = CDbl(TextBox5.Text)
            If TextBox6.Text <> "" Then TempNumeric = CDbl(TextBox6.Text)
        Catch ex As Exception
            Filler = Translate("Only numeric character", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End Try
        ' A result of 1 from WritePro(0) ends the save without a message here.
        R1 = WritePro(0)
        If R1 = 1 Then Exit Sub

        Dim Mstore1 As String
        Dim MStore2 As String

        Dim MStore3 As String
        Dim MyDate1 As DateTime

        ' The body starts with "|" and holds TextBox4, TextBox2, TextBox3, quantity, price, total,
        ' TextBox8 and TextBox9 in that order, each followed by "~".
        Mstore1 = ""
        Mstore1 = Mstore1 & "|" & Trim(TextBox4.Text) & "~"
        Mstore1 = Mstore1 & Trim(TextBox2.Text) & "~"
        Mstore1 = Mstore1 & Trim(TextBox3.Text) & "~"
        If TextBox5.Text = "" Then
            MStore3 = "0.00"
        Else
            TempNumeric = CDbl(TextBox5.Text)
            ' The -1 arguments are TriState.True for leading digit, parentheses for negatives and
            ' digit grouping. With two decimal places, 1234.5 gives "1,234.50" and -3 gives
            ' "(3.00)". An empty box is stored as "0.00".
            MStore3 = FormatNumber(TempNumeric, DecimalPlaces, -1, -1, -1)
        End If
        Mstore1 = Mstore1 & MStore3 & "~"
        If TextBox6.Text = "" Then
            MStore3 = "0.00"
        Else
            TempNumeric = CDbl(TextBox6.Text)
            MStore3 = FormatNumber(TempNumeric, DecimalPlaces, -1, -1, -1)
        End If
        Mstore1 = Mstore1 & MStore3 & "~"
        ' The total is 0 when either box is empty; otherwise it is the product of the entered
        ' values, so 2 and 1.5 give "3.00" with two places.
        If TextBox5.Text = "" Or TextBox6.Text = "" Then
            TempNumeric = 0
        Else
            TempNumeric = CDbl(TextBox5.Text) * CDbl(TextBox6.Text)
        End If
        MStore3 = FormatNumber(TempNumeric, DecimalPlaces, -1, -1, -1)
        TextBox7.Text = MStore3
        Mstore1 = Mstore1 & MStore3 & "~"
        Mstore1 = Mstore1 & Trim(TextBox8.Text) & "~"
        Mstore1 = Mstore1 & Trim(TextBox9.Text) & "~"
        MyDate1 = m_picker.Value
        ' The date is built as year, then zero-padded month and day, so month 3 and day 5 end in
        ' "0305".
        MStore3 = MyDate1.Year
        If MyDate1.Month > 9 Then
            MStore3 = MStore3 & MyDate1.Month
        Else
            MStore3 = MStore3 & "0" & MyDate1.Month
        End If
        If MyDate1.Day > 9 Then
            MStore3 = MStore3 & MyDate1.Day
        Else
            MStore3 = MStore3 & "0" & MyDate1.Day
        End If

        ' The six characters just before SelectedKey's closing "~" are carried into the new key,
        ' so the date part may change while that suffix stays. SelectedKey must be at least seven
        ' characters long, or Substring throws.
        Dim Cut1 As String = SelectedKey.Substring(SelectedKey.Length - 7, 6)


        MStore3 = MStore3 & Cut1

        TextBox1.Text = Trim(TextBox1.Text)
        ' The key is "^", the product number, " ~", the eight date digits, the six suffix
        ' characters and "~", for example "^A12 ~" followed by those fourteen characters and "~".
        MStore2 = "^" & TextBox1.Text & " ~" & MStore3 & "~"

        Dim MStore4 As String = MStore2 & Mstore1

        ShowWaitCursor()

        ' With an unchanged key, one temp pass replaces the record at its found offset. LView2 is
        ' set to 1 here and to 2 on the rename and delete paths.
        If MStore2 = SelectedKey Then
            TempField = ""
            R1 = FindRecordPlace(MStore2, MStore4)
            FindNextRecordStart(FoundKeyOffset)
            LView2 = 1
            ' FindRecordPlace returns -2 when the key is found.
            If R1 <> -2 Then
                HideWaitCursor()
                Filler = Translate("Data not found.", LanguageMark)
                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                Exit Sub
            End If
            ReplaceRecordInTemp(FoundKeyOffset)
            StockReader.Close()
            HideWaitCursor()
            Filler = Translate("Do you want to update?", LanguageMark)
            Rmsg = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
            ' Answering No leaves the data file as it was, because the temp copy only replaces it
            ' further down.
            If Rmsg = MsgBoxResult.No Then Exit Sub

        Else
            ' With a changed key, the first pass writes from the main file into TempProductData1
            ' at the old record's offset. The second pass reads TempProductData1 and inserts
            ' MStore4 into TempProductData at the place FindRecordPlace returns.
            Dim TempFl As String = SelectedKey
            If File.Exists(OpenDataDirData & "\TempProductData1.txt") Then
                File.Delete(OpenDataDirData & "\TempProductData1.txt")
            End If
            RecordFile = OpenTextDir1c

            TempRecordFile = OpenDataDirData & "\TempProductData1.txt"
            R1 = FindSelectedRecord(TempField)
            FindNextRecordStart(FoundKeyOffset)
            LView2 = 2

            If R1 <> -2 Then
                ReadData(MStore4)
                HideWaitCursor()
                RecordFile = OpenTextDir1c
                TempRecordFile = OpenDataDirData & "\TempProductData.txt"

                Filler = Translate("Data not found.", LanguageMark)
                MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)


                Exit Sub
            End If
            ReplaceRecordInTemp(FoundKeyOffset)
            Dim Fps1 As New StreamReader(TempRecordFile, System.Text.Encoding.UTF8)
            Dim FpsId As Integer = Fps1.BaseStream.Length
            Fps1.Close()
            ' Three bytes or fewer is only the UTF-8 byte order mark, so the first-pass file holds
            ' no records and is deleted.
            If FpsId <= 3 Then File.Delete(TempRecordFile)


            RecordFile = OpenDataDirData + "\TempProductData1.txt"
            TempRecordFile = OpenDataDirData & "\TempProductData.txt"

            ReadData(MStore4)
            R1 = FindRecordPlace(MStore2, MStore4)
            ' A result of -2 here means the new key already exists in the first-pass output, so
            ' the save is refused as a duplicate and the data file stays as it was.
            If R1 = -2 Then
                HideWaitCursor()
                StockReader.Close()
                RecordFile = OpenTextDir1c
                TempRecordFile = OpenDataDirData & "\TempProductData.txt"

                Filler = Translate("Data repeat", LanguageMark)
                Rmsg = MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
                Exit Sub
            End If
            InsertRecordInTemp(R1)
            HideWaitCursor()
            Filler = Translate("Do you want to update?", LanguageMark)
            Rmsg = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
            If Rmsg = MsgBoxResult.No Then
                StockReader.Close()
                RecordFile = OpenTextDir1c
                TempRecordFile = OpenDataDirData & "\TempProductData.txt"
                Exit Sub
            End If
            ' The photo name is the key with "~" and spaces removed and the leading "^" dropped,
            ' so "^A12 ~X~" maps to "A12X.jpg". Any file already under the new name is deleted
            ' first, because File.Move throws when the target exists.
            Filler = TempFl.Replace("~", "")
            Filler = Filler.Replace(" ", "")
            Filler = Filler.Substring(1)
            Dim StockPhotoSave As String = OpenDataDirStockPhoto & "\" & Trim(Filler) & ".jpg"
            If File.Exists(StockPhotoSave) Then
                Filler = MStore2.Replace("~", "")
                Filler = Filler.Replace(" ", "")
                Filler = Filler.Substring(1)
                Dim StockPhotoSave1 As String = OpenDataDirStockPhoto & "\" & Trim(Filler) & ".jpg"
                If File.Exists(StockPhotoSave1) Then

                    Try
                        File.Delete(StockPhotoSave1)
                    Catch ex As Exception

                    End Try

                End If
                File.Move(StockPhotoSave, StockPhotoSave1)
            End If

        End If

        RecordFile = OpenTextDir1c

        TempRecordFile = OpenDataDirData & "\TempProductData.txt"


        ShowWaitCursor()
        ' The temp output replaces the data file. Every exit path above resets RecordFile and
        ' TempRecordFile to these defaults.
        File.Delete(RecordFile)
        File.Move(TempRecordFile, RecordFile)

        If File.Exists(OpenDataDirData & "\TempProductData1.txt") Then
            File.Delete(OpenDataDirData & "\TempProductData1.txt")
        End If

        Pnt.X = 0
        Pnt.Y = 0
        Panelp2.Location = Pnt
        Panelp2.Visible = True
        SelectedRow = 0
        DirS0 = MStore2

        Dim Po1 As Object
        ' The saved record is found by searching for the key's UTF-8 bytes in 100000-byte windows
        ' from offset 3. Each window starts 99950 bytes further on, so neighbouring windows
        ' overlap by 50 bytes and a key of up to 51 bytes that crosses a window edge still lies
        ' whole in one window.
        Po1 = System.Text.Encoding.UTF8.GetBytes(MStore2).Length
        Dim Sr13(Po1) As Byte
        Sr13 = System.Text.Encoding.UTF8.GetBytes(MStore2)
        Dim Sr12(100000) As Byte
        Dim FP2 As Integer = 0
        Dim FP1 As Integer
        Dim RP1 As Integer
        Dim Fp5 As Object
        Dim Fp6 As Integer

        FP2 = 0

        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        FP1 = StockReader.BaseStream.Length()
        StockReader.Close()
        RecordFileLength = FP1
        FP5 = 3
        Fp6 = -1
        Do
            StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            StockReader.BaseStream.Seek(FP5, SeekOrigin.Begin)
            StockReader.BaseStream.Read(Sr12, 0, 100000)
            StockReader.Close()
            Fp6 = FindSequence(Sr12, Sr13)
            FP5 = FP5 + 99950
        Loop Until (Fp6 >= 0 Or FP5 >= FP1)

        Dim Sp2 As Integer = 0
        If Fp6 >= 0 Then
            ' FP5 has already moved past the window that matched, so 99950 is taken back off. A
            ' match at index 40 of the window starting at 3 gives offset 43.
            RP1 = FP5 - 99950 + Fp6
            FP2 = RP1
            ' The number of "^" marks before the offset is the record's zero-based index.
            TopIndex = RecordIndexAt(RP1)

            ' Among the first five records, the list top is reset to the file start. Among the
            ' last five, EndPos positions the view and Sp2 = 1 skips the redraw below. Otherwise
            ' the saved record becomes the top line.
            If TopIndex >= 5 Then

                If DataLong - 5 < TopIndex Then
                    TopOffset = RP1
                    Sp2 = 1
                    SelectByKey = 1
                    SelectedRecord = MStore2
                    EndPos()
                Else
                    StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    StockReader.BaseStream.Position = FP2

                    RecordLine = StockReader.ReadLine.ToString
                    TopOffset = RP1
                End If
            Else

                TopIndex = 0
                DataSeqNo = 0
                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Position = 3
                TopOffset = 3
                RecordLine = StockReader.ReadLine.ToString
            End If

        End If

        ' Each non-empty unit, class or location value is moved to the front of its recent list.
        If Trim(TextBox3.Text) <> "" Then
            WriteUnitData(OpenDataDirTemp & "\ProductUnitData.txt", Trim(TextBox3.Text))
        End If

        If Trim(TextBox8.Text) <> "" Then
            WriteUnitData(OpenDataDirTemp & "\ProductClassData.txt", Trim(TextBox8.Text))
        End If

        If Trim(TextBox9.Text) <> "" Then
            WriteUnitData(OpenDataDirTemp & "\ProductLocationData.txt", Trim(TextBox9.Text))
        End If

        ' InitDraw3 runs only when EndPos was not used above.
        If Sp2 = 0 Then
            SelectByKey = 1
            SelectedRecord = MStore2
            InitDraw3()
        End If

        Panel1.Visible = False
        Panel6.Visible = False
        Menu = MainMenu1
        Label22.Focus()
        Tab21 = 0
        Try
            HideWaitCursor()
        Catch ex As Exception
            HideWaitCursor()
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, MessageTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Counts "^" bytes from offset 3 up to, but not including, Pg1, reading 100000 bytes at a time
    ''' and shortening the last read to end at Pg1; Pg1 = 250 reads one block of 247 bytes. The
    ''' count relies on "^" being a single byte that UTF-8 never uses inside a multi-byte character
    ''' and that no field may contain.
    ''' </summary>
    Public Function RecordIndexAt(ByVal Pg1 As Integer)

        Dim Sr12(100000) As Byte
        Dim FP5 As Integer
        Dim FP1 As Integer
        Dim NumCount3 As Integer
        Dim FP2 As Integer = 0
        FP5 = 3
        Do
            StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            StockReader.BaseStream.Seek(FP5, SeekOrigin.Begin)
            FP1 = 100000

            If FP5 + 100000 > Pg1 Then
                FP1 = Pg1 - FP5
                ' ReDim gives FP1 + 1 zeroed elements; the extra zero byte is never counted as a
                ' mark.
                ReDim Sr12(FP1)
            End If
            StockReader.BaseStream.Read(Sr12, 0, FP1)
            StockReader.Close()
            NumCount3 = CountRecordMarks(Sr12)
            FP2 = FP2 + NumCount3
            FP5 = FP5 + 100000
        Loop Until FP5 >= Pg1

        RecordIndexAt = FP2
    End Function

    ''' <summary>
    ''' Counts every byte in the whole array that equals the "^" byte of the system default
    ''' encoding, so callers pass only the bytes they want counted.
    ''' </summary>
    Public Function CountRecordMarks(ByVal list() As Byte) As Integer
        Dim Count As Integer = 0
        Dim Array1(0) As Byte
        Array1 = System.Text.Encoding.Default.GetBytes("^")
        Dim FP As Integer
        For FP = 0 To list.Length - 1
            If list(FP) = Array1(0) Then
                Count = Count + 1
            End If
        Next
        Return Count
    End Function

    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        'Delete
        Dim Pnt As New System.Drawing.Point
        Dim Dot1 As Integer
        If ButtomRecord = 0 Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If

        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If

        ShowWaitCursor()
        ReadData(SelectedRecord)
        Dim R1 As Integer
        ' The key is given as both the search key and the record. ReplaceRecordInTemp then writes
        ' the temp copy that replaces the data file once both confirmations are given.
        R1 = FindRecordPlace(SelectedKey, SelectedKey)

        FindNextRecordStart(FoundKeyOffset)
        LView2 = 2
        If R1 <> -2 Then
            HideWaitCursor()
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        ReplaceRecordInTemp(FoundKeyOffset)
        StockReader.Close()
        Dim CountX As Integer

        HideWaitCursor()
        Filler = Translate("Do you want to delete?", LanguageMark)
        Dot1 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
        ' Either No leaves the data file unchanged, since the temp copy has not yet been moved
        ' over it.
        If Dot1 = MsgBoxResult.No Then Exit Sub
        Filler = Translate("Do you want to delete again?", LanguageMark)
        Dot1 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
        If Dot1 = MsgBoxResult.No Then Exit Sub
        ShowWaitCursor()
        Filler = SelectedKey.Replace("~", "")
        Filler = Filler.Replace(" ", "")
        Filler = Filler.Substring(1)
        ' The photo name is derived from the key the same way as in the save.
        Dim StockPhotoSave As String = OpenDataDirStockPhoto & "\" & Trim(Filler) & ".jpg"
        If File.Exists(StockPhotoSave) Then

            Try
                File.Delete(StockPhotoSave)

            Catch ex As Exception

            End Try

        End If


        File.Delete(RecordFile)
        File.Move(TempRecordFile, RecordFile)
        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)

        CountX = StockReader.BaseStream.Length
        StockReader.Close()
        ' More than the three byte-order-mark bytes means records remain. Otherwise the file is
        ' deleted and all position state reset, so ButtomRecord = 0 leads to the empty-list branch
        ' below.
        If CountX > 3 Then
            CountRecordLines()
        Else
            SelectedKey = ""

            File.Delete(RecordFile)
            SelectedRow = 0
            TopIndex = 0
            DataLong = 0
            DataSeqNo = 0
            TopOffset = 3
            ButtomRecord = 0

        End If

        Pnt.X = 0
        Pnt.Y = 0
        Panelp2.Location = Pnt
        Panelp2.Visible = True

        ' Moves the list top back one line to stay near the deleted position. It reads up to 2048
        ' bytes ending at TopOffset, fewer near the file start, and decodes them as UTF-8.
        If ButtomRecord > 0 Then
            Dim FP2 As Integer
            Dim FP3 As Integer
            Dim FP4 As Integer
            Dim Sr13() As Byte
            Dim Sr12 As String
            Dim Sr14 As String
            FP2 = TopOffset
            FP3 = FP2 - 2048
            FP4 = 2048
            If FP3 < 0 Then
                FP4 = 2048 + FP3
                FP3 = 0
            End If
            ReDim Sr13(FP4)
            StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            StockReader.BaseStream.Seek(FP3, SeekOrigin.Begin)
            StockReader.BaseStream.Read(Sr13, 0, FP4)
            StockReader.Close()
            Sr12 = System.Text.Encoding.UTF8.GetString(Sr13, 0, FP4)
            FP3 = Sr12.Length() - 1
            Dim KKpl As Integer = 0
            Do
                ' Scanning backwards, the first CRLF ends the line just before TopOffset and the
                ' second marks where that line starts.
                FP4 = Sr12.LastIndexOf(ControlChars.CrLf, FP3)
                If FP4 >= 0 Then
                    KKpl = KKpl + 1
                    FP3 = FP4 - 1
                End If
            Loop Until KKpl >= 2 Or FP4 <= 0
            ' With fewer than two CRLFs in the window, the top goes back to the first record at
            ' offset 3.
            If KKpl < 2 Then
                FP2 = 3
                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Position = 3
                TopOffset = 3 : TopIndex = 0
            Else
                ' The text after the second CRLF is the previous line plus its CRLF. If the window
                ' ends "\r\nABC\r\n" at TopOffset 500, "ABC\r\n" is 5 bytes, so the new top is 495
                ' and TopIndex drops by one.
                Sr14 = Sr12.Substring(FP4 + 2)
                FP4 = System.Text.Encoding.UTF8.GetBytes(Sr14).Length
                FP2 = FP2 - FP4 - 1
                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Position = FP2 + 1
                TopOffset = FP2 + 1
                TopIndex = TopIndex - 1
            End If

            RecordLine = StockReader.ReadLine.ToString
            InitDraw3()

        Else
            ' With no records left, the list shows a blank image and the title "0/0".
            ListBitmap = Nothing
            ListBitmap = New Bitmap(480, 264)
            PictureBox3.Image = MakeWhiteBitmap(Color.White, 10, 30)

            Text = "0/0"
        End If

        Panel1.Visible = False
        Panel6.Visible = False
        Menu = MainMenu1
        Label22.Focus()
        Tab21 = 0
        Try
            HideWaitCursor()
        Catch ex As Exception
            HideWaitCursor()
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub TextBox5_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.GotFocus
        ' Clears the "0.00" shown for an empty amount so typing starts blank; an empty box is
        ' saved as "0.00" anyway.
        If TextBox5.Text = "0.00" Then TextBox5.Text = ""
    End Sub

    Private Sub TextBox6_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox6.GotFocus
        If TextBox6.Text = "0.00" Then TextBox6.Text = ""
    End Sub

    Private Sub TextBox5_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        ' Only control keys, digits, space, "-", "#" and "." get through; the save still checks
        ' the text with CDbl.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar.ToString <> " " And e.KeyChar.ToString <> "-" And e.KeyChar.ToString <> "#" And e.KeyChar.ToString <> "." Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar.ToString <> " " And e.KeyChar.ToString <> "-" And e.KeyChar.ToString <> "#" And e.KeyChar.ToString <> "." Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns a new bitmap the size of PictureBox3, filled white; the Graphics object is disposed
    ''' before the bitmap is returned.
    ''' </summary>
    Public Function MakeWhiteBitmap(ByVal color As Color, ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim bmp As New Bitmap(PictureBox3.Width, PictureBox3.Height)
        Dim gr As Graphics = Graphics.FromImage(bmp)
        gr.FillRectangle(New SolidBrush(Color.White), 0, 0, PictureBox3.Width, PictureBox3.Height)
        gr.Dispose()

        Return bmp

    End Function

End Class
