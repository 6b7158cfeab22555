Imports System.IO
Imports System.Text

''' <summary>
''' The form's helpers and the search of the stock file: the calculator's result, the
''' Unit, Class and Location pickers, and the search panel Panel312.
''' </summary>
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' As the product screen's: CalculatorTarget picks which box receives CalculatorResult, TextBox5 for 1, TextBox6 for
    ''' 2. Both are reset so the value is applied once; a zero CalculatorResult changes nothing. The calculator's
    ''' Closed event runs this too (no Activated without a window manager).
    ''' </summary>
    Private Sub dalderixInventorySto_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If CalculatorTarget = 1 And CalculatorResult <> 0 Then
            TextBox5.Text = FormatNumber(CalculatorResult, DecimalPlaces, TriState.True, TriState.True, TriState.True)
            CalculatorTarget = 0 : CalculatorResult = 0
            TextBox5.Focus()
        End If
        If CalculatorTarget = 2 And CalculatorResult <> 0 Then
            TextBox6.Text = FormatNumber(CalculatorResult, DecimalPlaces, TriState.True, TriState.True, TriState.True)
            CalculatorTarget = 0 : CalculatorResult = 0
            TextBox6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Shows the Unit, Class or Location picker, as the product screen's: ListFile holds one line of
    ''' entries between commas, written with two defaults (Tab6 103, 107, 108) when missing; ListCaption
    ''' heads the list. MenuItem314 (Done) and MenuItem315 (Return) go back to the form.
    ''' </summary>
    Function ReadTimeData(ByVal ListFile As String, ByVal ListCaption As String)
        Dim Point1 As New Point
        Dim u, i As Integer
        If File.Exists(ListFile) = False Then
            Dim Sw As New StreamWriter(ListFile, False, Encoding.UTF8)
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
        Dim SR As New StreamReader(ListFile, Encoding.Default)
        ' Dropping the leading comma makes each entry end at a comma; empty entries are skipped.
        Filler = SR.ReadLine().Substring(1)
        SR.Close()
        ListView1.Columns.Clear()
        ListView1.Font = New Font("Arial", 10, FontStyle.Regular)
        ListView1.FullRowSelect = True
        ListView1.Columns.Add(New ColHeader(Translate(ListCaption, LanguageMark), 238, HorizontalAlignment.Left, True))
        ListView1.Items.Clear()
        i = 0
        Do
            u = Filler.IndexOf(",", i)
            If u > i Then ListView1.Items.Add(New ListViewItem(New String() {Filler.Substring(i, u - i)}))
            i = u + 1
        Loop Until u < 0
        Panel1.Visible = False
        Panel6.Visible = False
        Panel312.Location = Point1
        Panel312.Visible = True
        MenuItem314.Text = Translate("Done", LanguageMark)
        MenuItem315.Text = Translate("Return", LanguageMark)
        Menu = MainMenu313
        ' The header shows the label followed by the item count.
        ListView1.Columns(0).Text = Translate(ListCaption, LanguageMark) & CStr(ListView1.Items.Count)
        Label312.Visible = False
        Button5.Visible = False
        Label314.Visible = False
        CheckBox5.Visible = False
        m_picker1.Visible = False
        m_picker2.Visible = False
        TextBox312.Visible = False
        ListView1.Visible = True
        ListView1.Focus()
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Tab6 = 103
        ReadTimeData(OpenDataDirTemp & "\ProductUnitData.txt", "Unit")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Tab6 = 107
        ReadTimeData(OpenDataDirTemp & "\ProductClassData.txt", "Class")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Tab6 = 108
        ReadTimeData(OpenDataDirTemp & "\ProductLocationData.txt", "Location")
    End Sub

    ''' <summary>
    ''' Search (list menu): Panel312 with the term box, the history button, "Period" and its two
    ''' date pickers, as the product screen's MenuItem9. The list's counts are kept for BackToSelectedRecord,
    ''' and Tab9 = 9 keeps a double tap from opening Edit until the search is left.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        Dim Point1 As New Point
        If SelectedKey = "" Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, , MessageTitle)
            Exit Sub
        End If
        Tab9 = 9
        Tab6 = 309
        Dc1 = DataLong
        PAllcount = ButtomRecord
        Pcount = ButtomRecord6
        LPos1 = RecordFileLength
        MenuItem312.Text = Translate("Done", LanguageMark)
        MenuItem313.Text = Translate("Search", LanguageMark)
        Label312.Text = Translate("Search Text", LanguageMark)
        Label314.Text = Translate("To", LanguageMark)
        CheckBox5.Text = Translate("Period", LanguageMark)
        ' The history file keeps the last search on its first line and the terms on its second.
        SettingsFile = OpenDataDirTemp & "\InventorySearchtext.txt"
        If File.Exists(SettingsFile) = False Then
            Dim Sw As New StreamWriter(SettingsFile, False, Encoding.UTF8)
            Sw.WriteLine("Search")
            Sw.WriteLine(",Search,text,")
            Sw.Close()
        End If
        Dim SR As New StreamReader(SettingsFile, Encoding.Default)
        ' MenuItem313 writes the first line as text~period~flag: the box gets the text.
        TextBox312.Text = SR.ReadLine().Split("~"c)(0)
        SR.Close()
        Panel312.Location = Point1
        Panel312.Visible = True
        ListView1.Visible = False
        Panelp2.Visible = False
        TextBox312.Visible = True
        Label312.Visible = True
        Button5.Visible = True
        Label314.Visible = True
        CheckBox5.Visible = True
        m_picker1.Visible = True
        m_picker2.Visible = True
        Menu = MainMenu312
        TextBox312.Focus()
    End Sub

    ''' <summary>
    ''' Done on the search panel: back to the list as it was.
    ''' </summary>
    Private Sub MenuItem312_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem312.Click
        Tab9 = 0
        Panel312.Visible = False
        Panelp2.Visible = True
        Menu = MainMenu1
        Label22.Focus()
    End Sub
End Class
