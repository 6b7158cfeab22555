' Manages three parts of the inventory form: the search-history list, the jump back to a
' remembered record in the data file, and the box-cost fields. Button5, or Enter in TextBox312,
' loads comma-separated history entries from a settings file into ListView1. Done and Return then
' hide that list and restore the screen chosen by Tab6, and Return also copies the item at LView1
' into that screen's input box. BackToSelectedRecord restores saved counters from Dc1, PAllcount,
' Pcount and LPos1, scans the record file in overlapping 100000-byte windows for SelectedKey, and
' then redraws through EndPos or InitDraw3. The cost handlers reformat TextBox5 and TextBox6 and
' write their product to TextBox7, while the calculator handlers record which field a
' SmartCalculate window serves.
Option Strict Off
Option Explicit On
Partial Public Class dalderixInventorySto
	Inherits System.Windows.Forms.Form
	
	Dim Count As Integer
	''' <summary>
	''' Set from Pcount each time BackToSelectedRecord starts.
	''' </summary>
	Dim ButtomRecord6 As Integer
	''' <summary>
	''' Read by Done and Return on screens 103, 107 and 108: 6 restores MainMenu6 and the title in
	''' NewTitle, 7 restores MainMenu7, and any other value leaves the menu unchanged.
	''' </summary>
	Dim Tab5 As Object
	''' <summary>
	''' Screen code that routes this file: 309 picks InventorySearchtext.txt and the search screen
	''' with date pickers, 328 the search screen without them, and 103, 107 and 108 the panel whose
	''' TextBox3, TextBox8 or TextBox9 receives a history entry. Any other value reads
	''' ProductSearchtext.txt and makes Done and Return do nothing. BackToSelectedRecord sets it to
	''' 309.
	''' </summary>
	Dim Tab6 As Object
	''' <summary>
	''' Reset to 0 at the end of BackToSelectedRecord.
	''' </summary>
	Dim Tab9 As Object
	''' <summary>
	''' Saved record count copied into DataLong before each search, so the EndPos test on TopIndex
	''' is made against this value.
	''' </summary>
	Dim Dc1 As Integer
	''' <summary>
	''' Copied into ButtomRecord before each search; with Option Strict Off the conversion from
	''' Object happens at run time.
	''' </summary>
	Dim PAllcount As Object
	Dim Pcount As Object
    ''' <summary>
    ''' Index of the history item that Return copies; it must be below ListView1.Items.Count or the
    ''' Items lookup throws.
    ''' </summary>
    Dim LView1 As Integer
	''' <summary>
	''' Data file length in bytes as the search sees it: it becomes RecordFileLength and the stop
	''' limit La1, and values above 500000 enable the midpoint probe.
	''' </summary>
	Dim LPos1 As Integer
    ''' <summary>
    ''' Cleared to 0 after each search.
    ''' </summary>
    Dim IgnoreScroll As Short
	''' <summary>
	''' Path of the history file last opened by Button5_Click or TextBox312_KeyDown.
	''' </summary>
	Dim SettingsFile As String
    ''' <summary>
    ''' SelectByKeyRequest is a one-shot request set by MenuItem616_Click. BackToSelectedRecord copies it into SelectByKey
    ''' and resets it to 0.
    ''' </summary>
    Dim SelectByKeyRequest As Short
	''' <summary>
	''' Restored as the form title when Done or Return leaves a screen with Tab5 = 6.
	''' </summary>
	Dim NewTitle As String

    ''' <summary>
    ''' Shown only on the 309 search screen, together with Label314 and CheckBox5; every other path
    ''' hides them.
    ''' </summary>
    Private WithEvents m_picker2 As PPCDalderixInventory.MyDateTimePickerControl.MyDateTimePicker
    Private WithEvents m_picker1 As PPCDalderixInventory.MyDateTimePickerControl.MyDateTimePicker
    Friend WithEvents MainMenu512 As System.Windows.Forms.MainMenu
    Friend WithEvents Label314 As System.Windows.Forms.Label
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents MainMenu6 As System.Windows.Forms.MainMenu
    Friend WithEvents MainMenu7 As System.Windows.Forms.MainMenu
    Friend WithEvents TextBox312 As System.Windows.Forms.TextBox
    Friend WithEvents Label312 As System.Windows.Forms.Label
    Friend WithEvents Panel312 As System.Windows.Forms.Panel

  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Sroption As System.IO.StreamReader
        Dim filei As Integer
        Dim filet As Integer
        Dim strd As String
        Dim strr As String
        Dim LileFont As Font
        Dim Colm As Integer


        If Tab6 = 309 Then
            SettingsFile = OpenDataDirTemp & "\InventorySearchtext.txt"
        Else
            SettingsFile = OpenDataDirTemp & "\ProductSearchtext.txt"
        End If
        Sroption = New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
        ' The first line of the history file is read and discarded; only the second line holds the
        ' entries.
        Filler = Sroption.ReadLine().ToString()
        Filler = Sroption.ReadLine().ToString()
        ' An empty second line falls back to a default list, which yields the two entries Search
        ' and text.
        If Filler = "" Then
            Filler = ",Search,text,"
        End If
        Sroption.Close()
        ' Columns are cleared before one is added, so repeated opens keep exactly one column.
        ListView1.Columns.Clear()

        '' Insert a 238 width column.

        LileFont = New Font("Arial", 10, FontStyle.Regular)
        ListView1.Font = LileFont
        Colm = 238
        ListView1.FullRowSelect = True

        strd = Translate("HistoryText", LanguageMark)
        ListView1.Columns.Add(New ColHeader(strd, Colm, System.Windows.Forms.HorizontalAlignment.Left, True))

        'Insert the items in the ListView.
        strd = ","
        ListView1.Items.Clear()
        ' Each entry is the text before a comma, and empty pieces between adjacent commas are
        ' skipped. Text after the last comma is never added, and a line with no comma gives an
        ' empty list. Example: ",Search,text," yields Search and text, while "a,b" yields only a.
        filei = Filler.IndexOf(strd) 'Find the first comma.
        If filei >= 0 Then
            filet = 0
            Do While CBool(filei >= 0)
                filei = Filler.IndexOf(strd, filet) 'Find the next comma.
                If filei >= 0 Then
                    If filei > filet Then
                        ' Create the sub items and add them to the ListView.
                        Dim lvi As System.Windows.Forms.ListViewItem
                        Dim sia(0) As String
                        sia(0) = Filler.Substring(filet, filei - filet)
                        lvi = New ListViewItem(sia)
                        ListView1.Items.Add(lvi)
                    End If
                    ' filet moves past the comma so the next IndexOf starts at the following
                    ' entry; when no comma remains, filei becomes -1 and the loop stops.
                    filet = filei + 1
                End If
            Loop
        End If

        MenuItem314.Text = Translate("Done", LanguageMark)  '"Done.."
        MenuItem315.Text = Translate("Return", LanguageMark)  '"Return..."
        Filler = Translate("HistoryText", LanguageMark)
        Menu = MainMenu313
        ' The header is the translated label followed directly by the item count, so with two
        ' entries it ends in 2.
        ListView1.Columns(0).Text = Filler & ListView1.Items.Count
        Label312.Visible = False
        Button5.Visible = False
        Label314.Visible = False
        CheckBox5.Visible = False
        Button5.Visible = False
        m_picker1.Visible = False
        m_picker2.Visible = False
        ListView1.Visible = True
        TextBox312.Visible = False
        ListView1.Focus()
    End Sub

    ''' <summary>
    ''' Enter in the search box builds the same history list as Button5_Click.
    ''' </summary>
    Private Sub TextBox312_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox312.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            Dim Sroption As System.IO.StreamReader
            Dim filei As Integer
            Dim filet As Integer
            Dim strd As String
            Dim strr As String
            Dim LileFont As Font
            Dim Colm As Integer


            If Tab6 = 309 Then
                SettingsFile = OpenDataDirTemp & "\InventorySearchtext.txt"
            Else
                SettingsFile = OpenDataDirTemp & "\ProductSearchtext.txt"
            End If
            Sroption = New System.IO.StreamReader(SettingsFile, System.Text.Encoding.Default)
            Filler = Sroption.ReadLine().ToString()
            Filler = Sroption.ReadLine().ToString()
            If Filler = "" Then
                Filler = ",Search,text,"
            End If
            Sroption.Close()
            ListView1.Columns.Clear()

            '' Insert a 238 width column.

            LileFont = New Font("Arial", 10, FontStyle.Regular)
            ListView1.Font = LileFont
            Colm = 238
            ListView1.FullRowSelect = True

            strd = Translate("HistoryText", LanguageMark)
            ListView1.Columns.Add(New ColHeader(strd, Colm, System.Windows.Forms.HorizontalAlignment.Left, True))

            'Insert the items in the ListView.
            strd = ","
            ListView1.Items.Clear()
            filei = Filler.IndexOf(strd) 'Find the first comma.
            If filei >= 0 Then
                filet = 0
                Do While CBool(filei >= 0)
                    filei = Filler.IndexOf(strd, filet) 'Find the next comma.
                    If filei >= 0 Then
                        If filei > filet Then
                            ' Create the sub items and add them to the ListView.
                            Dim lvi As System.Windows.Forms.ListViewItem
                            Dim sia(0) As String
                            sia(0) = Filler.Substring(filet, filei - filet)
                            lvi = New ListViewItem(sia)
                            ListView1.Items.Add(lvi)
                        End If
                        filet = filei + 1
                    End If
                Loop
            End If

            MenuItem314.Text = Translate("Done", LanguageMark)  '"Done.."
            MenuItem315.Text = Translate("Return", LanguageMark)  '"Return..."
            Filler = Translate("HistoryText", LanguageMark)
            Menu = MainMenu313
            ListView1.Columns(0).Text = Filler & ListView1.Items.Count
            Label312.Visible = False
            Button5.Visible = False
            Label314.Visible = False
            CheckBox5.Visible = False
            m_picker1.Visible = False
            m_picker2.Visible = False
            ListView1.Visible = True
            TextBox312.Visible = False
            ListView1.Focus()
        End If
    End Sub
  ''' <summary>
  ''' Leaves the history list without changing any text box and returns to the screen named by Tab6;
  ''' a Tab6 outside 328, 309, 103, 107 and 108 leaves the list showing.
  ''' </summary>
  Private Sub MenuItem314_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem314.Click
        Select Case Tab6

            ' Screen 328 shows the search box with MainMenu512 but hides the date pickers,
            ' Label314 and CheckBox5, which only screen 309 shows.
            Case 328
                ListView1.Visible = False
                TextBox312.Visible = True
                Label312.Visible = True
                Button5.Visible = True
                Label314.Visible = False
                CheckBox5.Visible = False
                m_picker1.Visible = False
                m_picker2.Visible = False
                Menu = MainMenu512
                TextBox312.Focus()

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
                TextBox312.Focus()


            ' On screens 103, 107 and 108, Panel312 is hidden and Panel1 and Panel6 come back;
            ' only the focused box differs.
            Case 103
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
                TextBox3.Focus()

            Case 107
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

    End Sub
  ''' <summary>
  ''' Same screen switch as MenuItem314_Click, but it first copies the text of the list item at
  ''' LView1 into the screen's input box, and it also hides Panelp2 on the search screens.
  ''' </summary>
  Private Sub MenuItem315_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem315.Click
        Select Case Tab6

            Case 328
                TextBox312.Text = ListView1.Items(LView1).SubItems(0).Text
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

            Case 309
                TextBox312.Text = ListView1.Items(LView1).SubItems(0).Text
                ListView1.Visible = False
                TextBox312.Visible = True
                Panelp2.Visible = False
                Label312.Visible = True
                Button5.Visible = True
                Label314.Visible = True
                CheckBox5.Visible = True
                m_picker1.Visible = True
                m_picker2.Visible = True
                Menu = MainMenu312
                TextBox312.Focus()


            Case 103
                TextBox3.Text = ListView1.Items(LView1).SubItems(0).Text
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
    End Sub
  ''' <summary>
  ''' Finds the first occurrence of SelectedKey as UTF-8 bytes in the data file. It leaves TopOffset
  ''' at the byte offset of the chosen record and sets Tab6 to 309.
  ''' </summary>
  Public Function BackToSelectedRecord() As Object
        Dim S0 As Integer
        Dim J As Integer
        Dim I As Integer
        Dim La1 As Integer
        Dim K As Integer
        Dim S9 As Integer
        Dim CountF As Integer


        Dim CodeF As String
        Dim CodeS As String
        CodeS = SelectedKey


        ShowWaitCursor()

        RecordFile = OpenTextDir1c
        Panelp2.Visible = True
        SelectedRow = 0

        DirS0 = CodeS
        ' S9 is the key's length in bytes, which exceeds its character count for non-ASCII keys;
        ' the search matches bytes, not characters.
        S9 = System.Text.Encoding.UTF8.GetBytes(CodeS).Length

        Dim S As Byte()
        Dim targetB As Byte()
        ReDim S(S9)
        S = System.Text.Encoding.UTF8.GetBytes(CodeS)

        ' One buffer of 100001 bytes is reused for every read, and each read fills at most its
        ' first 100000.
        ReDim targetB(100000)
        K = 0
        La1 = 0
        I = -1
        ' The values saved in Dc1, PAllcount, Pcount and LPos1 are restored first, so the search
        ' works on the counts captured in those fields.
        DataLong = Dc1
        ButtomRecord = PAllcount
        ButtomRecord6 = Pcount
        RecordFileLength = LPos1
        Tab6 = 309
        La1 = RecordFileLength

        ' For files over 500000 bytes, the record at the midpoint is probed to decide whether the
        ' scan may start halfway.
        If La1 > 500000 Then
            Dim targetABC As Byte()
            ReDim targetABC(1)
            targetABC = System.Text.Encoding.UTF8.GetBytes("^")
            ' S0 is half the length, for example 800000 for a 1600000-byte file.
            S0 = CInt(La1 / 2)
            StockReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            StockReader.BaseStream.Seek(S0, System.IO.SeekOrigin.Begin)
            StockReader.BaseStream.Read(targetB, 0, 100000)

            J = 0
            ' Only the first 10000 bytes of the window are checked for the ^ byte; J stops at the
            ' first one, or at 10000 if none is found.
            Do While J < 10000
                If targetB(J) = targetABC(0) Then
                    Exit Do
                End If
                J = J + 1
            Loop

            StockReader.Close()
            StockReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
            ' A fresh reader is placed at that byte so ReadLine returns the text that begins
            ' there.
            StockReader.BaseStream.Position = S0 + J
            RecordLine = StockReader.ReadLine().ToString
            StockReader.Close()

            ' The probed record is cut to the length of the search text; a shorter record is taken
            ' whole. The comparison is done in lower case on both sides.
            CodeF = Mid(RecordLine, 1, CodeS.Length)

            ' If the probed record sorts after the key, the scan restarts at byte 3; otherwise it
            ' starts at the midpoint and covers only the second half. Example: a probe of melon
            ' against the key apple restarts at 3.
            If CodeF.ToLower > CodeS.ToLower Then
                S0 = 3
            End If
        Else
            ' Byte 3 is the position this procedure always treats as the first record (see also
            ' the fallback that sets TopOffset = 3).
            S0 = 3
        End If

        I = -1
' Each pass reads up to 100000 bytes from S0 and then advances S0 by 99950, so consecutive windows
' overlap by 50 bytes. A key of up to 50 bytes that crosses a window edge therefore lies whole in
' the next window. The loop stops on a hit or once S0 reaches La1.
Loop1:
        StockReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
        StockReader.BaseStream.Seek(S0, System.IO.SeekOrigin.Begin)
        StockReader.BaseStream.Read(targetB, 0, 100000)
        ' A FindSequence result of 0 or more is treated as the offset of the match within the
        ' window.
        I = FindSequence(targetB, S)
        S0 = S0 + 99950
        If I >= 0 Or S0 >= La1 Then GoTo Jumpout1
        StockReader.Close()
        GoTo Loop1

Jumpout1:
        CountF = 0

        ' When no window holds the key, TopIndex and TopOffset are left as they were and only the
        ' CountF = 0 block below runs.
        If I >= 0 Then
            '  K is the match starting position
            StockReader.BaseStream.Close()
            StockReader.Close()
            ' S0 was already advanced past the window, so 99950 is subtracted back. Example: a hit
            ' at I = 120 in the window read from 3 gives S0 = 99953 and K = 123.
            K = S0 - 99950 + I
            TopIndex = RecordIndexAt(K)
            ' A TopIndex below 5 falls back to the first record at byte 3. A TopIndex within 5 of
            ' DataLong takes the EndPos path and is the only case that sets CountF = 1.
            If TopIndex >= 5 Then
                If DataLong - 5 < TopIndex Then
                    TopOffset = K
                    CountF = 1

                    If SelectByKeyRequest = 1 Then
                        SelectByKey = 1
                    End If
                    SelectByKeyRequest = 0

                    SelectedRecord = SelectedKey
                    EndPos()
                Else
                    ' A hit away from both ends reads the line at K and sets TopOffset there; the
                    ' redraw is left to the CountF = 0 block below.
                    StockReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                    StockReader.BaseStream.Position = K
                    RecordLine = StockReader.ReadLine().ToString()
                    TopOffset = K
                End If
            Else
                ' Hits in the first five records reset TopIndex and DataSeqNo and redraw from byte
                ' 3.
                TopIndex = 0
                DataSeqNo = 0
                StockReader = New System.IO.StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Position = 3
                TopOffset = 3
                RecordLine = StockReader.ReadLine().ToString()
            End If
        End If
        ' End of database search

        If System.IO.File.Exists(OpenDataDirData & "\DalderixProductDataTemp.txt") = True Then
            System.IO.File.Delete(OpenDataDirData & "\DalderixProductDataTemp.txt")
        End If
        Tab6 = 309
        ' Every path that does not set CountF = 1 ends here, including a hit whose record was read
        ' at K. So SelectByKeyRequest is turned into SelectByKey and cleared once per search on every path.
        If CountF = 0 Then '   Not Found
            If SelectByKeyRequest = 1 Then
                SelectByKey = 1
            End If
            SelectByKeyRequest = 0
            SelectedRecord = SelectedKey
            Call InitDraw3()
        End If
        ' Scroll and tab state is reset, and Panelp2 and the main menu are shown, whatever the
        ' outcome.
        IgnoreScroll = 0
        Tab9 = 0
        TabA = 0
        Panelp2.Visible = True
        Menu = MainMenu1
        Label22.Focus()
        Tab21 = 0
        ' HideWaitCursor is called on both paths, so the wait cursor is restored even when the
        ' call throws.
        Try
            HideWaitCursor()
        Catch ex As System.Exception
            HideWaitCursor()
            MsgBox(ex.Message, , MessageTitle)
        End Try
        ' ************End of Procedure
    End Function
  ''' <summary>
  ''' Jumps back to the selected record without a select-by-key request.
  ''' </summary>
  Private Sub MenuItem316_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem316.Click
        BackToSelectedRecord()
    End Sub
  Private Sub MenuItem616_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem616.Click
        SelectByKeyRequest = 1
        BackToSelectedRecord()
    End Sub
  Private Sub TextBox6_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.LostFocus
        Dim Boxcost As Double
        Dim TextS As String

        ' Line breaks are stripped first so CDbl sees only the number. Text that cannot be read as
        ' a number is left as typed, and a message is shown.
        TextBox5.Text = TextBox5.Text.Replace(vbCrLf, "")
        TextBox6.Text = TextBox6.Text.Replace(vbCrLf, "")
        Try
            ' An empty field becomes 0.00, with two decimals whatever DecimalPlaces is; only typed
            ' values use DecimalPlaces.
            If TextBox5.Text = "" Then
                TextS = "0.00"
            Else
                Boxcost = CDbl(TextBox5.Text)
                ' FormatNumber groups digits, so 1234.5 with DecimalPlaces = 2 becomes 1,234.50
                ' under a culture with comma grouping, and CDbl reads it back under the same
                ' culture.
                TextS = FormatNumber(Boxcost, DecimalPlaces, True, True, True)
            End If
            TextBox5.Text = TextS
            If TextBox6.Text = "" Then
                TextS = "0.00"
            Else
                Boxcost = CDbl(TextBox6.Text)
                TextS = FormatNumber(Boxcost, DecimalPlaces, True, True, True)
            End If
            ' If TextBox6 fails to convert, TextBox5 has already been rewritten and TextBox7 keeps
            ' its previous total.
            TextBox6.Text = TextS
            ' The total is computed from the texts just formatted, so it uses each value already
            ' rounded to DecimalPlaces places. Example: with DecimalPlaces = 2, 3 and 2.5 are shown as 3.00 and 2.50 and
            ' give 7.50.
            Boxcost = CDbl(TextBox5.Text) * CDbl(TextBox6.Text)
            TextS = FormatNumber(Boxcost, DecimalPlaces, True, True, True)
            TextBox7.Text = TextS
        Catch ex As Exception
            Filler = Translate("Only numeric character", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
        End Try
    End Sub
  ''' <summary>
  ''' Same normalization as TextBox6_LostFocus, so leaving either box reformats both and refreshes
  ''' TextBox7.
  ''' </summary>
  Private Sub TextBox5_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox5.LostFocus
        Dim Boxcost As Double
        Dim TextS As String

        TextBox5.Text = TextBox5.Text.Replace(vbCrLf, "")
        TextBox6.Text = TextBox6.Text.Replace(vbCrLf, "")
        Try
            If TextBox5.Text = "" Then
                TextS = "0.00"
            Else
                Boxcost = CDbl(TextBox5.Text)
                TextS = FormatNumber(Boxcost, DecimalPlaces, True, True, True)
            End If
            TextBox5.Text = TextS
            If TextBox6.Text = "" Then
                TextS = "0.00"
            Else
                Boxcost = CDbl(TextBox6.Text)
                TextS = FormatNumber(Boxcost, DecimalPlaces, True, True, True)
            End If
            TextBox6.Text = TextS
            Boxcost = CDbl(TextBox5.Text) * CDbl(TextBox6.Text)
            TextS = FormatNumber(Boxcost, DecimalPlaces, True, True, True)
            TextBox7.Text = TextS
        Catch ex As Exception
            Filler = Translate("Only numeric character", LanguageMark)
            MsgBox(Filler, 0, MessageTitle)
        End Try
    End Sub
  Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' CalculatorTarget records which field opened the calculator: 1 from the TextBox5 side, 2 from the
        ' TextBox6 side. CalculatorResult is reset to 0 on every open.
        CalculatorTarget = 1
        CalculatorResult = 0
        ' The calculator is shown modeless, so this handler returns at once; attaching
        ' dalderixInventorySto_Activated to its Closed event makes that handler run when this
        ' calculator instance closes.
        Dim f As New SmartCalculate
        AddHandler f.Closed, AddressOf dalderixInventorySto_Activated
        f.Show()
    End Sub
  ''' <summary>
  ''' Enter in TextBox5 opens the calculator for target 1, as Button6 does.
  ''' </summary>
  Private Sub TextBox5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            CalculatorTarget = 1
            CalculatorResult = 0
            Dim f As New SmartCalculate
            AddHandler f.Closed, AddressOf dalderixInventorySto_Activated
            f.Show()
        End If
    End Sub
  ''' <summary>
  ''' Opens the calculator for target 2, the TextBox6 side.
  ''' </summary>
  Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        CalculatorTarget = 2
        CalculatorResult = 0
        Dim f As New SmartCalculate
        AddHandler f.Closed, AddressOf dalderixInventorySto_Activated
        f.Show()
    End Sub
  ''' <summary>
  ''' Enter in TextBox6 opens the calculator for target 2, as Button7 does.
  ''' </summary>
  Private Sub TextBox6_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            CalculatorTarget = 2
            CalculatorResult = 0
            Dim f As New SmartCalculate
            AddHandler f.Closed, AddressOf dalderixInventorySto_Activated
            f.Show()
        End If
    End Sub
End Class
