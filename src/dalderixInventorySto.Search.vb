' Searches a record file by text, by date range, or by both, and then shows the hits in this form.
' The menu handler first updates a two-line search-history file. It then scans the record file in
' overlapping byte chunks, treating each '^' byte as the start of a record, and copies each
' matching record's line into a temporary results file. Finally it points the shared RecordFile,
' length and paging fields at that results file and switches to the results view. The list-view
' handlers store the selected index in the shared LView1, and pressing Enter in ListView1 copies
' that item into the text box chosen by Tab6.
Option Strict Off
Option Explicit On
Imports System.Text
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: build the date bounds, check the input, rewrite the history
    ''' file, prepare the search bytes, scan into the results file, then load the results. Each
    ''' early Exit Sub leaves the current view as it was.
    ''' </summary>
    Private Sub MenuItem313_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem313.Click
        Dim TextC As Integer
        Dim SearchF() As String
        Dim DirS(), Dirs2() As Byte
        Dim DigNum As Integer
        Dim SearchL As Integer
        Dim Srcount As Integer
        Dim W44 As String
        Dim DtS1 As DateTime
        Dim DtS2, DtS3 As String
        Dim HistoryReader As IO.StreamReader
        Dim ResultWriter, HistoryWriter As IO.StreamWriter
        Dim Fj, FF1, Fj23 As Integer
        Dim SearchStr, SearchText1 As String
        Dim SpaceS As String = "                          "
        Dim Fj22, FF22 As Integer
        Dim RecordReader As IO.StreamReader
        Dim FillerLength As Integer
        Dim Dates_j As Integer
        Dim DirS3(1) As Byte
        SearchF = New String(1024) {}
        DtS2 = ""
        DtS3 = ""
        DirS0 = ""
        ' DirS3(0) is the byte of '^', which every scan below treats as the first byte of a
        ' record.
        DirS3 = System.Text.Encoding.UTF8.GetBytes("^")
        Dim Prox() As Byte
        ReDim Prox(1)
        Prox = System.Text.Encoding.UTF8.GetBytes("^")
        Dim Dirsptr() As Byte
        ReDim Dirsptr(1)
        Try
            ' DtS2 and DtS3 become zero-padded yyyymmdd strings, so that plain string comparison
            ' puts them in date order. They stay empty when the date filter is off.
            If CheckBox5.Checked = True Then
                DtS1 = m_picker1.Value
                ' The & operator joins two integers as text, so a month of 4 takes the Else branch
                ' and adds "0" & "4", giving "04" after the year.
                If DtS1.Month > 9 Then
                    DtS2 = DtS1.Year & DtS1.Month
                Else
                    DtS2 = DtS1.Year & "0" & DtS1.Month
                End If
                If DtS1.Day > 9 Then
                    DtS2 = DtS2 & DtS1.Day
                Else
                    DtS2 = DtS2 & "0" & DtS1.Day
                End If
                DtS1 = m_picker2.Value
                If DtS1.Month > 9 Then
                    DtS3 = DtS1.Year & DtS1.Month
                Else
                    DtS3 = DtS1.Year & "0" & DtS1.Month
                End If
                If DtS1.Day > 9 Then
                    DtS3 = DtS3 & DtS1.Day
                Else
                    DtS3 = DtS3 & "0" & DtS1.Day
                End If

            End If
        Catch ex1 As Exception
            ' Any failure while reading the pickers stops the search before any file is opened or
            ' written.
            Filler = Translate("Date error", LanguageMark)
            MsgBox(Filler, , MessageTitle)
            Exit Sub
        End Try
        ' At least one criterion is required: search text, the date range, or both.
        If TextBox312.Text = "" And CheckBox5.Checked = False Then
            Filler = Translate("Please input search text", LanguageMark)
            MsgBox(Filler, , MessageTitle)
            Exit Sub
        End If
        SettingsFile = OpenDataDirTemp & "\InventorySearchtext.txt"
        ' The history file holds two lines. The first is the previous query with its date settings
        ' and is skipped here. The second is a comma-delimited list of past terms with a comma at
        ' each end.
        HistoryReader = New System.IO.StreamReader(SettingsFile, Encoding.Default)
        Filler = HistoryReader.ReadLine.ToString
        Filler = HistoryReader.ReadLine.ToString
        ' If the list line is empty, a default list takes its place so that the comma-delimited
        ' format holds.
        If Filler = "" Then
            Filler = ",Search,text,"
        End If
        HistoryReader.Close()
        ' Moves the current term to the front of the list. For example, with list ",a,b,c," and
        ' term "b", ",b," is replaced by "," to give ",a,c,", and prepending ",b" gives ",b,a,c,".
        ' A new term is simply prepended.
        If TextBox312.Text <> "" Then
            W44 = "," & TextBox312.Text & ","
            If Filler.IndexOf(W44) >= 0 Then
                Filler = Filler.Replace(W44, ",")
                Filler = "," & TextBox312.Text & Filler
            Else
                Filler = "," & TextBox312.Text & Filler
                ' Keeps the list near 10,000 characters by dropping its last entry. LastIndexOf
                ' starts two characters before the end, which skips the closing comma, so
                ' ",x,a,b," is cut to ",x,a,".
                If Filler.Length > 10000 Then
                    TextC = Filler.LastIndexOf(",", Filler.Length - 2)
                    Filler = Filler.Substring(0, TextC + 1)
                End If
            End If
        End If
        SettingsFile = OpenDataDirTemp & "\InventorySearchtext.txt"
        ' The history file is rewritten whole. Its first line is the term, then "~", the two
        ' picker dates, "~", and a flag.
        HistoryWriter = New IO.StreamWriter(SettingsFile, False, Encoding.UTF8)
        Dim DtS() As String
        ' Both branches build the same unpadded "Y/M/D,Y/M/D" text. Only the trailing flag
        ' differs: "~1" when the date filter is on and "~0" when it is off.
        If CheckBox5.Checked = True Then
            ReDim DtS(11)
            DtS(0) = m_picker1.Value.Year
            DtS(1) = "/"
            DtS(2) = m_picker1.Value.Month
            DtS(3) = "/"
            DtS(4) = m_picker1.Value.Day
            DtS(5) = ","
            DtS(6) = m_picker2.Value.Year
            DtS(7) = "/"
            DtS(8) = m_picker2.Value.Month
            DtS(9) = "/"
            DtS(10) = m_picker2.Value.Day
            DtS(11) = "~1"
            SearchStr = String.Concat(DtS)
        Else
            ReDim DtS(11)
            DtS(0) = m_picker1.Value.Year
            DtS(1) = "/"
            DtS(2) = m_picker1.Value.Month
            DtS(3) = "/"
            DtS(4) = m_picker1.Value.Day
            DtS(5) = ","
            DtS(6) = m_picker2.Value.Year
            DtS(7) = "/"
            DtS(8) = m_picker2.Value.Month
            DtS(9) = "/"
            DtS(10) = m_picker2.Value.Day
            DtS(11) = "~0"
            SearchStr = String.Concat(DtS)
        End If
        HistoryWriter.WriteLine(TextBox312.Text & "~" & SearchStr)
        HistoryWriter.WriteLine(Filler)
        HistoryWriter.Close()
        ' RecordFile is a form-level field. It names the data file for the scan here and is
        ' repointed at the results file further down.
        RecordFile = OpenTextDir1c

        If TextBox312.Text <> "" Then
            ' The term is lower-cased. Dirsptr gets its UTF-8 bytes, and these bytes drive every
            ' text comparison below.
            DirS0 = TextBox312.Text.ToLower
            If DirS0 = "" Then
                Filler = Translate("please input search text", LanguageMark)
                MsgBox(Filler, , MessageTitle)
                Exit Sub
            End If
            SearchL = System.Text.Encoding.UTF8.GetBytes(DirS0).Length
            ReDim Dirsptr(SearchL)
            Dirsptr = System.Text.Encoding.UTF8.GetBytes(DirS0)
            ' DirS holds 100002 bytes, two more than one chunk read. Those tail bytes stay zero,
            ' so any comparison that runs past the data read hits a zero and stops.
            ReDim DirS(100001)
            Dim Filler2 As Integer
            Filler2 = 0
            FillerLength = 0
            StockReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            ' FillerLength is the file length in bytes. The chunk loops stop once the next chunk
            ' start reaches it.
            FillerLength = CInt(StockReader.BaseStream.Length)
            StockReader.Close()
            SearchStr = DirS0.ToUpper
            Fj = System.Text.Encoding.UTF8.GetBytes(SearchStr).Length
            ReDim Dirs2(Fj)
            DigNum = 0
            ' DigNum becomes 1 when any character code lies from 65 to 255, that is, when the term
            ' may have a case. Only then does the scan also accept upper-case bytes. A term made
            ' only of digits, punctuation or characters above 255 is matched on its exact bytes.
            For Fj = 0 To DirS0.Length - 1
                If AscW(DirS0.Substring(Fj, 1)) > 64 And AscW(DirS0.Substring(Fj, 1)) < 256 Then
                    DigNum = 1
                    Exit For
                End If
            Next Fj
        End If
        ' This is paired with HideWaitCursor once the results file is closed.
        ShowWaitCursor()
        ' Srcount counts the lines written to the results file. A count of zero leads to the
        ' not-found message.
        FF1 = 0
        Srcount = 0
        StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)
        ' The results file is overwritten on every search that gets this far, including one that
        ' finds nothing.
        ResultWriter = New IO.StreamWriter(OpenDataDirData & "\DalderixProductDataTemp.txt", False, Encoding.UTF8)
        ResultWriter.NewLine = vbCrLf
        ' StockReader was opened here only to be closed again. Each branch below opens its own
        ' reader.
        StockReader.Close()
        If CheckBox5.Checked = False Then
            If DigNum = 1 Then
                StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)
                ' Dirs2 holds the upper-case form of the term. It is compared position by position
                ' alongside Dirsptr.
                SearchStr = DirS0.ToUpper
                Dirs2 = System.Text.Encoding.UTF8.GetBytes(SearchStr)
                ' Scanning starts at byte 3, the same offset from which the results file is read
                ' back later.
                Fj = 3
                FF1 = 0
                ' SearchL is the step between chunk starts: 100000 minus (term length − 1). A
                ' 5-byte term steps 99996, so chunks overlap by 4 bytes and a term that straddles
                ' a chunk end is seen whole in the next chunk. A hit that ends inside the earlier
                ' chunk starts before the overlap, so no hit is counted twice.
                SearchL = 100000 - Dirsptr.Length + 1
                ' Fj22 holds the absolute offset of the latest '^', or 0 when none is pending. 0
                ' works as this marker because scanning starts at byte 3. Fj22 is not reset
                ' between chunks, so a hit is still tied to a record that began in an earlier
                ' chunk.
                Fj22 = 0
                Do
                    StockReader.BaseStream.Seek(Fj, IO.SeekOrigin.Begin)
                    ' A short last read must not leave the previous chunk's bytes behind it.
                    Array.Clear(DirS, 0, DirS.Length)
                    StockReader.BaseStream.Read(DirS, 0, 100000)
                    Fj23 = 0
                    ' Finds the first candidate, a byte equal to the term's first byte in either
                    ' case, but only after a '^' has been seen, so text before any marker is
                    ' skipped. If there is no candidate, FF1 ends at 100001 and the inner loop
                    ' does not run.
                    For FF1 = 0 To 100000
                        If DirS(FF1) = DirS3(0) Then
                            Fj22 = Fj + FF1
                        End If
                        If Fj22 > 0 Then
                            If DirS(FF1) = Dirsptr(0) Or DirS(FF1) = Dirs2(0) Then
                                Exit For
                            End If
                        End If
                    Next FF1
                    Fj23 = FF1
                    ' Each pass tests the term at Fj23 and then moves Fj23 to the next candidate.
                    ' A value past 100000 ends the chunk.
                    Do While Fj23 <= 100000
                        FF22 = 0
                        ' FF22 counts leading bytes that match either the lower-case or the
                        ' upper-case byte at each position on its own, so "BoLt" in a record
                        ' matches the term "bolt".
                        For FF1 = 0 To Dirsptr.Length - 1
                            If Not (Dirsptr(FF1) = DirS(Fj23 + FF1)) And Not (Dirs2(FF1) = DirS(Fj23 + FF1)) Then
                                Exit For
                            End If
                            FF22 = FF22 + 1
                        Next
                        If FF22 = Dirsptr.Length Then
                            If Fj22 < FillerLength Then
                                RecordReader = New IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                                ' Fj22 is the absolute offset of the record's '^', so ReadLine
                                ' returns the record from its marker to the end of its line.
                                RecordReader.BaseStream.Position = Fj22
                                ' A separate reader fetches the full record, so the chunk buffer
                                ' and the position of StockReader stay untouched. The line is copied as
                                ' is to the results file.
                                RecordLine = RecordReader.ReadLine.ToString
                                RecordReader.Close()
                                ResultWriter.WriteLine(RecordLine)
                                Srcount = Srcount + 1
                            End If

                            ' Clearing Fj22 after a hit means later hits are ignored until a new
                            ' '^' appears. So each record is written at most once, however often
                            ' the term occurs in it.
                            Fj23 = Fj23 + 1
                            Fj22 = 0
                            For FF1 = Fj23 To 100000
                                If DirS(FF1) = DirS3(0) Then
                                    Fj22 = Fj + FF1
                                End If
                                If Fj22 > 0 Then
                                    If DirS(FF1) = Dirsptr(0) Or DirS(FF1) = Dirs2(0) Then
                                        Exit For
                                    End If
                                End If
                            Next
                            Fj23 = FF1
                        Else
                            ' On a mismatch the scan moves on to the next first-byte candidate and
                            ' keeps tracking '^'. No Fj22 > 0 test is needed here, because a
                            ' marker has always been seen by the time this branch runs.
                            Fj23 = Fj23 + 1
                            For FF1 = Fj23 To 100000
                                If DirS(FF1) = DirS3(0) Then
                                    Fj22 = Fj + FF1
                                End If
                                If DirS(FF1) = Dirsptr(0) Or DirS(FF1) = Dirs2(0) Then
                                    Exit For
                                End If
                            Next
                            Fj23 = FF1
                        End If
                    Loop
                    ' Moves to the next chunk start, stepping back by the overlap described above.
                    Fj = Fj + SearchL
                Loop Until Fj >= FillerLength
                StockReader.Close()
            Else
                ' Runs the same chunked scan as above, but compares only against the lower-cased
                ' bytes. It is used when DigNum is 0.
                StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)

                Fj = 3
                FF1 = 0
                SearchL = 100000 - Dirsptr.Length + 1
                Fj22 = 0
                Do
                    StockReader.BaseStream.Seek(Fj, IO.SeekOrigin.Begin)
                    Array.Clear(DirS, 0, DirS.Length)
                    StockReader.BaseStream.Read(DirS, 0, 100000)
                    Fj23 = 0
                    For FF1 = 0 To 100000
                        If DirS(FF1) = DirS3(0) Then
                            Fj22 = Fj + FF1
                        End If
                        If Fj22 > 0 Then
                            If DirS(FF1) = Dirsptr(0) Then
                                Exit For
                            End If
                        End If
                    Next FF1
                    Fj23 = FF1
                    Do While Fj23 <= 100000
                        FF22 = 0
                        For FF1 = 0 To Dirsptr.Length - 1
                            If Dirsptr(FF1) <> DirS(Fj23 + FF1) Then
                                Exit For
                            End If
                            FF22 = FF22 + 1
                        Next
                        If FF22 = Dirsptr.Length Then
                            If Fj22 < FillerLength Then
                                RecordReader = New IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                                RecordReader.BaseStream.Position = Fj22
                                RecordLine = RecordReader.ReadLine.ToString
                                RecordReader.Close()
                                ResultWriter.WriteLine(RecordLine)
                                Srcount = Srcount + 1
                            End If
                            Fj23 = Fj23 + 1
                            Fj22 = 0
                            For FF1 = Fj23 To 100000
                                If DirS(FF1) = DirS3(0) Then
                                    Fj22 = Fj + FF1
                                End If
                                If Fj22 > 0 Then
                                    If DirS(FF1) = Dirsptr(0) Then
                                        Exit For
                                    End If
                                End If
                            Next
                            Fj23 = FF1
                        Else

                            Fj23 = Fj23 + 1
                            For FF1 = Fj23 To 100000
                                If DirS(FF1) = DirS3(0) Then
                                    Fj22 = Fj + FF1
                                End If
                                If DirS(FF1) = Dirsptr(0) Then
                                    Exit For
                                End If
                            Next
                            Fj23 = FF1

                        End If
                    Loop
                    Fj = Fj + SearchL
                Loop Until Fj >= FillerLength
                StockReader.Close()
            End If
        Else
            ' With the date filter on and text given, the same two scans run, and each record
            ' found must also pass the date test. Without text, every line is tested by date
            ' alone.
            If TextBox312.Text <> "" Then
                If DigNum = 1 Then
                    StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)
                    SearchStr = DirS0.ToUpper
                    Dirs2 = System.Text.Encoding.UTF8.GetBytes(SearchStr)
                    Fj = 3
                    FF1 = 0
                    SearchL = 100000 - Dirsptr.Length + 1
                    Fj22 = 0
                    Do
                        StockReader.BaseStream.Seek(Fj, IO.SeekOrigin.Begin)
                        Array.Clear(DirS, 0, DirS.Length)
                        StockReader.BaseStream.Read(DirS, 0, 100000)
                        Fj23 = 0
                        For FF1 = 0 To 100000
                            If DirS(FF1) = DirS3(0) Then
                                Fj22 = Fj + FF1
                            End If
                            If Fj22 > 0 Then
                                If DirS(FF1) = Dirsptr(0) Or DirS(FF1) = Dirs2(0) Then
                                    Exit For
                                End If
                            End If
                        Next FF1
                        Fj23 = FF1
                        Do While Fj23 <= 100000
                            FF22 = 0
                            For FF1 = 0 To Dirsptr.Length - 1
                                If Not (Dirsptr(FF1) = DirS(Fj23 + FF1)) And Not (Dirs2(FF1) = DirS(Fj23 + FF1)) Then
                                    Exit For
                                End If
                                FF22 = FF22 + 1
                            Next
                            If FF22 = Dirsptr.Length Then
                                If Fj22 < FillerLength Then
                                    RecordReader = New IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                                    RecordReader.BaseStream.Position = Fj22
                                    RecordLine = RecordReader.ReadLine.ToString
                                    RecordReader.Close()
                                    ' The record's date is the 8 characters after its first '~'.
                                    ' They are compared as text with the yyyymmdd bounds, both
                                    ' ends inclusive, which orders equal-length digit strings like
                                    ' numbers. If there is no '~', IndexOf returns -1 and the
                                    ' first 8 characters are used. A line too short for Substring
                                    ' throws, and the empty Catch skips it.
                                    Dates_j = RecordLine.IndexOf("~")
                                    Try
                                        SearchText1 = RecordLine.Substring(Dates_j + 1, 8)
                                        If (SearchText1 >= DtS2) And (SearchText1 <= DtS3) Then
                                            ResultWriter.WriteLine(RecordLine)
                                            Srcount = Srcount + 1
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If


                                Fj23 = Fj23 + 1
                                Fj22 = 0
                                For FF1 = Fj23 To 100000
                                    If DirS(FF1) = DirS3(0) Then
                                        Fj22 = Fj + FF1
                                    End If
                                    If Fj22 > 0 Then
                                        If DirS(FF1) = Dirsptr(0) Or DirS(FF1) = Dirs2(0) Then
                                            Exit For
                                        End If
                                    End If
                                Next
                                Fj23 = FF1
                            Else
                                Fj23 = Fj23 + 1
                                For FF1 = Fj23 To 100000
                                    If DirS(FF1) = DirS3(0) Then
                                        Fj22 = Fj + FF1
                                    End If
                                    If DirS(FF1) = Dirsptr(0) Or DirS(FF1) = Dirs2(0) Then
                                        Exit For
                                    End If
                                Next
                                Fj23 = FF1
                            End If
                        Loop
                        Fj = Fj + SearchL
                    Loop Until Fj >= FillerLength
                    StockReader.Close()
                Else

                    ' Date-filtered scan with exact-byte matching, for terms where DigNum stayed
                    ' 0.
                    StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)

                    Fj = 3
                    FF1 = 0
                    SearchL = 100000 - Dirsptr.Length + 1
                    Fj22 = 0
                    Do
                        StockReader.BaseStream.Seek(Fj, IO.SeekOrigin.Begin)
                        Array.Clear(DirS, 0, DirS.Length)
                        StockReader.BaseStream.Read(DirS, 0, 100000)
                        Fj23 = 0
                        For FF1 = 0 To 100000
                            If DirS(FF1) = DirS3(0) Then
                                Fj22 = Fj + FF1
                            End If
                            If Fj22 > 0 Then
                                If DirS(FF1) = Dirsptr(0) Then
                                    Exit For
                                End If
                            End If
                        Next FF1
                        Fj23 = FF1
                        Do While Fj23 <= 100000
                            FF22 = 0
                            For FF1 = 0 To Dirsptr.Length - 1
                                If Dirsptr(FF1) <> DirS(Fj23 + FF1) Then
                                    Exit For
                                End If
                                FF22 = FF22 + 1
                            Next
                            If FF22 = Dirsptr.Length Then
                                If Fj22 < FillerLength Then
                                    RecordReader = New IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                                    RecordReader.BaseStream.Position = Fj22
                                    RecordLine = RecordReader.ReadLine.ToString
                                    RecordReader.Close()
                                    Dates_j = RecordLine.IndexOf("~")
                                    Try
                                        SearchText1 = RecordLine.Substring(Dates_j + 1, 8)

                                        If (SearchText1 >= DtS2) And (SearchText1 <= DtS3) Then
                                            ResultWriter.WriteLine(RecordLine)
                                            Srcount = Srcount + 1
                                        End If
                                    Catch ex As Exception

                                    End Try
                                End If
                                Fj23 = Fj23 + 1
                                Fj22 = 0
                                For FF1 = Fj23 To 100000
                                    If DirS(FF1) = DirS3(0) Then
                                        Fj22 = Fj + FF1
                                    End If
                                    If Fj22 > 0 Then
                                        If DirS(FF1) = Dirsptr(0) Then
                                            Exit For
                                        End If
                                    End If
                                Next
                                Fj23 = FF1
                            Else

                                Fj23 = Fj23 + 1
                                For FF1 = Fj23 To 100000
                                    If DirS(FF1) = DirS3(0) Then
                                        Fj22 = Fj + FF1
                                    End If
                                    If DirS(FF1) = Dirsptr(0) Then
                                        Exit For
                                    End If
                                Next
                                Fj23 = FF1
                            End If
                        Loop
                        Fj = Fj + SearchL
                    Loop Until Fj >= FillerLength
                    StockReader.Close()
                End If
            Else
                ' With no search text, each line is read in turn and only the date test applies.
                ' DirS, Dirsptr and the chunk logic are not used.
                StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)
                Do While Not (StockReader.Peek = -1)
                    RecordLine = StockReader.ReadLine.ToString
                    Dates_j = RecordLine.IndexOf("~")
                    Try
                        SearchText1 = RecordLine.Substring(Dates_j + 1, 8)
                        If (SearchText1 >= DtS2) And (SearchText1 <= DtS3) Then
                            ResultWriter.WriteLine(RecordLine)
                            Srcount = Srcount + 1
                        End If
                    Catch ex As Exception
                    End Try
                Loop
                StockReader.Close()

            End If
        End If
        ' The writer must be closed before the results file is measured and read back below.
        ResultWriter.Close()
        SearchF = Nothing
        DirS = Nothing
        HideWaitCursor()
        ' With no hits the form stays on the search screen. The message shows the lower-cased
        ' term, which is empty in a date-only search.
        If Srcount = 0 Then
            Filler = Translate("Search text", LanguageMark)
            FillerNow = Translate("Not found", LanguageMark)
            MsgBox(Filler & DirS0 & " " & FillerNow, , MessageTitle)
            Exit Sub


        End If
        DirS0 = ""
        ' From here on, the shared RecordFile, length and paging fields describe the results file,
        ' so the display routines show only the hits.
        RecordFile = OpenDataDirData & "\DalderixProductDataTemp.txt"
        If System.IO.File.Exists(RecordFile) Then
            StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)
            FillerLength = CInt(StockReader.BaseStream.Length)
            StockReader.Close()
            RecordFileLength = FillerLength
            ' TopOffset 3 skips the UTF-8 byte order mark that a StreamWriter with Encoding.UTF8
            ' writes at the start of the results file.
            TopOffset = 3
            SelectedRow = 0
            TopIndex = 0
            DataSeqNo = 0
            ' A file of 3 bytes or fewer holds only that mark and no lines, so no lines are
            ' counted and nothing is read.
            If (FillerLength > 3) Then
                CountRecordLines()
                StockReader = New System.IO.StreamReader(RecordFile, Encoding.UTF8)
                StockReader.BaseStream.Position = 3
                ' StockReader is left open just after the first line, and RecordLine holds that
                ' line trimmed.
                RecordLine = Trim(StockReader.ReadLine.ToString())
            End If
        End If
        ' InitDraw3 runs only when ButtomRecord is not negative.
        If ButtomRecord >= 0 Then
            InitDraw3()
        End If
        ' Switches to the results view: it hides the search controls, shows Panelp2, installs
        ' MainMenu614 with translated captions, and sets TabA to 313.
        Panel312.Visible = False
        Panelp2.Visible = True
        Label312.Visible = False
        Button5.Visible = False
        Label314.Visible = False
        CheckBox5.Visible = False
        m_picker1.Visible = False
        m_picker2.Visible = False
        IgnoreScroll = 0
        Menu = MainMenu614
        TabA = 313
        MenuItem616.Text = Translate("Done", LanguageMark)
        MenuItem626.Text = Translate("Total", LanguageMark)
        MenuItem625.Text = Translate("Menu", LanguageMark)
        MenuItem627.Text = Translate("Export", LanguageMark)
        Label22.Focus()
    End Sub





    ''' <summary>
    ''' Stores the focused item's index in the shared LView1 whenever something is selected. A
    ''' change that clears the selection keeps the previous value.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim SelectedIndexLength As Integer
        SelectedIndexLength = ListView1.SelectedIndices.Count
        If SelectedIndexLength > 0 Then
            LView1 = ListView1.FocusedItem.Index
        End If
    End Sub
    ''' <summary>
    ''' Also stores the focused index in LView1, which ListView1's handler shares, so LView1 holds
    ''' the index from whichever list last changed selection. It then shows the selected name in
    ''' TextBox10 and, in Label13, the last-write date and size of the file of that name in
    ''' OpenDataDirStock.
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        Dim SelectedIndexLength As Integer
        Dim Openfilename3 As String
        Dim Length1, LengthAll As Integer
        SelectedIndexLength = ListView2.SelectedIndices.Count
        If SelectedIndexLength > 0 Then
            LView1 = ListView2.FocusedItem.Index
            TextBox10.Text = ListView2.Items(LView1).SubItems(0).Text
            Dim Size_file As Integer
            Openfilename3 = OpenDataDirStock & "\" & ListView2.Items(LView1).SubItems(0).Text
            ' The date is unpadded Y/M/D, built from three separate GetLastWriteTime calls.
            Filler = IO.File.GetLastWriteTime(Openfilename3).Date.Year.ToString & "/" & IO.File.GetLastWriteTime(Openfilename3).Date.Month.ToString & "/" & IO.File.GetLastWriteTime(Openfilename3).Date.Day.ToString
            ' The reader is opened only to read the stream length.
            Dim myStreamReader As New IO.StreamReader(Openfilename3, System.Text.Encoding.Default)

            Size_file = myStreamReader.BaseStream.Length
            myStreamReader.Close()
            ' The size is split into whole kilobytes and leftover bytes. A 2560-byte file gives
            ' LengthAll 2 and Length1 512, shown as "2KB  512Bytes". A file under 1024 bytes shows
            ' only its byte count, for example "800Bytes".
            Length1 = Size_file Mod 1024
            LengthAll = Fix(Size_file / 1024)
            If LengthAll > 0 Then
                Filler = Filler & "   " & LengthAll & "KB  " & Length1 & "Bytes"
            Else
                Filler = Filler & "   " & Size_file & "Bytes"
            End If
            Label13.Text = Filler
        End If
    End Sub
    ''' <summary>
    ''' Enter copies the first column of the item at LView1 to a destination chosen by Tab6. Other
    ''' keys, and Tab6 values not listed, do nothing.
    ''' </summary>
    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        If (e.KeyCode = Keys.Return) Then
            Select Case Tab6
                ' Mode 309 restores the search screen and puts the item into TextBox312 as the
                ' search text.
                Case 309
                    ListView1.Visible = False
                    TextBox312.Visible = True
                    Label312.Visible = True
                    Button5.Visible = True
                    Label314.Visible = True
                    CheckBox5.Visible = True
                    m_picker1.Visible = True
                    m_picker2.Visible = True
                    Menu = MainMenu312
                    TextBox312.Text = ListView1.Items(LView1).SubItems(0).Text
                    TextBox312.Focus()
                ' Modes 103, 107 and 108 fill TextBox3, TextBox8 or TextBox9, hide the list and
                ' restore the menu by Tab5. Tab5 6 gets MainMenu6 and the NewTitle caption, 7 gets
                ' MainMenu7, and any other value keeps the current menu.
                Case 103
                    TextBox3.Text = ListView1.Items(LView1).SubItems(0).Text
                    ListView1.Visible = False
                    Panel312.Visible = False
                    If Tab5 = 6 Then

                        Me.Text = NewTitle
                        Menu = MainMenu6
                    ElseIf Tab5 = 7 Then
                        Menu = MainMenu7
                    End If
                    Panel1.Visible = True
                    Panel6.Visible = True
                    TextBox3.Focus()
                Case 107
                    TextBox8.Text = ListView1.Items(LView1).SubItems(0).Text
                    ListView1.Visible = False
                    Panel312.Visible = False
                    If Tab5 = 6 Then
                        Menu = MainMenu6
                        Me.Text = NewTitle
                    ElseIf Tab5 = 7 Then

                        Menu = MainMenu7
                    End If
                    Panel1.Visible = True
                    Panel6.Visible = True
                    TextBox8.Focus()
                Case 108
                    TextBox9.Text = ListView1.Items(LView1).SubItems(0).Text
                    ListView1.Visible = False
                    Panel312.Visible = False
                    If Tab5 = 6 Then
                        Menu = MainMenu6
                        Me.Text = NewTitle
                    ElseIf Tab5 = 7 Then
                        Menu = MainMenu7
                    End If
                    Panel1.Visible = True
                    Panel6.Visible = True
                    TextBox9.Focus()
            End Select
        End If
    End Sub
End Class
