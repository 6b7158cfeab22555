' Saves edits to a product record, deletes records, and views, imports and deletes product photos.
' Records are CRLF-ended lines in a UTF-8 text file, read from byte 3 on, and each opens with a
' key of the form "^" & number & " ~". Update and delete point the shared RecordFile and
' TempRecordFile at the files to read and write, and let the record helpers build a changed temp
' copy. They ask the user, then replace the main file by delete and move. After that, the list
' position (TopOffset, TopIndex, RecordLine) is found again by scanning raw bytes, and the list is
' redrawn. Photos are named after the number inside SelectedKey, and the image handlers switch
' panels and menus around the edit form.
Imports OpenNETCF.WindowsCE
Imports System.IO
Imports System.Text.Encoding
Imports System.Text

Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Update handler. It checks the fields and builds the new record line. If the product number
    ''' is unchanged, it replaces the record in place. If the number changed, it removes the old
    ''' record and inserts the new one through TempProductData1.txt, renaming the photo to match. It
    ''' then commits the temp file and moves the list to the saved record.
    ''' </summary>
    Private Sub MenuItem76_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem76.Click
        Dim I As Integer
        Dim KK As Integer
        Dim E1 As System.Drawing.Point
        Dim ProductX As String
        Dim ProductX1 As String
        Dim SR1 As StreamReader
        Dim Texto1 As String
        Dim Texto2 As String
        Dim Texto3 As String
        Dim Texto4 As String
        Dim Texto5 As String
        Dim A As Double
        Dim PO1 As Integer
        Dim PO2 As Integer
        Dim PO3 As Integer
        Dim Byte1() As Byte
        Dim BufferSearch() As Byte
        Dim BufferSearchLen As Object
        Dim SearchLocation As Integer
        Dim SeleIndex As Integer
        Dim DirS1 As Object
        ' While NoReg is 1, saving is refused once DataLong has reached 30 records.
        If NoReg = 1 And DataLong >= 30 Then
            Filler = Translate("The trail version is limited to 30 records", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        TextBox5.Text = TextBox5.Text.Replace(vbCrLf, "")
        TextBox6.Text = TextBox6.Text.Replace(vbCrLf, "")
        ProductX1 = Trim(TextBox1.Text)
        ' The number is checked after trimming, but the full untrimmed text of every box is
        ' checked for separator characters below.
        If ProductX1.Length > 16 Then
            Filler = Translate("ProductNo", LanguageMark)
            Filler = Filler & " " & Translate("Up to 16 characters", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        ' The product number becomes the photo file name in the photo folder, so path and wildcard
        ' characters are refused here.
        If ProductX1.IndexOf(".") >= 0 Or ProductX1.IndexOf("\") >= 0 Or ProductX1.IndexOf("/") >= 0 Or ProductX1.IndexOf("*") >= 0 Or ProductX1.IndexOf("&") >= 0 Then
            Filler = Translate("ProductNo", LanguageMark)
            Filler = Filler & " " & Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(. and \ and / and * and &)", 0, MessageTitle)
            Exit Sub
        End If
        ' ProductX1 only gathers text for the separator check at this point; it is reassigned to
        ' the memo text a few lines on.
        ProductX1 = TextBox1.Text & TextBox2.Text & TextBox3.Text & TextBox4.Text
        ProductX = ProductX1 & TextBox9.Text & TextBox5.Text & TextBox6.Text & TextBox7.Text & TextBox8.Text
        ' "~" and "|" separate fields inside a record and "^" opens each record, so these
        ' characters are refused in every field.
        If ProductX.IndexOf(""""c) >= 0 Or ProductX.IndexOf("*"c) >= 0 Or ProductX.IndexOf("~"c) >= 0 Or ProductX.IndexOf("|"c) >= 0 Or ProductX.IndexOf("^"c) >= 0 Then
            Filler = Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(" & ControlChars.Quote & " and " & "*" & " and " & "|" & " and " & "~" & " and " & "^" & ")", 0, MessageTitle)
            Exit Sub
        End If
        ' CRLFs in the memo box become "!!" so the record stays on one line.
        ProductX1 = TextBox9.Text.Replace(vbCrLf, "!!")
        Texto1 = ""
        ' The record body follows the key. It opens with "|" and gives box 4, 2, 3, the two
        ' prices, 7, 8 and the memo, each ended by "~".
        Texto1 = Texto1 & "|" & Trim(TextBox4.Text) & "~"
        Texto1 = Texto1 & Trim(TextBox2.Text) & "~"
        Texto1 = Texto1 & Trim(TextBox3.Text) & "~"
        ' An empty price is stored as "0.00". Any other price is stored formatted by DecimalPlaces; text
        ' that is no number (such as "1..2") is refused, as the price boxes refuse it on leaving.
        Try
            If TextBox5.Text = "" Then
                Texto2 = "0.00"
            Else
                A = TextBox5.Text
                Texto2 = FormatNumber(A, DecimalPlaces, True, True, True)
            End If
            Texto1 = Texto1 & Texto2 & "~"
            If TextBox6.Text = "" Then
                Texto2 = "0.00"
            Else
                A = TextBox6.Text
                Texto2 = FormatNumber(A, DecimalPlaces, True, True, True)
            End If
            Texto1 = Texto1 & Texto2 & "~"
        Catch ex As Exception
            Filler = Translate("Only numeric character", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End Try
        Texto1 = Texto1 & Trim(TextBox7.Text) & "~"
        Texto1 = Texto1 & Trim(TextBox8.Text) & "~"
        TextBox1.Text = Trim(TextBox1.Text)
        ' The key keeps a space before "~". For number A12, Texto3 is "^A12 ~" and the whole line
        ' is Texto3 followed by the body.
        Texto3 = "^" & TextBox1.Text & " ~"
        Texto4 = Texto3 & Texto1 & ProductX1 & "~"
        ShowWaitCursor()
        ' SelectedKey has the same "^number ~" form, so equality means the product number was not
        ' changed.
        If Texto3 = SelectedKey Then
            Texto5 = ""
            PO3 = BuildRecordAndFindPlace(Texto5)
            FindNextRecordStart(FoundKeyOffset)
            LView2 = 1
            ' A result of -2 from the record helpers is the case where the key was found; any
            ' other result here means the record is gone.
            If PO3 <> -2 Then
                HideWaitCursor()
                Filler = Translate("Data not found.", LanguageMark)
                MsgBox(Filler, 0, MessageTitle)
                Exit Sub
            End If
            ' The replacement goes into the temp file before the question. Answering No leaves the
            ' main file untouched, because the commit below is never reached.
            ReplaceRecordInTemp(FoundKeyOffset)
            HideWaitCursor()
            Filler = Translate("Do you want to update?", LanguageMark)
            I = MsgBox(Filler, 4, MessageTitle)
            ' MsgBox style 4 is Yes/No and 7 is the No answer.
            If I = 7 Then Exit Sub
        Else
            ' The old key is kept so that the photo can be renamed after the number changes.
            Texto5 = SelectedKey
            ' A leftover TempProductData1.txt from an earlier run is removed before it is used as
            ' the intermediate output.
            If File.Exists(OpenDataDirData & "\TempProductData1.txt") Then
                File.Delete(OpenDataDirData & "\TempProductData1.txt")
            End If
            RecordFile = OpenDataDirData & "\DalderixProductData.txt"
            TempRecordFile = OpenDataDirData & "\TempProductData1.txt"
            PO3 = FindSelectedRecord(ProductX1)
            FindNextRecordStart(FoundKeyOffset)
            LView2 = 2
            If PO3 <> -2 Then
                ReadData(Texto4)
                HideWaitCursor()
                ' RecordFile and TempRecordFile are shared with other code. Every early exit from
                ' this branch must first reset them to the main data file and TempProductData.txt.
                RecordFile = OpenDataDirData & "\DalderixProductData.txt"
                TempRecordFile = OpenDataDirData & "\TempProductData.txt"
                Filler = Translate("Data not found.", LanguageMark)
                MsgBox(Filler, 0, MessageTitle)
                Exit Sub
            End If
            ReplaceRecordInTemp(FoundKeyOffset)
            SR1 = New StreamReader(TempRecordFile, System.Text.Encoding.UTF8)
            KK = SR1.BaseStream.Length
            SR1.Close()
            ' Three bytes or fewer means no record line is left once the old record is taken out,
            ' so the intermediate file is dropped.
            If KK <= 3 Then File.Delete(TempRecordFile)
            ' The roles are swapped: the intermediate file, without the old record, becomes the
            ' source, and TempProductData.txt receives the version with the new record.
            RecordFile = OpenDataDirData & "\TempProductData1.txt"
            TempRecordFile = OpenDataDirData & "\TempProductData.txt"
            ReadData(Texto4)
            PO3 = BuildRecordAndFindPlace(ProductX1)
            ' Here -2 means the new number already exists in the data, so the change is refused.
            If PO3 = -2 Then
                HideWaitCursor()
                RecordFile = OpenDataDirData & "\DalderixProductData.txt"
                TempRecordFile = OpenDataDirData & "\TempProductData.txt"
                Filler = Translate("Data repeat", LanguageMark)
                I = MsgBox(Filler, 0, MessageTitle)
                Exit Sub
            Else
                InsertRecordInTemp(PO3)
            End If

            HideWaitCursor()
            Filler = Translate("Do you want to update?", LanguageMark)
            I = MsgBox(Filler, 4, MessageTitle)
            If I = 7 Then
                RecordFile = OpenDataDirData & "\DalderixProductData.txt"
                TempRecordFile = OpenDataDirData & "\TempProductData.txt"
                Exit Sub
            End If
            ' The key is stripped of its leading "^" and trailing " ~": "^A12 ~" (length 6) gives
            ' Substring(1, 3) = "A12".
            Texto5 = Texto5.Substring(1, Texto5.Length - 3)
            Texto5 = OpenDataDirPhoto & "\" & Trim(Texto5) & ".jpg"
            If File.Exists(Texto5) Then
                Texto1 = Texto3.Substring(1, Texto3.Length - 3)
                Texto1 = OpenDataDirPhoto & "\" & Trim(Texto1) & ".jpg"
                ' File.Move throws when the target exists, so any photo already under the new
                ' number is deleted first; a failed delete is ignored.
                If File.Exists(Texto1) Then
                    Try
                        File.Delete(Texto1)
                    Catch ex As Exception
                    End Try
                End If
                File.Move(Texto5, Texto1)
            End If
        End If
        ' Commit: both names are reset to the main file and TempProductData.txt, and the temp file
        ' replaces the main file.
        RecordFile = OpenDataDirData & "\DalderixProductData.txt"
        TempRecordFile = OpenDataDirData & "\TempProductData.txt"
        ShowWaitCursor()
        File.Delete(RecordFile)
        File.Move(TempRecordFile, RecordFile)

        If File.Exists(OpenDataDirData & "\TempProductData1.txt") Then
            File.Delete(OpenDataDirData & "\TempProductData1.txt")
        End If
        CountRecordLines()
        E1.X = 0
        E1.Y = 0
        Panelp2.Location = E1
        Panelp2.Visible = True
        SelectedRow = 0
        DirS0 = Texto3
        ' The key is searched as UTF-8 bytes because every position used for the list (TopOffset,
        ' SearchLocation) is a byte offset in the file.
        DirS1 = UTF8.GetBytes(Texto3).Length
        ReDim Byte1(DirS1)
        Byte1 = UTF8.GetBytes(Texto3)
        ReDim BufferSearch(100000)
        SearchLocation = 0
        PO2 = 0
        PO1 = -1
        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        PO2 = RecordReader.BaseStream.Length
        RecordReader.Close()
        RecordFileLength = PO2
        ' The scan starts at byte 3, as every reader here does.
        BufferSearchLen = 3
        PO1 = -1
        ' Each pass reads 100000 bytes but advances only 99950. Windows therefore overlap by 50
        ' bytes, so a key of up to 50 bytes that straddles a window end lies whole in the next
        ' window. The loop stops on a hit or once the start passes the file length.
        Do
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Seek(BufferSearchLen, SeekOrigin.Begin)
            RecordReader.BaseStream.Read(BufferSearch, 0, 100000)
            RecordReader.Close()
            PO1 = FindSequence(BufferSearch, Byte1)
            BufferSearchLen = BufferSearchLen + 99950
        Loop Until (PO1 >= 0 Or (BufferSearchLen >= PO2))
        SeleIndex = 0
        If PO1 >= 0 Then
            ' BufferSearchLen has already been advanced past the window that matched, so 99950 is
            ' taken back to get that window's start. For example, a hit at 200 in the second
            ' window gives 3 + 99950 + 200 = 100153.
            SearchLocation = BufferSearchLen - 99950 + PO1
            TopIndex = RecordIndexAt(SearchLocation)
            ' If the record is among the first five, the list starts from the first record. If it
            ' is among the last five of DataLong, EndPos places it with SelectByKey set. Otherwise
            ' the saved record becomes the top line.
            If TopIndex >= 5 Then
                If DataLong - 5 < TopIndex Then
                    TopOffset = SearchLocation
                    SeleIndex = 1
                    SelectByKey = 1
                    SelectedRecord = Texto3
                    EndPos()
                Else
                    RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    RecordReader.BaseStream.Position = SearchLocation
                    RecordLine = RecordReader.ReadLine.ToString
                    TopOffset = SearchLocation
                End If
            Else
                TopIndex = 0
                DataSeqNo = 0
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Position = 3
                TopOffset = 3
                RecordLine = RecordReader.ReadLine.ToString
            End If
        End If

        ' Each non-empty unit, class and location value is passed to WriteUnitData with its own
        ' list file in the temp folder.
        If Trim(TextBox3.Text) <> "" Then
            WriteUnitData(OpenDataDirTemp & "\ProductUnitData.txt", Trim(TextBox3.Text))
        End If
        If Trim(TextBox7.Text) <> "" Then
            WriteUnitData(OpenDataDirTemp & "\ProductClassData.txt", Trim(TextBox7.Text))
        End If
        If Trim(TextBox8.Text) <> "" Then
            WriteUnitData(OpenDataDirTemp & "\ProductLocationData.txt", Trim(TextBox8.Text))
        End If
        ' When EndPos was not used, the saved record is marked by key and the list is drawn by
        ' InitDraw3.
        If SeleIndex = 0 Then
            SelectByKey = 1
            SelectedRecord = Texto3
            InitDraw3()
        End If
        Panel1.Visible = False
        Panel4.Visible = False
        Menu = MainMenu1
        Label22.Focus()
        Tab21 = 0
        ' HideWaitCursor is called again if the first call throws, and the error text is shown.
        Try
            HideWaitCursor()
        Catch ex As Exception
            HideWaitCursor()
            MsgBox(ex.Message, 0, MessageTitle)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Returns the number of "^" bytes between offset 3 and Pg1, which is the zero-based index of
    ''' the record that starts at Pg1. It reads in 100000-byte chunks, and the last chunk is cut so
    ''' that it ends at Pg1. For example, with Pg1 = 150000 it reads 100000 bytes from 3, then 49997
    ''' bytes from 100003.
    ''' </summary>
    Function RecordIndexAt(ByVal Pg1 As Integer) As Object
        Dim KK1 As Integer
        Dim By1 As Integer
        Dim PP1 As Integer
        Dim Byte1() As Byte
        Dim XXX As Integer
        XXX = 0
        ReDim Byte1(100000)
        PP1 = 0
        KK1 = 3
        Do
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Seek(KK1, SeekOrigin.Begin)
            By1 = 100000
            If (KK1 + 100000) > Pg1 Then
                By1 = Pg1 - KK1
                ReDim Byte1(By1)
            End If
            RecordReader.BaseStream.Read(Byte1, 0, By1)
            RecordReader.Close()
            By1 = CountRecordMarks(Byte1)
            PP1 = PP1 + By1
            KK1 = KK1 + 100000
        Loop While KK1 < Pg1
        Return PP1
    End Function
    ''' <summary>
    ''' Counts bytes equal to "^". This counts records because "^" is a single byte in UTF-8, no
    ''' multibyte character contains that byte, and the update handler refuses "^" in field text.
    ''' </summary>
    Function CountRecordMarks(ByVal list As Byte()) As Integer
        Dim I As Integer
        Dim PP As Integer
        Dim StartupPath3 As Byte()
        PP = 0

        ReDim StartupPath3(0)
        StartupPath3 = System.Text.Encoding.Default.GetBytes("^")
        For I = 0 To list.Length - 1
            If list(I) = StartupPath3(0) Then
                PP = PP + 1
            End If
        Next
        Return PP
    End Function
    ''' <summary>
    ''' Delete handler. It prepares a temp copy without the selected record and confirms twice. It
    ''' then removes the photo and commits, and either moves the list up one record or resets
    ''' everything when no record is left.
    ''' </summary>
    Private Sub MenuItem25_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        Dim I As Integer
        Dim KK2 As Integer
        Dim E1 As System.Drawing.Point
        Dim DirS0 As String
        ' ButtomRecord 0 means there is nothing in the list to delete.
        If ButtomRecord = 0 Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        ElseIf SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        ShowWaitCursor()
        ReadData(SelectedRecord)
        I = BuildRecordAndFindPlace(DirS0)
        FindNextRecordStart(FoundKeyOffset)
        LView2 = 2
        If I <> -2 Then
            HideWaitCursor()
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        ' As in update, the temp copy is built before the questions, so answering No leaves the
        ' data file as it was.
        ReplaceRecordInTemp(FoundKeyOffset)
        HideWaitCursor()
        Filler = Translate("Do you want to delete?", LanguageMark)
        KK2 = MsgBox(Filler, 4, MessageTitle)
        If KK2 = 7 Then Exit Sub
        Filler = Translate("Do you want to delete again?", LanguageMark)
        KK2 = MsgBox(Filler, 4, MessageTitle)
        If KK2 = 7 Then Exit Sub
        ShowWaitCursor()
        ' The photo is removed only after both confirmations; a failure to delete it is ignored.
        DirS0 = SelectedKey.Substring(1, SelectedKey.Length - 3)
        DirS0 = OpenDataDirPhoto & "\" & Trim(DirS0) & ".jpg"
        If File.Exists(DirS0) Then
            Try
                File.Delete(DirS0)
            Catch ex As Exception
            End Try
        End If

        File.Delete(RecordFile)
        File.Move(TempRecordFile, RecordFile)
        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        KK2 = RecordReader.BaseStream.Length
        RecordReader.Close()
        ' More than the 3 leading bytes means at least one record remains. Otherwise the data file
        ' is deleted and every list counter goes back to its empty state, with TopOffset at 3.
        If KK2 > 3 Then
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
        E1.X = 0
        E1.Y = 0
        Panelp2.Location = E1
        Panelp2.Visible = True
        ' With records left, the top of the list moves to the record that ends just before the old
        ' TopOffset, found by searching backwards for line ends.
        If ButtomRecord > 0 Then

            Dim M1 As Integer
            Dim M4 As Integer
            Dim ByteX As Integer
            Dim TextX1 As String
            Dim TextX As String
            Dim Byt1() As Byte
            Dim PO3 As Integer
            M1 = TopOffset
            ' Reads up to 2048 bytes that end at the current record, to find where the previous
            ' record starts. Near the start of the file the window shrinks. For example, with
            ' TopOffset = 300, M4 becomes -1748, so 300 bytes are read from offset 0.
            M4 = M1 - 2048
            ByteX = 2048
            If M4 < 0 Then
                ByteX = 2048 + M4
                M4 = 0
            End If
            ' The array has ByteX + 1 elements, but only ByteX bytes are read and decoded.
            ReDim Byt1(ByteX)
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Seek(M4, SeekOrigin.Begin)
            RecordReader.BaseStream.Read(Byt1, 0, ByteX)
            RecordReader.Close()
            TextX = System.Text.Encoding.UTF8.GetString(Byt1, 0, ByteX)
            M4 = TextX.Length - 1
            PO3 = 0
            ' The first CRLF found ends the previous record, and the second one comes just before
            ' it; a CRLF at the window's first character counts too. If the previous record does
            ' not fit in the window, the view goes back to the first record at offset 3.
            Do
                ByteX = TextX.LastIndexOf(vbCrLf, M4)
                If ByteX >= 0 Then
                    PO3 = PO3 + 1
                    M4 = ByteX - 1
                End If
            Loop While PO3 < 2 And ByteX > 0
            If PO3 < 2 Then
                M1 = 3
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Position = 3
                TopOffset = 3
                TopIndex = 0
            Else
                TextX1 = TextX.Substring(ByteX + 2)
                ' String indexes count characters while offsets count bytes, so the previous
                ' record is measured again in UTF-8 bytes.
                ByteX = UTF8.GetBytes(TextX1).Length
                ' This moves back by the byte length of the previous record plus its CRLF. For
                ' example, with TopOffset = 500 and a 40-byte record, TopOffset becomes 460.
                M1 = M1 - ByteX - 1
                RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Position = M1 + 1
                TopOffset = M1 + 1
                TopIndex = TopIndex - 1
            End If
            RecordLine = RecordReader.ReadLine.ToString
            InitDraw3()
        Else
            ' With no records, the list bitmap is replaced by a blank one and the title shows
            ' "0/0".
            ListBitmap = Nothing
            ListBitmap = New Bitmap(480, 276)
            PictureBox3.Image = MakeWhiteBitmap(Color.White, 10, 30)
            Me.Text = "0/0"
        End If
        Panel1.Visible = False
        Panel4.Visible = False
        Menu = MainMenu1
        Label22.Focus()
        Tab21 = 0
        Try
            HideWaitCursor()
        Catch ex As Exception
            HideWaitCursor()
            MsgBox(ex.Message, 0, Nothing)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Delete image from the edit form. After asking, it removes Photos\number.jpg and sets up the
    ''' edit menu again, with view and delete enabled only if the file is still there.
    ''' </summary>
    Private Sub MenuItem23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        Dim J As Integer
        Dim Text2 As String
        ' For key "^A12 ~" the path is the photo folder plus "\A12.jpg".
        Text2 = SelectedKey.Substring(1, SelectedKey.Length - 3)
        Text2 = OpenDataDirPhoto & "\" & Trim(Text2) & ".jpg"

        If Not File.Exists(Text2) Then
            Filler = Translate("Image file not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        Filler = Translate("Do you want to delete?", LanguageMark)
        J = MsgBox(Filler, 4, MessageTitle)
        If J = 7 Then Exit Sub
        Text2 = SelectedKey.Substring(1, SelectedKey.Length - 3)
        Text2 = OpenDataDirPhoto & "\" & Trim(Text2) & ".jpg"
        If File.Exists(Text2) Then
            Try
                ' A failed delete is ignored, so the Exists check below decides the menu state.
                File.Delete(Text2)
            Catch ex As Exception
            End Try
        End If

        ' MainMenu7 is the edit form's menu, and its texts are translated again each time it is
        ' restored.
        Menu = MainMenu7

        MenuItem77.Text = Translate("Cancel", LanguageMark)
        MenuItem12.Text = Translate("Menu", LanguageMark)
        MenuItem76.Text = Translate("Update", LanguageMark)
        MenuItem13.Text = Translate("Import photograph", LanguageMark)
        MenuItem14.Text = Translate("Import image file", LanguageMark)
        MenuItem22.Text = Translate("View image", LanguageMark)
        MenuItem23.Text = Translate("Delete image", LanguageMark)
        Filler = SelectedKey.Substring(1, SelectedKey.Length - 3)
        Filler = OpenDataDirPhoto & "\" & Trim(Filler) & ".jpg"
        If File.Exists(Filler) Then
            MenuItem22.Enabled = True
            MenuItem23.Enabled = True

        Else
            MenuItem22.Enabled = False
            MenuItem23.Enabled = False
        End If
        Tab21 = 0
    End Sub
    ''' <summary>
    ''' Keeps only control keys, digits, "-" and "." in the sale price. Several dots or signs can
    ''' still be typed; the LostFocus conversion reports them.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar.ToString <> "-" AndAlso e.KeyChar.ToString <> "." Then
            e.Handled = True

        End If
    End Sub
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar.ToString <> "-" AndAlso e.KeyChar.ToString <> "." Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.GotFocus
        ' Only the exact text "0.00" is cleared, so typing starts in an empty box.
        If TextBox5.Text = "0.00" Then TextBox5.Text = ""
    End Sub

    Private Sub TextBox6_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.GotFocus
        If TextBox6.Text = "0.00" Then TextBox6.Text = ""
    End Sub

    ''' <summary>
    ''' An empty box becomes 0, and the text is converted to Double and formatted with
    ''' DecimalPlaces. If the conversion fails, the message is shown and the text stays as typed.
    ''' </summary>
    Private Sub TextBox5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.LostFocus
        Dim A As Double
        If TextBox5.Text = "" Then TextBox5.Text = "0"
        Try
            A = TextBox5.Text
            TextBox5.Text = FormatNumber(A, DecimalPlaces, True, True, True)
        Catch ex As Exception
            Filler = Translate("Only numeric character", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
        End Try
    End Sub

    Private Sub TextBox6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.LostFocus
        Dim A As Double
        If TextBox6.Text = "" Then TextBox6.Text = "0"
        Try
            A = TextBox6.Text
            TextBox6.Text = FormatNumber(A, DecimalPlaces, True, True, True)
        Catch ex As Exception
            Filler = Translate("Only numeric character", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' CalculatorTarget tells the Activated handler which box gets CalculatorResult: 1 the sale price, 2 the cost
        ' price.
        CalculatorTarget = 1
        CalculatorResult = 0
        Dim f As New SmartCalculate
        ' Without a window manager (Xvfb) no form gets Activated when the calculator closes, so
        ' its closing runs the Activated handler too; a second run finds CalculatorResult 0 and does nothing.
        AddHandler f.Closed, AddressOf SmartDalderixProductData_Activated
        f.Show()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Target 2 routes the calculator result to the cost price box.
        CalculatorTarget = 2
        CalculatorResult = 0
        Dim f As New SmartCalculate
        AddHandler f.Closed, AddressOf SmartDalderixProductData_Activated
        f.Show()
    End Sub

    Private Sub VScrollBar2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar2.ValueChanged
        Dim p As New Point
        p.X = 0
        ' Each scroll step moves the form up by 24 pixels.
        p.Y = 0 - VScrollBar2.Value * 24
        Panel1.Location = p
    End Sub

    ''' <summary>
    ''' Shows the product's photo, Photos\No.jpg, in Panel2 with MainMenu2. Tab8 keeps where it
    ''' came from for MenuItem18: 0 the list, 7 the edit form.
    ''' </summary>
    Public Function ViewImage()
        Dim Text2 As String
        ' The key's number is trimmed and given ".jpg": "^A12 ~" gives "A12.jpg", which Label16
        ' also shows.
        Text2 = Trim(SelectedKey.Substring(1, SelectedKey.Length - 3)) & ".jpg"
        If Not File.Exists(OpenDataDirPhoto & "\" & Text2) Then
            Filler = Translate("Image file not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Function
        End If
        ' The picture is read through a FileStream and copied at the box's size, so the file is
        ' not held open.
        Dim Fs As New FileStream(OpenDataDirPhoto & "\" & Text2, FileMode.Open, FileAccess.Read)
        Dim Jpg As New Bitmap(Fs)
        PictureBox1.Image = New Bitmap(Jpg, PictureBox1.Width, PictureBox1.Height)
        Jpg.Dispose()
        Fs.Close()
        Label16.Text = Text2
        MenuItem18.Text = Translate("Done", LanguageMark)
        Panel2.Location = New Point(0, 0)
        Panelp2.Visible = False
        Panel4.Visible = False
        Panel2.Visible = True
        Menu = MainMenu2
    End Function

    Private Sub MenuItem26_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        ' Tab8 0 sends MenuItem18 back to the list, and 7 sends it back to the edit form.
        Tab8 = 0
        ViewImage()
    End Sub

    Private Sub MenuItem22_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        Tab8 = 7
        ViewImage()
    End Sub

    Private Sub MenuItem18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        Panel2.Visible = False
        ' The shown copy is released when the viewer closes.
        PictureBox1.Image = Nothing
        ' Tab8, set by whoever opened the viewer, decides whether the edit form or the list comes
        ' back, each with its own menu and focus.
        If Tab8 = 7 Then
            Panel1.Visible = True
            Panel4.Visible = True
            Menu = MainMenu7
            TextBox1.Focus()
        Else
            Panelp2.Visible = True
            Menu = MainMenu1
            Label22.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Import image file: Panel3 with the folder tree of the export panel in TreeView2 and the
    ''' .jpg files of the chosen folder in ListView2.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        ' FolderTree's result is kept in FillerDir0, which TreeView2_AfterSelect uses as the root
        ' for nodes outside "My Documents".
        FillerDir0 = FolderTree(TreeView2)
        ListView2.Columns.Clear()
        ListView2.Items.Clear()
        ListView2.FullRowSelect = True
        ListView2.Columns.Add(New smartsaleproimport.ColHeader(Translate("File", LanguageMark) & "(jpg)", 238, HorizontalAlignment.Left, True))
        ' The chosen path is cleared so that Accept refuses until a picture is picked again.
        ImportPhotoPath = ""
        Label12.Text = ""
        MenuItem19.Text = Translate("Done", LanguageMark)
        MenuItem20.Text = Translate("Accept", LanguageMark)
        Panel3.Location = New Point(0, 0)
        Panel4.Visible = False
        Panel3.Visible = True
        Menu = MainMenu3
        TreeView2.Focus()
    End Sub

    Private Sub TreeView2_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        ' Rooted as in TreeView1_AfterSelect; FillerDir1 is the folder listed.
        FullDir = e.Node.FullPath
        If FullDir.IndexOf("My Documents") >= 0 Then FillerDir1 = FillerDir2 & "\" & FullDir Else FillerDir1 = FillerDir0 & "\" & FullDir
        ListView2.Items.Clear()
        ImportPhotoPath = ""
        Label12.Text = ""
        ' Only the .jpg names of the folder are listed, and the column title shows their count.
        For Each p1 As FileInfo In New DirectoryInfo(FillerDir1).GetFiles("*.jpg")
            Dim Lditem() As String = {p1.Name}
            ListView2.Items.Add(New ListViewItem(Lditem))
        Next
        ListView2.Columns(0).Text = Translate("File", LanguageMark) & "(jpg):" & ListView2.Items.Count
    End Sub

    ''' <summary>
    ''' Keeps the chosen picture in ImportPhotoPath and shows its date and size in Label12, as the
    ''' import screen does: 2560 bytes show "2KB  512Bytes".
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Dim Size_file As Integer
        If ListView2.SelectedIndices.Count > 0 Then
            ' The path is built from the focused item's text in the folder last chosen in
            ' TreeView2.
            ImportPhotoPath = FillerDir1 & "\" & ListView2.FocusedItem.SubItems(0).Text
            ' The date is year/month/day without zero padding.
            Filler = File.GetLastWriteTime(ImportPhotoPath).Date.Year.ToString & "/" & File.GetLastWriteTime(ImportPhotoPath).Date.Month.ToString & "/" & File.GetLastWriteTime(ImportPhotoPath).Date.Day.ToString
            Size_file = New FileInfo(ImportPhotoPath).Length
            If Fix(Size_file / 1024) > 0 Then
                Filler = Filler & "   " & Fix(Size_file / 1024) & "KB  " & (Size_file Mod 1024) & "Bytes"
            Else
                Filler = Filler & "   " & Size_file & "Bytes"
            End If
            Label12.Text = Filler
        End If
    End Sub

    ''' <summary>
    ''' Accept: copies the chosen picture as the product's photo, asking before it replaces one,
    ''' and goes back to the edit form with View and Delete image enabled.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        Dim Text2 As String
        ' An empty ImportPhotoPath means no picture was chosen since the panel opened or the
        ' folder changed.
        If ImportPhotoPath = "" Then
            Filler = Translate("File not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        Text2 = SelectedKey.Substring(1, SelectedKey.Length - 3)
        Text2 = OpenDataDirPhoto & "\" & Trim(Text2) & ".jpg"
        If File.Exists(Text2) Then
            Filler = Translate("Do you want to overwrite existing file?", LanguageMark)
            If MsgBox(Filler, 4, MessageTitle) = 7 Then Exit Sub
        End If
        ' The picture is copied with overwrite on, because any existing photo was confirmed above;
        ' the source file stays where it is.
        File.Copy(ImportPhotoPath, Text2, True)
        MenuItem22.Enabled = True
        MenuItem23.Enabled = True
        ' Returning goes through MenuItem19, which shows the edit form again with MainMenu7.
        MenuItem19_Click(sender, e)
    End Sub

    Private Sub MenuItem19_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        Panel3.Visible = False
        Panel1.Visible = True
        Panel4.Visible = True
        Menu = MainMenu7
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Delete image on the list, as MenuItem23 does in edit; the list is drawn again so the pink
    ''' photo mark goes.
    ''' </summary>
    Private Sub MenuItem29_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        Dim Text2 As String
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        Text2 = SelectedKey.Substring(1, SelectedKey.Length - 3)
        Text2 = OpenDataDirPhoto & "\" & Trim(Text2) & ".jpg"
        If Not File.Exists(Text2) Then
            Filler = Translate("Image file not found.", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If
        Filler = Translate("Do you want to delete?", LanguageMark)
        If MsgBox(Filler, 4, MessageTitle) = 7 Then Exit Sub
        Try
            ' A failed delete is ignored, and the list is redrawn either way.
            File.Delete(Text2)
        Catch ex As Exception
        End Try
        ' The top line is read again from TopOffset, so InitDraw3 redraws from the same position.
        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        RecordReader.BaseStream.Position = TopOffset
        RecordLine = RecordReader.ReadLine().ToString()
        InitDraw3()
    End Sub
End Class
