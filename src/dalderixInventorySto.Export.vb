Imports System.IO
Imports System.Text

''' <summary>
''' Export of the listed stock file or search results and mail, as the product
''' screen's: Printscreen shows Panel5 with MnuBar8, MenuItem108 writes the file, MenuItem53 mails it.
''' RecordFile is the file listed, DataLong its record count.
''' </summary>
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
    Private FillerDir, FillerDir0, FillerDir1, FullDir As String
    Private TimeOutFile As String = ""

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click, MenuItem627.Click, MenuItem328.Click
        Printscreen()
    End Sub

    ''' <summary>
    ''' Shows the export panel: the folder tree and the file name, format and columns that MenuItem108
    ''' last saved in SettingsFile (format digit 0 txt, 1 csv, 2 xml; column digit 0 to 3 for
    ''' CheckBox1 to CheckBox4, 4 none).
    ''' </summary>
    Public Sub Printscreen()
        Dim Setting As String = "00"
        FillerDir = OpenDataDir.Substring(0, OpenDataDir.Length - 1)
        FillerDir0 = FolderTree(TreeView1)
        SettingsFile = OpenDataDirTemp & "\InventoryExport.txt"
        TextBox18.Text = "InventoryData"
        If File.Exists(SettingsFile) Then
            Dim Sr95 As New StreamReader(SettingsFile, Encoding.Default)
            TextBox18.Text = Sr95.ReadLine()
            Setting = Sr95.ReadLine() & "00"
            Sr95.Close()
        End If
        CheckBox6.Checked = Setting.Substring(0, 1) = "0"
        CheckBox7.Checked = Setting.Substring(0, 1) = "1"
        CheckBox8.Checked = Setting.Substring(0, 1) = "2"
        CheckBox1.Checked = Setting.Substring(1, 1) = "0"
        CheckBox2.Checked = Setting.Substring(1, 1) = "1"
        CheckBox3.Checked = Setting.Substring(1, 1) = "2"
        CheckBox4.Checked = Setting.Substring(1, 1) = "3"
        MenuItem107.Text = Translate("Done", LanguageMark)
        MenuItem52.Text = Translate("Menu", LanguageMark)
        MenuItem108.Text = Translate("Save", LanguageMark)
        MenuItem53.Text = Translate("Email writing file", LanguageMark)
        Panel5.Location = New Point(0, 0)
        Panelp2.Visible = False : Panel4.Visible = False
        Panel5.Visible = True
        Menu = MnuBar8
        TreeView1.Focus()
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        FullDir = e.Node.FullPath
        If FullDir.IndexOf("My Documents") >= 0 Then FillerDir = "\" & FullDir Else FillerDir = FillerDir0 & "\" & FullDir
    End Sub

    ''' <summary>
    ''' Done: back to the list, or to the search results (TabA 313).
    ''' </summary>
    Private Sub MenuItem107_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem107.Click
        Panel5.Visible = False
        Panelp2.Visible = True
        If TabA = 313 Then Menu = MainMenu614 Else Menu = MainMenu1
        Label22.Focus()
    End Sub

#Region "MenuItem108_Click"
    ''' <summary>
    ''' Exports the DataLong records of RecordFile to FillerDir\&lt;TextBox18&gt;.txt (each column
    ''' followed by a tab), .csv (quoted, comma separated) or .xml (a StockData element a record under
    ''' an InventoryData root, the columns as attributes named as the form's labels). Columns: all ten
    ''' (CheckBox1), No and Quantity (2), Barcode and Quantity (3), No, Barcode and Quantity (4), else
    ''' No alone. No loses its "^" and the space after it, Barcode its "|"; the rest go as stored.
    ''' </summary>
    Private Sub MenuItem108_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem108.Click
        Dim CountVal, Columns As Integer
        Dim Datef, ReadLine As String
        Dim Fields() As String
        Dim Extensions() As String = {".txt", ".csv", ".xml"}
        Dim Names() As String = {"ProductNo", "Date", "Barcode", "ProductName", "Unit", "Quantity", "Price", "Amount", "Class", "Location"}
        Dim ColumnSets()() As Integer = {New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}, New Integer() {0, 5}, New Integer() {2, 5}, New Integer() {0, 2, 5}, New Integer() {0}}
        Filler = Translate("Do you want to save file?", LanguageMark)
        Filler = Filler & "(" & Translate("Folder", LanguageMark) & ":" & FillerDir & ")"
        If MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle) = vbNo Then Exit Sub
        If CheckBox8.Checked Then
            CountVal = 2
        ElseIf CheckBox7.Checked Then
            CountVal = 1
        End If
        Columns = Array.FindIndex(New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4}, Function(Box) Box.Checked)
        If Columns < 0 Then Columns = 4
        Try
            Dim sw95 As New StreamWriter(SettingsFile, False, Encoding.Default)
            sw95.WriteLine(TextBox18.Text)
            sw95.WriteLine(CountVal & Columns)
            sw95.Close()
            Datef = FillerDir & "\" & TextBox18.Text & Extensions(CountVal)
            If File.Exists(Datef) Then
                Filler = Translate("Do you want to overwrite existing file?", LanguageMark)
                If MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle) = vbNo Then Exit Sub
                File.Delete(Datef)
            End If
            ShowWaitCursor()
            Dim Xdoc As New Xml.XmlDocument
            Xdoc.AppendChild(Xdoc.CreateXmlDeclaration("1.0", Nothing, Nothing))
            Dim XInventoryData As Xml.XmlElement = Xdoc.CreateElement("InventoryData")
            Xdoc.AppendChild(XInventoryData)
            Dim sw96 As StreamWriter = Nothing
            If CountVal < 2 Then sw96 = New StreamWriter(Datef, False, Encoding.UTF8)
            If DataLong > 0 Then
                Dim Sr96 As New StreamReader(RecordFile, Encoding.UTF8)
                Sr96.BaseStream.Position = 3
                For i As Integer = 0 To DataLong - 1
                    Fields = Trim(Sr96.ReadLine()).Split("~"c)
                    Fields(0) = Trim(Fields(0).Substring(1))
                    Fields(2) = Fields(2).Substring(1)
                    ReadLine = ""
                    Dim XStock As Xml.XmlElement = Xdoc.CreateElement("StockData")
                    For Each j As Integer In ColumnSets(Columns)
                        If CountVal = 0 Then ReadLine = ReadLine & Fields(j) & Chr(9)
                        If CountVal = 1 Then ReadLine = ReadLine & "," & Chr(34) & Fields(j) & Chr(34)
                        If CountVal = 2 Then XStock.SetAttribute(Names(j), Fields(j))
                    Next
                    If CountVal = 0 Then sw96.WriteLine(ReadLine)
                    If CountVal = 1 Then sw96.WriteLine(ReadLine.Substring(1))
                    If CountVal = 2 Then XInventoryData.AppendChild(XStock)
                Next i
                Sr96.Close()
            End If
            If CountVal < 2 Then sw96.Close() Else Xdoc.Save(Datef)
            HideWaitCursor()
            MsgBox(Translate("Save successful", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            ' MenuItem53 mails this path.
            TimeOutFile = Datef
        Catch ex As Exception
            HideWaitCursor()
            MsgBox(Translate("Save Error", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Starts tmail.exe to mail AttachFile as an attachment, as the product screen's MailOutfile: AddressFile holds
    ''' the address, subject and body on its first three lines and is created when missing.
    ''' </summary>
    Public Sub MailOutfile(ByVal AttachFile As String, ByVal AddressFile As String)
        Dim Lines() As String = {"", "", ""}
        If File.Exists(AttachFile) = False Then
            MsgBox(Translate("File not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        If File.Exists(AddressFile) = False Then
            Dim sw4 As New StreamWriter(AddressFile, False, Encoding.UTF8)
            sw4.WriteLine("12345@mail.com")
            sw4.WriteLine("Invoice File")
            sw4.WriteLine("Attachmen file")
            sw4.Close()
        End If
        Dim SR95 As New StreamReader(AddressFile, Encoding.UTF8)
        For Find1 As Integer = 0 To 2
            If SR95.Peek <> -1 Then Lines(Find1) = SR95.ReadLine().Replace(Chr(34), "")
        Next
        SR95.Close()
        OpenNETCF.Diagnostics.Process.Start("tmail.exe", "-service " & Chr(34) & "EMAIL" & Chr(34) & _
            " -to " & Chr(34) & Lines(0) & Chr(34) & " -subject " & Chr(34) & Lines(1) & Chr(34) & _
            " -body " & Chr(34) & Lines(2) & Chr(34) & " -attach " & Chr(34) & AttachFile & Chr(34))
    End Sub

    Private Sub MenuItem53_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem53.Click
        ' Nothing is mailed until an export has completed.
        If TimeOutFile = "" Then Exit Sub
        MailOutfile(TimeOutFile, OpenDataDirData & "\MailAddressInv.txt")
    End Sub

    ''' <summary>
    ''' EMail this file: mails Stock\&lt;name&gt;, the name as List takes it from TextBox10.
    ''' </summary>
    Private Sub MenuItem50_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem50.Click
        If Trim(TextBox10.Text) = "" Then Exit Sub
        Filler = OpenDataDirStock & "\" & Trim(TextBox10.Text)
        If TextBox10.Text.IndexOf(".") < 0 Then Filler = Filler & ".txt"
        MailOutfile(Filler, OpenDataDirData & "\MailAddressInv.txt")
    End Sub

    ''' <summary>
    ''' The format boxes (CheckBox6 txt, 7 csv, 8 xml) and the column boxes (CheckBox1 to 4) each act
    ''' as one choice: checking one clears the others of its group. None checked exports txt, No.
    ''' </summary>
    Private Sub CheckBox6_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox6.CheckStateChanged, CheckBox7.CheckStateChanged, CheckBox8.CheckStateChanged, CheckBox1.CheckStateChanged, CheckBox2.CheckStateChanged, CheckBox3.CheckStateChanged, CheckBox4.CheckStateChanged
        Dim Group() As CheckBox = {CheckBox1, CheckBox2, CheckBox3, CheckBox4}
        If Array.IndexOf(Group, sender) < 0 Then Group = New CheckBox() {CheckBox6, CheckBox7, CheckBox8}
        If Not sender.Checked Then Exit Sub
        For Each Box As CheckBox In Group
            If Box IsNot sender Then Box.Checked = False
        Next
    End Sub
End Class
