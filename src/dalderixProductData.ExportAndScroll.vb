' Runs the product-data form's export screen and its record scrolling. Printscreen opens the
' export panel with the choices MenuItem108 last saved in SettingsFile. MenuItem108 saves those
' choices, reads DataLong '~'-separated lines from RecordFile and writes them under FillerDir as
' tab-separated text, quoted CSV or XML, then stores the written path in TimeOutFile for
' MenuItem53 to mail through MailOutfile. The CheckBox handlers keep the format boxes 6 to 8 and
' the column boxes 1 to 3 to at most one checked each. VScrollBar1_ValueChanged turns the scroll
' value into a byte offset by counting '^' bytes in 100000-byte chunks through RecordOffset or
' RecordOffsetFrom, which lend the form's DataLong to FindRecordMark as a running counter and
' restore it, then loads that line into RecordLine.
Imports OpenNETCF.WindowsCE
Imports System.Drawing.Drawing2D

Imports OpenNETCF.Win32
Imports OpenNETCF.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.text
Imports System.IO
Imports System.threading
Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a new bitmap that takes its size from PictureBox3 and is filled white. The brush and
    ''' Graphics are released here, while the caller owns the returned bitmap and must dispose it.
    ''' </summary>
    Public Function MakeWhiteBitmap(ByVal color As Color, ByVal width As Integer, ByVal height As Integer) As Bitmap

        Dim pixels As Bitmap
        Dim g As Graphics


        pixels = New Bitmap(PictureBox3.Width, PictureBox3.Height)
        g = Graphics.FromImage(pixels)

        Dim br As New SolidBrush(Color.White)
        g.FillRectangle( _
            br, 0, 0, _
            PictureBox3.Width, PictureBox3.Height)

        br.Dispose()
        g.Dispose()

        Return pixels

    End Function
#Region "ReadData"
    ''' <summary>
    ''' Splits one record on '~' and fills TextBox1 to TextBox9. Each field is the text before its
    ''' '~', so text after the last '~' is dropped, and fields beyond the ninth are counted but
    ''' ignored. Example: 'xA12~xB34~5~6~250~9~2~1~a!!b~' gives TextBox1 'A12', TextBox4 'B34',
    ''' TextBox2 '5', TextBox3 '6', and TextBox9 'a' and 'b' on two lines.
    ''' </summary>
    Public Function ReadData(ByVal Fs1 As String)
        Dim Find1 As Integer
        Dim ReadLine As String = ""
        Dim Calculate1, Calculate2, Calculate3, Millilitre, UpperLim, LinePrinter, VStype, ProductRemark As String
        Dim WorkNo As String
        WorkNo = ""
        Calculate1 = "" : Calculate2 = "" : Calculate3 = "" : Millilitre = "" : UpperLim = "" : LinePrinter = "" : VStype = "" : ProductRemark = ""
        Dim NameCount As Integer = 0
        Dim StartPos As Integer = 0
        ' Find1 starts at 0, so the loop runs at least once, and it ends after the IndexOf that
        ' finds no further '~'. NameCount advances for every '~', so an empty field still keeps
        ' the later fields in place.
        Do Until Find1 < 0
            Find1 = Fs1.IndexOf("~", StartPos)
            If Find1 >= 0 Then

                ' Find1 is 0 only for a '~' at the very start, which leaves field 0 empty. Every
                ' later '~' has Find1 > 0, and an empty field between two tildes still yields ''
                ' from Substring.
                If Find1 > 0 Then
                    Select Case NameCount
                        Case 0
                            ReadLine = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 1
                            Calculate1 = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 2
                            Calculate2 = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 3
                            Calculate3 = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 4
                            Millilitre = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 5
                            UpperLim = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 6
                            LinePrinter = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 7
                            VStype = Fs1.Substring(StartPos, Find1 - StartPos)
                        Case 8
                            ProductRemark = Fs1.Substring(StartPos, Find1 - StartPos)
                    End Select
                End If
                NameCount = NameCount + 1
                StartPos = Find1 + 1
            End If
        Loop
        ' Fields 0 and 1 lose their first character, so each must hold at least one character,
        ' because Substring(1) on an empty string throws. Field 0 is also trimmed; field 1 is not.
        TextBox1.Text = Trim(ReadLine.Substring(1))
        TextBox2.Text = Calculate2
        TextBox3.Text = Calculate3
        TextBox4.Text = Calculate1.Substring(1)
        TextBox5.Text = Millilitre
        TextBox6.Text = UpperLim
        TextBox7.Text = LinePrinter
        TextBox8.Text = VStype
        ' Each '!!' pair in the remark becomes a CR LF pair, so the remark shows on separate lines
        ' in TextBox9.
        ProductRemark = ProductRemark.Replace(Chr(33) & Chr(33), Chr(13) & Chr(10))
        TextBox9.Text = ProductRemark

    End Function
