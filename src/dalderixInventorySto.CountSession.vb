' Runs an inventory count session on a form. The user names a stock file in TextBox10 and
' MenuItem14 confirms it, resets the paging counters, opens the product data file and shows the
' product panel with MainMenu31. MenuItem28 opens a search panel. MenuItem514 scans the product
' file for the search text in byte windows, copies each matching record into
' DalderixProductDataTemp3.txt and points OpenTextDir2 and the list at that file. MenuItem29 ends
' the session, deletes the temp file and brings back MainMenu2. All of these share the form's
' paging state: ProductReader, OpenTextDir2, ADgId1, ACountd1, AUpButtom, AButtomRecord and
' ALGrid1, which AEndPos and InitDraw31 read when the list is drawn.
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Cleared each time the product panel is shown: on opening the session, on leaving the search
    ''' panel and after a search.
    ''' </summary>
    Private FillerQuantity As String
    ''' <summary>
    ''' Shown again as the form title when MenuItem29 closes the session.
    ''' </summary>
    Private FillerS7 As String
    Private StockFileExisted As Int16
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Holds the stock file name. MenuItem14 adds ".txt" only when the name has no dot.
    ''' </summary>
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Menu shown while the product panel is up. MenuItem14, MenuItem513 and MenuItem514 switch to
    ''' it.
    ''' </summary>
    Friend WithEvents MainMenu31 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem513 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem514 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem47 As System.Windows.Forms.MenuItem
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents HScrollBar2 As System.Windows.Forms.HScrollBar
    Friend WithEvents PanelA4 As System.Windows.Forms.Panel
    Friend WithEvents VScrollBar3 As System.Windows.Forms.VScrollBar
    Friend WithEvents PanelA5 As System.Windows.Forms.Panel

    ''' <summary>
    ''' Sets up the last page of the list. When there are more than four records, it reads up to
    ''' 4096 bytes ending at byte offset ALGrid1 and finds where the last six lines start. It sets
    ''' ACountd1 to AButtomRecord - 5 and AUpButtom to 4. ProductReader is left open at that line,
    ''' ADgId1 is set to the same byte offset and RecordLine gets the line, and then InitDraw31
    ''' redraws. With four or fewer records it starts from byte 3 instead.
    ''' </summary>
    Public Function AEndPos()
        ' search the last page

        Dim xPos1, CountLF, OldPoint, NewPoint As Int32
        Dim tmp34, tmp35 As String

        tmp35 = "                            "
        AUpButtom = 0
        If AButtomRecord > 4 Then
            ACountd1 = AButtomRecord - 5
            AUpButtom = 4
            xPos1 = ALGrid1

            ' The window ends at ALGrid1. For ALGrid1 = 10000, NewPoint = 5904 and 4096 bytes are
            ' read. For ALGrid1 = 3000, NewPoint would be -1096, so the window is cut to 2904
            ' bytes read from byte 0.
            NewPoint = xPos1 - 4096
            OldPoint = 4096
            If NewPoint < 0 Then
                OldPoint = 4096 + NewPoint
                NewPoint = 0
            End If

            ' VB sizes the array by its upper bound, so it holds OldPoint + 1 bytes; only the
            ' first OldPoint are filled and decoded.
            Dim WindowBytes((OldPoint)) As Byte
            Dim WindowText As String
            ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            ProductReader.BaseStream.Seek(NewPoint, System.IO.SeekOrigin.Begin)
            ProductReader.BaseStream.Read(WindowBytes, 0, OldPoint)
            ProductReader.Close()
            WindowText = System.Text.Encoding.UTF8.GetString(WindowBytes, 0, OldPoint)
            ' NewPoint is now reused as a character index into the decoded text, where the
            ' backward scan starts.
            NewPoint = WindowText.Length - 1
            CountLF = 0
            Do
                ' The scan runs backwards from the end of the window and counts CRLF pairs until
                ' six are found, which marks the start of the last page. A CRLF at the window's
                ' first character counts too and ends the scan.
                OldPoint = WindowText.LastIndexOf(vbCrLf, NewPoint)
                If OldPoint >= 0 Then
                    CountLF = CountLF + 1
                    NewPoint = OldPoint - 1
                End If
            Loop Until CountLF >= 6 Or OldPoint <= 0

            ' Fewer than six line breaks were found within the 4096-byte window. This happens when
            ' the last lines are longer than the window or the file is short. The page then starts
            ' at byte 3, the first record.
            If CountLF < 6 Then
                xPos1 = 3  'next line
                ACountd1 = 0
                ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Position = 3
                ADgId1 = 3
            Else
                ' The text after the sixth CRLF from the end is turned back into a UTF-8 byte
                ' count, because the stream position is in bytes, not characters. For ALGrid1 =
                ' 10000 and a 300-byte tail, xPos1 becomes 9699 and the reader is placed at 9700,
                ' the first byte after that CRLF.
                tmp34 = WindowText.Substring(OldPoint + 2)
                OldPoint = System.Text.Encoding.UTF8.GetBytes(tmp34).Length
                xPos1 = xPos1 - OldPoint - 1
                ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Position = xPos1 + 1 'next line
                ADgId1 = xPos1 + 1
            End If
            ' ProductReader stays open at the byte after this line, for the drawing that follows.
            RecordLine = ProductReader.ReadLine().ToString()
        Else
            ACountd1 = 0
            ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            ProductReader.BaseStream.Position = 3
            ADgId1 = 3
            RecordLine = ProductReader.ReadLine().ToString()
        End If
        InitDraw31()
    End Function
    ''' <summary>
    ''' Fills the entry boxes from one product record whose fields are separated by "~". The field
    ''' number is the count of tildes seen so far; text after the last tilde is dropped. For
    ''' "#A1~#Acme~Box~Red~2.50~1.20~Shelf~Shop~note~", TextBox1 gets "A1", TextBox4 "Acme",
    ''' TextBox2 "Box", TextBox3 "Red", and TextBox6 and TextBox7 get "2.50", or "1.20" when
    ''' MenuItem21 is checked.
    ''' </summary>
    Public Function AReadData(ByVal Fs1 As String)
        Dim tmp1 As String = "", Farray As String

        Dim tmp3 As String = "", tmp4 As String = "", tmp5 As String = "", tmp6 As String = "", tmp7 As String = "", tmp8 As String = "", tmp9 As String = "", tmp10 As String = ""
        Farray = ""

        Dim tmp0, tmp34, Loop1 As Int32
        tmp0 = 0
        Loop1 = 0
        Do
            tmp34 = Fs1.IndexOf("~", tmp0)
            If tmp34 >= 0 Then
                ' A tilde at the very start of the record leaves field 0 empty, but the field
                ' counter still moves on.
                If tmp34 > 0 Then
                    Select Case Loop1
                        Case 0
                            tmp1 = Fs1.Substring(tmp0, tmp34 - tmp0) 'item
                        Case 1
                            tmp3 = Fs1.Substring(tmp0, tmp34 - tmp0) 'Maker
                        Case 2
                            tmp4 = Fs1.Substring(tmp0, tmp34 - tmp0)
                        Case 3
                            tmp5 = Fs1.Substring(tmp0, tmp34 - tmp0) 'spec1
                        Case 4
                            tmp6 = Fs1.Substring(tmp0, tmp34 - tmp0) 'price 
                        Case 5
                            tmp7 = Fs1.Substring(tmp0, tmp34 - tmp0) 'cost 
                        Case 6
                            tmp8 = Fs1.Substring(tmp0, tmp34 - tmp0)
                        Case 7
                            tmp9 = Fs1.Substring(tmp0, tmp34 - tmp0) 'Seller
                        Case 8
                            tmp10 = Fs1.Substring(tmp0, tmp34 - tmp0) 'comment 1

                    End Select
                End If
                Loop1 = Loop1 + 1
                tmp0 = tmp34 + 1
            End If
        Loop Until tmp34 < 0

        ' The first character of fields 0 and 1 is dropped before display.
        TextBox1.Text = Trim(tmp1.Substring(1))
        TextBox2.Text = tmp4
        TextBox3.Text = tmp5
        TextBox4.Text = tmp3.Substring(1)
        ' The quantity always starts at 1.00 for each record loaded.
        TextBox5.Text = "1.00"
        If MenuItem21.Checked = True Then
            ' In VB an empty string equals Nothing, so an empty price field shows as 0.00.
            If tmp7 = Nothing Then
                tmp7 = "0.00"
            End If
            TextBox6.Text = tmp7
            TextBox7.Text = tmp7
        Else
            If tmp6 = Nothing Then
                tmp6 = "0.00"
            End If
            TextBox6.Text = tmp6
            TextBox7.Text = tmp6
        End If
        ' Fields 6 and 7 replace the box text only when they are not empty; otherwise the previous
        ' contents remain.
        If tmp8 <> Nothing Then
            TextBox8.Text = tmp8
        End If
        If tmp9 <> Nothing Then
            TextBox9.Text = tmp9
        End If
    End Function
    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
        If MenuItem31.Checked = True Then
            MenuItem31.Checked = False
        Else
            MenuItem31.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' MenuItem20 and MenuItem21 act as a pair: a click on either one flips which one is checked.
    ''' Exactly one stays checked as long as exactly one was checked before. AReadData reads
    ''' MenuItem21 to choose field 5 over field 4 for TextBox6 and TextBox7.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        If MenuItem20.Checked = True Then
            MenuItem20.Checked = False
            MenuItem21.Checked = True
        Else
            MenuItem21.Checked = False
            MenuItem20.Checked = True
        End If
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        If MenuItem21.Checked = True Then
            MenuItem21.Checked = False
            MenuItem20.Checked = True
        Else
            MenuItem20.Checked = False
            MenuItem21.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Starts a count session for the file named in TextBox10, after the user confirms with Yes.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Dim Point1 As System.Drawing.Point
        Dim tmp0, tmp5 As Int32
        Dim tmp35 As String = "                          "
        Dim SF As Byte() = New Byte(1) {}
        Dim SF1(1024) As String
        SF = System.Text.Encoding.UTF8.GetBytes("^")
        Dim SF2 As Byte() = New Byte(1) {}
        SF2 = System.Text.Encoding.UTF8.GetBytes("^")
        Dim SF3 As Byte() = New Byte(1) {}

        If TextBox10.Text = ("") Then
            Exit Sub
        End If

        Filler = Translate("The inventory data will be saved in the file", LanguageMark)
        Filler = Filler & "(" & TextBox10.Text & ")"
        tmp0 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
        If tmp0 = MsgBoxResult.No Then
            Exit Sub
        End If

        FillerS4 = Translate("Product", LanguageMark)
        HideWaitCursor()
        ' AButtomRecord is set to -1 so the list is drawn below only when ComputeLengthA has run
        ' on a product file longer than three bytes.
        AButtomRecord = -1
        ADataLong = 0
        AButtomRecord6 = 0
        ACountd1 = 0
        AUpButtom = 0
        ACountd1 = 0
        DataSeqNo = 0

        OpenTextDir2 = OpenDataDirData & "\" & "DalderixProductData.txt"
        If System.IO.File.Exists(OpenTextDir2) = True Then

            ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            ' The stream length in bytes. Files of three bytes or fewer hold no record after the
            ' first three bytes, and such a file is deleted.
            tmp5 = ProductReader.BaseStream.Length  ' max. record size
            ProductReader.Close()
            If tmp5 > 3 Then
                ComputeLengthA()
                ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Position = 3
                ' ProductReader stays open at the second line, and RecordLine holds the trimmed
                ' first record, read from byte 3.
                RecordLine = Trim(ProductReader.ReadLine().ToString())
            Else
                System.IO.File.Delete(OpenTextDir2)
            End If
        End If

        ' The dot test uses the untrimmed text. For "Count1" the path is
        ' OpenDataDirStock\Count1.txt; "Count1.csv" is used as it stands.
        If TextBox10.Text.IndexOf(".") < 0 Then
            Filler = OpenDataDirStock & "\" & Trim(TextBox10.Text) & ".txt"
        Else
            Filler = OpenDataDirStock & "\" & Trim(TextBox10.Text)
        End If
        ' StockFileExisted records whether the stock file already existed. MenuItem29 calls ReadOpen only when
        ' it did not.
        If System.IO.File.Exists(Filler) = True Then
            StockFileExisted = 1
        Else
            StockFileExisted = 0
        End If

        ADgId1 = 3
        Point1.X = 0
        Point1.Y = 0

        Panel2.Visible = False
        PanelP3.Location = Point1
        PanelP3.Visible = True

        Point1.Y = 0
        Point1.X = 0
        PictureBox1.Location = Point1
        ProductListBitmap = Nothing
        ' A fresh 480 by 268 bitmap for the product list on each session.
        ProductListBitmap = New Bitmap(480, 268)

        DisplayText(6) = ""
        DisplayText(7) = ""

        Menu = MainMenu31
        Tab2 = 0
        LineNOB1 = 14
        FillerQuantity = ""
        MenuItem26.Text = Translate("Save", LanguageMark)
        MenuItem27.Text = Translate("Menu", LanguageMark)
        MenuItem28.Text = Translate("Search", LanguageMark)
        MenuItem29.Text = Translate("Done", LanguageMark)
        MenuItem47.Text = Translate("Import photograph(checked)", LanguageMark)
        Label15.Text = "1"
        PanelA4.Visible = True
        PictureBox4.Image = MakeBitmap(Color.Black, 10, 10)
        Label16.Text = "0"
        PanelA5.Visible = True
        PictureBox5.Image = MakeBitmap(Color.Black, 10, 10)
        Tab2 = 1
        ' With no product file, or one too short, AButtomRecord is still -1 and nothing is drawn.
        If AButtomRecord >= 0 Then
            InitDraw31()
        End If

        Tab3 = 14
    End Sub
    ''' <summary>
    ''' Opens the search panel with the last search text filled in, and switches to MainMenu512,
    ''' whose items are MenuItem513 and MenuItem514.
    ''' </summary>
    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        Dim Point1 As System.Drawing.Point

        Tab6 = 328
        Dc1 = DataLong
        PAllcount = ButtomRecord
        Pcount = ButtomRecord6
        LPos1 = RecordFileLength

        MenuItem513.Text = Translate("Done", LanguageMark)
        MenuItem514.Text = Translate("Search", LanguageMark)

        Label312.Text = Translate("Search Text", LanguageMark)

        Label314.Text = Translate("To", LanguageMark)

        ' The search settings file has two lines: the last search text, and a history of texts
        ' wrapped in commas. A default is written when the file is missing, so the ReadLine below
        ' has a first line to read.
        SettingsFile = OpenDataDirTemp & "\" & "ProductSearchtext.txt"
        If System.IO.File.Exists(SettingsFile) = False Then
            Dim s1 As New System.IO.StreamWriter(SettingsFile, False, System.Text.Encoding.UTF8)
            s1.WriteLine("Search")
            s1.WriteLine(",Search,text,")
            s1.Close()
        End If

        SettingsFile = OpenDataDirTemp & "\" & "ProductSearchtext.txt"
        ' This StreamReader constructor detects byte order marks, so the UTF-8 file written by the
        ' search is read as UTF-8 despite Encoding.Default.
        Dim s2 As New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
        Filler = s2.ReadLine().ToString()
        TextBox312.Text = Filler
        s2.Close()

        Point1.X = 0
        Point1.Y = 0
        Tab3 = 14

        Panel312.Location = Point1
        Panel312.Visible = True
        ' Only the search text box, its label and Button5 stay visible; the list, date pickers and
        ' other controls are hidden.
        ListView1.Visible = False
        TextBox312.Visible = True
        Panelp2.Visible = False
        Label312.Visible = True
        Button5.Visible = True
        Label314.Visible = False
        CheckBox5.Visible = False
        m_picker1.Visible = False
        m_picker2.Visible = False
        Menu = MainMenu512

        TextBox312.Focus()
    End Sub
    ''' <summary>
    ''' Leaves the search panel without searching and goes back to the product panel and MainMenu31.
    ''' </summary>
    Private Sub MenuItem513_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem513.Click
        Panel312.Visible = False
        PanelP3.Visible = True
        Menu = MainMenu31
        Tab2 = 1
        FillerQuantity = ""
    End Sub

    ''' <summary>
    ''' Searches DalderixProductData.txt for the text in TextBox312. Each record that contains it is
    ''' written to DalderixProductDataTemp3.txt, which then becomes the file the product list shows.
    ''' </summary>
    Private Sub MenuItem514_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem514.Click
        Dim tmp1, tmp34, tmp35, tmp36, tmp37, tmp38, tmp39, tmp40, tmp41 As Int32
        Dim tmp33, tmp344 As String
        Dim tmp45 As String = "                          "
        Dim SF As Byte() = New Byte(1) {}
        Dim SF1(1024) As String
        SF = System.Text.Encoding.UTF8.GetBytes("^")
        Dim SF2 As Byte() = New Byte(1) {}
        SF2 = System.Text.Encoding.UTF8.GetBytes("^")
        Dim SF3 As Byte() = New Byte(1) {}

        If TextBox312.Text = ("") Then
            Filler = Translate("Please input search text", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If

        SettingsFile = OpenDataDirTemp & "\" & "ProductSearchtext.txt"
        Dim St2 As New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
        Filler = St2.ReadLine().ToString()
        Filler = St2.ReadLine().ToString()
        If Filler = "" Then
            Filler = ",Search,text,"
        End If
        St2.Close()

        ' Moves the text to the front of the history. With history ",A,B,C," a search for B gives
        ' ",B,A,C,", and a new text D gives ",D,A,B,C,".
        tmp344 = "," & TextBox312.Text & ","
        If Filler.IndexOf(tmp344) >= 0 Then
            Filler = Filler.Replace(tmp344, ",")
            Filler = "," & TextBox312.Text & Filler
        Else
            Filler = "," & TextBox312.Text & Filler
            ' Past 10000 characters, the text is cut back to the comma before the last entry, so
            ' one oldest entry is dropped for each new text.
            If Filler.Length > 10000 Then
                tmp39 = Filler.LastIndexOf(",", Filler.Length - 2)
                Filler = Filler.Substring(0, tmp39 + 1)
            End If
        End If

        SettingsFile = OpenDataDirTemp & "\" & "ProductSearchtext.txt"
        Dim [OF] As New System.IO.StreamWriter(SettingsFile, False, System.Text.Encoding.UTF8)

        [OF].WriteLine(TextBox312.Text)
        [OF].WriteLine(Filler)
        [OF].Close()


        DirS0 = TextBox312.Text.ToLower()
        If DirS0 = Nothing Then
            Filler = Translate("please input search text", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
            Exit Sub
        End If

        ' F2 ends up as the UTF-8 bytes of the lowercased search text; the array set up on this
        ' line is replaced on the next.
        Dim F2 As Byte() = New Byte(System.Text.Encoding.UTF8.GetBytes(DirS0).Length) {} 'SF+Goodskey

        F2 = System.Text.Encoding.UTF8.GetBytes(DirS0) 'goodskey


        tmp1 = 0
        tmp34 = 0
        ShowWaitCursor()
        OpenTextDir2 = OpenDataDirData & "\" & "DalderixProductData.txt"
        ' With no product file there is nothing to search: the text is not found.
        If System.IO.File.Exists(OpenTextDir2) = False Then
            HideWaitCursor()
            MsgBox(Translate("Search text", LanguageMark) & DirS0 & " " & Translate("Not found", LanguageMark), 0, MessageTitle)
            Exit Sub
        End If
        ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
        ' File length in bytes. Window starts are compared against it to end the scan, and record
        ' offsets against it before a line is copied.
        tmp34 = ProductReader.BaseStream.Length  ' max. record size
        ProductReader.Close()

        Dim WindowBytes(100001) As Byte

        Dim CountLF, CountLength2, MaxLength As Int32
        tmp33 = DirS0.ToUpper
        tmp38 = System.Text.Encoding.UTF8.GetBytes(tmp33).Length 'SF+Goodskey
        Dim Space2 As Byte() = New Byte(tmp38) {} 'SF+ upper+Goodskey
        ' tmp37 becomes 1 when any character code lies between 65 and 255. For "ab1", the 'a' (97)
        ' selects the case-insensitive branch; "123" (codes 49 to 51) uses exact byte matching.
        tmp37 = 0
        For CountLF = 0 To DirS0.Length - 1
            If (AscW(DirS0.Substring(CountLF, 1)) > 64 And (AscW(DirS0.Substring(CountLF, 1)) < 256)) Then
                tmp37 = 1
                Exit For
            End If
        Next

        tmp35 = 0
        tmp40 = 0
        ' The result file is overwritten on each search, with one copied record per CRLF-ended
        ' line.
        Dim PrintFile2 As New System.IO.StreamWriter(OpenDataDirData & "\" & "DalderixProductDataTemp3.txt", False, System.Text.Encoding.UTF8)
        PrintFile2.NewLine = vbCrLf

        If tmp37 = 1 Then
            tmp33 = DirS0.ToUpper()
            SF3 = System.Text.Encoding.UTF8.GetBytes(tmp33)
            ' Windows start at byte 3. Each next window starts F2.Length - 1 bytes before the end
            ' of the one before, so a match that crosses the boundary is found in the next window.
            ' For a 4-byte key the step is 99997.
            tmp38 = 3
            tmp36 = 0
            MaxLength = 100000 - F2.Length + 1
            tmp39 = 0
            Do
                ' A fresh buffer for each window, so a short last window leaves zeros, not the
                ' bytes of the window before, past the end of the file.
                ReDim WindowBytes(100001)
                ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(tmp38, System.IO.SeekOrigin.Begin)
                ProductReader.BaseStream.Read(WindowBytes, 0, 100000)
                ProductReader.Close()
                CountLength2 = 0
                For CountLF = 0 To 100000
                    ' Every "^" byte sets tmp39 to its absolute file offset, which is taken as the
                    ' start of the record. tmp39 is not cleared between windows, so a record whose
                    ' "^" lies in an earlier window keeps its start. Candidates are looked for
                    ' only once a "^" has been seen.
                    If WindowBytes(CountLF) = SF(0) Then
                        tmp39 = tmp38 + CountLF
                    End If
                    If tmp39 > 0 Then
                        If WindowBytes(CountLF) = F2(0) Or WindowBytes(CountLF) = SF3(0) Then
                            Exit For
                        End If
                    End If
                Next
                CountLength2 = CountLF
                Do While CountLength2 <= 100000
                    tmp1 = 0
                    For tmp35 = 0 To F2.Length - 1
                        ' A byte counts as matching if it equals the lowercase or the uppercase
                        ' key byte at the same position, so "Box" also finds "BOX" and "box".
                        If F2(tmp35) <> WindowBytes(CountLength2 + tmp35) And SF3(tmp35) <> WindowBytes(CountLength2 + tmp35) Then
                            Exit For
                        End If
                        tmp1 = tmp1 + 1
                    Next

                    If tmp1 = F2.Length Then

                        ' The record line is read again from the "^" offset in its own reader and
                        ' copied to the result file.
                        If tmp39 < tmp34 Then
                            Dim Sr25 As New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                            Sr25.BaseStream.Position = tmp39
                            RecordLine = Sr25.ReadLine().ToString()
                            Sr25.Close()
                            PrintFile2.WriteLine(RecordLine)
                            tmp40 = tmp40 + 1
                        End If

                        ' tmp39 is cleared, so later hits inside the same record are skipped until
                        ' the next "^". A record that contains the text twice is therefore copied
                        ' once.
                        tmp41 = CountLength2 + 1
                        tmp39 = 0
                        For CountLF = tmp41 To 100000
                            If WindowBytes(CountLF) = SF(0) Then
                                tmp39 = tmp38 + CountLF
                            End If
                            If tmp39 > 0 Then
                                If WindowBytes(CountLF) = F2(0) Or WindowBytes(CountLF) = SF3(0) Then
                                    Exit For
                                End If
                            End If
                        Next

                        CountLength2 = CountLF
                    Else
                        ' No match here: move on to the next byte that equals the key's first byte
                        ' in either case, noting any "^" passed on the way.
                        tmp41 = CountLength2 + 1
                        For CountLF = tmp41 To 100000
                            If WindowBytes(CountLF) = SF(0) Then
                                tmp39 = tmp38 + CountLF
                            End If
                            If WindowBytes(CountLF) = F2(0) Or WindowBytes(CountLF) = SF3(0) Then
                                Exit For
                            End If

                        Next
                        CountLength2 = CountLF
                    End If
                Loop

                ' The next window starts at the overlap step; the scan ends once a window would
                ' start at or past the end of the file.
                tmp38 = tmp38 + MaxLength
            Loop Until tmp38 >= tmp34

        Else

            ' Same scan as above, but bytes must equal the lowercase key exactly. This branch is
            ' used for keys with no character code between 65 and 255, such as digits.
            tmp38 = 3
            tmp36 = 0
            MaxLength = 100000 - F2.Length + 1
            tmp39 = 0
            Do
                ReDim WindowBytes(100001)
                ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(tmp38, System.IO.SeekOrigin.Begin)
                ProductReader.BaseStream.Read(WindowBytes, 0, 100000)
                ProductReader.Close()
                CountLength2 = 0
                For CountLF = 0 To 100000
                    If WindowBytes(CountLF) = SF(0) Then
                        tmp39 = tmp38 + CountLF
                    End If
                    If tmp39 > 0 Then
                        If WindowBytes(CountLF) = F2(0) Then
                            Exit For
                        End If
                    End If
                Next
                CountLength2 = CountLF
                Do While CountLength2 <= 100000
                    tmp1 = 0
                    For tmp35 = 0 To F2.Length - 1
                        If F2(tmp35) <> WindowBytes(CountLength2 + tmp35) Then
                            Exit For
                        End If
                        tmp1 = tmp1 + 1
                    Next

                    If tmp1 = F2.Length Then

                        If tmp39 < tmp34 Then
                            Dim Sr25 As New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                            Sr25.BaseStream.Position = tmp39
                            RecordLine = Sr25.ReadLine().ToString()
                            Sr25.Close()
                            PrintFile2.WriteLine(RecordLine)
                            tmp40 = tmp40 + 1
                        End If

                        tmp41 = CountLength2 + 1
                        tmp39 = 0
                        For CountLF = tmp41 To 100000
                            If WindowBytes(CountLF) = SF(0) Then
                                tmp39 = tmp38 + CountLF
                            End If
                            If tmp39 > 0 Then
                                If WindowBytes(CountLF) = F2(0) Then
                                    Exit For
                                End If
                            End If
                        Next

                        CountLength2 = CountLF
                    Else
                        tmp41 = CountLength2 + 1
                        For CountLF = tmp41 To 100000
                            If WindowBytes(CountLF) = SF(0) Then
                                tmp39 = tmp38 + CountLF
                            End If
                            If WindowBytes(CountLF) = F2(0) Then
                                Exit For
                            End If
                        Next
                        CountLength2 = CountLF
                    End If
                Loop

                tmp38 = tmp38 + MaxLength
            Loop Until tmp38 >= tmp34

        End If

        PrintFile2.Close()

        SF1 = Nothing
        WindowBytes = Nothing
        HideWaitCursor()

        ' With no hit the list keeps showing the product file. The empty result file stays until
        ' MenuItem29 deletes it.
        If tmp40 = 0 Then
            Filler = Translate("Search text", LanguageMark)
            FillerNow = Translate("Not found", LanguageMark)
            MsgBox(Filler & DirS0 & " " & FillerNow, 0, MessageTitle)
            Exit Sub
        End If

        DirS0 = ""

        ' From here the list reads the result file. ALGrid1 is set to its byte length, which
        ' AEndPos uses as the end offset. Reading starts at byte 3, after the three-byte UTF-8
        ' byte order mark that StreamWriter writes with Encoding.UTF8.
        OpenTextDir2 = OpenDataDirData & "\" & "DalderixProductDataTemp3.txt"
        If System.IO.File.Exists(OpenTextDir2) = True Then
            ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            tmp34 = ProductReader.BaseStream.Length  ' max. record size
            ProductReader.Close()
            ALGrid1 = tmp34
            ADgId1 = 3
            AUpButtom = 0
            ACountd1 = 0
            DataSeqNo = 0
            If tmp34 > 3 Then
                ComputeLengthA()
                ProductReader = New System.IO.StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Position = 3
                RecordLine = Trim(ProductReader.ReadLine().ToString())
            End If
        End If

        ProductListBitmap = Nothing
        ProductListBitmap = New Bitmap(480, 268)

        DisplayText(6) = ""
        DisplayText(7) = ""

        ' AButtomRecord is not reset here, so drawing depends on the value ComputeLengthA leaves
        ' for the result file.
        If AButtomRecord >= 0 Then
            InitDraw31()
        End If

        Panel312.Visible = False
        PanelP3.Visible = True
        Menu = MainMenu31
        Tab2 = 1
        FillerQuantity = ""
        Tab3 = 14

        Label12.Focus()
    End Sub

    ''' <summary>
    ''' Ends the count session and returns to the entry panel with TextBox10 focused.
    ''' </summary>
    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click

        If StockFileExisted = 0 Then
            ReadOpen()
        End If

        PanelA4.Visible = False
        PanelA5.Visible = False
        Panel2.Visible = True

        Tab2 = 0
        PanelP3.Visible = False

        ' Removes the search result file, so the next search writes a new one.
        SettingsFile = OpenDataDirData & "\" & "DalderixProductDataTemp3.txt"
        If System.IO.File.Exists(SettingsFile) = True Then
            System.IO.File.Delete(SettingsFile)
        End If

        LineNOB1 = 0
        Me.Text = FillerS7
        Menu = MainMenu2
        TextBox10.Focus()
    End Sub

    ''' <summary>
    ''' Flips the check on the "Import photograph" item; the item's label tells the user whether the
    ''' option is on.
    ''' </summary>
    Private Sub MenuItem47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem47.Click

        If MenuItem47.Checked = True Then
            MenuItem47.Checked = False
        Else
            MenuItem47.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Each scroll step moves PictureBox3 224 pixels left; a value of 2 places it at X = -448.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged

        Dim p As New Point
        p.Y = 0
        p.X = 0 - HScrollBar1.Value * 224
        PictureBox3.Location = p  'Set new location 
    End Sub

    ''' <summary>
    ''' Moves PictureBox1 the same way, 224 pixels per step.
    ''' </summary>
    Private Sub HScrollBar2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar2.ValueChanged

        Dim p As New Point
        p.Y = 0
        p.X = 0 - HScrollBar2.Value * 224
        PictureBox1.Location = p  'Set new location 
    End Sub

    ''' <summary>
    ''' Each step moves Panel1 up 24 pixels; a value of 3 gives Y = -72.
    ''' </summary>
    Private Sub VScrollBar3_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar3.ValueChanged
        Dim p As New Point
        p.X = 0
        p.Y = 0 - VScrollBar3.Value * 24
        Panel1.Location = p  'Set new location 
    End Sub

    ''' <summary>
    ''' A list view column header that also holds a public Boolean. The constructor sets the text,
    ''' width and alignment, and the Boolean is set from the asc argument.
    ''' </summary>
    Public Class ColHeader
        Inherits ColumnHeader

        Public ascending As Boolean
        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)
            Me.Text = text
            Me.Width = width
            Me.TextAlign = align
            Me.ascending = asc
        End Sub
    End Class

End Class
