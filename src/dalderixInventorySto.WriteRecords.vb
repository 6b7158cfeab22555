Imports System.IO
Imports System.Text

''' <summary>
''' Writing stock records: the search for a key in the stock file (RecordFile) and the temp file
''' TempRecordFile that the save, update and delete handlers then swap in.
''' </summary>
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts a stock record into the form and its date into the date picker. Fields: 0 "^No ",
    ''' 1 yyyymmddHHmmss, 2 "|Barcode", 3 Name, 4 Unit, 5 Quantity, 6 Price, 7 Amount, 8 Class,
    ''' 9 Location.
    ''' </summary>
    Public Function ReadData(ByVal Fs1 As String)
        Dim Fields() As String = Fs1.Split("~"c)
        TextBox1.Text = Trim(Fields(0).Substring(1))
        m_picker.Value = New DateTime(CInt(Fields(1).Substring(0, 4)), CInt(Fields(1).Substring(4, 2)), CInt(Fields(1).Substring(6, 2)))
        TextBox4.Text = Fields(2).Substring(1)
        TextBox2.Text = Fields(3)
        TextBox3.Text = Fields(4)
        TextBox5.Text = Fields(5)
        TextBox6.Text = Fields(6)
        TextBox7.Text = Fields(7)
        TextBox8.Text = Fields(8)
        TextBox9.Text = Fields(9)
    End Function

    ''' <summary>
    ''' Builds the form's stock record into DirS0 and its key "^No ~yyyymmddHHmmss~" (the picker's
    ''' date, the time of saving) into SelectedKey; the amount is quantity x price. Returns as
    ''' FindRecordPlace. The FSno argument is overwritten.
    ''' </summary>
    Function BuildRecordAndFindPlace(ByVal FSno As String) As Integer
        Dim Quantity, Price As Double
        Dim Record As String
        If TextBox5.Text <> "" Then Quantity = CDbl(TextBox5.Text)
        If TextBox6.Text <> "" Then Price = CDbl(TextBox6.Text)
        TextBox7.Text = FormatNumber(Quantity * Price, DecimalPlaces, -1, -1, -1)
        Record = "|" & Trim(TextBox4.Text) & "~" & Trim(TextBox2.Text) & "~" & Trim(TextBox3.Text) & "~"
        Record = Record & FormatNumber(Quantity, DecimalPlaces, -1, -1, -1) & "~" & FormatNumber(Price, DecimalPlaces, -1, -1, -1) & "~"
        Record = Record & TextBox7.Text & "~" & Trim(TextBox8.Text) & "~" & Trim(TextBox9.Text) & "~"
        TextBox1.Text = Trim(TextBox1.Text)
        FSno = "^" & TextBox1.Text & " ~" & m_picker.Value.ToString("yyyyMMdd") & Now.ToString("HHmmss") & "~"
        SelectedKey = FSno
        Return FindRecordPlace(FSno, FSno & Record)
    End Function

    ''' <summary>
    ''' Looks for the loaded key SelectedKey, with SelectedRecord as the record; returns as
    ''' FindRecordPlace. The FSno argument is not used.
    ''' </summary>
    Function FindSelectedRecord(ByVal FSno As String) As Integer
        Return FindRecordPlace(SelectedKey, SelectedRecord)
    End Function

    ''' <summary>
    ''' As the import screen's two-argument FindRecordPlace: S6 goes to DirS0 and key FSno is looked
    ''' for in RecordFile. Returns -2 when it is there (FoundKeyOffset its offset), else the offset of the
    ''' first later key, or -1 (none, no records, no file).
    ''' </summary>
    Function FindRecordPlace(ByVal FSno As String, ByVal S6 As String) As Integer
        Dim FileLen, FindPosData, ComExamNo As Integer
        Dim B5(100000) As Byte
        Dim A120() As Byte = Encoding.UTF8.GetBytes(FSno)
        DirS0 = S6
        ComExamNo = -1
        ShowWaitCursor()
        If ButtomRecord >= 0 And File.Exists(RecordFile) Then
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            FileLen = StockReader.BaseStream.Length : StockReader.Close()
            ' Windows of 100000 bytes from byte 3 step 99950, so a key up to 50 bytes long that
            ' straddles a window edge is whole in the next one.
            FindPosData = 3
            Do
                StockReader = New StreamReader(RecordFile, Encoding.UTF8)
                StockReader.BaseStream.Seek(FindPosData, SeekOrigin.Begin)
                StockReader.BaseStream.Read(B5, 0, 100000) : StockReader.Close()
                ComExamNo = FindSequence(B5, A120)
                FindPosData = FindPosData + 99950
            Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
            If ComExamNo >= 0 Then
                FoundKeyOffset = FindPosData - 99950 + ComExamNo
                Return -2
            End If
            FindPosData = 3
            Do
                StockReader = New StreamReader(RecordFile, Encoding.UTF8)
                StockReader.BaseStream.Seek(FindPosData, SeekOrigin.Begin)
                StockReader.BaseStream.Read(B5, 0, 100000) : StockReader.Close()
                ComExamNo = FindSequence1(B5, A120)
                FindPosData = FindPosData + 99950
            Loop Until ComExamNo >= 0 Or FindPosData >= FileLen
            If ComExamNo >= 0 Then ComExamNo = FindPosData - 99950 + ComExamNo
        End If
        Return ComExamNo
    End Function

    ''' <summary>
    ''' Sets NextRecordOffset to the offset of the next "^" after pg3, looking at no more than 100000 bytes.
    ''' </summary>
    Function FindNextRecordStart(ByVal pg3 As Integer) As String
        Dim FileLen, CountA, I1 As Integer
        StockReader = New StreamReader(RecordFile, Encoding.UTF8)
        FileLen = StockReader.BaseStream.Length
        pg3 = pg3 + 1
        CountA = FileLen - pg3
        If CountA > 100000 Then CountA = 100000
        Dim B4(CountA) As Byte
        StockReader.BaseStream.Seek(pg3, SeekOrigin.Begin)
        StockReader.BaseStream.Read(B4, 0, CountA) : StockReader.Close()
        For I1 = 0 To CountA - 1
            If B4(I1) = 94 Then Exit For
        Next I1
        NextRecordOffset = pg3 + I1
    End Function

    ''' <summary>
    ''' Builds TempRecordFile as RecordFile with DirS0 and CR LF inserted at byte pg3 (through
    ''' ReplaceRecordInTemp); a negative pg3 appends it, or starts a new file (byte order mark, the
    ''' record) when there are no records or no file.
    ''' </summary>
    Public Function InsertRecordInTemp(ByVal pg3 As Integer) As String
        If pg3 < 0 And DataLong > 0 And File.Exists(RecordFile) Then
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            pg3 = StockReader.BaseStream.Length : StockReader.Close()
        End If
        If pg3 >= 0 Then
            NextRecordOffset = pg3 : LView2 = 1
            ReplaceRecordInTemp(pg3)
        Else
            Dim Sw2 As New StreamWriter(TempRecordFile, False, Encoding.UTF8)
            Sw2.NewLine = vbCrLf
            Sw2.WriteLine(DirS0) : Sw2.Close()
        End If
    End Function

    ''' <summary>
    ''' Adds the form's product to Data\DalderixProductData.txt when its number is not there
    ''' (ProductBuildRecordAndFindPlace, ProductInsertRecordInTemp). Returns 1, which stops the save, when the trial
    ''' product file already holds 30 records; else 0.
    ''' </summary>
    Public Function WritePro(ByVal Mode As Integer) As Short
        Dim Y1 As Integer
        OpenTextDir2 = OpenDataDirData & "\DalderixProductData.txt"
        AButtomRecord = -1 : ADataLong = 0
        If File.Exists(OpenTextDir2) Then
            ProductReader = New StreamReader(OpenTextDir2, Encoding.UTF8)
            Y1 = ProductReader.BaseStream.Length : ProductReader.Close()
            If Y1 > 3 Then ComputeLengthA()
        End If
        Y1 = ProductBuildRecordAndFindPlace("")
        If Y1 = -2 Then Return 0
        If NoReg = 1 And ADataLong >= 30 Then
            HideWaitCursor()
            Filler = Translate("The trail version is limited to 30 records", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Return 1
        End If
        ProductInsertRecordInTemp(Y1)
        If File.Exists(OpenTextDir2) Then File.Delete(OpenTextDir2)
        File.Move(TempRecordFile, OpenTextDir2)
        Return 0
    End Function
End Class