#End Region

    ''' <summary>
    ''' Sets FillerDir, the folder MenuItem108 writes to, from the full path of the chosen node.
    ''' Paths that contain 'My Documents' are rooted at FillerDir2 and all others at FillerDir0, the
    ''' root that FolderTree returned in Printscreen. Until a node is chosen, FillerDir keeps the
    ''' value Printscreen gave it.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        FullDir = e.Node.FullPath
        If FullDir.IndexOf("My Documents") >= 0 Then
            FillerDir = FillerDir2 & "\" & FullDir
        Else
            FillerDir = FillerDir0 & "\" & FullDir
        End If

    End Sub
    Private Sub MenuItem107_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem107.Click
        ' Tab3 = 8 returns to MainMenu1. Any other value clears IgnoreScroll, so scrolling reloads
        ' records again, and switches to MainMenu314.
        If Tab3 = 8 Then
            ' Both branches hide the export panel and show Panelp2 again, which undoes what
            ' Printscreen set up. They differ only in the menu they restore.
            Panel5.Visible = False
            Panelp2.Visible = True
            Me.Menu = MainMenu1
            Label22.Focus()
        Else
            Panel5.Visible = False
            Panelp2.Visible = True

            IgnoreScroll = 0

            Me.MenuItem316.Text = Translate("Done", LanguageMark)
            Me.MenuItem326.Text = Translate("Export", LanguageMark)
            Me.Menu = MainMenu314

            Label22.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Shows the export panel with MnuBar8: the folder tree (the program folder and \My Documents,
    ''' as the import screen builds it) and the file name, format and columns that MenuItem108 last
    ''' saved in SettingsFile. A saved column digit 0 checks All fields.
    ''' </summary>
    Public Sub Printscreen()
        ' This default applies when no settings file exists: format digit 0 for text and column
        ' digit 0 for all fields.
        Dim Setting As String = "00"
        ' The export folder starts as OpenDataDir without its last character and changes only when
        ' a tree node is chosen.
        FillerDir = OpenDataDir.Substring(0, OpenDataDir.Length - 1)
        FillerDir0 = FolderTree(TreeView1)

        ' MenuItem108 rewrites this same file, so the next visit shows the name and options saved
        ' last.
        SettingsFile = OpenDataDirTemp & "\ProductDataExport.txt"
        TextBox18.Text = "ProductData"
        If File.Exists(SettingsFile) Then
            Dim Sr95 As StreamReader = New StreamReader(SettingsFile, System.Text.Encoding.Default)
            TextBox18.Text = Sr95.ReadLine()
            ' Appending '00' keeps at least two characters for the Substring calls below, even
            ' when the second line is missing, because ReadLine then returns Nothing, which
            ' concatenates as empty. Example: a saved line '1' becomes '100', which checks
            ' CheckBox7 (CSV) and CheckBox1.
            Setting = Sr95.ReadLine() & "00"
            Sr95.Close()
        End If
        ' The first digit picks the format box and the second digit picks the column box. A digit
        ' other than 0, 1 or 2 leaves that group unchecked. Setting Checked fires the
        ' CheckStateChanged handlers, which only clear the other boxes of the same group.
        CheckBox6.Checked = Setting.Substring(0, 1) = "0"
        CheckBox7.Checked = Setting.Substring(0, 1) = "1"
        CheckBox8.Checked = Setting.Substring(0, 1) = "2"
        CheckBox1.Checked = Setting.Substring(1, 1) = "0"
        CheckBox2.Checked = Setting.Substring(1, 1) = "1"
        CheckBox3.Checked = Setting.Substring(1, 1) = "2"

        MenuItem107.Text = Translate("Done", LanguageMark)
        MenuItem52.Text = Translate("Menu", LanguageMark)
        MenuItem108.Text = Translate("Save", LanguageMark)
        MenuItem53.Text = Translate("Email writing file", LanguageMark)
        Panel5.Location = New Point(0, 0)
        Panelp2.Visible = False
        Panel5.Visible = True
        Me.Menu = MnuBar8
        TreeView1.Focus()
    End Sub
