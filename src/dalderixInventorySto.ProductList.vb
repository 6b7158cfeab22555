' Shows the records of a product text file five rows at a time on a bitmap, either the whole file
' or only the lines that contain a search string, and drives two on-screen numeric keypads.
' ReadProductItem chooses the file to list, which is the full product file or a temp file of
' search hits. It opens ProductReader just past the first record and calls InitDraw31, which reads
' up to four more lines, marks the selected row and closes the reader. The scroll bar and taps on
' the list reopen ProductReader at a byte offset for the top row and call InitDraw31 again, so
' each caller must leave the reader open and positioned right after RecordLine. The keypad
' handlers map a tap to one of twelve keys, laid out as MakeBitmap draws them, and edit the number
' text in Label15 or Label16.
Imports System.IO
Imports System.Text

Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the drawing objects for the list; InitDraw31 builds and draws element 0 each time it
    ''' runs.
    ''' </summary>
    Public DataDrawNo1(6) As DataDraw1
    ''' <summary>
    ''' Zero-based record index of the top displayed row; it is taken from the scroll bar value and
    ''' shown plus one in the window title.
    ''' </summary>
    Private ACountd1 As Integer
    Private AButtomRecord6 As Integer
    ''' <summary>
    ''' Selected row within the five drawn rows, 0 to 4; that row gets the "B~" prefix and feeds
    ''' AEditFillerText.
    ''' </summary>
    Private AUpButtom As Integer
    ''' <summary>
    ''' Byte offset in OpenTextDir2 of the top displayed row; taps reopen the reader here, and it is
    ''' never left below 3.
    ''' </summary>
    Private ADgId1 As Integer
    ''' <summary>
    ''' Byte length of the temp file of search hits after a successful search.
    ''' </summary>
    Private ALGrid1 As Integer
    Private FillerNow As String
    Private FillerMeText1 As String
    Private FillerMeText As String
    ''' <summary>
    ''' Title prefix that InitDraw31 joins with "position/total" in the window text.
    ''' </summary>
    Private FillerS4 As String
    Private Tab2 As Integer
    Private Tab3
    ''' <summary>
    ''' Whole line of the highlighted row; the Return menu passes it to AReadData and InitDraw31
    ''' passes it to AReadDataA1.
    ''' </summary>
    Private AEditFillerText As String
    ''' <summary>
    ''' Text of the highlighted row up to and including its first "~".
    ''' </summary>
    Private AFillerSeqNoText As String
    ''' <summary>
    ''' Read by the scroll handler as a run of 7-character numbers; when it is empty the handler
    ''' uses RecordOffset instead.
    ''' </summary>
    Private FillerPos1 As String

    ''' <summary>
    ''' MainMenu3 is installed while the list panel is visible, and MenuItem17 and MenuItem18 are
    ''' its Done and Return items.
    ''' </summary>
    Friend WithEvents MainMenu3 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents PanelP3 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox


    ''' <summary>
    ''' Lists the whole product file when the search text is empty. Otherwise matches raw UTF-8
    ''' bytes in 100000-byte windows, copies each matching line to DalderixProductDataTemp.txt and
    ''' lists that file instead.
    ''' </summary>
    Function ReadProductItem()
        Dim ANumber As String = "                          "
        Dim APoint1 As New Point
        Dim I, J, L, M, R1, GNo As Integer
        Dim Nb1, Nb2 As Integer
        Dim I2, I3 As Integer
        Dim L1 As Integer
        Dim J2 As Integer
        Dim words() As String
        Dim ReadTextBuf As Byte()
        Dim Buff1(1) As Byte
        ReDim words(1024)

        ' One-byte UTF-8 form of "^", the marker the search treats as the start of a record; a
        ' hit's line is read from the last "^" seen before it.
        Buff1 = System.Text.Encoding.UTF8.GetBytes("^")
        Dim Buff2(1) As Byte
        Buff2 = System.Text.Encoding.UTF8.GetBytes("^")
        Dim Buff3(1) As Byte
        Tab3 = 1
        ' Title prefix for the list, used by InitDraw31 as "prefix n/total".
        FillerS4 = Translate("Product", LanguageMark)
        ' An empty search box lists the whole product file; any other text runs the byte search
        ' below.
        If TextBox1.Text = "" Then
            HideWaitCursor()
            AButtomRecord = -1
            ADataLong = 0
            AButtomRecord6 = 0
            ACountd1 = 0
            AUpButtom = 0
            ACountd1 = 0
            DataSeqNo = 0
            OpenTextDir2 = OpenDataDirData & "\DalderixProductData.txt"
            If File.Exists(OpenTextDir2) = True Then
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ' Byte length of the file; a length of 3 or less holds no record past the first 3
                ' bytes, so such a file is deleted instead of listed.
                L = ProductReader.BaseStream.Length
                ProductReader.Close()
                If L > 3 Then
                    ComputeLengthA() ' to create regulat filer pos data 
                    ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                    ' Byte 3 is the first byte after the 3-byte UTF-8 preamble that a StreamWriter
                    ' with Encoding.UTF8 writes, and it is where every listing and search starts.
                    ProductReader.BaseStream.Position = 3
                    ' RecordLine holds the first record and ProductReader stays open just past it;
                    ' InitDraw31 reads the following rows from ProductReader and closes it.
                    RecordLine = Trim(ProductReader.ReadLine.ToString)
                Else
                    File.Delete(OpenTextDir2) ' delete Zero length file data
                End If
            End If
            ' Offset of the top row while the list starts at its first record;
            ' PictureBox1_MouseDown reopens the reader here.
            ADgId1 = 3
            APoint1.X = 0
            APoint1.Y = 0
            Panel1.Visible = False
            Panel6.Visible = False 'smple0301   0301C
            PanelP3.Location = APoint1 ' product data Panel only
            PanelP3.Visible = True
            APoint1.X = 0
            APoint1.Y = 0
            PictureBox1.Location = APoint1
            ProductListBitmap = Nothing
            ' Same size as TileWidth and TileHeight in InitDraw31, and a fresh bitmap so rows from
            ' an earlier listing are not left behind.
            ProductListBitmap = New Bitmap(480, 268)
            Me.Menu = Me.MainMenu3
            Me.MenuItem18.Text = Translate("Return", LanguageMark)
            Me.MenuItem17.Text = Translate("Done", LanguageMark)
            ' This method itself never raises AButtomRecord from the -1 set above, so the draw
            ' depends on the calls made in between.
            If AButtomRecord >= 0 Then
                Call InitDraw31() 'this is where the data is drawn.
            End If
            Label12.Focus()
        Else
            HideWaitCursor()
            AButtomRecord = -1
            ADataLong = 0
            AButtomRecord6 = 0
            ACountd1 = 0
            AUpButtom = 0
            ACountd1 = 0
            DataSeqNo = 0
            OpenTextDir2 = OpenDataDirData & "\DalderixProductData.txt"
            ' The search text is lowercased once; DirByte holds its UTF-8 bytes and Buff5 its
            ' uppercase bytes, so each byte can match either case.
            DirS0 = TextBox1.Text.ToLower
            GNo = System.Text.Encoding.UTF8.GetBytes(DirS0).Length
            Dim DirByte(GNo) As Byte
            DirByte = System.Text.Encoding.UTF8.GetBytes(DirS0)
            ReDim ReadTextBuf(100001)
            Nb1 = 0 : L = 0
            ' L must hold the file length before scanning, because windows stop at L and hits with
            ' a "^" offset at or past L are not written.
            ShowWaitCursor()
            ' With no product file there is nothing to search: the text is not found.
            If File.Exists(OpenTextDir2) = False Then
                HideWaitCursor()
                MsgBox(Translate("Search text", LanguageMark) & DirS0 & " " & Translate("Not found", LanguageMark), , MessageTitle)
                Exit Function
            End If
            ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            L = ProductReader.BaseStream.Length
            ProductReader.Close()
            '*****************
            Dim Buff5() As Byte
            Dim StrData1 As String
            StrData1 = DirS0.ToUpper
            Nb2 = System.Text.Encoding.UTF8.GetBytes(StrData1).Length
            ReDim Buff5(Nb2)
            R1 = 0
            ' R1 becomes 1 if any character has a code from 65 to 255, which picks the case-blind
            ' branch. For example, "tea" gives 1, while "123" or text made only of characters
            ' above 255 gives 0 and an exact byte match.
            For I = 0 To DirS0.Length - 1
                '*****************
                If AscW(DirS0.Substring(I, 1)) > 64 And AscW(DirS0.Substring(I, 1)) < 256 Then
                    R1 = 1
                    Exit For
                End If
            Next
            M = 0
            J = 0
            ' The temp file is overwritten each search and written as UTF-8 with CRLF line ends,
            ' so it can be listed from byte 3 like the product file.
            Dim sw As New StreamWriter(OpenDataDirData & "\DalderixProductDataTemp.txt", False, Encoding.UTF8)
            sw.NewLine = vbCrLf
            If R1 = 1 Then ' Uppercas
                StrData1 = DirS0.ToUpper
                Buff5 = System.Text.Encoding.UTF8.GetBytes(StrData1)
                ' Nb2 is now the file offset of the current window, not a byte count.
                Nb2 = 3
                ' Consecutive windows overlap by the search length minus one, so a hit split
                ' across a window edge is still whole in the next window. For example, a 3-byte
                ' search gives GNo 99998 and windows at 3, 100001, 199999 and so on.
                L1 = 0 : GNo = 100000 - DirByte.Length + 1 : I3 = 0
                Do
                    ' A fresh buffer for each window, so a short last window leaves zeros, not the
                    ' bytes of the window before, past the end of the file.
                    ReDim ReadTextBuf(100001)
                    ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                    ProductReader.BaseStream.Seek(Nb2, SeekOrigin.Begin)
                    ProductReader.BaseStream.Read(ReadTextBuf, 0, 100000)
                    ProductReader.Close()
                    M = 0
                    For I = 0 To 100000
                        If ReadTextBuf(I) = (Buff1(0)) Then
                            I3 = Nb2 + I
                        End If
                        If I3 > 0 AndAlso (ReadTextBuf(I) = (DirByte(0)) Or ReadTextBuf(I) = (Buff5(0))) Then
                            Exit For
                        End If
                    Next I
                    M = I
                    Do While M <= 100000
                        J2 = 0
                        For I2 = 0 To DirByte.Length - 1
                            ' A byte position matches when it equals either the lowercase or the
                            ' uppercase byte at the same index; the first position that equals
                            ' neither stops the comparison early.
                            If DirByte(I2) <> ReadTextBuf(M + I2) And Buff5(I2) <> ReadTextBuf(M + I2) Then
                                Exit For
                            End If
                            J2 = J2 + 1
                        Next
                        ' Each search byte matched, so the line starting at the last "^" is a hit.
                        If J2 = DirByte.Length Then ' true
                            ' Read fills only the bytes up to the end of the file; the rest of the
                            ' buffer stays zero. A '^' offset at or past L is never a record, and
                            ' this check keeps such lines out of the temp file.
                            If I3 < L Then
                                Dim Sr25 As StreamReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                                Sr25.BaseStream.Position = I3
                                RecordLine = Sr25.ReadLine.ToString()
                                Sr25.Close()
                                sw.WriteLine(RecordLine)
                                J = J + 1 ' Temp File Record Length
                            End If
                            Nb1 = M + 1
                            ' Clearing I3 makes the next scan wait for a new "^", so a record with
                            ' several hits is written only once.
                            I3 = 0
                            For I = Nb1 To 100000
                                If ReadTextBuf(I) = (Buff1(0)) Then
                                    I3 = Nb2 + I
                                End If
                                If I3 > 0 AndAlso (ReadTextBuf(I) = (DirByte(0)) Or ReadTextBuf(I) = (Buff5(0))) Then
                                    Exit For
                                End If
                            Next I
                            M = I
                        Else
                            ' On a miss the scan restarts one byte later and keeps I3, since the
                            ' next candidate may still be in the same record.
                            Nb1 = M + 1
                            For I = Nb1 To 100000
                                If ReadTextBuf(I) = (Buff1(0)) Then
                                    I3 = Nb2 + I
                                End If
                                If ReadTextBuf(I) = (DirByte(0)) Or ReadTextBuf(I) = (Buff5(0)) Then
                                    Exit For
                                End If
                            Next I
                            M = I
                        End If
                    Loop
                    '****************************************************
                    Nb2 = Nb2 + GNo
                Loop While Nb2 < L
            Else  ' Normal Data text 
                ' Same scan as the branch above, but comparing only DirByte, so bytes must match
                ' exactly.
                Nb2 = 3
                L1 = 0 : GNo = 100000 - DirByte.Length + 1 : I3 = 0
                Do
                    ReDim ReadTextBuf(100001)
                    ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                    ProductReader.BaseStream.Seek(Nb2, SeekOrigin.Begin)
                    ProductReader.BaseStream.Read(ReadTextBuf, 0, 100000)
                    ProductReader.Close()
                    M = 0
                    For I = 0 To 100000
                        If ReadTextBuf(I) = (Buff1(0)) Then
                            I3 = Nb2 + I
                        End If
                        If I3 > 0 And ReadTextBuf(I) = (DirByte(0)) Then
                            Exit For
                        End If
                    Next I
                    M = I
                    Do While M <= 100000
                        J2 = 0
                        For I2 = 0 To DirByte.Length - 1
                            If DirByte(I2) <> ReadTextBuf(M + I2) Then
                                Exit For
                            End If
                            J2 = J2 + 1
                        Next
                        If J2 = DirByte.Length Then ' true
                            If I3 < L Then
                                Dim Sr25 As StreamReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                                Sr25.BaseStream.Position = I3
                                RecordLine = Sr25.ReadLine.ToString()
                                Sr25.Close()
                                sw.WriteLine(RecordLine)
                                J = J + 1  ' temp File Record Length
                            End If
                            Nb1 = M + 1
                            I3 = 0
                            For I = Nb1 To 100000
                                If ReadTextBuf(I) = (Buff1(0)) Then
                                    I3 = Nb2 + I
                                End If
                                If I3 > 0 And ReadTextBuf(I) = (DirByte(0)) Then
                                    Exit For
                                End If
                            Next I
                            M = I
                        Else
                            Nb1 = M + 1
                            For I = Nb1 To 100000
                                If ReadTextBuf(I) = (Buff1(0)) Then
                                    I3 = Nb2 + I
                                End If
                                If ReadTextBuf(I) = (DirByte(0)) Then
                                    Exit For
                                End If
                            Next I
                            M = I
                        End If
                    Loop
                    '****************************************************
                    Nb2 = Nb2 + GNo
                Loop While Nb2 < L
            End If
            ' The writer must be closed before the temp file is measured and reopened below.
            sw.Close()
            words = Nothing
            ReadTextBuf = Nothing
            HideWaitCursor()
            ' J counts the lines written to the temp file; zero hits only shows a message and
            ' leaves the list panel as it was.
            If J = 0 Then
                Filler = Translate("Search text", LanguageMark)
                FillerNow = Translate("Not found", LanguageMark)
                MsgBox(Filler & DirS0 & " " & FillerNow, , MessageTitle)
            Else
                DirS0 = ""
                ' From here on OpenTextDir2 names the temp file, so scrolling and taps read hit
                ' lines, not the full product file.
                OpenTextDir2 = OpenDataDirData & "\DalderixProductDataTemp.txt"
                If File.Exists(OpenTextDir2) = True Then
                    ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                    L = ProductReader.BaseStream.Length
                    ProductReader.Close()
                    ALGrid1 = L
                    ADgId1 = 3 : AUpButtom = 0 : ACountd1 = 0 : DataSeqNo = 0
                    If L > 3 Then
                        ComputeLengthA() ' to create regulat filer pos data 
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Position = 3
                        ' As in the full listing, the reader stays open after the first line for
                        ' InitDraw31 to continue from.
                        RecordLine = Trim(ProductReader.ReadLine.ToString)
                    End If
                End If
                APoint1.X = 0
                APoint1.Y = 0
                Panel1.Visible = False
                Panel6.Visible = False 'smple0301   0301C
                PanelP3.Location = APoint1
                PanelP3.Visible = True
                APoint1.X = 0
                APoint1.Y = 0
                PictureBox1.Location = APoint1
                ProductListBitmap = Nothing
                ProductListBitmap = New Bitmap(480, 268)
                ' Clears the two display slots past the six rows InitDraw31 fills.
                DisplayText(6) = ""
                DisplayText(7) = ""
                Me.Menu = Me.MainMenu3 '255
                Me.MenuItem18.Text = Translate("Return", LanguageMark) '255
                Me.MenuItem17.Text = Translate("Done", LanguageMark) '255
                If AButtomRecord >= 0 Then
                    Call InitDraw31() 'this is where the data is drawn.
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The search button and the Return key both run the same listing or search.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call ReadProductItem()
    End Sub
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Return Then
            Call ReadProductItem()
        End If
    End Sub
    ''' <summary>
    ''' Closes the list without calling AReadData; Tab5 = 7 picks MainMenu7 and keeps the
    ''' FillerMeText title, any other value MainMenu6 and NewTitle.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        PanelP3.Visible = False
        Panel1.Visible = True : Panel6.Visible = True
        Me.Text = FillerMeText
        If Tab5 = 7 Then
            Me.Menu = MainMenu7
        Else
            Me.Text = NewTitle
            Me.Menu = MainMenu6
        End If
        TextBox1.Focus()
    End Sub
    Private Sub MenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem18.Click
        ' Passes the line of the highlighted row before the list is hidden and the main panels
        ' return at the origin.
        AReadData(AEditFillerText)
        HideWaitCursor()
        PanelP3.Visible = False
        Dim APoint1 As New Point
        APoint1.X = 0
        APoint1.Y = 0
        Panel1.Location = APoint1
        Panel1.Visible = True : Panel6.Visible = True
        Me.Text = FillerMeText
        If Tab5 = 7 Then
            Me.Menu = MainMenu7
        Else
            Me.Menu = MainMenu6
            Me.Text = NewTitle
        End If
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Draws 5 rows: row 0 is RecordLine, rows 1 to 4 are the next lines of ProductReader, which must be open
    ''' just after RecordLine and is closed here. Row AUpButtom gets the "B~" prefix, the others
    ''' "W~".
    ''' </summary>
    Private Sub InitDraw31()
        Dim R1 As Integer
        Dim G As Graphics
        Dim rnd5 As New Random
        Dim IpAuto As Integer
        Dim J As Integer
        R1 = 0
        R1 = 0
        ' Clears display slots 0 to 5, so rows not filled below stay blank.
        Do While R1 <= 5
            DisplayText(R1) = ""
            R1 = R1 + 1
        Loop
        DrawMode = 11
        R1 = 0
        '''''''''''
        OverSeqGameNo = 1
        QuantityNO = 1
        TileWidth = 480 : TileHeight = 268
        ' Called in when a row is selected. 
        '*****************
        IgnoreScroll = 1
        ' IgnoreScroll stays 1 while the scroll bar is set, so VScrollBar2_ValueChanged ignores this
        ' change instead of reloading. Maximum is AButtomRecord minus 1, 39 for 40.
        VScrollBar2.Maximum = AButtomRecord - 5 + 4
        ' Puts the scroll thumb on the top record while IgnoreScroll still blocks the reload.
        VScrollBar2.Value = ACountd1
        VScrollBar2.BringToFront()
        IgnoreScroll = 0
        '*****************
        Dim TextData1 As String
        Dim TextData2, TextData3, TextData4 As String
        TextData1 = RecordLine
        TextData2 = TextData1
        ' Row 0 is the selected row when AUpButtom is 0. Its line becomes AEditFillerText and the
        ' title shows ACountd1 + 1, for example "Product 11/40" when ACountd1 is 10.
        If AUpButtom = 0 Then
            DisplayText(R1) = "B~" & TextData2 & "~"
            AFillerSeqNoText = Trim(TextData1.Substring(0, TextData1.IndexOf("~") + 1))
            AEditFillerText = TextData1
            Me.Text = FillerS4 & CStr(ACountd1 + 1) & "/" & CStr(ADataLong)
            FillerMeText1 = Me.Text
            TextData3 = Trim(TextData1.Substring(0, TextData1.IndexOf("~")))
            If Tab2 = 1 Then Label16.Text = AReadDataA1(AEditFillerText)
        Else
            DisplayText(R1) = "W~" & TextData2 & "~"
        End If
        ' Rows 1 to 4 are read only while ACountd1 + R1 is below ADataLong. With ADataLong 12 and
        ' ACountd1 10, only row 1 is read, so the last page can show fewer than five rows.
        For R1 = 1 To 4
            If (ACountd1 + R1) < ADataLong Then
                TextData2 = ""
                TextData3 = ""
                TextData4 = ""
                DisplayText(R1) = ""
                TextData1 = ProductReader.ReadLine.ToString()
                J = TextData1.IndexOf("~")
                ' Each row needs a "~", or Substring gets a length of -1 and throws.
                TextData3 = Trim(TextData1.Substring(0, TextData1.IndexOf("~")))
                TextData4 = Trim(TextData1.Substring(0, TextData1.IndexOf("~")))
                TextData2 = TextData1
                If R1 = AUpButtom Then
                    DisplayText(R1) = "B~" & TextData2 & "~"
                    AFillerSeqNoText = Trim(TextData1.Substring(0, TextData1.IndexOf("~") + 1))
                    AEditFillerText = TextData1
                    ' The title counts the selected row from the top record, for example ACountd1
                    ' 10 and AUpButtom 2 show 13.
                    Me.Text = FillerS4 & CStr(ACountd1 + 1 + AUpButtom) & "/" & CStr(ADataLong)
                    FillerMeText1 = Me.Text
                    TextData3 = Trim(TextData1.Substring(0, TextData1.IndexOf("~")))
                    If Tab2 = 1 Then Label16.Text = AReadDataA1(AEditFillerText)
                Else
                    DisplayText(R1) = "W~" & TextData2 & "~"
                End If
            End If
        Next R1
        ' The reader is always closed here, so each caller must open a new one before the next
        ' call.
        ProductReader.Close()
        IpAuto = 0
        R1 = 0
        DataDrawNo1(R1) = New DataDraw1(R1)
        DataDrawNo1(R1).setLocation(0)
        ' The drawing object gets a Graphics over ProductListBitmap, and the finished bitmap is
        ' then shown in PictureBox1.
        G = Graphics.FromImage(ProductListBitmap)
        DataDrawNo1(R1).draw(G)
        PictureBox1.Image = ProductListBitmap
        G.Dispose()
    End Sub
    ''' <summary>
    ''' Splits a record on "~" into up to nine fields and returns field 5 when MenuItem21 is
    ''' checked, otherwise field 4, with "0.00" for an empty field. For example, "a~b~c~d~3.50~~"
    ''' gives "3.50" unchecked and "0.00" checked.
    ''' </summary>
    Public Function AReadDataA1(ByVal Fs1 As String) As String
        Dim I As Integer
        Dim S1 As Integer
        Dim P1 As Integer
        Dim SubInv As String = ""
        Dim CashCode As String = ""
        Dim Category As String
        Dim Category1 As String = ""
        Dim ProductText As String = ""
        Dim SubInv1 As String = ""
        Dim SubInv2 As String = ""
        Dim SubInv3 As String = ""
        Dim SubInv4 As String = ""
        Dim SubInv5 As String = ""
        Category = ""
        P1 = 0
        I = 0
        Do
            ' Text after the last "~" is never taken as a field, because only text ending at a "~"
            ' is stored.
            S1 = Fs1.IndexOf("~", P1)
            If S1 >= 0 Then
                ' A "~" as the first character still counts a field, which stays empty, so later
                ' field numbers do not shift.
                If S1 = 0 Then
                Else
                    Select Case I
                        Case 0
                            SubInv = Fs1.Substring(P1, S1 - P1)
                        Case 1
                            CashCode = Fs1.Substring(P1, S1 - P1)
                        Case 2
                            Category1 = Fs1.Substring(P1, S1 - P1)
                        Case 3
                            ProductText = Fs1.Substring(P1, S1 - P1)
                        Case 4
                            SubInv1 = Fs1.Substring(P1, S1 - P1)
                        Case 5
                            SubInv2 = Fs1.Substring(P1, S1 - P1)
                        Case 6
                            SubInv3 = Fs1.Substring(P1, S1 - P1)
                        Case 7
                            SubInv4 = Fs1.Substring(P1, S1 - P1)
                        Case 8
                            SubInv5 = Fs1.Substring(P1, S1 - P1)
                    End Select
                End If
                I = I + 1
                P1 = S1 + 1
            End If
        Loop Until S1 < 0
        If MenuItem21.Checked = True Then
            If SubInv2 = "" Then SubInv2 = "0.00"
            AReadDataA1 = SubInv2
        Else
            If SubInv1 = "" Then SubInv1 = "0.00"
            AReadDataA1 = SubInv1
        End If
    End Function
    Private Sub VScrollBar2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar2.ValueChanged
        ' IgnoreScroll is 1 only while InitDraw31 sets the scroll bar, so only user scrolling
        ' reloads the rows.
        If IgnoreScroll = 0 Then
            If FillerPos1 = "" Then
                ACountd1 = VScrollBar2.Value
                ADgId1 = RecordOffset(OpenTextDir2, ACountd1, "^")
            Else
                ACountd1 = VScrollBar2.Value
                Dim I1 As Integer
                Dim Data2 As Integer = 0
                Dim Data3, Data4, Data5 As Integer
                Data5 = 0
                Data3 = 0
                ' Finds the first 7-character number greater than ACountd1. Data3 becomes its
                ' index, Data2 becomes Data3 × 100000 + 3, and Data5 becomes the number before it,
                ' or 0. For example, "0000040" then "0000085" with ACountd1 50 give Data3 1, Data2
                ' 100003 and Data5 40.
                For I1 = 0 To FillerPos1.Length - 1 Step 7
                    Data4 = FillerPos1.Substring(I1, 7)
                    If Data4 > ACountd1 Then
                        Data2 = Data3 * 100000 + 3
                        Exit For
                    End If
                    Data5 = Data4
                    Data3 = Data3 + 1
                Next
                ' When the first number already exceeds ACountd1, such as 40 with ACountd1 10, the
                ' call gets ACountd1 + 1 and offset 3 instead.
                If Data3 = 0 Then
                    ADgId1 = RecordOffsetFrom(OpenTextDir2, ACountd1 + 1, Data2, Data5)
                Else
                    ADgId1 = RecordOffsetFrom(OpenTextDir2, ACountd1, Data2, Data5)
                End If
            End If
            ' No offset before byte 3 is used, since that is where the records begin.
            If ADgId1 < 3 Then ADgId1 = 3
            DisplayText(6) = "" : DisplayText(7) = ""
            ' ProductReader stays open after this line; InitDraw31 reads the next rows from it and closes
            ' it.
            ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            ProductReader.BaseStream.Position = ADgId1
            ' AUpButtom is not changed, so the highlight stays on the same screen row while the
            ' records move under it.
            RecordLine = ProductReader.ReadLine.ToString()
            InitDraw31()
        End If
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim XX1, YY1 As Integer
        ' Rows are 51 pixels and columns 224 after scaling by 1.06: a tap at Y 100 gives 100 ×
        ' 1.06 / 51 = 2.08, row 2. Rows past the fifth drawn row are held at it (row 4), and rows at
        ' or above AButtomRecord are ignored.
        XX1 = Int((e.X * 1.06) / 224)
        YY1 = Int((e.Y * 1.06) / 51)
        If XX1 >= 0 Then
            If YY1 >= 5 Then YY1 = 4
            If YY1 < AButtomRecord Then
                DisplayText(6) = ""
                DisplayText(7) = ""
                AUpButtom = YY1
                ' The reader reopens at the top row's offset, so the same five records are redrawn
                ' with only the highlight moved.
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Position = ADgId1
                RecordLine = ProductReader.ReadLine.ToString()
                Call InitDraw31()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws a 3-column by 4-row keypad sized from PictureBox4. Keys are numbered 1 to 12 left to
    ''' right and top to bottom: 10 is a red arrow with no text, 11 is "0" and 12 is ".". For
    ''' example, key 8 gives column 2 and row 2, the middle cell of the third row.
    ''' </summary>
    Public Function MakeBitmap(ByVal color As Color, ByVal width As Integer, ByVal height As Integer) As Bitmap


        Dim num As Short
        Dim num7 As Integer
        Dim num8 As Integer
        Dim text1 As String
        Dim bitmap1 As Bitmap = New Bitmap(PictureBox4.Width, PictureBox4.Height)
        Dim g As Graphics = Graphics.FromImage(bitmap1)
        Dim font1 As New Font("Arial", 12.0!, FontStyle.Regular)
        Dim brush1 As New SolidBrush(Color.Black)
        Dim pen1 As New Pen(Color.Black)
        g.FillRectangle(Brushes.White, 0, 0, PictureBox4.Width, PictureBox4.Height)
        g.FillRectangle(Brushes.LawnGreen, 0, 0, PictureBox4.Width, PictureBox4.Height)
        g.DrawLine(pen1, 0, 18, 100, 18)
        g.DrawLine(pen1, 0, 36, 100, 36)
        g.DrawLine(pen1, 0, 54, 100, 54)
        g.DrawLine(pen1, 33, 0, 33, 72)
        g.DrawLine(pen1, 66, 0, 66, 72)
        g.DrawRectangle(pen1, 0, 0, (PictureBox4.Width - 1), (PictureBox4.Height - 1))
        For num = 1 To 12
            num7 = (num Mod 3)
            If (num7 = 0) Then
                num7 = 3
            End If
            If (num < 4) Then
                num8 = 0
            ElseIf (num < 7) Then
                num8 = 1
            ElseIf (num < 10) Then
                num8 = 2
            Else
                num8 = 3
            End If
            text1 = CStr(num)
            If (num = 10) Then
                text1 = ""
            End If
            If (num = 11) Then
                text1 = "0"
            End If
            If (num = 12) Then
                text1 = "."
            End If
            ' Each label is centred in its cell: x = (cell width - text width) / 2 + (column - 1)
            ' × cell width, and y is worked out the same way from the row.
            Dim singlef2 As SizeF = g.MeasureString(text1, font1)
            If text1 <> "" Then
                g.DrawString(text1, font1, brush1, CSng((((PictureBox4.Width / 3.0) - singlef2.Width) / 2.0) + ((-1 + num7) * (PictureBox4.Width / 3.0))), CSng((((PictureBox4.Height / 4.0) - singlef2.Height) / 2.0) + (num8 * (PictureBox4.Height / 4.0))))
            Else
                g.FillRectangle(Brushes.Red, 5, 60, 25, 5)
                Dim pen2 As New Pen(Color.Red)
                g.DrawLine(pen2, 5, 62, 15, 55)
                g.DrawLine(pen2, 5, 62, 15, 56)
                g.DrawLine(pen2, 5, 62, 15, 57)
                g.DrawLine(pen2, 5, 62, 15, 58)
                g.DrawLine(pen2, 5, 62, 15, 59)
                g.DrawLine(pen2, 5, 62, 15, 65)
                g.DrawLine(pen2, 5, 62, 15, 66)
                g.DrawLine(pen2, 5, 62, 15, 67)
                g.DrawLine(pen2, 5, 62, 15, 68)
                g.DrawLine(pen2, 5, 62, 15, 69)
                pen2.Dispose()
            End If
        Next
        font1.Dispose() : brush1.Dispose() : pen1.Dispose()
        g.Dispose()
        Return bitmap1
    End Function
    Private Sub PictureBox4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseUp
        Dim XX1, YY1 As Integer
        Dim TXT0 As String
        Dim L1, L2 As String
        ' Uses the same 1.06 scaling as the list taps, with cell sizes from the box size. Taps
        ' past the last column or row are held at it.
        XX1 = Int((e.X * 1.06) / (PictureBox4.Width / 3))
        YY1 = Int((e.Y * 1.06) / (PictureBox4.Height / 4))
        If XX1 >= 3 Then XX1 = 2
        If YY1 >= 4 Then YY1 = 3
        ' Converts the cell to the key number MakeBitmap drew. For example, column 1 and row 3
        ' give 3 × 3 + 1 + 1 = 11, the "0" key.
        XX1 = YY1 * 3 + XX1 + 1
        TXT0 = CStr(XX1)
        ' Key 10, the arrow, resets the number to "0" instead of adding a character.
        If XX1 = 10 Then TXT0 = ""
        If XX1 = 11 Then TXT0 = "0"
        If XX1 = 12 Then TXT0 = "."
        If TXT0 <> "" Then
            Label15.Text = Label15.Text & TXT0
        Else
            Label15.Text = "0"
        End If
        ' CInt drops leading zeros from the whole part: "0" then "7" gives "7", "0" then "." gives
        ' "0.". A second "." is dropped: "1." then "." stays "1.". A whole part beyond the Integer
        ' range makes CInt throw an OverflowException.
        L1 = "" : L2 = ""
        If Label15.Text = "" Then Label15.Text = "0"
        If Label15.Text.IndexOf(".") >= 0 Then
            L1 = Label15.Text.Substring(0, Label15.Text.IndexOf("."))  '29681
            L2 = Label15.Text.Substring(Label15.Text.IndexOf(".") + 1).Replace(".", "")  '29681
            L1 = CStr(CInt(L1))
            Label15.Text = L1 & "." & L2
        Else
            Label15.Text = CStr(CInt(Label15.Text))
        End If
    End Sub
    Private Sub PictureBox5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox5.MouseUp
        Dim XX1, YY1 As Integer
        Dim TXT0 As String
        Dim L1, L2 As String
        ' Same key mapping and number rules as PictureBox4_MouseUp, applied to Label16, which
        ' InitDraw31 fills from AReadDataA1 for the selected row.
        XX1 = Int((e.X * 1.06) / (PictureBox5.Width / 3))
        YY1 = Int((e.Y * 1.06) / (PictureBox5.Height / 4))
        If XX1 >= 3 Then XX1 = 2
        If YY1 >= 4 Then YY1 = 3
        XX1 = YY1 * 3 + XX1 + 1
        TXT0 = CStr(XX1)
        If XX1 = 10 Then TXT0 = ""
        If XX1 = 11 Then TXT0 = "0"
        If XX1 = 12 Then TXT0 = "."
        If TXT0 <> "" Then
            Label16.Text = Label16.Text & TXT0
        Else
            Label16.Text = "0"
        End If
        L1 = "" : L2 = ""
        If Label16.Text = "" Then Label16.Text = "0"
        If Label16.Text.IndexOf(".") >= 0 Then
            L1 = Label16.Text.Substring(0, Label16.Text.IndexOf("."))  '29681
            L2 = Label16.Text.Substring(Label16.Text.IndexOf(".") + 1).Replace(".", "")  '29681
            L1 = CStr(CInt(L1))
            Label16.Text = L1 & "." & L2
        Else
            Label16.Text = CStr(CInt(Label16.Text))
        End If
    End Sub
End Class
