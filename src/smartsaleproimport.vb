' Imports product rows from a .txt, .csv or .xml file into a UTF-8 product data file that holds
' one record per line, with new numbers inserted before the first record that sorts after them.
' Load lists the data folder and My Documents. Picking a file sets ImportFile, and an import menu
' item parses up to five rows into m_DataSet4, draws them, loads the saved column mapping and
' records ImportKind. Start saves the mapping, then the writer for ImportKind fills RowFields for
' each row and calls WriteProduct. WriteProduct builds the record, locates its number with
' FindRecordPlace and rebuilds the file through TempFile, relying on NewRecord, FoundOffset and
' NextRecordOffset being set in that order.
Imports System.IO
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Public Class smartsaleproimport

    Dim _port As Integer
    Dim _listen As Socket
    Dim _socket As Socket
    ''' <summary>
    ''' During Load, FillerDir0 first holds the data folder without its trailing backslash and then
    ''' its parent. A tree node's FullPath begins with the data folder's own name, so appending that
    ''' path to FillerDir0 rebuilds a full path.
    ''' </summary>
    Dim FillerDir0 As String
    ''' <summary>
    ''' The folder whose files are listed. Each import handler joins it with the selected list entry
    ''' to form ImportFile, and TreeView1_AfterSelect replaces it when another node is chosen.
    ''' </summary>
    Dim CurrentFolder As String
    Dim DataFolderName As String
    Dim FullDir As String
    ''' <summary>
    ''' Holds "\My Documents" only while Load lists that folder's subfolders, and is then emptied.
    ''' In TreeView1_AfterSelect a node path such as "My Documents\Work" then becomes "\My
    ''' Documents\Work".
    ''' </summary>
    Dim FillerDir2 As String
    ''' <summary>
    ''' The form caption from before a parse. ReadCsv, ReadCsv1 and the writers overwrite Me.Text
    ''' with progress such as "3/120", and MenuItem14_Click and the parse failure paths put this
    ''' text back.
    ''' </summary>
    Dim SavedTitle As String
    ''' <summary>
    ''' Full path of the file being imported. The parsers, ReadSep and the writers all read it, so
    ''' an import menu item must set it before any of them runs.
    ''' </summary>
    Dim ImportFile As String
    ''' <summary>
    ''' Both are set in MenuItem19_Click. Each written row builds TempFile from ProductFile and then
    ''' moves it into ProductFile's place.
    ''' </summary>
    Dim ProductFile, TempFile As String
    Dim SelectedFile As Integer
    ''' <summary>
    ''' Lview2 takes the tree node index in TreeView1_AfterSelect and also serves as the write flag
    ''' of ReplaceRecordInTemp. SplitOnTab chooses tab (1) or the ReadSep separator (0) for plain
    ''' text, and ImportKind chooses the writer in MenuItem19_Click.
    ''' </summary>
    Dim Lview2, SplitOnTab, ImportKind As Integer
    Dim DirS2 As String
    ''' <summary>
    ''' The record text being written. FindRecordPlace sets it, FindSequence compares against its
    ''' upper-case form, and InsertRecordInTemp and ReplaceRecordInTemp write it out. During Load it
    ''' briefly holds the folder name.
    ''' </summary>
    Dim NewRecord As String
    Dim LGrid1Up As Integer = 0
    ''' <summary>
    ''' Byte offset, from the start of the data file, of the '^' that opens an existing record with
    ''' the same number. FindRecordPlace sets it when it returns -2.
    ''' </summary>
    Dim FoundOffset As Integer = 0
    ''' <summary>
    ''' Byte offset where the record after FoundOffset begins, or the file length when none follows.
    ''' FindNextRecordStart sets it and ReplaceRecordInTemp resumes copying from it.
    ''' </summary>
    Dim NextRecordOffset As Integer = 0
    Dim RecordFileLength As Integer
    ''' <summary>
    ''' Receives the total line count of the import file from ReadCsv and ReadCsv1.
    ''' </summary>
    Dim Crecord As Integer = 0
    ''' <summary>
    ''' RecordCount is the number of CR-ended lines counted by CountRecordLines, raised by one for
    ''' each inserted record. InsertRecordInTemp's append case treats 0 as an empty file.
    ''' ButtomRecord follows RecordCount, and ButtomRecord6 is one more.
    ''' </summary>
    Dim RecordCount, ButtomRecord, ButtomRecord6 As Integer
    ''' <summary>
    ''' Shared line buffer for ReadCsv1, ReadSep and ReadCsv1Write. ReadSep overwrites it while
    ''' ReadCsv1 and ReadCsv1Write are running, so it is only meaningful right after the ReadLine
    ''' that filled it.
    ''' </summary>
    Dim strLongString As String
    ''' <summary>
    ''' Reopened for every access to ProductFile. Each use opens the file, seeks or reads raw bytes
    ''' on BaseStream and closes it, so the reader's text decoding plays no part in this class.
    ''' </summary>
    Dim ProductReader As StreamReader
    ''' <summary>
    ''' The preview table source. Tables(0) holds at most five records for text and CSV input, or
    ''' the whole first table of an XML document, which ReadXmlWrite also writes from.
    ''' </summary>
    Dim m_DataSet4 As DataSet
    ''' <summary>
    ''' Carries one source row, at indices 0 to 50, from a writer to WriteProduct. The writers clear
    ''' all 51 entries before each row, so a short row leaves blanks rather than values from the row
    ''' before.
    ''' </summary>
    Dim RowFields(50) As String
    ''' <summary>
    ''' InitDraw3 and InitDraw2 create only element 0, which draws the preview.
    ''' </summary>
    Public DataDrawNo(6) As DataDraw

    <DllImport("coredll.dll", EntryPoint:="GetFocus")> _
    Public Shared Function GetFocus() As IntPtr
    End Function

    <DllImport("coredll.dll", EntryPoint:="SendMessage")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs when the form opens. It builds the file list for the data folder, a folder tree with
    ''' two roots and the translated captions. MenuItem3 starts checked, so by default a number that
    ''' already exists is overwritten.
    ''' </summary>
    Private Sub smartsaledir_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim p1 As String

        ' OpenDataDir must end with "\", which is cut off here. Example: "\Storage\Data\" gives
        ' FillerDir0 "\Storage\Data" and DataFolderName "Data".
        FillerDir0 = OpenDataDir.Substring(0, OpenDataDir.Length - 1)
        DataFolderName = FillerDir0.Substring(FillerDir0.LastIndexOf("\") + 1)
        Dim dir As New DirectoryInfo(FillerDir0)
        CurrentFolder = FillerDir0

        Dim font1 As New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)
        TreeView1.Font = font1
        ListView1.Font = font1
        ListView1.FullRowSelect = True

        p1 = Translate("File", LanguageMark)
        ListView1.Columns.Add(New ColHeader(p1, 300, HorizontalAlignment.Left, True))

        ' Files are listed in groups by extension, .txt then .csv then .xml, each group in the
        ' order GetFiles returns. TreeView1_AfterSelect repeats the same three loops, so a change
        ' to the accepted types has to be made in both places.
        For Each file As System.IO.FileInfo In dir.GetFiles("*.txt")
            Dim Lditem As String() = New String(0) {}
            Lditem(0) = file.Name
            ListView1.Items.Add(New ListViewItem(Lditem))
        Next

        For Each file As System.IO.FileInfo In dir.GetFiles("*.csv")
            Dim Lditem As String() = New String(0) {}
            Lditem(0) = file.Name
            ListView1.Items.Add(New ListViewItem(Lditem))
        Next
        For Each file As System.IO.FileInfo In dir.GetFiles("*.xml")
            Dim Lditem As String() = New String(0) {}
            Lditem(0) = file.Name
            ListView1.Items.Add(New ListViewItem(Lditem))
        Next


        p1 = Translate("File", LanguageMark)
        ' The header shows the total, for example "File(xml;txt;csv):12".
        ' ListView1_SelectedIndexChanged later changes it to a position such as "3/12".
        ListView1.Columns.Item(0).Text = p1 & "(xml;txt;csv):" & ListView1.Items.Count

        Dim dirs As DirectoryInfo()

        Dim dirs2 As DirectoryInfo()
        Dim d As DirectoryInfo
        Dim dirs3 As DirectoryInfo()
        Dim Dirnode As DirectoryInfo

        dirs = New DirectoryInfo(CurrentFolder).GetDirectories("*")

        TreeView1.Nodes.Clear()
        Me.DirS2 = "My Documents"
        NewRecord = DataFolderName
        ' Node 0 is the data folder and node 1 is My Documents. Only their direct subfolders are
        ' added, so the tree is two levels deep, and selecting a subfolder adds no further
        ' children.
        TreeView1.Nodes.Add(New TreeNode(DataFolderName))

        TreeView1.Nodes.Add("My Documents")
        Dim Nok As Integer = 0
        For Each d In dirs
            TreeView1.Nodes(0).Nodes.Add(d.Name)
        Next
        FillerDir2 = "\My Documents"

        dirs3 = New DirectoryInfo(FillerDir2).GetDirectories("*")
        For Each Dirnode In dirs3
            TreeView1.Nodes(1).Nodes.Add(Dirnode.Name)
        Next
        FillerDir2 = ""
        ' Example: "\Storage\Data" becomes "\Storage". A data folder directly under the root gives
        ' "", and "" & "\" & "Data\Sub" still yields "\Data\Sub".
        FillerDir0 = FillerDir0.Substring(0, FillerDir0.LastIndexOf("\"))  'no last name for root

        ' The form switches between MainMenu1 for the file view and MainMenu3 for the mapping
        ' view. The import handlers and MenuItem14_Click swap them along with Panel1 and Panel3.
        Menu = MainMenu1
        MenuItem1.Text = Translate("Done", LanguageMark)

        MenuItem2.Text = Translate("Menu", LanguageMark)
        p1 = Translate("Import", LanguageMark)
        Me.Text = p1
        ' The captions match the handlers. MenuItem12 reads .csv or .xml, MenuItem13 splits .txt
        ' on tab, MenuItem4 splits .txt on the detected separator, and MenuItem5 parses .txt with
        ' quoted fields.
        MenuItem12.Text = p1 & "(csv,xml)"
        MenuItem13.Text = p1 & "(.txt, Tab)"
        MenuItem4.Text = p1 & "(.txt, ,)"
        MenuItem5.Text = p1 & "(.txt, " & """" & """" & ",)"

        CheckBox1.Text = Translate("First row is field name", LanguageMark)
        Label1.Text = Translate("Folder", LanguageMark)

        MenuItem3.Checked = True
        TreeView1.Focus()
    End Sub
    ''' <summary>
    ''' Sets the mapping view captions. WriteProduct reads TextBox1 to TextBox9 as number, name,
    ''' unit, barcode, sale price, cost price, description, class and location, which is the order
    ''' of Label3 to Label11 here. TextBox11 stays hidden but still receives the tenth line of the
    ''' mapping file.
    ''' </summary>
    Public Function ReadLabel()
        Label3.Text = Translate("ProductNo", LanguageMark)
        Label4.Text = Translate("ProductName", LanguageMark)
        Label5.Text = Translate("Unit", LanguageMark)
        Label6.Text = Translate("Barcode", LanguageMark)
        Label7.Text = Translate("SalePrice", LanguageMark)
        Label8.Text = Translate("CostPrice", LanguageMark)
        Label9.Text = Translate("Description", LanguageMark)
        Label10.Text = Translate("Class", LanguageMark)
        Label11.Text = Translate("Location", LanguageMark)
        Label13.Visible = False
        TextBox11.Visible = False

    End Function

    ''' <summary>
    ''' Shows where the picked file sits in the list, along with its last write day and size. Label2
    ''' shows year/month/day without zero padding, followed by the size text.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim Iselct As Integer
        Dim p1 As String
        Iselct = ListView1.SelectedIndices.Count
        If Iselct <= 0 Then Exit Sub
        If Iselct > 0 Then
            ' SelectedFile picks the file for the import menu items. It stays 0 until a selection is
            ' made, so they open the first file; after a folder change it is -1 until a file is
            ' picked, and an empty list or -1 throws into their Catch.
            SelectedFile = ListView1.FocusedItem.Index
            p1 = Translate("File", LanguageMark)
            ListView1.Columns.Item(0).Text = p1 & "(xml;txt;csv):" & (SelectedFile + 1) & "/" & ListView1.Items.Count

            ImportFile = CurrentFolder & "\" & ListView1.Items.Item(SelectedFile).SubItems.Item(0).Text
            Dim Dirlabeltime() As String = New String(4) {}
            Dirlabeltime(0) = File.GetLastWriteTime(ImportFile).Date.Year.ToString
            Dirlabeltime(1) = "/"
            Dirlabeltime(2) = File.GetLastWriteTime(ImportFile).Date.Month.ToString
            Dirlabeltime(3) = "/"
            Dirlabeltime(4) = File.GetLastWriteTime(ImportFile).Date.Day.ToString
            p1 = Dirlabeltime(0) & Dirlabeltime(1) & Dirlabeltime(2) & Dirlabeltime(3) & Dirlabeltime(4)
            Dim m_StreamReader As StreamReader
            m_StreamReader = New StreamReader(ImportFile, System.Text.Encoding.Default)
            Dim bytesize As Int32 = m_StreamReader.BaseStream.Length
            m_StreamReader.Close()
            ' The size is split into whole kilobytes and a remainder. For example, 5000 bytes
            ' gives D2 = Fix(4.88) = 4 and D1 = 904, shown as "4KB  904Bytes". A file under 1024
            ' bytes shows only its byte count.
            Dim D1 As Integer = bytesize Mod 1024
            Dim D2 As Integer = Fix(bytesize / 1024)
            If D2 > 0 Then
                p1 = p1 & "   " & D2 & "KB  " & D1 & "Bytes"
            Else
                p1 = p1 & "   " & bytesize & "Bytes"
            End If
            Label2.Text = p1

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the file list for the chosen node and resets SelectedFile. The node index also goes
    ''' into Lview2, which WriteProduct sets again before it is used for writing.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect

        Lview2 = e.Node.Index
        FullDir = e.Node.FullPath
        ' FullPath starts with the root node's text, so a prefix restores an absolute path. For
        ' example, "\Storage" & "\" & "Data\Sub" gives "\Storage\Data\Sub". Any path that contains
        ' "My Documents" takes the emptied FillerDir2 prefix instead.
        If FullDir.IndexOf("My Documents") >= 0 Then CurrentFolder = FillerDir2 & "\" & FullDir Else CurrentFolder = FillerDir0 & "\" & FullDir
        Dim p1 As FileInfo
        Dim dir As New DirectoryInfo(CurrentFolder)
        ListView1.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular)
        ListView1.FullRowSelect = True
        ListView1.Items.Clear()
        SelectedFile = -1

        For Each p1 In dir.GetFiles("*.txt")
            Dim Lditem As String() = New String(0) {}
            Lditem(0) = p1.Name
            ListView1.Items.Add(New ListViewItem(Lditem))
        Next
        For Each p1 In dir.GetFiles("*.csv")
            Dim Lditem As String() = New String(0) {}
            Lditem(0) = p1.Name
            ListView1.Items.Add(New ListViewItem(Lditem))
        Next

        For Each p1 In dir.GetFiles("*.xml")
            Dim Lditem As String() = New String(0) {}
            Lditem(0) = p1.Name
            ListView1.Items.Add(New ListViewItem(Lditem))
        Next

        ListView1.Columns.Item(0).Text = Translate("File", LanguageMark) & "(xml;txt;csv):" & ListView1.Items.Count
    End Sub
    ''' <summary>
    ''' Draws a preview of up to five rows into ListBitmap through DataDrawNo(0). DisplayText(0..4) receive
    ''' the rows as "W~" followed by each cell and "~", for example "W~A01~Pen~". DisplayText(5)
    ''' receives the column count.
    ''' </summary>
    Private Sub InitDraw3()
        Dim mystyle, iw1 As Integer

        Dim Graff As System.Drawing.Graphics
        Dim rd As New System.Random
        Dim Price1 As Long
        Dim w0 As Double
        Dim wako, ii1 As Integer
        Dim wako1 As Double
        Dim OverSeq As Integer

        Dim lq1, lq2, strPrice As String
        iw1 = 0
        ' All six slots are cleared first, so rows from a previously previewed file do not linger
        ' when the new file has fewer rows.
        For iw1 = 0 To 5
            DisplayText(iw1) = ""
        Next

        ListBitmap = Nothing
        ' A fresh 720 by 120 bitmap is made for each preview. HScrollBar1 shifts it in 240-pixel
        ' steps, one third of its width.
        ListBitmap = New System.Drawing.Bitmap(720, 120)

        ' These shared values are assigned before DataDraw draws. TileWidth and TileHeight match
        ' the bitmap size, and InitDraw2 differs only in DrawMode.
        DrawMode = 2 : iw1 = 0
        OverSeqGameNo = 1
        QuantityNO = 1
        TileWidth = 720 : TileHeight = 120

        'Data number
        DisplayText(5) = CStr(m_DataSet4.Tables(0).Columns.Count)
        Dim iStartColum, iEndColum As Integer
        iStartColum = 0
        ' Leaving at row index 4 caps the preview at five rows. DisplayText(5) holds the column
        ' count, and an XML table with more rows would otherwise write over it.
        For iRowNo As Integer = 0 To m_DataSet4.Tables(0).Rows.Count - 1

            Dim strValue As String
            strValue = "W~"
            For iColumnNo As Integer = 0 To m_DataSet4.Tables(0).Columns.Count - 1
                strValue = strValue & m_DataSet4.Tables(0).Rows(iRowNo).Item(iColumnNo) & "~"

            Next
            DisplayText(iRowNo) = strValue
            If iRowNo = 4 Then
                Exit For
            End If
        Next
        iStartColum = 0
        iw1 = 0
        DataDrawNo(iw1) = New DataDraw(iw1)
        DataDrawNo(iw1).setLocation(iStartColum)

        ' The Graphics object is disposed after drawing, while the bitmap stays alive as
        ' PictureBox1's image.
        Graff = Graphics.FromImage(ListBitmap)
        DataDrawNo(iw1).draw(Graff)

        PictureBox1.Image = ListBitmap
        Graff.Dispose()

    End Sub

    ''' <summary>
    ''' Done in the file view closes and releases the form. The mapping view's Done, MenuItem14,
    ''' only returns to the file list.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Close()
        Dispose()
    End Sub
    ''' <summary>
    ''' Same as InitDraw3 except that DrawMode = 3.
    ''' </summary>
    Private Sub InitDraw2()
        Dim mystyle, iw1 As Integer

        Dim Graff As System.Drawing.Graphics
        Dim rd As New System.Random
        Dim Price1 As Long
        Dim w0 As Double
        Dim wako, ii1 As Integer
        Dim wako1 As Double
        Dim OverSeq As Integer

        Dim lq1, lq2, strPrice As String
        iw1 = 0
        For iw1 = 0 To 5
            DisplayText(iw1) = ""
        Next

        ListBitmap = Nothing
        ListBitmap = New System.Drawing.Bitmap(720, 120)

        DrawMode = 3 : iw1 = 0
        OverSeqGameNo = 1
        QuantityNO = 1
        TileWidth = 720 : TileHeight = 120

        'Data number
        DisplayText(5) = CStr(m_DataSet4.Tables(0).Columns.Count)
        Dim iStartColum, iEndColum As Integer
        iStartColum = 0
        For iRowNo As Integer = 0 To m_DataSet4.Tables(0).Rows.Count - 1

            Dim strValue As String
            strValue = "W~"
            For iColumnNo As Integer = 0 To m_DataSet4.Tables(0).Columns.Count - 1
                strValue = strValue & m_DataSet4.Tables(0).Rows(iRowNo).Item(iColumnNo) & "~"

            Next
            DisplayText(iRowNo) = strValue
            If iRowNo = 4 Then
                Exit For
            End If
        Next
        iStartColum = 0
        iw1 = 0
        DataDrawNo(iw1) = New DataDraw(iw1)
        DataDrawNo(iw1).setLocation(iStartColum)

        Graff = Graphics.FromImage(ListBitmap)
        DataDrawNo(iw1).draw(Graff)

        PictureBox1.Image = ListBitmap
        Graff.Dispose()

    End Sub
    ''' <summary>
    ''' Loads the saved column mapping into the boxes. The file has 11 lines in the order
    ''' MenuItem19_Click writes them: TextBox1 to TextBox9, TextBox11, then "1" or "0" for
    ''' CheckBox1. The defaults written on first use map box n to column n with the first-row option
    ''' off.
    ''' </summary>
    Public Function Distext()
        Dim MappingFile As String
        MappingFile = OpenDataDirTemp & "\smaryoimporttxt.txt"

        If File.Exists(MappingFile) = False Then
            Dim m_StreamWriter As StreamWriter
            m_StreamWriter = New StreamWriter(MappingFile, False, System.Text.Encoding.Default)
            m_StreamWriter.WriteLine("1")
            m_StreamWriter.WriteLine("2")
            m_StreamWriter.WriteLine("3")
            m_StreamWriter.WriteLine("4")
            m_StreamWriter.WriteLine("5")
            m_StreamWriter.WriteLine("6")
            m_StreamWriter.WriteLine("7")
            m_StreamWriter.WriteLine("8")
            m_StreamWriter.WriteLine("9")
            m_StreamWriter.WriteLine("10")
            m_StreamWriter.WriteLine("0")
            m_StreamWriter.Close()
        End If
        Dim sr2 As New StreamReader(MappingFile, System.Text.Encoding.[Default])
        Dim ih As Integer = 0
        Dim Lab1 As String
        ' Lines past the eleventh fall through the Select and are ignored. A shorter file leaves
        ' the remaining boxes unchanged.
        Do While sr2.Peek() <> -1
            Lab1 = sr2.ReadLine()
            Select Case ih
                Case 0
                    TextBox1.Text = Lab1
                Case 1
                    TextBox2.Text = Lab1
                Case 2
                    TextBox3.Text = Lab1
                Case 3
                    TextBox4.Text = Lab1
                Case 4
                    TextBox5.Text = Lab1
                Case 5
                    TextBox6.Text = Lab1
                Case 6
                    TextBox7.Text = Lab1
                Case 7
                    TextBox8.Text = Lab1
                Case 8
                    TextBox9.Text = Lab1
                Case 9
                    TextBox11.Text = Lab1
                Case 10
                    ' Only the exact text "1" checks the box. Anything else, including " 1",
                    ' clears it.
                    If Lab1 = "1" Then
                        CheckBox1.Checked = True
                    Else
                        CheckBox1.Checked = False
                    End If

            End Select
            ih = ih + 1
        Loop
        sr2.Close()
    End Function
    ''' <summary>
    ''' Import for .csv or .xml. It reads the file into m_DataSet4 for the preview and records in
    ''' ImportKind which writer Start will use. Any failure, including a name with neither extension,
    ''' shows "File cannot open".
    ''' </summary>
    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        Dim p1 As String
        Dim pp As Point

        Try
            ImportFile = CurrentFolder & "\" & ListView1.Items.Item(SelectedFile).SubItems.Item(0).Text
            If File.Exists(ImportFile) = False Then
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If
            ShowWaitCursor()
            ReadLabel()
            SavedTitle = Me.Text
            m_DataSet4 = New DataSet
            Dim mm1 As Integer = 0
            ' The extension test is a case-insensitive substring match at an index above 0. So
            ' "Sales.CSV" counts, while a name that begins with ".csv" does not.
            If ImportFile.ToLower.IndexOf(".csv") > 0 Then
                mm1 = mm1 + 1
                ReadCsv()
                ImportKind = 1
            End If
            If ImportFile.ToLower.IndexOf(".xml") > 0 Then
                mm1 = mm1 + 1
                ' ReadXml on the new DataSet builds its tables from the document. The preview and
                ' ReadXmlWrite use only Tables(0).
                m_DataSet4.Clear()
                m_DataSet4.ReadXml(ImportFile)
                ImportKind = 0
            End If

            If mm1 = 0 Then
                HideWaitCursor()
                Me.Text = SavedTitle
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If

            ' The mapping panel is moved to the top-left corner and shown in place of the file
            ' view.
            pp.X = 0
            pp.Y = 0
            Panel3.Location = pp
            Panel3.Visible = True : Panel1.Visible = False
            Menu = MainMenu3

            MenuItem14.Text = Translate("Done", LanguageMark)
            MenuItem15.Text = Translate("Menu", LanguageMark)
            MenuItem19.Text = Translate("Start", LanguageMark)
            MenuItem3.Text = Translate("No repeat overwrite(Checked)", LanguageMark)

            ' InitDraw3 needs Tables(0). A CSV with no lines produces no table, so this call
            ' throws and the Catch reports that the file cannot open.
            InitDraw3()
            Distext()
            TextBox1.Focus()
            HideWaitCursor()
        Catch ex As System.Exception
            ' 错误处理代码
            HideWaitCursor()
            p1 = Translate("File cannot open", LanguageMark)
            MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)

        End Try

    End Sub
    ''' <summary>
    ''' Import for .txt with quoted fields. It parses with the quote-aware ReadCsv and sets
    ''' ImportKind 2, so Start writes with ReadCsvWrite. ImportKind is assigned only after InitDraw3
    ''' succeeds, so a failed preview leaves the previous kind in place.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim p1 As String
        Dim pp As Point
        Try
            ImportFile = CurrentFolder & "\" & ListView1.Items.Item(SelectedFile).SubItems.Item(0).Text
            If File.Exists(ImportFile) = False Then
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If
            ShowWaitCursor()
            ReadLabel()
            m_DataSet4 = New DataSet
            SavedTitle = Me.Text
            Dim mm1 As Integer = 0
            If ImportFile.ToLower.IndexOf(".txt") > 0 Then
                mm1 = mm1 + 1
                ReadCsv()
            End If

            If mm1 = 0 Then
                HideWaitCursor()
                Me.Text = SavedTitle
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If
            pp.X = 0
            pp.Y = 0
            Panel3.Location = pp
            Panel3.Visible = True : Panel1.Visible = False
            Menu = MainMenu3

            MenuItem14.Text = Translate("Done", LanguageMark)
            MenuItem15.Text = Translate("Menu", LanguageMark)
            MenuItem19.Text = Translate("Start", LanguageMark)
            MenuItem3.Text = Translate("No repeat overwrite(Checked)", LanguageMark)
            InitDraw3()
            ImportKind = 2
            Distext()
            TextBox1.Focus()
            HideWaitCursor()
        Catch ex As System.Exception
            ' 错误处理代码
            HideWaitCursor()
            p1 = Translate("File cannot open", LanguageMark)
            MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
        End Try

    End Sub
    ''' <summary>
    ''' Quote-aware preview parser. A first pass counts lines into P7 and Crecord for the progress
    ''' text, and ReadSep then picks "," or "~". After that, up to five records are parsed into
    ''' Tables(0), whose columns are named "1", "2" and so on and sized by the first record.
    ''' </summary>
    Public Function ReadCsv()
        Dim Lj As Short
        Dim P9, P7, P1, P6, L1, L3, L5 As Integer
        Dim S9, S20, S10, S0, Si10 As String
        Dim m_StreamReader As StreamReader
        m_StreamReader = File.OpenText(ImportFile)
        Dim Ss2(50) As String
        L3 = 0
        L5 = 1
        P7 = 0
        Do While m_StreamReader.Peek() <> -1
            S20 = m_StreamReader.ReadLine()
            P7 = P7 + 1
        Loop
        m_StreamReader.Close()
        Crecord = P7
        Si10 = ","
        Si10 = ReadSep(Si10)

        m_StreamReader = New StreamReader(ImportFile, System.Text.Encoding.Default)
        Do While m_StreamReader.Peek() <> -1 And L5 < 6
            For Lj = 0 To 50
                Ss2(Lj) = ""
            Next
            S20 = m_StreamReader.ReadLine()
            P9 = 0
            P1 = 0
            P6 = 0

            L1 = 0
            S9 = ""
            ' A field is quoted only when its first character is a quote. Inside it, a separator
            ' ends the field only right after a quote, and the outer quotes are then removed.
            ' Example with ",": A01,"Pen, blue",1.50 gives A01, Pen, blue and 1.50. Doubled quotes
            ' inside a field are kept as written.
            Do
                For Lj = 0 To S20.Length - 1
                    S10 = S20.Substring(Lj, 1)
                    If P1 = 0 And S10 = """" Then
                        L1 = 1
                    End If
                    P1 = P1 + 1
                    L3 = 0
                    If S10 = Si10 And L1 = 0 Then
                        Ss2(P6) = S9
                        P6 = P6 + 1
                        P1 = 0
                        L3 = 1
                        S9 = ""
                    End If
                    If S10 = Si10 And L1 = 1 And S0 = """" Then
                        Ss2(P6) = S9.Substring(1, S9.Length - 2)
                        P6 = P6 + 1
                        P1 = 0
                        L3 = 1
                        L1 = 0
                        S9 = ""
                    End If

                    If L3 = 0 Then S9 = S9 & S10
                    S0 = S10
                Next
                ' At the end of a line, an open quoted field whose last character is not a quote
                ' continues on the next line, joined by a space in place of the line break. L5
                ' counts that extra line, so continuation lines use up the five-line preview
                ' limit. If the file ends inside such a field, ReadLine returns Nothing and this
                ' line throws.
                If L1 = 0 Then
                    P9 = 1
                Else
                    If S10 = """" Then
                        P9 = 1
                    Else
                        P9 = 0
                        S20 = m_StreamReader.ReadLine().ToString()
                        L5 = L5 + 1
                        S20 = " " & S20
                    End If
                End If
            Loop Until P9 = 1
            ' The last field is stored here because no separator follows it. A line ending in a
            ' separator therefore gets a trailing empty field, which ReadCsv1 does not add.
            If L1 = 0 Then
                Ss2(P6) = S9
                P6 = P6 + 1
                P1 = 0
            End If
            If L1 = 1 And S0 = """" Then
                Ss2(P6) = S9.Substring(1, S9.Length - 2)
                P6 = P6 + 1
                P1 = 0

            End If

            ' The table is created once, from the first record's field count. A later record with
            ' more fields throws in Item(Lj), which the menu handler reports as a file that cannot
            ' open. A record with fewer fields leaves the remaining columns null.
            If m_DataSet4.Tables.Count = 0 Then
                Dim tb As New DataTable("Time")
                For Lj = 1 To P6
                    tb.Columns.Add(New DataColumn(Lj, System.Type.GetType("System.String")))
                Next
                m_DataSet4.Tables.Add(tb)
            End If

            Dim workrow As DataRow = m_DataSet4.Tables(0).NewRow
            For Lj = 0 To P6 - 1
                workrow.Item(Lj) = Ss2(Lj)
            Next
            m_DataSet4.Tables(0).Rows.Add(workrow)
            ' Shows records read over total lines. The caller restores the title from
            ' SavedTitle.
            Me.Text = L5 & "/" & P7
            L5 = L5 + 1
        Loop
        m_StreamReader.Close()
        m_DataSet4.AcceptChanges()
    End Function
    ''' <summary>
    ''' Import for .txt split on "," or "~" as ReadSep decides, with SplitOnTab = 0. It sets
    ''' ImportKind 3, so Start writes with ReadCsv1Write.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim p1 As String
        Dim pp As Point
        Try
            ImportFile = CurrentFolder & "\" & ListView1.Items.Item(SelectedFile).SubItems.Item(0).Text
            If File.Exists(ImportFile) = False Then
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If
            ShowWaitCursor()
            ReadLabel()
            SavedTitle = Me.Text
            m_DataSet4 = New DataSet
            Dim mm1 As Integer = 0
            If ImportFile.ToLower.IndexOf(".txt") > 0 Then
                mm1 = mm1 + 1
                SplitOnTab = 0
                ReadCsv1()
            End If

            If mm1 = 0 Then
                HideWaitCursor()
                Me.Text = SavedTitle
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If

            pp.X = 0
            pp.Y = 0
            Panel3.Location = pp
            Panel3.Visible = True : Panel1.Visible = False
            Menu = MainMenu3

            MenuItem14.Text = Translate("Done", LanguageMark)
            MenuItem15.Text = Translate("Menu", LanguageMark)
            MenuItem19.Text = Translate("Start", LanguageMark)
            MenuItem3.Text = Translate("No repeat overwrite(Checked)", LanguageMark)

            InitDraw3()
            ImportKind = 3
            Distext()
            TextBox1.Focus()
            HideWaitCursor()
        Catch ex As System.Exception
            ' 错误处理代码
            HideWaitCursor()
            p1 = Translate("File cannot open", LanguageMark)
            MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)

        End Try
    End Sub
    ''' <summary>
    ''' Import for .txt split on tab. SplitOnTab = 1 selects tab in ReadCsv1 and ReadCsv1Write.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Dim p1 As String
        Dim pp As Point
        Try
            ImportFile = CurrentFolder & "\" & ListView1.Items.Item(SelectedFile).SubItems.Item(0).Text
            If File.Exists(ImportFile) = False Then
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If
            ShowWaitCursor()
            ReadLabel()
            SavedTitle = Me.Text
            m_DataSet4 = New DataSet
            Dim mm1 As Integer = 0
            If ImportFile.ToLower.IndexOf(".txt") > 0 Then
                SplitOnTab = 1
                mm1 = mm1 + 1
                ReadCsv1()
            End If

            If mm1 = 0 Then
                HideWaitCursor()
                Me.Text = SavedTitle
                p1 = Translate("File cannot open", LanguageMark)
                MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If

            pp.X = 0
            pp.Y = 0
            Panel3.Location = pp
            Panel3.Visible = True : Panel1.Visible = False
            Menu = MainMenu3

            MenuItem14.Text = Translate("Done", LanguageMark)
            MenuItem15.Text = Translate("Menu", LanguageMark)
            MenuItem19.Text = Translate("Start", LanguageMark)
            MenuItem3.Text = Translate("No repeat overwrite(Checked)", LanguageMark)

            InitDraw3()
            ImportKind = 4
            Distext()
            TextBox1.Focus()
            HideWaitCursor()
        Catch ex As System.Exception
            ' 错误处理代码
            HideWaitCursor()
            p1 = Translate("File cannot open", LanguageMark)
            MsgBox(p1, MsgBoxStyle.OKOnly, MessageTitle)

        End Try
    End Sub
    ''' <summary>
    ''' Preview parser for plain .txt. It reads at most five lines and splits them on the ReadSep
    ''' separator when SplitOnTab = 0, or on tab when SplitOnTab = 1. Quotes are kept as ordinary text.
    ''' </summary>
    Public Function ReadCsv1()
        Dim Lj As Int16
        Dim P9, P1, P6, L1, L2, P7, L5 As Integer
        Dim S9, S0, Si10, S10Ma As String
        Dim m_StreamReader As StreamReader
        m_StreamReader = File.OpenText(ImportFile)
        Dim Ss2(50) As String
        L1 = 0
        L5 = 1
        P7 = 0
        Do While m_StreamReader.Peek() <> -1
            strLongString = m_StreamReader.ReadLine()
            P7 = P7 + 1
        Loop
        m_StreamReader.Close()
        Crecord = P7
        Si10 = ","
        Si10 = ReadSep(Si10)


        m_StreamReader = New StreamReader(ImportFile, System.Text.Encoding.Default)
        Do While m_StreamReader.Peek() <> -1 And L5 < 6
            For Lj = 0 To 50
                Ss2(Lj) = ""
            Next
            strLongString = m_StreamReader.ReadLine()
            P9 = 0
            P1 = 0
            P6 = 0

            L2 = 0
            S9 = ""
            ' The separator is chosen for each line. ReadSep returns "," or "~", and vbTab is the
            ' tab character.
            If SplitOnTab = 0 Then S10Ma = Si10 Else S10Ma = vbTab
            ' L1 is reset for every character, so after the loop it shows whether the last
            ' character was a separator. "A01,Pen,,1.50" gives four fields with an empty third,
            ' while "A01,Pen," gives only two.
            For Lj = 0 To strLongString.Length - 1
                S0 = strLongString.Substring(Lj, 1)
                P1 = P1 + 1
                L1 = 0

                If S0 = S10Ma Then
                    Ss2(P6) = S9
                    P6 = P6 + 1
                    P1 = 0
                    L1 = 1
                    S9 = ""
                End If
                If L1 = 0 Then S9 = S9 & S0
            Next
            If L1 = 0 Then
                Ss2(P6) = S9
                P6 = P6 + 1
                P1 = 0
            End If
            ' m_DataSet4 is new for each import, so the first line alone defines the columns, just
            ' as in ReadCsv.
            If L5 = 1 Then
                Dim tb As New DataTable("Time")
                For Lj = 1 To P6
                    tb.Columns.Add(New DataColumn(Lj, System.Type.GetType("System.String")))
                Next
                m_DataSet4.Tables.Add(tb)
            End If

            Dim workrow As DataRow = m_DataSet4.Tables(0).NewRow
            For Lj = 0 To P6 - 1
                workrow.Item(Lj) = Ss2(Lj)
            Next
            m_DataSet4.Tables(0).Rows.Add(workrow)
            Me.Text = L5 & "/" & P7
            L5 = L5 + 1
        Loop
        m_StreamReader.Close()
        m_DataSet4.AcceptChanges()
    End Function
    ''' <summary>
    ''' Chooses the separator by looking only at the third line (index 2). It returns "~" when that
    ''' line has two or more tildes, otherwise ",". Example: "A01~Pen~1.50" gives "~". A file with
    ''' fewer than three lines, or a third line that starts with "~", gives ",".
    ''' </summary>
    Public Function ReadSep(ByVal St1 As String) As String
        Dim L0, L1, L9, L5 As Integer
        Dim ST2 As String
        ST2 = ","
        L5 = 0
        Dim m_StreamReader As StreamReader
        m_StreamReader = New StreamReader(ImportFile, System.Text.Encoding.[Default])
        Do While m_StreamReader.Peek() <> -1 And L9 < 3
            strLongString = m_StreamReader.ReadLine()
            If L9 = 2 Then
                If strLongString.IndexOf("~") > 0 Then
                    L0 = 0
                    Do
                        L1 = strLongString.IndexOf("~", L0)
                        If L1 > 0 Then
                            L5 = L5 + 1
                            L0 = L1 + 1
                        End If

                    Loop While L1 >= 0

                End If

            End If
            L9 = L9 + 1
        Loop
        m_StreamReader.Close()

        If L5 >= 2 Then
            ST2 = "~"
        End If
        Return ST2
    End Function
    ''' <summary>
    ''' Done in the mapping view. It returns to the file list and restores the caption saved before
    ''' parsing, while m_DataSet4 and ImportKind keep their values.
    ''' </summary>
    Private Sub MenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Menu = MainMenu1

        Panel3.Visible = False : Panel1.Visible = True
        TreeView1.Visible = True
        ListView1.Visible = True
        ListView1.Focus()
        Me.Text = SavedTitle
    End Sub
    ''' <summary>
    ''' Writer for XML. Each row of the first table becomes one product, and the table's column
    ''' order defines the 1-based numbers in the mapping boxes. At most 51 columns fit in RowFields.
    ''' </summary>
    Public Function ReadXmlWrite()
        Dim L1, L0 As Integer
        Dim Lj As Int16
        Dim P6 As Integer = 0
        Dim L5 As Integer = 1
        Dim P7 As Integer = 0
        ' Each cell is taken with ToString, so a DBNull cell becomes an empty string. A table
        ' wider than 51 columns throws on RowFields. Every row is written, and the first-row
        ' option is not read here.
        For L0 = 0 To m_DataSet4.Tables(0).Rows.Count - 1
            For Lj = 0 To 50
                RowFields(Lj) = ""
            Next
            For L1 = 0 To m_DataSet4.Tables(0).Columns.Count - 1


                RowFields(L1) = m_DataSet4.Tables(0).Rows(L0).Item(L1).ToString()

            Next
            WriteProduct()
            ' Progress shows rows written over total rows, for example "7/40".
            Me.Text = L5 & "/" & m_DataSet4.Tables(0).Rows.Count
            L5 = L5 + 1
        Next
    End Function
    ''' <summary>
    ''' Writer for CSV and quoted text. It parses every line the same way as ReadCsv, without
    ''' building a table, and calls WriteProduct for each record but the first when CheckBox1 is
    ''' checked.
    ''' </summary>
    Public Function ReadCsvWrite()
        Dim L1 As Integer
        Dim Lj As Int16
        Dim P9, P7, P1, P6, L4, L5, L3 As Integer
        Dim S9, S20, S10, S13, Si10 As String
        Dim m_StreamReader As StreamReader
        Dim m_StreamReader1 As StreamReader
        m_StreamReader = File.OpenText(ImportFile)

        L4 = 0
        L5 = 1
        P7 = 0
        ' This pass only counts lines into P7, the denominator of the progress text.
        Do While m_StreamReader.Peek() <> -1
            S20 = m_StreamReader.ReadLine()
            P7 = P7 + 1
        Loop
        m_StreamReader.Close()
        Si10 = ","
        Si10 = ReadSep(Si10)
        m_StreamReader1 = New StreamReader(ImportFile, System.Text.Encoding.Default)
        ' Unlike ReadCsv, there is no five-line limit: every record in the file reaches the header
        ' test below. S13 holds the previous character, the role S0 has in ReadCsv.
        Do While m_StreamReader1.Peek() <> -1
            For Lj = 0 To 50
                RowFields(Lj) = ""
            Next

            S20 = m_StreamReader1.ReadLine()
            P9 = 0
            P1 = 0
            P6 = 0

            L3 = 0
            S9 = ""
            Do
                For Lj = 0 To S20.Length - 1
                    S10 = S20.Substring(Lj, 1)
                    If P1 = 0 And S10 = """" Then
                        L3 = 1
                    End If
                    P1 = P1 + 1
                    L4 = 0
                    If S10 = Si10 And L3 = 0 Then
                        RowFields(P6) = S9
                        P6 = P6 + 1
                        P1 = 0
                        L4 = 1
                        S9 = ""
                    End If
                    If S10 = Si10 And L3 = 1 And S13 = """" Then
                        RowFields(P6) = S9.Substring(1, S9.Length - 2)
                        P6 = P6 + 1
                        P1 = 0
                        L4 = 1
                        L3 = 0
                        S9 = ""
                    End If

                    If L4 = 0 Then S9 = S9 & S10
                    S13 = S10
                Next
                If L3 = 0 Then
                    P9 = 1
                Else
                    If S10 = """" Then
                        P9 = 1
                    Else
                        P9 = 0
                        S20 = m_StreamReader1.ReadLine().ToString()
                        L5 = L5 + 1
                        S20 = " " & S20
                    End If
                End If
            Loop Until P9 = 1
            If L3 = 0 Then
                RowFields(P6) = S9
                P6 = P6 + 1
                P1 = 0
            End If
            If L3 = 1 And S13 = """" Then
                RowFields(P6) = S9.Substring(1, S9.Length - 2)
                P6 = P6 + 1
                P1 = 0
            End If
            ' L1 is 0 only for the first record, so a checked CheckBox1 skips just that record,
            ' even when it spans several lines.
            If CheckBox1.Checked = False Or L1 = 1 Then WriteProduct()
            L1 = 1

            ' L5 counts physical lines, continuation lines included, so the progress ends at P7.
            Me.Text = L5 & "/" & P7
            L5 = L5 + 1
        Loop
        m_StreamReader1.Close()
    End Function
    ''' <summary>
    ''' Writer for plain .txt. It splits like ReadCsv1, on the ReadSep separator or on tab when
    ''' SplitOnTab = 1. S10 holds the separator here. A checked CheckBox1 skips the first line.
    ''' </summary>
    Public Function ReadCsv1Write()
        Dim L1 As Integer
        Dim Lj As Int16
        Dim P9, P1, P6, L4, L5, P7 As Integer
        Dim S9, S20, S10, S13, S10Ma As String
        Dim m_StreamReader As StreamReader
        m_StreamReader = File.OpenText(ImportFile)
        Dim m_StreamReader1 As StreamReader
        L4 = 0
        L5 = 1
        P7 = 0
        Do While m_StreamReader.Peek() <> -1
            strLongString = m_StreamReader.ReadLine()
            P7 = P7 + 1
        Loop
        m_StreamReader.Close()
        S10 = ","
        S10 = ReadSep(S10)
        m_StreamReader1 = New StreamReader(ImportFile, System.Text.Encoding.Default)
        ' Each line is one record, and quotes get no special handling.
        Do While m_StreamReader1.Peek() <> -1

            For Lj = 0 To 50
                RowFields(Lj) = ""
            Next
            strLongString = m_StreamReader1.ReadLine()
            P9 = 0
            P1 = 0
            P6 = 0

            L1 = 0
            S9 = ""
            If SplitOnTab = 0 Then S10Ma = S10 Else S10Ma = vbTab
            For Lj = 0 To strLongString.Length - 1
                S13 = strLongString.Substring(Lj, 1)
                P1 = P1 + 1
                L4 = 0
                If S13 = S10Ma Then
                    RowFields(P6) = S9
                    P6 = P6 + 1
                    P1 = 0
                    L4 = 1
                    S9 = ""
                End If
                If L4 = 0 Then S9 = S9 & S13
            Next
            ' L4 is reset for every character, so a line ending in the separator stores no
            ' trailing empty field.
            If L4 = 0 Then
                RowFields(P6) = S9
                P6 = P6 + 1
                P1 = 0
            End If

            ' L5 counts lines from 1, so only the first line is skipped when CheckBox1 is checked.
            If CheckBox1.Checked = False Or L5 > 1 Then WriteProduct()

            Me.Text = L5 & "/" & P7
            L5 = L5 + 1
        Loop
        m_StreamReader1.Close()
    End Function
    ''' <summary>
    ''' Builds and stores one record from RowFields in the form "^number
    ''' ~|barcode~name~unit~sale~cost~class~location~description~". With DecimalPlaces 2 an example
    ''' is "^A01 ~|6901~Pen~pcs~1.50~1.00~~~~". A row whose number is empty after cleaning is
    ''' skipped without error.
    ''' </summary>
    Public Function WriteProduct()
        Dim L1, L0, Lj, Lf As Integer
        Dim LLtext As Integer
        Dim LLtext1, LLm3 As String
        Dim strContent1, strContent2, strContent3, strContent4, strContent5, strContent6, strContent7, strContent8, strContent9 As String
        Dim Lc1 As String = ""
        Dim LLtext8, LLtext9 As String
        Dim LLfl1 As Double
        ' Builds one product record from the current row in RowFields. L0 walks the fields in record
        ' order, not screen order: number, barcode, name, unit, sale price, cost price, class,
        ' location, description. Each field is read from the mapping box beside its label.
        For L0 = 1 To 9
            LLtext8 = "" : LLtext9 = ""
            Select Case L0
                Case 1
                    LLm3 = TextBox1.Text
                Case 2
                    LLm3 = TextBox4.Text
                Case 3
                    LLm3 = TextBox2.Text
                Case 4
                    LLm3 = TextBox3.Text
                Case 5
                    LLm3 = TextBox5.Text
                Case 6
                    LLm3 = TextBox6.Text
                Case 7
                    LLm3 = TextBox8.Text
                Case 8
                    LLm3 = TextBox9.Text
                Case 9
                    LLm3 = TextBox7.Text
            End Select

            ' A mapping box holds 1-based column numbers. Digits build a number, and any other
            ' character closes it, emitting the pending literal text followed by RowFields(number - 1).
            ' Example: "1 2" gives column 1, a space, then column 2. Literal text after the last
            ' number is not emitted, and an empty box yields an empty field.
            LLtext1 = ""
            For Lj = 0 To LLm3.Length - 1
                LLtext = Asc(LLm3.Substring(Lj, 1))
                If LLtext >= 48 And LLtext <= 57 Then
                    LLtext1 = LLtext1 & LLm3.Substring(Lj, 1)
                Else
                    If LLtext1 <> "" Then
                        ' Column numbers must be 1 to 51, the bounds of RowFields. Otherwise this
                        ' throws and ends the whole import in the caller's Catch.
                        Lf = CInt(LLtext1)
                        LLtext9 = LLtext9 & LLtext8 & RowFields(Lf - 1)
                        LLtext8 = ""
                    End If
                    LLtext8 = LLtext8 & LLm3.Substring(Lj, 1)
                    LLtext1 = ""
                End If
            Next

            If LLtext1 <> "" Then
                Lf = CInt(LLtext1)
                LLtext9 = LLtext9 & LLtext8 & RowFields(Lf - 1)
                LLtext8 = ""
            End If

            ' '^' and '|' are removed because they mark where a record and its barcode begin,
            ' along with the other listed characters. If nothing remains, the row is dropped here.
            If L0 = 1 Then
                LLtext9 = LLtext9.Replace("^", "")
                LLtext9 = LLtext9.Replace("/", "")
                LLtext9 = LLtext9.Replace("\", "")
                LLtext9 = LLtext9.Replace("*", "")
                LLtext9 = LLtext9.Replace("&", "")
                LLtext9 = LLtext9.Replace("%", "")
                LLtext9 = LLtext9.Replace("|", "")
                If LLtext9 = "" Then Exit Function

            End If
            ' The barcode loses ".", slashes, "*", "&", "%" and "|" before it is stored after its
            ' "|" marker.
            If L0 = 2 Then
                LLtext9 = LLtext9.Replace(".", "")
                LLtext9 = LLtext9.Replace("/", "")
                LLtext9 = LLtext9.Replace("\", "")
                LLtext9 = LLtext9.Replace("*", "")
                LLtext9 = LLtext9.Replace("&", "")
                LLtext9 = LLtext9.Replace("%", "")
                LLtext9 = LLtext9.Replace("|", "")
            End If
            Select Case L0
                Case 1
                    ' The number is trimmed and followed by a space before "~". That way the key
                    ' "^A01 ~" cannot match inside "^A012 ~", and a shorter number sorts first: in
                    ' "^A ~" against "^A1 ~", space (32) is below "1" (49).
                    Lc1 = "^" & Trim(LLtext9) & " ~"
                    strContent1 = Lc1
                Case 2
                    Lc1 = Lc1 & "|" & LLtext9 & "~"
                Case 3
                    Lc1 = Lc1 & LLtext9 & "~"
                Case 4
                    Lc1 = Lc1 & LLtext9 & "~"
                ' Keeps only "-", "." and digits, which are codes 45 to 57 without 47. So
                ' "$1,234.50" becomes "1234.50" and is formatted with DecimalPlaces places and
                ' grouping on. No digits at all gives "0.00". Text such as "1-2" passes the
                ' filter, but CDbl throws and the import ends in MenuItem19_Click's Catch.
                Case 5
                    LLtext1 = ""
                    For Lj = 0 To LLtext9.Length - 1
                        LLtext = Asc(LLtext9.Substring(Lj, 1))
                        If LLtext >= 45 And LLtext <= 57 And LLtext <> 47 Then
                            LLtext1 = LLtext1 & LLtext9.Substring(Lj, 1)
                        End If
                    Next
                    If LLtext1 = "" Then LLtext9 = "0.00" Else LLfl1 = CDbl(LLtext1) : LLtext9 = FormatNumber(LLfl1, DecimalPlaces, TriState.True, TriState.True, TriState.True)
                    Lc1 = Lc1 & LLtext9 & "~"
                ' The cost price is cleaned and formatted the same way as the sale price.
                Case 6
                    LLtext1 = ""
                    For Lj = 0 To LLtext9.Length - 1
                        LLtext = Asc(LLtext9.Substring(Lj, 1))
                        If LLtext >= 45 And LLtext <= 57 And LLtext <> 47 Then
                            LLtext1 = LLtext1 & LLtext9.Substring(Lj, 1)
                        End If
                    Next
                    If LLtext1 = "" Then LLtext9 = "0.00" Else LLfl1 = CDbl(LLtext1) : LLtext9 = FormatNumber(LLfl1, DecimalPlaces, TriState.True, TriState.True, TriState.True)
                    Lc1 = Lc1 & LLtext9 & "~"
                Case 7
                    Lc1 = Lc1 & LLtext9 & "~"
                Case 8
                    Lc1 = Lc1 & LLtext9 & "~"
                Case 9
                    ' Line breaks become "!!" so the record stays on one CR-terminated line, which
                    ' CountLineEnds and the '^' scans depend on.
                    LLtext9 = LLtext9.Replace(vbCrLf, "!!").Replace(vbLf, "!!")
                    Lc1 = Lc1 & LLtext9 & "~"

            End Select


            LLtext9 = ""
        Next
        Dim InsertOffset As Integer
        ' FindRecordPlace also stores the whole record in NewRecord, which InsertRecordInTemp and
        ' ReplaceRecordInTemp write out, so it must run before them.
        InsertOffset = FindRecordPlace(strContent1, Lc1)
        ' -2 means the number already exists. With MenuItem3 unchecked the row is dropped and the
        ' data file is left as it was.
        If InsertOffset = -2 And MenuItem3.Checked = False Then Exit Function
        If InsertOffset = -2 Then
            ' For overwrite, FindNextRecordStart finds where the old record ends (NextRecordOffset).
            ' ReplaceRecordInTemp then copies everything before FoundOffset, the new record, and
            ' everything from NextRecordOffset on into the temp file.
            FindNextRecordStart(FoundOffset)
            ' ReplaceRecordInTemp writes the new record only when Lview2 = 1. TreeView1_AfterSelect
            ' also assigns Lview2, so it must be set here, right before the call.
            Lview2 = 1
            ReplaceRecordInTemp(FoundOffset)
            ' File.Move does not overwrite an existing file, so the old data file is deleted
            ' first.
            File.Delete(ProductFile)
            File.Move(TempFile, ProductFile)
            Exit Function
        End If
        ' For a new number, InsertOffset is the byte offset of the first record that sorts after it,
        ' or -1 to append at the end.
        InsertRecordInTemp(InsertOffset)
        File.Delete(ProductFile)
        File.Move(TempFile, ProductFile)
        ' Only inserts change the counters, and an overwrite keeps RecordCount. A RecordCount
        ' above 0 tells the next append to copy the existing file first.
        ButtomRecord = ButtomRecord + 1
        RecordCount = RecordCount + 1
        ButtomRecord6 = RecordCount + 1
    End Function
    ''' <summary>
    ''' Builds the temp file with the record in NewRecord inserted at byte offset pg3: bytes [0, pg3),
    ''' the record plus CRLF, then bytes [pg3, end). A negative pg3 appends the record at the end
    ''' instead.
    ''' </summary>
    Public Function InsertRecordInTemp(ByVal pg3 As Integer) As String
        Dim strReadFile3 As String
        Dim strWriteFile3 As String = NewRecord
        Dim strBitLength3 As Integer
        Dim tb1 As Integer
        Dim tb2 As Integer
        Dim mmC1 As Integer
        Dim Lj As Integer

        ' The temp file is deleted first because FileMode.CreateNew below fails if the file
        ' already exists.
        If File.Exists(TempFile) Then
            File.Delete(TempFile)
        End If

        If pg3 >= 0 Then
            strWriteFile3 = strWriteFile3 & vbCrLf
            ' Lengths are measured in UTF-8 bytes because every offset here is a byte offset into
            ' the UTF-8 data file, not a character count.
            Dim tb3 As Integer = Encoding.UTF8.GetBytes(strWriteFile3).Length
            Dim te(tb3) As Byte
            te = Encoding.UTF8.GetBytes(strWriteFile3)
            Dim file As FileStream

            ' Copies the head in 100000-byte blocks. It first copies [0, 100000), then each step
            ' copies the block ending at tb1, or the partial block up to pg3. Example with pg3 =
            ' 250000: [0, 100000), then [100000, 200000), then tb1 = 300000 exceeds pg3 and
            ' [200000, 250000) is copied.
            If pg3 > 100000 Then
                Lj = 0
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim pagelength1(100000) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, 100000)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.CreateNew, FileAccess.Write)
                file.Write(pagelength1, 0, 100000)
                file.Close()
                tb1 = 100000
                Do
                    tb1 = tb1 + 100000
                    If tb1 > pg3 Then
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        tb2 = pg3 - tb1 + 100000
                        Dim pagelength110(tb2) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                        ProductReader.Close()
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, tb2)
                        file.Close()
                    Else
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        Dim pagelength110(100000) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, 100000)
                        ProductReader.Close()
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, 100000)
                        file.Close()
                    End If
                Loop Until tb1 > pg3

            Else
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim pagelength1(pg3) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, pg3)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.CreateNew, FileAccess.Write)
                file.Write(pagelength1, 0, pg3)
                file.Close()

            End If

            file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
            file.Write(te, 0, tb3)
            file.Close()

            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            strBitLength3 = ProductReader.BaseStream.Length
            ProductReader.Close()

            ' The tail uses the same block walk from pg3 to the end. Example with length 260000
            ' and pg3 = 50000: [50000, 150000), then [150000, 250000), then [250000, 260000).
            tb2 = strBitLength3 - pg3
            If tb2 > 100000 Then
                Lj = 0
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(pg3, SeekOrigin.Begin)
                Dim pagelength1(100000) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, 100000)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                file.Write(pagelength1, 0, 100000)
                file.Close()
                tb1 = pg3 + 100000
                Do
                    tb1 = tb1 + 100000
                    If tb1 > strBitLength3 Then
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        tb2 = strBitLength3 - tb1 + 100000
                        Dim pagelength110(tb2) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                        ProductReader.Close()
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, tb2)
                        file.Close()
                    Else
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        Dim pagelength110(100000) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, 100000)
                        ProductReader.Close()
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, 100000)
                        file.Close()
                    End If
                Loop Until tb1 > strBitLength3
            Else
                ' At most 100000 bytes remain, so one read copies the rest of the file.
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(pg3, SeekOrigin.Begin)

                Dim pagelength110(tb2) As Byte
                ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                file.Write(pagelength110, 0, tb2)
                file.Close()
                ProductReader.Close()

            End If

        Else
            ' Append case: pg3 becomes the current file length. When RecordCount is 0 or the file is
            ' missing, the record becomes the whole file.
            If RecordCount > 0 And File.Exists(ProductFile) Then
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                pg3 = ProductReader.BaseStream.Length
                ProductReader.Close()
            Else
                pg3 = 0
            End If
            strWriteFile3 = strWriteFile3 & vbCrLf
            Dim tb3 As Integer = Encoding.UTF8.GetBytes(strWriteFile3).Length
            Dim te(tb3) As Byte
            te = Encoding.UTF8.GetBytes(strWriteFile3)
            Dim file1 As FileStream

            ' The same block walk as the insert case, with pg3 equal to the file length, so the
            ' whole file is copied before the record.
            If pg3 > 100000 Then
                Lj = 0
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim pagelength1(100000) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, 100000)
                ProductReader.Close()
                file1 = New FileStream(TempFile, FileMode.CreateNew, FileAccess.Write)
                file1.Write(pagelength1, 0, 100000)
                file1.Close()
                tb1 = 100000
                Do
                    tb1 = tb1 + 100000
                    If tb1 > pg3 Then
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        tb2 = pg3 - tb1 + 100000
                        Dim pagelength110(tb2) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                        ProductReader.Close()
                        file1 = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file1.Write(pagelength110, 0, tb2)
                        file1.Close()
                    Else
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        Dim pagelength110(100000) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, 100000)
                        ProductReader.Close()
                        file1 = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file1.Write(pagelength110, 0, 100000)
                        file1.Close()
                    End If
                Loop Until tb1 > pg3
            ElseIf pg3 > 0 Then
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim pagelength1(pg3) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, pg3)
                ProductReader.Close()
                file1 = New FileStream(TempFile, FileMode.CreateNew, FileAccess.Write)
                file1.Write(pagelength1, 0, pg3)
                file1.Close()
            End If

            ' With pg3 = 0 the temp file is written by a StreamWriter using Encoding.UTF8, which
            ' puts a three-byte byte order mark before the record. FindRecordPlace and
            ' CountRecordLines start at byte 3 to skip it.
            If pg3 = 0 Then
                Dim sw As New StreamWriter(TempFile, False, System.Text.Encoding.UTF8)
                sw.NewLine = vbCrLf
                sw.WriteLine(NewRecord)
                sw.Close()
            Else
                file1 = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                file1.Write(te, 0, tb3)
                file1.Close()
            End If
        End If
    End Function
    ''' <summary>
    ''' Looks up FSno ("^number ~") in the data file. On a match it returns -2 and sets FoundOffset to
    ''' the byte offset of the matching record. Otherwise it returns the insertion offset from
    ''' FindSequence1, or -1 when no later record exists or the file is absent.
    ''' </summary>
    Public Function FindRecordPlace(ByVal FSno As String, ByVal S6 As String) As Integer
        Dim strBitLength3, tb1, tb2, mmC1, LL4 As Integer
        Dim Cr1, ln1 As Byte()
        Dim LL1, LL3 As Object
        Dim crbf(1) As Byte  'return carriage
        crbf = System.Text.Encoding.UTF8.GetBytes(vbCr)
        Dim lnbf(1) As Byte  'linefeed
        lnbf = System.Text.Encoding.UTF8.GetBytes(vbLf)
        Dim RtNext(1) As Byte
        NewRecord = S6
        ' The key is compared as UTF-8 bytes because the data file is searched as raw bytes.
        LL3 = Encoding.UTF8.GetBytes(FSno).Length
        Dim FirstSer(LL3) As Byte
        FirstSer = System.Text.Encoding.UTF8.GetBytes(FSno)
        Dim pagelength2(100000) As Byte
        tb2 = 0
        tb1 = 0
        LL4 = -1
        ShowWaitCursor()
        If ButtomRecord >= 0 And File.Exists(ProductFile) Then
            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            tb1 = ProductReader.BaseStream.Length
            ProductReader.Close()
            LL1 = 3
            LL4 = -1
            ' Reads 100000-byte windows starting at byte 3 and advancing by 99950, so neighbouring
            ' windows overlap by 50 bytes and a key of up to 50 bytes that straddles a boundary is
            ' still seen whole. Example: a match at index 500 of the first window leaves LL1 =
            ' 99953, so FoundOffset = 99953 - 99950 + 500 = 503.
            Do
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(LL1, SeekOrigin.Begin)
                ProductReader.BaseStream.Read(pagelength2, 0, 100000)
                ProductReader.Close()
                LL4 = FindSequence(pagelength2, FirstSer)
                LL1 = LL1 + 99950
            Loop Until LL4 >= 0 Or LL1 >= tb1
            If LL4 >= 0 Then
                FoundOffset = LL1 - 99950 + LL4
                Return -2

            End If
            ' This second pass runs only for a new number. FindSequence1 finds the first record
            ' that sorts after it, using the same windows and offset arithmetic.
            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            tb1 = ProductReader.BaseStream.Length
            ProductReader.Close()
            LL1 = 3
            LL4 = -1
            Do
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(LL1, SeekOrigin.Begin)
                ProductReader.BaseStream.Read(pagelength2, 0, 100000)
                ProductReader.Close()
                LL4 = FindSequence1(pagelength2, FirstSer)
                LL1 = LL1 + 99950
            Loop Until LL4 >= 0 Or LL1 >= tb1
            If LL4 >= 0 Then
                LL4 = LL1 - 99950 + LL4

            End If
        End If
        Return LL4
    End Function
    ''' <summary>
    ''' Sets NextRecordOffset to the offset of the first '^' after pg3, which is the start of the next record,
    ''' or to the file length when none follows. Example: an old record at 503 with the next one at
    ''' 560 gives NextRecordOffset = 560, so the old record and its CRLF are both replaced.
    ''' </summary>
    Public Function FindNextRecordStart(ByVal pg3 As Integer) As String
        Dim tb1 As Integer
        Dim pagelength110() As Byte
        Dim t5 As Byte() = New Byte(1) {}

        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
        tb1 = ProductReader.BaseStream.Length
        ProductReader.Close()
        t5 = System.Text.Encoding.UTF8.GetBytes("^")
        ' Starts one byte after pg3 so the '^' of the found record itself is not matched. The file
        ' is reopened for each byte read.
        pg3 = pg3 + 1
        Do
            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            ProductReader.BaseStream.Seek(pg3, SeekOrigin.Begin)
            pagelength110 = New Byte(1) {}
            ProductReader.BaseStream.Read(pagelength110, 0, 1)
            ProductReader.Close()
            pg3 = pg3 + 1
        Loop Until pg3 > tb1 Or t5(0) = pagelength110(0)
        pg3 = pg3 - 1
        NextRecordOffset = pg3
    End Function
    ''' <summary>
    ''' Builds the temp file from bytes [0, pg3) of the data file, then the record in NewRecord plus
    ''' CRLF when Lview2 = 1, then bytes [NextRecordOffset, end).
    ''' </summary>
    Public Function ReplaceRecordInTemp(ByVal pg3 As Integer) As String
        Dim strReadFile3 As String
        Dim strWriteFile3 As String = NewRecord
        Dim strBitLength3 As Integer
        Dim tb1 As Integer
        Dim tb2 As Integer
        Dim mmC1 As Integer
        Dim Lj As Integer

        If File.Exists(TempFile) Then
            File.Delete(TempFile)
        End If

        If pg3 >= 0 Then
            strWriteFile3 = strWriteFile3 & vbCrLf
            Dim tb3 As Integer = Encoding.UTF8.GetBytes(strWriteFile3).Length
            Dim te(tb3) As Byte
            te = Encoding.UTF8.GetBytes(strWriteFile3)
            Dim file As FileStream

            ' The head is copied up to FoundOffset with the same block walk as InsertRecordInTemp.
            If pg3 > 100000 Then
                Lj = 0
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim pagelength1(100000) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, 100000)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.CreateNew, FileAccess.Write)
                file.Write(pagelength1, 0, 100000)
                file.Close()
                tb1 = 100000
                Do
                    tb1 = tb1 + 100000
                    If tb1 > pg3 Then
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        tb2 = pg3 - tb1 + 100000
                        Dim pagelength110(tb2) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, tb2)
                        file.Close()
                        ProductReader.Close()
                    Else
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        Dim pagelength110(100000) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, 100000)
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, 100000)
                        file.Close()
                        ProductReader.Close()
                    End If
                Loop Until tb1 > pg3

            Else
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, SeekOrigin.Begin)
                Dim pagelength1(pg3) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, pg3)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.CreateNew, FileAccess.Write)
                file.Write(pagelength1, 0, pg3)
                file.Close()

            End If

            If Lview2 = 1 Then
                file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                file.Write(te, 0, tb3)
                file.Close()
            End If

            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            strBitLength3 = ProductReader.BaseStream.Length
            ProductReader.Close()

            ' The tail resumes at NextRecordOffset, which leaves out the old record. When the old
            ' record was the last one, tb2 is 0 and nothing more is copied.
            pg3 = NextRecordOffset
            tb2 = strBitLength3 - pg3
            If tb2 > 100000 Then
                Lj = 0
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(pg3, SeekOrigin.Begin)
                Dim pagelength1(100000) As Byte
                ProductReader.BaseStream.Read(pagelength1, 0, 100000)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                file.Write(pagelength1, 0, 100000)
                file.Close()
                tb1 = pg3 + 100000
                Do
                    tb1 = tb1 + 100000
                    If tb1 > strBitLength3 Then
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        tb2 = strBitLength3 - tb1 + 100000
                        Dim pagelength110(tb2) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, tb2)
                        file.Close()
                        ProductReader.Close()
                    Else
                        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(tb1 - 100000, SeekOrigin.Begin)
                        Dim pagelength110(100000) As Byte
                        ProductReader.BaseStream.Read(pagelength110, 0, 100000)
                        file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                        file.Write(pagelength110, 0, 100000)
                        file.Close()
                        ProductReader.Close()
                    End If
                Loop Until tb1 > strBitLength3
            ElseIf tb2 > 0 Then
                ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(pg3, SeekOrigin.Begin)

                Dim pagelength110(tb2) As Byte
                ProductReader.BaseStream.Read(pagelength110, 0, tb2)
                ProductReader.Close()
                file = New FileStream(TempFile, FileMode.Append, FileAccess.Write)
                file.Write(pagelength110, 0, tb2)
                file.Close()

            End If

        End If
    End Function
    ''' <summary>
    ''' Counts CR bytes from byte 3 onward into RecordCount, the number of records, in 100000-byte
    ''' chunks. RecordFileLength keeps the file length.
    ''' </summary>
    Public Function CountRecordLines()
        Dim strBitLength3 As Integer
        Dim tb1 As Integer
        Dim tb2 As Integer
        Dim mmC1 As Integer = 0
        Dim pagelength2(100000) As Byte
        RecordCount = 0
        ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
        strBitLength3 = ProductReader.BaseStream.Length
        ProductReader.Close()
        RecordFileLength = strBitLength3
        ' Counting starts at byte 3, past the byte order mark the data file begins with.
        tb1 = 3
        Do
            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            ProductReader.BaseStream.Seek(tb1, SeekOrigin.Begin)
            tb2 = 100000
            ' The last block is read into a buffer resized to tb2 + 1 bytes, so bytes left over
            ' from the previous block are not counted again, and the extra zero byte is not a CR.
            ' Example: length 250003 gives blocks at 3, 100003 and 200003, the last with tb2 =
            ' 50000.
            If tb1 + 100000 > strBitLength3 Then
                tb2 = strBitLength3 - tb1
                ReDim pagelength2(tb2)
            End If
            ProductReader.BaseStream.Read(pagelength2, 0, tb2)
            ProductReader.Close()
            tb2 = CountLineEnds(pagelength2)
            tb1 = tb1 + 100000
        Loop Until tb1 >= strBitLength3
        ' ButtomRecord takes the fresh count, and ButtomRecord6 is one more.
        ButtomRecord = RecordCount
        ButtomRecord6 = RecordCount + 1

    End Function
    ''' <summary>
    ''' Adds to RecordCount rather than starting a fresh count, so CountRecordLines resets it to 0 first.
    ''' A CR byte never occurs inside a multibyte UTF-8 character, so each one counted ends a line.
    ''' </summary>
    Public Function CountLineEnds(ByVal list() As Byte) As Integer
        Dim find As Byte() = New Byte(0) {}
        ' vbCr encodes to the single byte 13, which is compared against every byte in the block.
        find = System.Text.Encoding.Default.GetBytes(vbCr)
        Dim i As Integer
        For i = 0 To list.Length - 1
            If list(i) = find(0) Then
                RecordCount = RecordCount + 1
            End If
        Next
        Return RecordCount
    End Function

    ''' <summary>
    ''' Returns the index in list of the first occurrence of value, or -1. If the record in NewRecord
    ''' has any character from 65 to 255, each byte may also match the byte at the same index of the
    ''' upper-cased record. So a stored "^A01 ~" is found when importing "^a01 ~".
    ''' </summary>
    Public Function FindSequence(ByVal list As Byte(), ByVal value As Byte()) As Integer
        Dim match As Integer = 0
        Dim length As Integer = value.Length
        Dim start As Integer
        Dim i As Integer, j As Integer
        Dim S7 As String
        Dim byteArr1(length) As Byte
        Dim LLSb1 As Integer = 0
        ' The upper-case alternative is used only when NewRecord has a character from 65 to 255.
        ' Otherwise the plain byte search below runs.
        For i = 0 To NewRecord.Length - 1
            If AscW(NewRecord.Substring(i, 1)) > 64 And AscW(NewRecord.Substring(i, 1)) < 256 Then
                LLSb1 = 1
                Exit For
            End If
        Next
        If LLSb1 = 1 Then
            S7 = NewRecord.ToUpper  'find uppercase
            ' Only the first value.Length bytes of byteArr1 are compared. Because the record
            ' begins with the key, these are the upper-cased key bytes.
            byteArr1 = System.Text.Encoding.UTF8.GetBytes(S7)
            For i = 0 To list.Length - 1
                If list(i) = value(0) Or list(i) = byteArr1(0) Then
                    start = i
                    Exit For
                End If
            Next

            ' Scans by first byte: it finds a candidate start, compares the remaining bytes, and
            ' on a mismatch restarts from the next candidate. It stops when fewer than
            ' value.Length bytes remain after the candidate.
            Do While start <> -1 AndAlso list.Length - start >= value.Length
                match = 0
                For j = 0 To value.Length - 1
                    If (value(j) <> list(start + j)) And (byteArr1(j) <> list(start + j)) Then Exit For
                    match += 1
                Next

                If match = value.Length Then
                    Return start
                Else
                    Dim nextStart As Integer = (start + 1)
                    start = -1
                    For i = nextStart To list.Length - 1
                        If list(i) = value(0) Or list(i) = byteArr1(0) Then
                            start = i
                            Exit For
                        End If
                    Next
                End If
            Loop
            Return -1
        Else
            For i = 0 To list.Length - 1
                If list(i) = value(0) Then
                    start = i
                    Exit For
                End If
            Next

            Do While start <> -1 AndAlso list.Length - start >= value.Length
                match = 0
                For j = 0 To value.Length - 1
                    If value(j) <> list(start + j) Then Exit For
                    match += 1
                Next

                If match = value.Length Then
                    Return start
                Else
                    Dim nextStart As Integer = (start + 1)
                    start = -1
                    For i = nextStart To list.Length - 1
                        If list(i) = value(0) Then
                            start = i
                            Exit For
                        End If
                    Next
                End If
            Loop
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the first value(0), the '^' that opens a record, at which the stored
    ''' bytes compare greater than the key, or -1. Example: with key "^B ~", a window holding "^A01
    ''' ~" then "^C ~" returns the index of "^C", so the new record goes in front of it.
    ''' </summary>
    Public Function FindSequence1(ByVal list As Byte(), ByVal value As Byte()) As Integer
        Dim match As Integer = 0
        Dim length As Integer = value.Length
        Dim start As Integer
        Dim i As Integer, j As Integer

        Dim byteArr1(length) As Byte


        ' start begins at -1, so a window without any '^' goes straight to the final -1.
        start = -1
        For i = 0 To list.Length - 1
            If list(i) = value(0) Then
                start = i
                Exit For
            End If
        Next

        Do While start <> -1 AndAlso list.Length - start >= value.Length
            match = 0
            For j = 0 To value.Length - 1
                If value(j) <> list(start + j) Then Exit For
                match += 1
            Next

            ' After the inner loop, j is the first index where the bytes differ; an equal key is
            ' not greater, so the walk goes on.
            If match < value.Length AndAlso value(j) < list(start + j) Then
                Return start
            Else
                Dim nextStart As Integer = (start + 1)
                start = -1
                For i = nextStart To list.Length - 1
                    If list(i) = value(0) Then
                        start = i
                        Exit For
                    End If
                Next
            End If
        Loop
        Return -1
    End Function
    ''' <summary>
    ''' Start runs the import chosen earlier. It prepares the data file and record count, checks
    ''' that each mapping box holds only digits and spaces, saves the mapping for Distext, then
    ''' calls the writer for ImportKind.
    ''' </summary>
    Private Sub MenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem19.Click
        ProductFile = OpenDataDirData & "\DalderixProductData.txt"
        TempFile = OpenDataDirData & "\TempProductData.txt"
        Dim LLtext As String
        Dim Lj, LLen As Integer

        If File.Exists(ProductFile) Then
            ProductReader = New StreamReader(ProductFile, System.Text.Encoding.UTF8)
            LLen = ProductReader.BaseStream.Length
            ProductReader.Close()
            ' A file of three bytes or fewer holds at most the byte order mark, so it is deleted.
            ' The first append then writes it from scratch with pg3 = 0.
            If LLen > 3 Then
                CountRecordLines()
            Else
                File.Delete(ProductFile)
            End If
        End If
        Dim L0, L1 As Integer
        Dim LLtext2 As Integer
        L0 = 0
        Try
            For Lj = 1 To 10
                Select Case Lj
                    Case 1
                        LLtext = TextBox1.Text
                    Case 2
                        LLtext = TextBox2.Text
                    Case 3
                        LLtext = TextBox3.Text
                    Case 4
                        LLtext = TextBox4.Text
                    Case 5
                        LLtext = TextBox5.Text
                    Case 6
                        LLtext = TextBox6.Text
                    Case 7
                        LLtext = TextBox7.Text
                    Case 8
                        LLtext = TextBox8.Text
                    Case 9
                        LLtext = TextBox9.Text
                    Case 10
                        LLtext = TextBox11.Text
                End Select
                ' Only digits and spaces pass this check. "1 2" is accepted, but "1-2" or a letter
                ' counts as an error, so any literal text between columns in a mapping box can
                ' only be spaces.
                For L1 = 0 To LLtext.Length - 1
                    LLtext2 = Asc(LLtext.Substring(L1, 1))
                    If (LLtext2 < 48 Or LLtext2 > 57) And LLtext2 <> 32 Then L0 = L0 + 1
                Next
            Next
            If L0 > 0 Then
                LLtext = Translate("Data error", LanguageMark)
                MsgBox(LLtext, MsgBoxStyle.OKOnly, MessageTitle)
                Exit Sub
            End If

            ShowWaitCursor()
            Dim MappingFile As String
            MappingFile = OpenDataDirTemp & "\smaryoimporttxt.txt"

            ' The mapping is saved before writing, so it persists even if the import then fails.
            Dim sw As New StreamWriter(MappingFile, False, System.Text.Encoding.[Default])
            sw.WriteLine(TextBox1.Text)
            sw.WriteLine(TextBox2.Text)
            sw.WriteLine(TextBox3.Text)
            sw.WriteLine(TextBox4.Text)
            sw.WriteLine(TextBox5.Text)
            sw.WriteLine(TextBox6.Text)
            sw.WriteLine(TextBox7.Text)
            sw.WriteLine(TextBox8.Text)
            sw.WriteLine(TextBox9.Text)
            sw.WriteLine(TextBox11.Text)
            If CheckBox1.Checked = True Then
                sw.WriteLine("1")
            Else
                sw.WriteLine("0")
            End If
            sw.Close()
            Dim DispWS As String = ""
            ShowWaitCursor()
            ' ImportKind was set by the menu item that opened the file: 0 is XML, 1 is CSV, 2 is
            ' quoted text, 3 is comma text, and 4 is tab text.
            Select Case ImportKind
                Case 0
                    ReadXmlWrite()
                Case 1
                    ReadCsvWrite()
                Case 2
                    ReadCsvWrite()
                Case 3
                    ReadCsv1Write()
                Case 4
                    ReadCsv1Write()
            End Select
            HideWaitCursor()
            LLtext = Translate("Successful", LanguageMark)
            MsgBox(LLtext, MsgBoxStyle.OKOnly, MessageTitle)

        Catch ex As Exception
            HideWaitCursor()
            MsgBox(ex.ToString, MsgBoxStyle.OKOnly, MessageTitle)
        End Try


    End Sub
    ''' <summary>
    ''' Toggles whether a number that already exists is overwritten (checked) or skipped.
    ''' WriteProduct reads the check each time it meets such a number.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        If MenuItem3.Checked = True Then
            MenuItem3.Checked = False
        Else
            MenuItem3.Checked = True
        End If


    End Sub
    ''' <summary>
    ''' Each scroll step moves the preview 240 pixels left, a third of the 720-pixel bitmap. For
    ''' example, value 2 puts its left edge at -480, and the picture sits at y = 150.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        Dim pp As Point
        pp.X = 0 - HScrollBar1.Value * 240
        pp.Y = 150
        PictureBox1.Location = pp
    End Sub

    ''' <summary>
    ''' A column header that also stores an ascending flag. Load creates the single file column with
    ''' the flag set to True.
    ''' </summary>
    Public Class ColHeader
        Inherits ColumnHeader
        Public ascending As Boolean
        Public Sub New(ByVal text As String, ByVal width As Integer, ByVal align As HorizontalAlignment, ByVal asc As Boolean)
            Me.Text = text
            Me.Width = width
            Me.TextAlign = align
            ascending = asc
        End Sub 'New
    End Class 'ColHeader
End Class