#Region "MenuItem108_Click"
    ''' <summary>
    ''' Exports all DataLong records of RecordFile to FillerDir\&lt;TextBox18&gt;.txt, .csv or
    ''' .xml. CheckBox8 picks XML and CheckBox7 picks CSV; otherwise the export is text. CheckBox1
    ''' exports fields 1 to 9, CheckBox2 fields 1, 3 and 5, CheckBox3 fields 1, 2, 3 and 5, and none
    ''' only field 1.
    ''' </summary>
    Private Sub MenuItem108_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem108.Click
        Dim Find1, StartPos, EndPos, TabsPos, Nc1, CountVal, Ans2 As Integer
        Dim Datef, ReadLine, TempData, FieldText, FieldValue As String
        Dim StockTakingInfo(10) As String
        ' The export writer and the data reader, closed on the error path too.
        Dim sw96, sw97 As StreamWriter, RecordReader As StreamReader

        ' The question names FillerDir, the folder the file goes to. Answering No returns before
        ' anything is written, including the settings file.
        Filler = Translate("Do you want to save file?", LanguageMark)
        Filler = Filler & "(" & Translate("Folder", LanguageMark)
        Filler = Filler & ":" & FillerDir & ")"
        Ans2 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
        If Ans2 = vbNo Then
            Exit Sub
        End If
        Try
            ' Inside the Try block this local Filler holds the messages. It is a different
            ' variable from the form's Filler used for the question above.
            Dim Filler As String
            ' The settings file is rewritten before the export starts, so the chosen name and
            ' options are kept even if the user then declines to overwrite or the export fails.
            If File.Exists(SettingsFile) = True Then File.Delete(SettingsFile)
            If (File.Exists(SettingsFile) = False) Then
                Dim sw95 As StreamWriter = New StreamWriter(SettingsFile, False, System.Text.Encoding.Default)
                sw95.WriteLine(TextBox18.Text)

                ReadLine = ""
                ' Format digit and CountVal: CheckBox8 (XML) takes precedence over CheckBox7
                ' (CSV), and with neither checked the export is text.
                If CheckBox8.Checked Then
                    ReadLine = "2"
                    CountVal = 2
                ElseIf CheckBox7.Checked Then
                    ReadLine = "1"
                    CountVal = 1
                Else
                    ReadLine = "0"
                    CountVal = 0
                End If
                ' Column digit: CheckBox3 gives 2, CheckBox2 gives 1, and anything else gives 0.
                If CheckBox3.Checked Then
                    ReadLine = ReadLine & "2"
                ElseIf CheckBox2.Checked Then
                    ReadLine = ReadLine & "1"
                Else
                    ' This branch also covers the case where no column box is checked. The text
                    ' and CSV exports then write field 1 only, yet the saved 0 checks CheckBox1
                    ' (all fields) when Printscreen opens the panel again.
                    ReadLine = ReadLine & "0"
                End If
                ' The settings file gets two lines: the file name, then the format digit followed
                ' by the column digit. For example, XML with CheckBox2 saves '21'.
                sw95.WriteLine(ReadLine)
                sw95.WriteLine(1)
                sw95.Close()
            End If
            ' The three branches share the same overwrite question and record parsing and differ
            ' only in how each parsed record is written.
            Select Case CountVal

                Case 0

                    ' Declining to overwrite keeps the existing file and returns without changing
                    ' TimeOutFile.
                    Datef = FillerDir & "\" & TextBox18.Text & ".txt"
                    If File.Exists(Datef) Then
                        Filler = Translate("Do you want to overwrite existing file?", LanguageMark)
                        Find1 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
                        If Find1 = vbNo Then
                            Exit Sub
                        Else
                            File.Delete(Datef)
                        End If
                    End If

                    ShowWaitCursor()

                    ' The writer is created before RecordFile is checked, so a missing or
                    ' near-empty RecordFile still leaves an empty export file.
                    sw96 = New StreamWriter(Datef, False, System.Text.Encoding.UTF8)
                    Filler = ""
                    ShowWaitCursor()
                    If File.Exists(RecordFile) = True Then
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        Find1 = RecordReader.BaseStream.Length
                        ' RecordFile is taken to start with a 3-byte UTF-8 byte order mark. Only a
                        ' file longer than that is read, and reading starts right after the mark.
                        If Find1 > 3 Then

                            RecordReader.BaseStream.Position = 3
                            ' Exactly DataLong lines are read. If the file has fewer lines,
                            ' ReadLine returns Nothing, the ToString call on it throws, and the
                            ' Catch block reports Save Error.
                            For i As Integer = 0 To DataLong - 1
                                ReadLine = Trim(RecordReader.ReadLine().ToString())
                                TempData = ReadLine
                                Nc1 = 0
                                TabsPos = 0
                                ' Cleared for each record, so a record with fewer fields leaves
                                ' no values of the one before it.
                                ReDim StockTakingInfo(10)
                                ' Fields are stored from index 1, and index 0 stays unused. Each
                                ' field ends at a '~', so text after the last '~' is not stored,
                                ' and an eleventh '~' would index past 10 and throw into the Catch
                                ' block.
                                Dim STemp31 As Integer = 1
                                Do
                                    Find1 = TempData.IndexOf("~", Nc1)
                                    If Find1 >= 0 Then

                                        ' Two adjacent tildes give an empty field, which keeps the
                                        ' later fields at their positions.
                                        If Find1 = Nc1 Then
                                            StockTakingInfo(STemp31) = ""
                                        Else
                                            StockTakingInfo(STemp31) = TempData.Substring(Nc1, Find1 - Nc1)
                                        End If

                                        STemp31 = STemp31 + 1
                                        Nc1 = Find1 + 1

                                    End If
                                Loop Until Find1 < 0

                                ' Field 1 loses its first character and is trimmed. A line with no
                                ' '~' leaves index 1 as Nothing, which makes this line throw.
                                FieldText = StockTakingInfo(1)
                                FieldValue = Trim(FieldText.Substring(1))
                                ' Every exported value is followed by a tab, so each row ends with
                                ' a tab. Example: the record 'xA12~xB34~Apple~pcs~2.50~1.80~~~~'
                                ' with CheckBox3 gives 'A12', 'B34', 'Apple' and '2.50', each
                                ' followed by a tab.
                                ReadLine = FieldValue & Chr(9) 'CHR(9)=TAB
                                ' Column choice: CheckBox1 writes fields 2 to 9, CheckBox3 fields
                                ' 2, 3 and 5, CheckBox2 fields 3 and 5, and no box checked writes
                                ' no further fields. Field 10 is never exported.
                                For j As Integer = 2 To 9
                                    ' Field 2 loses its first character like field 1 but is not
                                    ' trimmed. Whenever it is exported it must hold at least one
                                    ' character, or Substring(1) throws.
                                    If j = 2 Then
                                        FieldValue = StockTakingInfo(j)
                                        If CheckBox1.Checked = True Then
                                            ReadLine = ReadLine & FieldValue.Substring(1) & Chr(9)
                                        ElseIf CheckBox3.Checked = True Then
                                            ReadLine = ReadLine & FieldValue.Substring(1) & Chr(9)
                                        End If

                                    Else
                                        If CheckBox1.Checked = True Then
                                            ReadLine = ReadLine & StockTakingInfo(j) & Chr(9)
                                        ElseIf CheckBox2.Checked = True And (j = 3 Or j = 5) Then
                                            ReadLine = ReadLine & StockTakingInfo(j) & Chr(9)
                                        ElseIf CheckBox3.Checked = True And (j = 3 Or j = 5) Then
                                            ReadLine = ReadLine & StockTakingInfo(j) & Chr(9)
                                        End If

                                    End If
                                Next j

                                sw96.WriteLine(ReadLine)
                            Next i

                            RecordReader.Close()
                        End If
                    End If
                    ' The reader is closed inside the branch. The writer is closed here, so the
                    ' file is complete before the success message appears.
                    sw96.Close()
                    HideWaitCursor()
                    Filler = Translate("Save successful", LanguageMark)
                    Dim Ans1 = MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)


                Case 1

                    Datef = FillerDir & "\" & TextBox18.Text & ".csv"
                    If File.Exists(Datef) Then
                        Filler = Translate("Do you want to overwrite existing file?", LanguageMark)
                        Find1 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
                        If Find1 = vbNo Then
                            Exit Sub
                        Else
                            File.Delete(Datef)
                        End If
                    End If

                    sw97 = New StreamWriter(Datef, False, System.Text.Encoding.UTF8)
                    Filler = ""

                    ShowWaitCursor()
                    If File.Exists(RecordFile) = True Then
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        Find1 = RecordReader.BaseStream.Length
                        If Find1 > 3 Then
                            RecordReader.BaseStream.Position = 3
                            For i As Integer = 0 To DataLong - 1
                                ReadLine = Trim(RecordReader.ReadLine().ToString())
                                TempData = ReadLine
                                Nc1 = 0
                                TabsPos = 0
                                ' Cleared for each record, so a record with fewer fields leaves
                                ' no values of the one before it.
                                ReDim StockTakingInfo(10)
                                Dim STemp32 As Integer = 1
                                Do
                                    Find1 = TempData.IndexOf("~", Nc1)
                                    If Find1 >= 0 Then

                                        If Find1 = Nc1 Then
                                            StockTakingInfo(STemp32) = ""
                                        Else
                                            StockTakingInfo(STemp32) = TempData.Substring(Nc1, Find1 - Nc1)
                                        End If

                                        STemp32 = STemp32 + 1
                                        Nc1 = Find1 + 1

                                    End If
                                Loop Until Find1 < 0

                                FieldText = StockTakingInfo(1)
                                FieldValue = Trim(FieldText.Substring(1))
                                ' CSV row: every value is wrapped in double quotes and the values
                                ' are separated by commas, with no trailing comma. The same record
                                ' with CheckBox3 gives "A12","B34","Apple","2.50".
                                ReadLine = Chr(34) & FieldValue & Chr(34)
                                For j As Integer = 2 To 9
                                    If j = 2 Then
                                        FieldValue = StockTakingInfo(j)
                                        If CheckBox1.Checked = True Then
                                            ReadLine = ReadLine & ("," & Chr(34) & FieldValue.Substring(1) & Chr(34))
                                        ElseIf CheckBox3.Checked = True Then
                                            ReadLine = ReadLine & ("," & Chr(34) & FieldValue.Substring(1) & Chr(34))
                                        End If

                                    Else
                                        If CheckBox1.Checked = True Then
                                            ReadLine = ReadLine & ("," & Chr(34) & StockTakingInfo(j) & Chr(34))
                                        ElseIf CheckBox2.Checked = True And (j = 3 Or j = 5) Then
                                            ReadLine = ReadLine & ("," & Chr(34) & StockTakingInfo(j) & Chr(34))
                                        ElseIf CheckBox3.Checked = True And (j = 3 Or j = 5) Then
                                            ReadLine = ReadLine & ("," & Chr(34) & StockTakingInfo(j) & Chr(34))
                                        End If
                                    End If
                                Next j
                                sw97.WriteLine(ReadLine)
                            Next i
                            RecordReader.Close()
                        End If
                    End If
                    sw97.Close()
                    HideWaitCursor()
                    Filler = Translate("Save successful", LanguageMark)
                    Dim Ans1 = MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)


                Case 2 'Xml
                    ' The whole XML document is built in memory and is written only by Xdoc.Save,
                    ' after all records have been added.
                    Dim Xdoc As New Xml.XmlDocument

                    Dim Xdec As Xml.XmlDeclaration
                    ' The declaration has version 1.0 and no encoding or standalone value.
                    Xdec = Xdoc.CreateXmlDeclaration("1.0", Nothing, Nothing)
                    Xdoc.AppendChild(Xdec)

                    Dim XProductData As Xml.XmlElement
                    ' This is the root element. Each record becomes a child element, also named
                    ' ProductData, with one attribute per exported field.
                    XProductData = Xdoc.CreateElement("ProductData")
                    Xdoc.AppendChild(XProductData)

                    Datef = FillerDir & "\" & TextBox18.Text & ".xml"
                    If File.Exists(Datef) Then
                        Filler = Translate("Do you want to overwrite existing file?", LanguageMark)
                        Find1 = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
                        If Find1 = vbNo Then
                            Exit Sub
                        Else
                            File.Delete(Datef)
                        End If
                    End If

                    ShowWaitCursor()
                    If File.Exists(RecordFile) = True Then
                        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        Find1 = RecordReader.BaseStream.Length
                        If Find1 > 3 Then
                            RecordReader.BaseStream.Position = 3
                            For i As Integer = 0 To DataLong - 1
                                ReadLine = Trim(RecordReader.ReadLine().ToString())
                                TempData = ReadLine
                                Nc1 = 0
                                TabsPos = 0
                                ' Cleared for each record, so a record with fewer fields leaves
                                ' no values of the one before it.
                                ReDim StockTakingInfo(10)
                                Dim STemp33 As Integer = 1
                                Do
                                    Find1 = TempData.IndexOf("~", Nc1)
                                    If Find1 >= 0 Then

                                        If Find1 = Nc1 Then
                                            StockTakingInfo(STemp33) = ""
                                        Else
                                            StockTakingInfo(STemp33) = TempData.Substring(Nc1, Find1 - Nc1)
                                        End If

                                        STemp33 = STemp33 + 1
                                        Nc1 = Find1 + 1

                                    End If
                                Loop Until Find1 < 0

                                FieldText = StockTakingInfo(1)
                                FieldValue = Trim(FieldText.Substring(1))

                                Dim XProduct As Xml.XmlNode
                                XProduct = Xdoc.CreateElement("ProductData")
                                Dim xatt As Xml.XmlAttribute
                                ' ProductNo is field 1, with its first character dropped and the
                                ' rest trimmed, as in the other formats.
                                xatt = Xdoc.CreateAttribute("ProductNo")
                                xatt.Value = FieldValue
                                XProduct.Attributes.Append(xatt)

                                ' Unlike the text and CSV exports, Barcode (field 2) is trimmed
                                ' after its first character is dropped.
                                If CheckBox1.Checked = True Or CheckBox3.Checked = True Then
                                    xatt = Xdoc.CreateAttribute("Barcode")
                                    FieldText = StockTakingInfo(2)
                                    FieldValue = Trim(FieldText.Substring(1))
                                    xatt.Value = FieldValue
                                    XProduct.Attributes.Append(xatt)
                                End If

                                ' ProductName (field 3) and SalePrice (field 5) are written
                                ' whichever column box is checked. So with no box checked the XML
                                ' still carries three attributes, while text and CSV carry field 1
                                ' only.
                                xatt = Xdoc.CreateAttribute("ProductName")
                                xatt.Value = StockTakingInfo(3)
                                XProduct.Attributes.Append(xatt)

                                ' Unit, CostPrice, Class, Location and Description (fields 4 and 6
                                ' to 9) are added only with CheckBox1. CheckBox1 therefore gives
                                ' nine attributes per element, CheckBox3 four, and CheckBox2 or no
                                ' box three.
                                If CheckBox1.Checked = True Then
                                    xatt = Xdoc.CreateAttribute("Unit")
                                    xatt.Value = StockTakingInfo(4)
                                    XProduct.Attributes.Append(xatt)
                                End If
                                xatt = Xdoc.CreateAttribute("SalePrice")
                                xatt.Value = StockTakingInfo(5)
                                XProduct.Attributes.Append(xatt)
                                If CheckBox1.Checked = True Then
                                    xatt = Xdoc.CreateAttribute("CostPrice")
                                    xatt.Value = StockTakingInfo(6)
                                    XProduct.Attributes.Append(xatt)
                                    xatt = Xdoc.CreateAttribute("Class")
                                    xatt.Value = StockTakingInfo(7)
                                    XProduct.Attributes.Append(xatt)
                                    xatt = Xdoc.CreateAttribute("Location")
                                    xatt.Value = StockTakingInfo(8)
                                    XProduct.Attributes.Append(xatt)
                                    xatt = Xdoc.CreateAttribute("Description")
                                    xatt.Value = StockTakingInfo(9)
                                    XProduct.Attributes.Append(xatt)

                                End If


                                XProductData.AppendChild(XProduct)
                            Next i

                            RecordReader.Close()
                        End If
                    End If
                    ' Save runs even when RecordFile is missing or holds only the byte order mark.
                    ' The file then holds only the declaration and an empty root.
                    Xdoc.Save(Datef)
                    HideWaitCursor()
                    Filler = Translate("Save successful", LanguageMark)
                    Dim Ans1 = MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)

            End Select
            ' This line is reached only after a branch finishes, so TimeOutFile names the last
            ' file written, which is the file MenuItem53 mails. A declined overwrite or an error
            ' keeps the earlier value.
            TimeOutFile = Datef
        Catch ex As Exception
            ' Closes whichever streams were opened before the failure. A partly written export
            ' file is left in place.
            If Not RecordReader Is Nothing Then RecordReader.Close()
            If Not sw96 Is Nothing Then sw96.Close()
            If Not sw97 Is Nothing Then sw97.Close()
            HideWaitCursor()
            Filler = Translate("Save Error", LanguageMark)
            Find1 = MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Starts tmail.exe to mail AttachFile as an attachment. AddressFile holds the address, subject and body on
    ''' its first three lines and is created with default values when missing. Further lines are
    ''' ignored.
    ''' </summary>
    Public Function MailOutfile(ByVal AttachFile As String, ByVal AddressFile As String)

        ' When the file to attach is missing, nothing is started and the user gets a message
        ' instead.
        If File.Exists(AttachFile) = False Then
            Filler = Translate("File not found.", LanguageMark)
            Dim ansx = MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle)
            Exit Function
        End If

        ' A missing address file is created with three default lines (address, subject and body),
        ' so the reads below always find them.
        If (File.Exists(AddressFile) = False) Then
            Dim sw4 As StreamWriter = New StreamWriter(AddressFile, False, System.Text.Encoding.UTF8)
            sw4.WriteLine("12345@mail.com")
            sw4.WriteLine("Invoice File")
            sw4.WriteLine("Attachmen file")
            sw4.Close()
        End If
        Dim Find1 As Integer = 0
        Dim Myprinter, Myprinter1, Myprinter2, MyAttachmen As String

        Myprinter = ""
        Myprinter1 = ""
        Myprinter2 = ""
        Dim SR95 As StreamReader = New StreamReader(AddressFile, System.Text.Encoding.UTF8)
        While SR95.Peek <> -1
            Select Case Find1
                Case 0
                    Myprinter = SR95.ReadLine().ToString()

                Case 1
                    Myprinter1 = SR95.ReadLine().ToString()

                Case 2
                    Myprinter2 = SR95.ReadLine().ToString()

                Case Else
                    SR95.ReadLine()
            End Select
            Find1 = Find1 + 1
        End While
        SR95.Close()

        ' Double quotes are removed because each value is wrapped in quotes on the command line
        ' below, and a quote inside a value would end its argument early.
        Myprinter = Myprinter.Replace(Chr(34), "")
        Myprinter1 = Myprinter1.Replace(Chr(34), "")
        Myprinter2 = Myprinter2.Replace(Chr(34), "")

        ' Example: with the subject line 'Invoice File' and AttachFile '\My
        ' Documents\ProductData.csv', the arguments are -service "EMAIL", -to with the first line,
        ' -subject "Invoice File", -body with the third line, and -attach "\My
        ' Documents\ProductData.csv".
        Dim SmailTemp1 = "-service " & Chr(34) & "EMAIL" & Chr(34) & _
        " -to " & Chr(34) & Myprinter & Chr(34) & _
        " -subject " & Chr(34) & Myprinter1 & Chr(34) & _
        " -body " & Chr(34) & Myprinter2 & Chr(34) & _
        " -attach " & Chr(34) & AttachFile & Chr(34)

        ' Starts the mail program and returns without waiting for it to finish.
        OpenNETCF.Diagnostics.Process.Start("tmail.exe", SmailTemp1)


    End Function
    ''' <summary>
    ''' Mails the file that the last finished export stored in TimeOutFile, using the address file
    ''' MailAddressPro.txt in OpenDataDirData. It does nothing while TimeOutFile is empty.
    ''' </summary>
    Private Sub MenuItem53_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem53.Click
        If TimeOutFile = "" Then Exit Sub
        MailOutfile(TimeOutFile, OpenDataDirData & "\MailAddressPro.txt")
    End Sub
    ''' <summary>
    ''' CheckBox6, CheckBox7 and CheckBox8 (text, CSV, XML) act as one radio group: checking one
    ''' clears the other two. Unchecking a box checks nothing else, so all three may end up
    ''' unchecked, which MenuItem108 exports as text. Clearing the other boxes fires their handlers,
    ''' which then do nothing, so the calls do not loop.
    ''' </summary>
    Private Sub CheckBox6_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckStateChanged
        If CheckBox6.Checked Then
            CheckBox7.Checked = False
            CheckBox8.Checked = False
        End If
    End Sub

    Private Sub CheckBox7_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox7.CheckStateChanged
        If CheckBox7.Checked Then
            CheckBox6.Checked = False
            CheckBox8.Checked = False
        End If
    End Sub

    Private Sub CheckBox8_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckStateChanged
        If CheckBox8.Checked Then
            CheckBox7.Checked = False
            CheckBox6.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' CheckBox1, CheckBox2 and CheckBox3 form the same kind of group for the columns. With none of
    ''' them checked, the text and CSV exports write field 1 only.
    ''' </summary>
    Private Sub CheckBox1_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckStateChanged
        If CheckBox1.Checked Then
            CheckBox2.Checked = False
            CheckBox3.Checked = False
        End If
    End Sub

    Private Sub CheckBox2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckStateChanged
        If CheckBox2.Checked Then
            CheckBox1.Checked = False
            CheckBox3.Checked = False
        End If
    End Sub

    Private Sub CheckBox3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckStateChanged
        If CheckBox3.Checked Then
            CheckBox2.Checked = False
            CheckBox1.Checked = False
        End If
    End Sub

    Private Sub MenuItem67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem67.Click
        Tab9 = 0

    End Sub

#Region "VScrollBar1_ValueChanged"
    ''' <summary>
    ''' Loads the record at the scroll position into RecordLine and redraws. While IgnoreScroll is non-zero
    ''' this handler does nothing.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Dim ComePos, ComeBefore As Integer
        ' MenuItem107 clears IgnoreScroll. While it is set, value changes leave TopIndex,
        ' TopOffset and RecordLine unchanged.
        If IgnoreScroll <> 0 Then Exit Sub
        ' Without ChunkCounts the '^' count starts from the top of the file. With it, the scan
        ' starts at a 100000-byte boundary taken from ChunkCounts.
        If ChunkCounts = "" Then
            ' RecordOffset returns the byte offset of the '^' numbered TopIndex, counting from 0,
            ' or -1 if the file has fewer marks.
            TopIndex = VScrollBar1.Value
            TopOffset = RecordOffset(RecordFile, TopIndex)
        Else
            Dim V As Integer
            TopIndex = VScrollBar1.Value
            ComePos = 0
            ComeBefore = 0
            Dim LastSeekPos As Integer = 0
            Dim Vtemp1 As Integer = 0

            ' Walks the 7-digit entries up to the first one not below the position, the chunk
            ' where the record before it ends, so the record itself starts in that chunk or later.
            ' ComePos counts the entries passed. ComeBefore becomes ComePos * 100000 + 3, a byte
            ' offset past the byte order mark. LastSeekPos keeps the last entry below the position.
            ' For example, entries 0000000, 0000412, 0000830 with position 500 give ComePos 2,
            ' ComeBefore 200003 and LastSeekPos 412.
            For V = 0 To ChunkCounts.Length - 1 Step 7
                ' Each 7-character slice is converted to Integer, so ChunkCounts must hold only
                ' digits and its length must be a multiple of 7.
                Vtemp1 = ChunkCounts.Substring(V, 7)
                If Vtemp1 >= TopIndex Then
                    ComeBefore = ComePos * 100000 + 3
                    Exit For
                End If
                LastSeekPos = Vtemp1
                ComePos = ComePos + 1
            Next V
            ' The count preset below takes the record that ends first in the chunk to start before
            ' it. When the byte before the chunk is a CR or LF, that record starts in the chunk,
            ' so one less record lies before it.
            RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
            ' Chunks start at 3, 100003, 200003 and so on, the same boundaries RecordOffset scans.
            ' Byte ComeBefore - 1 is the last byte of the chunk before, and with ComePos 0 it is
            ' byte 2.
            RecordReader.BaseStream.Seek(ComeBefore - 1, SeekOrigin.Begin)
            V = RecordReader.BaseStream.ReadByte()
            RecordReader.Close()
            If V = 10 Or V = 13 Then LastSeekPos = LastSeekPos - 1
            ' When no entry was passed the count starts at 0, and Posin is raised by one to match
            ' RecordOffset, which starts counting at -1.
            If ComePos = 0 Then
                ' The names cross here: the byte offset ComeBefore goes into RecordOffsetFrom's
                ' ComePos parameter, and the count LastSeekPos goes into its ComeBefore parameter.
                TopOffset = RecordOffsetFrom(RecordFile, TopIndex + 1, ComeBefore, LastSeekPos)
            Else
                TopOffset = RecordOffsetFrom(RecordFile, TopIndex, ComeBefore, LastSeekPos)

            End If
        End If

        ' A -1 from either search, meaning the position lies past the last '^', is raised to 3, as
        ' is any offset inside the byte order mark, so the first line after the mark is read.
        If TopOffset < 3 Then TopOffset = 3
        RecordReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
        RecordReader.BaseStream.Position = TopOffset
        ' RecordLine is the rest of the line from TopOffset onward, read as UTF-8.
        RecordLine = RecordReader.ReadLine().ToString()

        InitDraw3()

    End Sub
