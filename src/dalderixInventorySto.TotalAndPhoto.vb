Imports System.IO
Imports System.Text

''' <summary>
''' Total in Panel4 with MainMenu315, and the record's photo StockPhoto\&lt;key without
''' "^", spaces and "~"&gt;.jpg: view in Panel4 with MainMenu8, import in Panel3 with
''' MainMenu4, delete; as the product screen's images.
''' </summary>
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
    Private ImportPhotoPath As String
    ''' <summary>
    ''' Where the photo view goes back to: 0 the list, 7 the edit form.
    ''' </summary>
    Private Tab8 As Integer

    ''' <summary>
    ''' Total of the records listed for the selected record's day and month: DisplayText(100) holds
    ''' MTotDraw's ten fields, for the day then the month: the date (yyyy/m/d, yyyy/m), total
    ''' quantity, total amount, number of records, quantity of the selected record's product.
    ''' </summary>
    Private Sub MenuItem23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem23.Click, MenuItem626.Click
        Dim Fields() As String
        Dim Day, Product As String
        ' Day in slots 0 to 3, month in 4 to 7: quantity, amount, records, the product's quantity.
        Dim Sums(7) As Double
        If SelectedKey = "" Then
            MsgBox(Translate("Data not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        Fields = SelectedRecord.Split("~"c)
        Product = Fields(0) : Day = Fields(1).Substring(0, 8)
        Dim Sr96 As New StreamReader(RecordFile, Encoding.UTF8)
        Sr96.BaseStream.Position = 3
        For i As Integer = 0 To DataLong - 1
            Fields = Trim(Sr96.ReadLine()).Split("~"c)
            For Panel As Integer = 0 To 4 Step 4
                If Fields(1).StartsWith(Day.Substring(0, 8 - Panel \ 2)) Then
                    Sums(Panel) = Sums(Panel) + CDbl(Fields(5))
                    Sums(Panel + 1) = Sums(Panel + 1) + CDbl(Fields(7))
                    Sums(Panel + 2) = Sums(Panel + 2) + 1
                    If Fields(0) = Product Then Sums(Panel + 3) = Sums(Panel + 3) + CDbl(Fields(5))
                End If
            Next
        Next i
        Sr96.Close()
        Filler = Day.Substring(0, 4) & "/" & CInt(Day.Substring(4, 2))
        Dim Dates() As String = {Filler & "/" & CInt(Day.Substring(6, 2)), Filler}
        DisplayText(100) = ""
        For Panel As Integer = 0 To 4 Step 4
            DisplayText(100) = DisplayText(100) & Dates(Panel \ 4) & "~" & FormatNumber(Sums(Panel), DecimalPlaces, -1, -1, -1) & "~" & FormatNumber(Sums(Panel + 1), DecimalPlaces, -1, -1, -1) & "~"
            DisplayText(100) = DisplayText(100) & Sums(Panel + 2) & "~" & FormatNumber(Sums(Panel + 3), DecimalPlaces, -1, -1, -1) & "~"
        Next
        TotalBitmap = MakeWhiteBitmap(Color.White, 10, 30)
        Dim Tile As New MTotDraw(0)
        PictureBox2.Image = TotalBitmap
        Label23.Text = Translate("Total", LanguageMark)
        MenuItem327.Text = Translate("Done", LanguageMark)
        MenuItem328.Text = Translate("Export", LanguageMark)
        Panel4.Location = New Point(0, 0)
        Panelp2.Visible = False
        Panel4.Visible = True
        Menu = MainMenu315
    End Sub

    ''' <summary>
    ''' Done on the total: back to the list, or to the search results (TabA 313).
    ''' </summary>
    Private Sub MenuItem327_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem327.Click
        Panel4.Visible = False
        Panelp2.Visible = True
        If TabA = 313 Then Menu = MainMenu614 Else Menu = MainMenu1
        Label22.Focus()
    End Sub

    Private Function StockPhoto() As String
        Return OpenDataDirStockPhoto & "\" & Trim(SelectedKey.Replace("~", "").Replace(" ", "").Substring(1)) & ".jpg"
    End Function

    ''' <summary>
    ''' Shows the selected record's photo in Panel4 with MainMenu8, read through a FileStream.
    ''' </summary>
    Public Sub ViewImage()
        If SelectedKey = "" Then
            MsgBox(Translate("Data not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        If Not File.Exists(StockPhoto()) Then
            MsgBox(Translate("Image file not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        Dim Fs As New FileStream(StockPhoto(), FileMode.Open, FileAccess.Read)
        Dim Jpg As New Bitmap(Fs)
        PictureBox2.Image = New Bitmap(Jpg, PictureBox2.Width, PictureBox2.Height)
        Jpg.Dispose()
        Fs.Close()
        Label23.Text = Path.GetFileName(StockPhoto())
        MenuItem46.Text = Translate("Done", LanguageMark)
        Panel4.Location = New Point(0, 0)
        Panelp2.Visible = False : Panel6.Visible = False
        Panel4.Visible = True
        Menu = MainMenu8
    End Sub

    Private Sub MenuItem55_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem55.Click
        Tab8 = 0
        ViewImage()
    End Sub

    Private Sub MenuItem41_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem41.Click
        Tab8 = 7
        ViewImage()
    End Sub

    Private Sub MenuItem46_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem46.Click
        Panel4.Visible = False
        PictureBox2.Image = Nothing
        If Tab8 = 7 Then
            Panel6.Visible = True
            Menu = MainMenu7
            TextBox1.Focus()
        Else
            Panelp2.Visible = True
            Menu = MainMenu1
            Label22.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Import image file: Panel3 with the folder tree in TreeView2 and the chosen folder's .jpg files
    ''' in ListView3.
    ''' </summary>
    Private Sub MenuItem39_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem39.Click
        FillerDir0 = FolderTree(TreeView2)
        ListView3.Columns.Clear()
        ListView3.Items.Clear()
        ListView3.FullRowSelect = True
        ListView3.Columns.Add(New ColHeader(Translate("File", LanguageMark) & "(jpg)", 236, HorizontalAlignment.Left, True))
        ImportPhotoPath = ""
        Label20.Text = ""
        Label19.Text = Translate("Folder", LanguageMark)
        MenuItem44.Text = Translate("Done", LanguageMark)
        MenuItem45.Text = Translate("Accept", LanguageMark)
        Panel3.Location = New Point(0, 0)
        Panel6.Visible = False
        Panel3.Visible = True
        Menu = MainMenu4
        TreeView2.Focus()
    End Sub

    Private Sub TreeView2_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView2.AfterSelect
        FullDir = e.Node.FullPath
        If FullDir.IndexOf("My Documents") >= 0 Then FillerDir1 = "\" & FullDir Else FillerDir1 = FillerDir0 & "\" & FullDir
        ListView3.Items.Clear()
        ImportPhotoPath = ""
        Label20.Text = ""
        For Each p1 As FileInfo In New DirectoryInfo(FillerDir1).GetFiles("*.jpg")
            ListView3.Items.Add(New ListViewItem(p1.Name))
        Next
        ListView3.Columns(0).Text = Translate("File", LanguageMark) & "(jpg):" & ListView3.Items.Count
    End Sub

    ''' <summary>
    ''' Keeps the chosen picture in ImportPhotoPath and shows its date and size in Label20.
    ''' </summary>
    Private Sub ListView3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView3.SelectedIndexChanged
        Dim Size_file As Integer
        If ListView3.SelectedIndices.Count > 0 Then
            ImportPhotoPath = FillerDir1 & "\" & ListView3.FocusedItem.SubItems(0).Text
            Filler = File.GetLastWriteTime(ImportPhotoPath).ToString("yyyy/M/d")
            Size_file = New FileInfo(ImportPhotoPath).Length
            If Fix(Size_file / 1024) > 0 Then
                Filler = Filler & "   " & Fix(Size_file / 1024) & "KB  " & (Size_file Mod 1024) & "Bytes"
            Else
                Filler = Filler & "   " & Size_file & "Bytes"
            End If
            Label20.Text = Filler
        End If
    End Sub

    ''' <summary>
    ''' Accept: copies the chosen picture as the record's photo, asking before it replaces one.
    ''' </summary>
    Private Sub MenuItem45_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem45.Click
        If ImportPhotoPath = "" Then
            MsgBox(Translate("File not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        If File.Exists(StockPhoto()) Then
            If MsgBox(Translate("Do you want to overwrite existing file?", LanguageMark), MsgBoxStyle.YesNo, MessageTitle) = MsgBoxResult.No Then Exit Sub
        End If
        File.Copy(ImportPhotoPath, StockPhoto(), True)
        MenuItem41.Enabled = True
        MenuItem42.Enabled = True
        MenuItem44_Click(sender, e)
    End Sub

    Private Sub MenuItem44_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem44.Click
        Panel3.Visible = False
        Panel6.Visible = True
        Menu = MainMenu7
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Delete image, on the list (MenuItem57: the list is drawn again, so the pink mark goes) or in
    ''' the edit form (MenuItem42: View and Delete image are disabled).
    ''' </summary>
    Private Sub MenuItem57_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem57.Click, MenuItem42.Click
        If SelectedKey = "" Then
            MsgBox(Translate("Data not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        If Not File.Exists(StockPhoto()) Then
            MsgBox(Translate("Image file not found.", LanguageMark), MsgBoxStyle.OkOnly, MessageTitle)
            Exit Sub
        End If
        If MsgBox(Translate("Do you want to delete?", LanguageMark), MsgBoxStyle.YesNo, MessageTitle) = MsgBoxResult.No Then Exit Sub
        Try
            File.Delete(StockPhoto())
        Catch ex As Exception
        End Try
        If sender Is MenuItem42 Then
            MenuItem41.Enabled = False
            MenuItem42.Enabled = False
        Else
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            StockReader.BaseStream.Position = TopOffset
            RecordLine = StockReader.ReadLine()
            InitDraw3()
        End If
    End Sub
End Class
