' Drives the product list screen: a page of five records is read from RecordFile by byte offset
' and drawn into ListBitmap, rows are selected by tapping, and a text search copies matching lines
' to a second file that the same screen then pages through. Each redraw here goes through
' InitDraw3. Its caller must first open RecordReader at TopOffset and read row 0 into RecordLine,
' because InitDraw3 reads the next four lines and closes the reader. EndPos finds the last page by
' counting line breaks back from the end of the file, and BackToSelectedRecord leaves the results
' for the product file at the selected product. Tab6 and Tab9 record which screen is open, so the
' choice lists and the search history know where to return and double-tap editing stays off during
' a search.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Text

Imports System.Drawing.Printing

Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Fills DisplayText with one page of up to five records and draws it. The caller must already
    ''' have opened RecordReader at the top record's offset and read that record into RecordLine. This reads
    ''' the next four lines and then closes RecordReader. Each entry is prefixed "B~" for the selected row
    ''' and "W~" for the others.
    ''' </summary>
    Private Sub InitDraw3()
        Dim Cp1 As Integer
        Dim i As Integer
        Dim p As Graphics
        Dim m As Integer
        Dim aa1 As String
        Dim bb1 As String
        Dim cc1 As String
        Dim dd1 As String
        Dim Filler As String
        Dim LastTapKey As String
        Dim rn As New System.Random

        ' DisplayText slots 0 to 5 are emptied, so rows past the end of the data hold empty
        ' strings; slot 5 is then set to "0".
        i = 0
        i = 0
        Do
            DisplayText(i) = ""
            i = i + 1

        Loop Until i > 5
        DisplayText(5) = CStr(0)
        DrawMode = 1
        i = 0
        OverSeqGameNo = 1
        QuantityNO = 1
        ' The page tile is 480 by 276, the size that MenuItem77_Click_1 and MenuItem16_Click_1
        ' give ListBitmap.
        TileWidth = 480
        TileHeight = 276
        ' IgnoreScroll is 1 only around the two scroll bar assignments. Maximum works out to
        ' ButtomRecord - 1, so with ButtomRecord = 20 the bar runs to 19, and Value = TopIndex
        ' puts the thumb at the page's first record.
        IgnoreScroll = 1
        VScrollBar1.Maximum = ButtomRecord - 5 + 4
        VScrollBar1.Value = TopIndex
        IgnoreScroll = 0
        VScrollBar1.BringToFront()
        ' aa1 is row 0, the line the caller already read; rows 1 to 4 come from RecordReader
        ' below.
        aa1 = RecordLine

        Filler = aa1
        ' With SelectByKey = 0 the selection is row SelectedRow. Otherwise it follows the row whose key,
        ' the text up to and including the first "~", equals SelectedRecord, and SelectedRow moves to
        ' that row.
        If SelectByKey = 0 Then
            If SelectedRow = 0 Then
                DisplayText(i) = "B~" & Filler & "~"
                ' SelectedKey keeps the "~", so for a line "A12~Bolt~" it is "A12~".
                SelectedKey = Trim(aa1.Substring(0, aa1.IndexOf("~") + 1))
                SelectedRecord = aa1
                Me.Text = TitlePrefix & CStr(TopIndex + 1) & "/" & CStr(DataLong)
                LastTapKey = Trim(aa1.Substring(0, aa1.IndexOf("~")))
            Else
                DisplayText(i) = "W~" & Filler & "~"
            End If
        Else
            ' The key compared keeps its "~", which matches SelectedRecord as BackToSelectedRecord
            ' sets it from SelectedKey. After a match SelectedRecord becomes the whole line.
            dd1 = Trim(aa1.Substring(0, aa1.IndexOf("~") + 1))
            If dd1 = SelectedRecord Then
                SelectedRow = 0
                DisplayText(i) = "B~" & Filler & "~"
                SelectedKey = Trim(aa1.Substring(0, aa1.IndexOf("~") + 1))
                SelectedRecord = aa1
                Me.Text = TitlePrefix & CStr(TopIndex + 1) & "/" & CStr(DataLong)
                LastTapKey = Trim(aa1.Substring(0, aa1.IndexOf("~")))
            Else
                DisplayText(i) = "W~" & Filler & "~"
            End If
        End If

        For i = 1 To 4
            ' Rows past the data stay empty. With TopIndex = 8 and DataLong = 10 only row 1 is
            ' read, and rows 2 to 4 keep the "" set above.
            If TopIndex + i < DataLong Then
                aa1 = ""
                bb1 = ""
                cc1 = ""
                DisplayText(i) = ""
                ' Each ReadLine moves on one record, so rows 1 to 4 are the four lines that follow
                ' RecordLine.
                aa1 = RecordReader.ReadLine().ToString()

                m = aa1.IndexOf("~")
                LastTapKey = Trim(aa1.Substring(0, aa1.IndexOf("~")))
                dd1 = Trim(aa1.Substring(0, aa1.IndexOf("~")))
                Filler = aa1
                If SelectByKey = 0 Then
                    If i = SelectedRow Then
                        DisplayText(i) = "B~" & Filler & "~"
                        SelectedKey = Trim(aa1.Substring(0, aa1.IndexOf("~") + 1))
                        SelectedRecord = aa1
                        ' The title shows the 1-based position of the selected record. With
                        ' TopIndex = 10 and row 2 selected it shows 13/DataLong.
                        Me.Text = TitlePrefix & CStr(TopIndex + 1 + SelectedRow) & "/" & CStr(DataLong)
                        LastTapKey = Trim(aa1.Substring(0, aa1.IndexOf("~")))
                    Else
                        DisplayText(i) = "W~" & Filler & "~"
                    End If
                Else
                    dd1 = Trim(aa1.Substring(0, aa1.IndexOf("~") + 1))
                    If dd1 = SelectedRecord Then
                        SelectedRow = i
                        DisplayText(i) = "B~" & Filler & "~"
                        SelectedKey = Trim(aa1.Substring(0, aa1.IndexOf("~") + 1))
                        SelectedRecord = aa1
                        Me.Text = TitlePrefix & CStr(TopIndex + 1 + SelectedRow) & "/" & CStr(DataLong)
                        LastTapKey = Trim(aa1.Substring(0, aa1.IndexOf("~")))
                    Else
                        DisplayText(i) = "W~" & Filler & "~"
                    End If
                End If
            End If
        Next i
        ' SelectByKey only affects the redraw just done.
        SelectByKey = 0
        ' The reader is closed here, so every caller opens a new one before the next page is
        ' drawn.
        RecordReader.Close()
        Cp1 = 0
        i = 0
        ' Define a new instance of the DataDraw class.
        DataDrawNo(i) = New PPCDalderixInventory.DataDraw(i)

        DataDrawNo(i).setLocation(0)

        ' The page is drawn into ListBitmap, which stays as the picture box image. Only the Graphics is
        ' disposed.
        p = Graphics.FromImage(ListBitmap)
        ' The drawing goes through p into ListBitmap, and the picture box is then pointed at that
        ' bitmap.
        DataDrawNo(i).draw(p)

        PictureBox3.Image = ListBitmap
        p.Dispose()

    End Sub

    ''' <summary>
    ''' Selects the tapped row of the current page and redraws it. A second tap on the same product
    ''' within two seconds opens EditMode.
    ''' </summary>
    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseDown
        Dim mm4 As Integer
        Dim i3 As Integer
        Dim j3 As Integer
        Dim k3 As Integer
        Dim mo1 As Integer
        Dim qq1 As Integer
        ' mo1 is the number of seconds since midnight, so taps compare in whole seconds: taps at
        ' 10:00:05 and 10:00:07 still count, because 36005 + 2 >= 36007.
        mo1 = Now.Hour * 3600 + Now.Minute * 60 + Now.Second
        ' A tap counts as a double tap when it comes within two seconds of the previous one and
        ' selects the product that tap selected (the key saved after it). EditMode then opens only
        ' outside search mode.
        If LastTapTime + 2 >= mo1 Then
            If LastTapKey = SelectedKey Then
                qq1 = 1
            Else
                qq1 = 0
            End If
        Else
            qq1 = 0
        End If
        LastTapTime = mo1
        ' Rows are about 48 pixels high. Y = 100 gives Int(106 / 51) = 2, the third row. Deeper
        ' taps are clamped to 4, the fifth and last drawn row.
        j3 = Int(e.Y * 1.06 / 51)
        ' i3 is the tapped column; it is only checked to be not negative.
        i3 = Int(e.X * 1.06 / 224)
        If i3 >= 0 Then
            If j3 >= 5 Then
                j3 = 4
            End If
            ' A row is taken only when j3 < ButtomRecord, so with three records a tap on row 3 or
            ' 4 does nothing.
            If j3 < ButtomRecord Then
                SelectedRow = j3
                ' The file is reopened at TopOffset, the top row's byte offset, because InitDraw3
                ' reads the page from there and closes the reader.
                RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Position = TopOffset
                RecordLine = RecordReader.ReadLine().ToString()
                InitDraw3()
                ' Tab9 is 9 while the search screen opened by MenuItem9_Click is in use, so no
                ' double tap opens EditMode there.
                If qq1 = 1 And LastTapKey = SelectedKey And Tab9 = 0 Then
                    EditMode()
                End If
                ' Kept for the next tap's double-tap check.
                LastTapKey = SelectedKey
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves to the last page and selects its last row. TopOffset must end at the byte offset of the
    ''' page's first record.
    ''' </summary>
    Public Function EndPos() As Object
        Dim CountP As Integer
        Dim B As Integer
        Dim s1 As String
        Dim ss1 As String
        Dim n As Integer
        Dim n2 As Integer
        Dim ss2 As String
        Dim bufera2 As String
        Dim bufsnd2 As Byte()

        bufera2 = "                            "
        SelectedRow = 0
        ' With ButtomRecord at 4 or less, all the data fits one page, so the else branch starts at
        ' offset 3 with TopIndex 0.
        If ButtomRecord > 4 Then
            ' The last page starts five records before ButtomRecord, and its last row, 4, is
            ' selected. With ButtomRecord = 12, TopIndex is 7.
            TopIndex = ButtomRecord - 5
            SelectedRow = 4
            ' Reads at most the last 4096 bytes before RecordFileLength. A smaller file shrinks the window
            ' to B bytes from offset 0.
            B = RecordFileLength
            ' With RecordFileLength = 10000 the window is bytes 5904 to 9999. With 1500 it is n2 =
            ' 1500 bytes from offset 0.
            n = B - 4096
            n2 = 4096
            If n < 0 Then
                n2 = 4096 + n
                n = 0
            End If


            ' ReDim bufsnd2(n2) makes n2 + 1 bytes, one more than the read fills, and only n2
            ' bytes are decoded below.
            ReDim bufsnd2(n2)

            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Seek(n, SeekOrigin.Begin)

            RecordReader.BaseStream.Read(bufsnd2, 0, n2)

            RecordReader.Close()

            s1 = System.Text.Encoding.UTF8.GetString(bufsnd2, 0, n2)

            n = s1.Length - 1

            CountP = 0
            ' Counts line breaks from the end. The first belongs to the last record, so the sixth
            ' precedes the fifth-from-last record: for "...\r\nR1\r\n...R5\r\n" it stops at the
            ' break before R1. A break at the window's first character counts too.
            Do
                n2 = s1.LastIndexOf(vbCrLf, n)
                If n2 >= 0 Then
                    CountP = CountP + 1
                    n = n2 - 1
                End If


            Loop Until CountP >= 6 Or n2 <= 0


            ' With fewer than six breaks in the window, the page falls back to the first record at
            ' offset 3 with TopIndex 0, while SelectedRow stays 4.
            If CountP < 6 Then
                B = 3
                TopIndex = 0
                RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Position = 3
                TopOffset = 3
            Else
                ' Re-encoding the text after that break gives its byte length, so B + 1 = RecordFileLength -
                ' length is the byte offset of the page's first record.
                ss2 = s1.Substring(n2 + 2)
                n2 = System.Text.Encoding.UTF8.GetBytes(ss2).Length

                ' With RecordFileLength = 10000 and 300 bytes after the break, B becomes 9699 and
                ' the reader is placed at 9700.
                B = B - n2 - 1
                RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)

                RecordReader.BaseStream.Position = B + 1
                TopOffset = B + 1

            End If
            ' RecordLine is the page's first record, which InitDraw3 needs as row 0.
            RecordLine = RecordReader.ReadLine().ToString()
        Else
            TopIndex = 0
            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Position = 3
            TopOffset = 3
            RecordLine = RecordReader.ReadLine().ToString()
        End If
        ' InitDraw3 reads the remaining four rows from this reader and closes it.
        InitDraw3()

    End Function


    ''' <summary>
    ''' Shows the list view again. ListBitmap is recreated at 480 by 276, matching TileWidth and TileHeight.
    ''' It resumes at TopOffset when the view is past the first record, and otherwise restarts at offset
    ''' 3.
    ''' </summary>
    Private Sub MenuItem77_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem77.Click
        ' A new bitmap is made each time, so the page is drawn on an empty image.
        ListBitmap = Nothing
        ListBitmap = New Bitmap(480, 276)

        Count = 0
        Dim pa1 As Point
        pa1.X = 0
        pa1.Y = 0
        Panelp2.Location = pa1
        Panelp2.Visible = True

        If TopIndex >= 1 Then
            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Position = TopOffset
            RecordLine = RecordReader.ReadLine().ToString()
        Else
            SelectedRow = 0
            SelectedRow = 0
            TopIndex = 0
            DataSeqNo = 0
            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Position = 3
            TopOffset = 3
            RecordLine = RecordReader.ReadLine().ToString()
        End If

        InitDraw3()

        ' Panel1 and Panel4 are hidden and MainMenu1 is restored, the same steps
        ' MenuItem16_Click_1 takes.
        Panel1.Visible = False
        Panel4.Visible = False
        Menu = MainMenu1
        Label22.Focus()
    End Sub


    ''' <summary>
    ''' Shows the list at its last page through EndPos, or sets only the title when ButtomRecord is
    ''' 0 or less. When there are more than four records, EndPos sets SelectedRow to 4, replacing
    ''' the 0 set here.
    ''' </summary>
    Private Sub MenuItem16_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        ListBitmap = Nothing
        ListBitmap = New Bitmap(480, 276)

        SelectedRow = 0
        Count = 0
        Dim pa1 As Point
        pa1.X = 0
        pa1.Y = 0
        Panelp2.Location = pa1
        Panelp2.Visible = True


        If ButtomRecord > 0 Then
            EndPos()
        Else
            Me.Text = Translate("Product Data", LanguageMark)
        End If

        Panel1.Visible = False
        Panel4.Visible = False
        Menu = MainMenu1
        Label22.Focus()
    End Sub
    ''' <summary>
    ''' Lists the comma-separated choices of one option file in ListView1 and shows Panel312 with
    ''' MainMenu313. Tab6, set by the caller, picks the default line written for a new file, and
    ''' later MenuItem314_Click and MenuItem315_Click use it to decide where to return.
    ''' </summary>
    Function ReadTimeData(ByVal ListFile As String, ByVal ListCaption As String) As Object
        Dim B1 As System.Drawing.Font
        Dim pa1 As Point
        Dim u As Integer
        Dim i As Integer
        Dim Strt As Object
        Dim Filler As String
        Dim Sw As System.IO.StreamWriter
        Dim SR As System.IO.StreamReader

        ' A missing file is created with one default line chosen by Tab6: ",Pcs,Kg," for 103,
        ' ",Tools,Food," for 107 and ",Factory,Warehouse," for 108.
        If System.IO.File.Exists(ListFile) = False Then
            Sw = New System.IO.StreamWriter(ListFile, False, System.Text.Encoding.UTF8)

            Select Case Tab6
                Case 103
                    Sw.WriteLine(",Pcs,Kg,")
                Case 107
                    Sw.WriteLine(",Tools,Food,")
                Case 108
                    Sw.WriteLine(",Factory,Warehouse,")
            End Select
            Sw.Close()

        End If

        SR = New System.IO.StreamReader(ListFile, System.Text.Encoding.Default)

        ' Me.Filler, the form's field, holds the option line. The local Filler holds the caption
        ' and then the separator ",".
        Me.Filler = SR.ReadLine().ToString()
        SR.Close()

        ' The leading comma is dropped, so ",Pcs,Kg," becomes "Pcs,Kg," and the loop below adds
        ' Pcs and Kg. Empty texts between two commas are skipped, and text after the last comma is
        ' never added.
        Me.Filler = Me.Filler.Substring(1)
        ListView1.Columns.Clear()
        B1 = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)
        ListView1.Font = B1
        ListView1.FullRowSelect = True

        Filler = Translate(ListCaption, LanguageMark)

        ListView1.Columns.Add(New smartsaleproimport.ColHeader(Filler, 238, HorizontalAlignment.Left, True))
        Filler = ","
        ListView1.Items.Clear()
        u = Me.Filler.IndexOf(Filler)
        If u >= 0 Then
            i = 0
            Do
                u = Me.Filler.IndexOf(Filler, i)

                If u >= 0 Then
                    If u > i Then
                        Dim test() As String = {Me.Filler.Substring(i, u - i)}
                        ListView1.Items.Add(New ListViewItem(test))
                    End If
                    i = u + 1
                End If

            Loop Until u < 0
        End If
        pa1.X = 0
        pa1.Y = 0
        Panel1.Visible = False
        Panel4.Visible = False
        Panel312.Location = pa1
        Panel312.Visible = True
        MenuItem314.Text = Translate("Done", LanguageMark)
        MenuItem315.Text = Translate("Return", LanguageMark)
        Me.Filler = Translate(ListCaption, LanguageMark)
        Menu = MainMenu313
        ' The header shows the translated caption followed by the item count, such as "Unit2" for
        ' two units.
        ListView1.Columns(0).Text = Me.Filler & CStr(ListView1.Items.Count)
        Label312.Visible = False
        Button6.Visible = False
        ListView1.Visible = True
        TextBox312.Visible = False
        ListView1.Focus()

        ReadTimeData = Strt
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Tab6 must be set before ReadTimeData is called, because it chooses both the default line
        ' and the way back from the list.
        Tab6 = 103
        ReadTimeData(OpenDataDirTemp & "\ProductUnitData.txt", "Unit")
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Tab6 = 107
        ReadTimeData(OpenDataDirTemp & "\ProductClassData.txt", "Class")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Tab6 = 108
        ReadTimeData(OpenDataDirTemp & "\ProductLocationData.txt", "Location")
    End Sub

    Private Sub TextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown
        ' Enter in the unit box opens the same list as Button1; TextBox7 and TextBox8 match
        ' Button2 and Button3.
        If e.KeyCode = Keys.Enter Then
            Tab6 = 103
            ReadTimeData(OpenDataDirTemp & "\ProductUnitData.txt", "Unit")
        End If

    End Sub

    Private Sub TextBox7_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox7.KeyDown
        If e.KeyCode = Keys.Enter Then
            Tab6 = 107
            ReadTimeData(OpenDataDirTemp & "\ProductClassData.txt", "Class")
        End If
    End Sub

    Private Sub TextBox8_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox8.KeyDown
        If e.KeyCode = Keys.Enter Then
            Tab6 = 108
            ReadTimeData(OpenDataDirTemp & "\ProductLocationData.txt", "Location")
        End If

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim i3 As String
        ' SelectedKey holds the selected record's key. An empty key leaves nothing to print.
        If SelectedKey = "" Then
            i3 = Translate("Data not found.", LanguageMark)
            MsgBox(i3, , MessageTitle)
        Else
            ' Tab3 = 8 is the value Printscreen gets for printing; MenuItem326_Click sets 9 for
            ' the export of search results.
            Tab3 = 8
            Printscreen()
        End If
    End Sub


    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Dim Cd2 As Integer
        Dim i As Integer
        Dim sw As System.IO.StreamWriter
        Dim sr As System.IO.StreamReader

        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, , MessageTitle)
        Else
            ' Tab9 = 9 stops the double-tap edit in PictureBox3_MouseDown until MenuItem312_Click
            ' or BackToSelectedRecord sets it back to 0. Tab6 = 309 sends MenuItem314_Click and
            ' MenuItem315_Click back to the search box.
            Tab9 = 9
            Tab6 = 309
            ' The product file's counts and byte length are kept. A search points RecordFile at
            ' the match file and calls CountRecordLines on it, and BackToSelectedRecord restores
            ' these values afterward.
            Dc1 = DataLong
            PAllcount = ButtomRecord
            Pcount = ButtomRecord6
            LPos1 = RecordFileLength

            MenuItem312.Text = Translate("Done", LanguageMark)
            MenuItem313.Text = Translate("Search", LanguageMark)
            Label312.Text = Translate("Search Text", LanguageMark)
            SettingsFile = OpenDataDirTemp & "\ProductDataSearchtext.txt"
            If System.IO.File.Exists(SettingsFile) = False Then
                sw = New System.IO.StreamWriter(SettingsFile, False, System.Text.Encoding.UTF8)
                sw.WriteLine("Search")
                sw.WriteLine(",Search,text,")
                sw.Close()
            End If
            SettingsFile = OpenDataDirTemp & "\ProductDataSearchtext.txt"
            sr = New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
            Filler = sr.ReadLine().ToString()
            ' The search box starts with the last search text.
            TextBox312.Text = Filler
            sr.Close()
            Dim pa1 As Point
            pa1.X = 0
            pa1.Y = 0
            Panel312.Location = pa1
            Panel312.Visible = True
            ListView1.Visible = False
            TextBox312.Visible = True

            Panelp2.Visible = False
            Label312.Visible = True
            Button6.Visible = True
            Menu = MainMenu312
            TextBox312.Focus()
        End If
    End Sub

    Private Sub MenuItem312_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem312.Click

        ' Leaving without a search: Tab9 = 0 allows double-tap editing again, and the list
        ' reappears as it was.
        Tab9 = 0
        Panel312.Visible = False
        Panelp2.Visible = True
        Menu = MainMenu1
        Label22.Focus()
    End Sub

    Private Sub MenuItem313_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem313.Click
        Dim swProductDataTemp As System.IO.StreamWriter
        Dim swProductDataSearch As System.IO.StreamWriter
        Dim i As Integer
        Dim i2 As Integer
        Dim An4 As Integer
        Dim ss1 As String
        Dim ss2 As String
        Dim BufHex1 As String = "                          "
        Dim SR As System.IO.StreamReader
        Dim SR1 As System.IO.StreamReader
        Dim SR2 As System.IO.StreamReader
        Dim u As Integer
        Dim Bufsnd2() As Byte
        Dim Bufsnd As Byte() = New Byte(1) {}
        Dim Strh As String()
        Dim Bufsnd22 As Byte() = New Byte(1) {}
        Dim Bufsnd21 As Byte() = New Byte(1) {}
        Strh = New String(1024) {}
        Dim u2 As Integer
        Dim u3 As Integer
        Dim u4 As Integer
        Dim m As Integer
        Dim n2 As Integer


        ' Bufsnd(0) is the byte of "^". The scan remembers the offset of the latest "^" in i2, and
        ' a matching line is read starting from that offset.
        Bufsnd = System.Text.Encoding.UTF8.GetBytes("^")
        Bufsnd22 = System.Text.Encoding.UTF8.GetBytes("^")
        If TextBox312.Text = "" Then
            Filler = Translate("Please input search text", LanguageMark)
            MsgBox(Filler, , MessageTitle)
            Exit Sub
        End If
        SettingsFile = OpenDataDirTemp & "\ProductDataSearchtext.txt"
        SR = New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
        ' Only the second line, the history, is kept; the first line is the previous search text.
        Filler = SR.ReadLine().ToString()
        Filler = SR.ReadLine().ToString()
        If Filler = "" Then
            Filler = ",Search,text,"
        End If
        SR.Close()

        ' The new term moves to the front of the history. With ",a,b," and term b, the Replace
        ' gives ",a," and the result is ",b,a,". A new term c gives ",c,a,b,". Replace removes
        ' every copy of ",b,".
        ss2 = "," & TextBox312.Text & ","


        If Filler.IndexOf(ss2) >= 0 Then
            Filler = Filler.Replace(ss2, ",")
            Filler = "," & TextBox312.Text & Filler
        Else
            Filler = "," & TextBox312.Text & Filler
        End If


        SettingsFile = OpenDataDirTemp & "\ProductDataSearchtext.txt"
        swProductDataSearch = New System.IO.StreamWriter(SettingsFile, False, System.Text.Encoding.UTF8)
        swProductDataSearch.WriteLine(TextBox312.Text)
        swProductDataSearch.WriteLine(Filler)

        swProductDataSearch.Close()

        RecordFile = OpenDataDirData & "\DalderixProductData.txt"

        ' DirS0 is the lower-case term, and Bufsnd3 holds its UTF-8 bytes for the byte matching
        ' below.
        DirS0 = TextBox312.Text.ToLower
        If DirS0 = "" Then
            Filler = Translate("please input search text", LanguageMark)
            MsgBox(Filler, , MessageTitle)
            Exit Sub
        End If
        u = System.Text.Encoding.UTF8.GetBytes(DirS0).Length
        Dim Bufsnd3 As Byte() = New Byte(u) {}
        Bufsnd3 = System.Text.Encoding.UTF8.GetBytes(DirS0)

        Bufsnd2 = New Byte(100001) {}

        i2 = 0
        i = 0


        ShowWaitCursor()

        RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
        ' i is the byte length of the product file; a line is read only when its "^" offset is
        ' below it.
        i = RecordReader.BaseStream.Length
        RecordReader.Close()
        ss1 = DirS0.ToUpper
        u3 = System.Text.Encoding.UTF8.GetBytes(ss1).Length
        Dim Bufsnd4 As Byte() = New Byte(u3) {}

        An4 = 0
        Dim n As Integer
        ' An4 = 1 when any character of the lower-case term has a code from 65 to 255, as in
        ' "bolt". A term such as "123" keeps An4 = 0 and is matched byte for byte.
        For n = 0 To DirS0.Length - 1

            If AscW(DirS0.Substring(n, 1)) > 64 And AscW(DirS0.Substring(n, 1)) < 256 Then
                An4 = 1
                Exit For
            End If

        Next
        u2 = 0
        u = 0
        RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
        ' The match file is opened before the scan and rewritten from empty. Its CrLf line ends
        ' are what EndPos counts when it pages through the results.
        swProductDataTemp = New System.IO.StreamWriter(OpenDataDirData & "\DalderixProductDataTemp.txt", False, System.Text.Encoding.UTF8)
        swProductDataTemp.NewLine = vbCrLf
        RecordReader.Close()
        ' Case-insensitive branch: each term byte may equal either the lower-case byte in Bufsnd3
        ' or the upper-case byte in Bufsnd4 at the same index.
        If An4 = 1 Then

            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)

            ss1 = DirS0.ToUpper
            Bufsnd4 = System.Text.Encoding.UTF8.GetBytes(ss1)
            ' Scanning starts at byte 3. Windows of 100000 bytes move on by u4 = 100000 - term
            ' length + 1, so neighbouring windows overlap by one byte less than the term. A 5-byte
            ' term gives a step of 99996 and a 4-byte overlap, so a match across a window edge is
            ' whole in the next window.
            u3 = 3
            u = 0
            u4 = 100000 - System.Text.Encoding.UTF8.GetBytes(DirS0).Length + 1

            i2 = 0
            Do

                RecordReader.BaseStream.Seek(u3, SeekOrigin.Begin)
                ' Cleared first, so a short last read leaves no bytes of the window before it.
                ReDim Bufsnd2(100001)
                RecordReader.BaseStream.Read(Bufsnd2, 0, 100000)
                u = 0
                n = 0
                ' The first pass notes each "^" offset in i2 and stops at the first byte, after a
                ' "^" has been seen, that can start the term. If there is none, n ends at 100001
                ' and the While loop below does not run.
                Do
                    If Bufsnd2(n) = Bufsnd(0) Then
                        i2 = u3 + n
                    End If

                    If i2 > 0 Then
                        If Bufsnd2(n) = Bufsnd3(0) Or Bufsnd2(n) = Bufsnd4(0) Then
                            Exit Do
                        End If
                    End If

                    n = n + 1
                Loop Until n > 100000

                u = n

                Do While u <= 100000
                    n = 0
                    ' n counts the term bytes that match from position u; a count equal to
                    ' Bufsnd3.Length is a full match.
                    For n2 = 0 To System.Text.Encoding.UTF8.GetBytes(DirS0).Length - 1
                        If Bufsnd3(n2) <> Bufsnd2(u + n2) And Bufsnd4(n2) <> Bufsnd2(u + n2) Then
                            Exit For
                        End If
                        n = n + 1
                    Next n2
                    ' On a full match, the line from offset i2 is copied to the match file and u2
                    ' counts it. i2 is then cleared, so a further match needs another "^" first.
                    If n = Bufsnd3.Length Then
                        If i2 < i Then
                            SR1 = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                            SR1.BaseStream.Position = i2
                            RecordLine = SR1.ReadLine().ToString()
                            SR1.Close()
                            swProductDataTemp.WriteLine(RecordLine)

                            u2 = u2 + 1
                        End If


                        m = u + 1
                        i2 = 0
                        For n = m To 100000
                            If Bufsnd2(n) = Bufsnd(0) Then
                                i2 = u3 + n
                            End If

                            If i2 > 0 Then
                                If Bufsnd2(n) = Bufsnd3(0) Or Bufsnd2(n) = Bufsnd4(0) Then
                                    Exit For
                                End If
                            End If

                        Next n
                        u = n
                    Else
                        ' On a mismatch the scan moves to the next byte that can start the term,
                        ' still noting any "^" it passes.
                        m = u + 1
                        For n = m To 100000
                            If Bufsnd2(n) = Bufsnd(0) Then
                                i2 = u3 + n
                            End If
                            If Bufsnd2(n) = Bufsnd3(0) Or Bufsnd2(n) = Bufsnd4(0) Then
                                Exit For
                            End If

                        Next n
                        u = n
                    End If

                Loop
                ' u3 moves the window on until it reaches the file length i.
                u3 = u3 + u4
            Loop Until u3 >= i
            RecordReader.Close()

        Else
            ' Exact branch: the same scan, except that term bytes are compared only with the
            ' lower-case bytes in Bufsnd3.
            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)

            u3 = 3
            u = 0
            u4 = 100000 - System.Text.Encoding.UTF8.GetBytes(DirS0).Length + 1

            i2 = 0
            Do

                RecordReader.BaseStream.Seek(u3, SeekOrigin.Begin)
                ' Cleared first, so a short last read leaves no bytes of the window before it.
                ReDim Bufsnd2(100001)
                RecordReader.BaseStream.Read(Bufsnd2, 0, 100000)
                u = 0
                n = 0
                Do
                    If Bufsnd2(n) = Bufsnd(0) Then
                        i2 = u3 + n
                    End If

                    If i2 > 0 Then
                        If Bufsnd2(n) = Bufsnd3(0) Then
                            Exit Do
                        End If
                    End If

                    n = n + 1
                Loop Until n > 100000

                u = n

                Do While u <= 100000
                    n = 0
                    For n2 = 0 To System.Text.Encoding.UTF8.GetBytes(DirS0).Length - 1
                        If Bufsnd3(n2) <> Bufsnd2(u + n2) Then
                            Exit For
                        End If
                        n = n + 1
                    Next n2
                    If n = Bufsnd3.Length Then
                        If i2 < i Then
                            SR2 = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                            SR2.BaseStream.Position = i2
                            RecordLine = SR2.ReadLine().ToString()
                            SR2.Close()
                            swProductDataTemp.WriteLine(RecordLine)

                            u2 = u2 + 1
                        End If

                        m = u + 1
                        i2 = 0
                        For n = m To 100000
                            If Bufsnd2(n) = Bufsnd(0) Then
                                i2 = u3 + n
                            End If

                            If i2 > 0 Then
                                If Bufsnd2(n) = Bufsnd3(0) Then
                                    Exit For
                                End If
                            End If

                        Next n
                        u = n
                    Else
                        m = u + 1
                        For n = m To 100000
                            If Bufsnd2(n) = Bufsnd(0) Then
                                i2 = u3 + n
                            End If
                            If Bufsnd2(n) = Bufsnd3(0) Then
                                Exit For
                            End If

                        Next n
                        u = n
                    End If

                Loop
                u3 = u3 + u4
            Loop Until u3 >= i
            RecordReader.Close()
        End If
        ' The match file is closed before it is read back below.
        swProductDataTemp.Close()
        Strh = Nothing
        Bufsnd2 = Nothing
        HideWaitCursor()
        ' The temp file has been rewritten even when nothing matched. RecordFile was set to the
        ' main data file above and stays there on this path.
        If u2 = 0 Then
            Filler = Translate("Search text", LanguageMark)
            FillerNow = Translate("Not found", LanguageMark)
            MsgBox(Filler & DirS0 & " " & FillerNow, , MessageTitle)
            Exit Sub
        Else


            ' DirS0 is cleared; BackToSelectedRecord later sets it to the selected key.
            DirS0 = ""

            ' From here the browse screen pages through the match file. RecordFileLength becomes its byte
            ' length and the view restarts at offset 3.
            RecordFile = OpenDataDirData & "\DalderixProductDataTemp.txt"

            If System.IO.File.Exists(RecordFile) = True Then
                RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                i = RecordReader.BaseStream.Length
                RecordReader.Close()
                RecordFileLength = i
                TopOffset = 3
                SelectedRow = 0
                TopIndex = 0
                DataSeqNo = 0


                ' Only a file longer than 3 bytes holds a record. CountRecordLines is then called
                ' for the match file, and its first record is read as row 0.
                If i > 3 Then
                    CountRecordLines()
                    RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    RecordReader.BaseStream.Position = 3
                    RecordLine = Trim(RecordReader.ReadLine().ToString())
                End If
            End If
            If ButtomRecord >= 0 Then


                InitDraw3()
            End If
            Panel312.Visible = False
            Panelp2.Visible = True
            Label312.Visible = False
            Button6.Visible = False
            IgnoreScroll = 0
            MenuItem316.Text = Translate("Done", LanguageMark)
            MenuItem326.Text = Translate("Export", LanguageMark)
            Menu = MainMenu314
            Label22.Focus()
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' LView1 keeps its previous value when the selection is cleared, and MenuItem315_Click
        ' reads it.
        If ListView1.SelectedIndices.Count > 0 Then
            LView1 = ListView1.FocusedItem.Index
        End If
    End Sub

    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyDown
        ' Enter does what Return does.
        If (e.KeyCode = Keys.Return) Then MenuItem315_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Leaves the list of ReadTimeData or Button6_Click for the screen named by Tab6: 309 the
    ''' search box; 103, 107 and 108 the add or edit form (Tab5 6 or 7) at TextBox3, 7 and 8.
    ''' </summary>
    Private Sub MenuItem314_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem314.Click
        ListView1.Visible = False
        ' The search box shares Panel312 with the list, so for Tab6 = 309 the list is simply
        ' replaced by the box.
        If Tab6 = 309 Then
            TextBox312.Visible = True
            Label312.Visible = True
            Button6.Visible = True
            Menu = MainMenu312
            TextBox312.Focus()
            Exit Sub
        End If
        Panel312.Visible = False
        ' Tab5 picks the menu of the form the list was opened from; NewTitle is restored only for
        ' Tab5 = 6.
        If Tab5 = 6 Then
            Menu = MainMenu6
            Me.Text = NewTitle
        ElseIf Tab5 = 7 Then
            Menu = MainMenu7
        End If
        Panel1.Visible = True
        Panel4.Visible = True
        Select Case Tab6
            Case 103
                TextBox3.Focus()
            Case 107
                TextBox7.Focus()
            Case 108
                TextBox8.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Copies row LView1 of the list into the box that Tab6 names, then goes back as
    ''' MenuItem314_Click does.
    ''' </summary>
    Private Sub MenuItem315_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem315.Click
        Select Case Tab6
            Case 309
                ' LView1 is the last focused row recorded by ListView1_SelectedIndexChanged.
                TextBox312.Text = ListView1.Items(LView1).SubItems(0).Text
            Case 103
                TextBox3.Text = ListView1.Items(LView1).SubItems(0).Text
            Case 107
                TextBox7.Text = ListView1.Items(LView1).SubItems(0).Text
            Case 108
                TextBox8.Text = ListView1.Items(LView1).SubItems(0).Text
        End Select
        MenuItem314_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Lists the search history, the second line of ProductDataSearchtext.txt, in ListView1.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim filei As Integer
        Dim filet As Integer
        Dim Sroption As System.IO.StreamReader
        SettingsFile = OpenDataDirTemp & "\ProductDataSearchtext.txt"
        Sroption = New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
        Filler = Sroption.ReadLine().ToString()
        Filler = Sroption.ReadLine().ToString()
        If Filler = "" Then
            Filler = ",Search,text,"
        End If
        Sroption.Close()
        ListView1.Columns.Clear()
        ListView1.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)
        ListView1.FullRowSelect = True
        ListView1.Columns.Add(New smartsaleproimport.ColHeader(Translate("HistoryText", LanguageMark), 238, HorizontalAlignment.Left, True))
        ListView1.Items.Clear()
        ' Terms are the texts before each comma; empty ones are skipped.
        filet = 0
        ' For ",b,a," the comma at 0 adds nothing, then b and a are added, and the loop ends when
        ' no comma is left.
        Do
            filei = Filler.IndexOf(",", filet)
            If filei > filet Then
                Dim sia() As String = {Filler.Substring(filet, filei - filet)}
                ListView1.Items.Add(New ListViewItem(sia))
            End If
            filet = filei + 1
        Loop Until filei < 0
        MenuItem314.Text = Translate("Done", LanguageMark)
        MenuItem315.Text = Translate("Return", LanguageMark)
        Menu = MainMenu313
        ListView1.Columns(0).Text = Translate("HistoryText", LanguageMark) & ListView1.Items.Count
        Label312.Visible = False
        Button6.Visible = False
        ListView1.Visible = True
        TextBox312.Visible = False
        ListView1.Focus()
    End Sub

    ''' <summary>
    ''' Done on the search results: the product file again with the counts MenuItem9 kept, at the
    ''' page of the product selected in the results, which stays selected (SelectByKey = 1).
    ''' </summary>
    Public Function BackToSelectedRecord() As Object
        Dim I As Integer
        Dim K As Integer
        Dim S0 As Integer
        Dim CountF As Integer
        ' S is the key with its "~", so the byte search finds the key followed by "~".
        Dim S As Byte() = System.Text.Encoding.UTF8.GetBytes(SelectedKey)
        Dim targetB(100000) As Byte
        ShowWaitCursor()
        RecordFile = OpenDataDirData & "\DalderixProductData.txt"
        Panelp2.Visible = True
        SelectedRow = 0
        DirS0 = SelectedKey
        ' The counts saved by MenuItem9_Click come back, since the results view recounted for the
        ' match file.
        DataLong = Dc1
        ButtomRecord = PAllcount
        ButtomRecord6 = Pcount
        RecordFileLength = LPos1
        ' The key is searched in 100000-byte windows that move on by 99950, as in MenuItem68.
        S0 = 3
        Do
            RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            RecordReader.BaseStream.Seek(S0, System.IO.SeekOrigin.Begin)
            RecordReader.BaseStream.Read(targetB, 0, 100000)
            RecordReader.Close()
            I = FindSequence(targetB, S)
            ' S0 moves on after each read, so the window that found the key began at S0 - 99950.
            ' The 50-byte overlap lets a key of up to 51 bytes be found across a window edge.
            S0 = S0 + 99950
        Loop Until I >= 0 Or S0 >= RecordFileLength
        CountF = 0
        SelectByKey = 1
        SelectedRecord = SelectedKey
        If I >= 0 Then
            ' With I = 120 in the first window, S0 has become 99953, so K = 3 + 120 = 123.
            K = S0 - 99950 + I
            TopIndex = RecordIndexAt(K)
            If TopIndex >= 5 Then
                ' A record among the last five opens the last page through EndPos, which draws the
                ' page itself; CountF = 1 stops the second InitDraw3 below. SelectByKey = 1 makes
                ' that draw select the key's row instead of EndPos's row 4.
                If DataLong - 5 < TopIndex Then
                    TopOffset = K
                    CountF = 1
                    EndPos()
                Else
                    ' Otherwise the found record heads the page, starting at offset K.
                    RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    RecordReader.BaseStream.Position = K
                    RecordLine = RecordReader.ReadLine().ToString()
                    TopOffset = K
                End If
            Else
                ' A record among the first five is on the first page, so the page starts at offset
                ' 3.
                TopIndex = 0
                DataSeqNo = 0
                RecordReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                RecordReader.BaseStream.Position = 3
                TopOffset = 3
                RecordLine = RecordReader.ReadLine().ToString()
            End If
        End If
        ' The match file is removed; RecordFile already points back at the product file.
        If System.IO.File.Exists(OpenDataDirData & "\DalderixProductDataTemp.txt") = True Then
            System.IO.File.Delete(OpenDataDirData & "\DalderixProductDataTemp.txt")
        End If
        If CountF = 0 Then InitDraw3()
        IgnoreScroll = 0
        Tab9 = 0
        Menu = MainMenu1
        Label22.Focus()
        Tab21 = 0
        HideWaitCursor()
    End Function

    Private Sub MenuItem316_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem316.Click
        BackToSelectedRecord()
    End Sub

    ''' <summary>
    ''' Export of the search results: Tab3 other than 8 brings MenuItem107 back to the results.
    ''' </summary>
    Private Sub MenuItem326_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem326.Click
        Tab3 = 9
        Printscreen()
    End Sub
End Class