#End Region

    ''' <summary>
    ''' Same scan as RecordOffset, but it starts at byte offset ComePos with the '^' count preset
    ''' to ComeBefore. Returns the file offset of the '^' that brings the count to Posin, or -1 if
    ''' the end of the file comes first.
    ''' </summary>
    Public Function RecordOffsetFrom(ByVal Sfn As String, ByVal Posin As Integer, ByVal ComePos As Integer, ByVal ComeBefore As Integer)
        Dim Find1, ReadTot, linew, getchar As Integer
        getchar = 0
        Dim tempvar As Integer
        ' Index 100000 lies one past a full chunk, and after the ReDim for the last chunk index
        ' getchar does too. Neither is ever read into, so both stay 0 and never match '^'.
        Dim list(100000) As Byte
        tempvar = DataLong
        ' DataLong is borrowed as the running '^' counter for FindRecordMark and is restored before
        ' returning.
        DataLong = ComeBefore
        ' The file is opened here only to read its length, which bounds the chunk loop.
        Dim read1 As StreamReader = New StreamReader(Sfn, System.Text.Encoding.UTF8)
        ReadTot = read1.BaseStream.Length
        read1.Close()

        linew = ComePos
        Do
            Dim finfo1 As StreamReader = New StreamReader(Sfn, System.Text.Encoding.UTF8)
            finfo1.BaseStream.Seek(linew, 0)

            getchar = 100000
            ' The last chunk is shorter, and the buffer is resized so that FindRecordMark does not
            ' scan bytes left over from the previous chunk.
            If linew + 100000 > ReadTot Then
                getchar = ReadTot - linew
                ReDim list(getchar)
            End If
            finfo1.BaseStream.Read(list, 0, getchar)
            finfo1.Close()
            Find1 = FindRecordMark(list, Posin)
            ' DataLong is not reset between chunks, so the count continues across them and each
            ' '^' is counted once. Example: a scan starting at 200003 that finds the mark at index
            ' 250 of the next chunk returns 300003 + 250 = 300253.
            If Find1 < 0 Then linew = linew + 100000
        Loop Until linew >= ReadTot Or Find1 >= 0

        DataLong = tempvar
        If Find1 >= 0 Then
            Find1 = linew + Find1
            Return Find1

        Else
            Return -1
        End If

    End Function

    ''' <summary>
    ''' Same as FindRecordMark.
    ''' </summary>
    Public Function FindLengthBe1(ByVal list() As Byte, ByVal Posin1 As Integer) As Int32
        Dim endp1 As Integer = -1
        Dim lin23 As Integer
        Dim str1(0) As Byte
        str1 = System.Text.Encoding.Default.GetBytes("^")
        For lin23 = 0 To list.Length - 1
            If list(lin23) = str1(0) Then
                DataLong = DataLong + 1
                If Posin1 = DataLong Then
                    endp1 = lin23
                    Exit For
                End If
            End If
        Next lin23

        Return endp1
    End Function
    ''' <summary>
    ''' Counts '^' bytes from byte 3 with the counter starting at -1, so the first '^' is number 0.
    ''' It returns the file offset of the '^' numbered Posin, or -1 when the file holds fewer marks.
    ''' A negative Posin never matches and makes the whole file be scanned. DataLong is saved here
    ''' and restored after the scan.
    ''' </summary>
    Public Function RecordOffset(ByVal Sfn As String, ByVal Posin As Integer)

        Dim Find1, ReadTot, linew, getchar As Integer
        getchar = 0
        Dim tempvar As Integer
        Dim list(100000) As Byte
        tempvar = DataLong
        DataLong = -1

        Dim read1 As StreamReader = New StreamReader(Sfn, System.Text.Encoding.UTF8)
        ReadTot = read1.BaseStream.Length
        read1.Close()

        ' Chunks start after the 3-byte order mark, at 3, 100003, 200003 and so on, the boundaries
        ' that VScrollBar1_ValueChanged assumes for ChunkCounts.
        linew = 3
        Do
            Dim finfo1 As StreamReader = New StreamReader(Sfn, System.Text.Encoding.UTF8)
            finfo1.BaseStream.Seek(linew, 0)

            getchar = 100000
            If linew + 100000 > ReadTot Then
                getchar = ReadTot - linew
                ReDim list(getchar)
            End If
            finfo1.BaseStream.Read(list, 0, getchar)
            finfo1.Close()
            Find1 = FindRecordMark(list, Posin)
            ' The count in DataLong carries across chunks. Example: with marks at bytes 10 and
            ' 100050, Posin 1 is found in the second chunk at index 47, so 100003 + 47 = 100050 is
            ' returned.
            If Find1 < 0 Then linew = linew + 100000
        Loop Until linew >= ReadTot Or Find1 >= 0

        DataLong = tempvar
        If Find1 >= 0 Then
            Find1 = linew + Find1
            Return Find1

        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Scans one chunk for '^' bytes and adds one to the form's DataLong for each. It returns the
    ''' index of the '^' that makes DataLong equal Posin1, or -1. On a miss DataLong keeps the
    ''' running total, so the call for the next chunk continues the count; if DataLong already
    ''' exceeds Posin1, the call can never match. The caller must save and restore DataLong.
    ''' </summary>
    Public Function FindRecordMark(ByVal list() As Byte, ByVal Posin1 As Integer) As Int32
        Dim endp1 As Integer = -1
        Dim lin23 As Integer
        Dim str1(0) As Byte
        ' '^' is a single ASCII byte, and every byte of a multi-byte UTF-8 character is 0x80 or
        ' above, so a byte match in the UTF-8 record file is always a real '^'.
        str1 = System.Text.Encoding.Default.GetBytes("^")
        For lin23 = 0 To list.Length - 1
            If list(lin23) = str1(0) Then
                DataLong = DataLong + 1
                If Posin1 = DataLong Then
                    endp1 = lin23
                    Exit For
                End If
            End If
        Next lin23

        Return endp1
    End Function

End Class
