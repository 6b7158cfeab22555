Imports System.IO
Imports System.Text

''' <summary>
''' The count session: the product list with the quantity keypad (Label15) and the price
''' keypad (Label16); Save writes a stock record for the selected product.
''' </summary>
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Save in the count session: one stock record for the product selected in the list
    ''' (AEditFillerText, "^No ~|Barcode~Name~Unit~SalePrice~CostPrice~Class~Location~...") with the
    ''' keypads' quantity and price, amount = quantity x price, and today's date and the time of
    ''' saving in the key; inserted in key order into the stock file named in TextBox10, which is
    ''' created when new. Keeps the trial limit and, with MenuItem31 checked, asks first when the
    ''' product is already in the file, as MenuItem68. On success the list shows DataDraw1's yellow
    ''' line (DisplayText(6), DisplayText(7)) until the next scroll or tap.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        Dim Fields() As String
        Dim ProductNo, FSno, Record As String
        Dim Quantity, Price As Double
        Dim Y1 As Integer
        If AButtomRecord < 0 Then
            Filler = Translate("Data not found.", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle) : Exit Sub
        End If
        If TextBox10.Text.IndexOf(".") < 0 Then
            RecordFile = OpenDataDirStock & "\" & Trim(TextBox10.Text) & ".txt"
        Else
            RecordFile = OpenDataDirStock & "\" & Trim(TextBox10.Text)
        End If
        TempRecordFile = OpenDataDirData & "\TempProductData.txt"
        DataLong = 0 : ButtomRecord = -1
        If File.Exists(RecordFile) Then
            StockReader = New StreamReader(RecordFile, Encoding.UTF8)
            Y1 = StockReader.BaseStream.Length : StockReader.Close()
            If Y1 > 3 Then CountRecordLines()
        End If
        If NoReg = 1 And DataLong >= 30 Then
            Filler = Translate("The trail version is limited to 30 records", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle) : Exit Sub
        End If
        Fields = AEditFillerText.Split("~"c)
        ProductNo = Trim(Fields(0).Substring(1))
        If MenuItem31.Checked = True Then
            FSno = "^" & ProductNo & " ~"
            If FindRecordPlace(FSno, FSno) = -2 Then
                HideWaitCursor()
                Filler = Translate("Do you want to Save?", LanguageMark) & Translate("Find the same product in the data.", LanguageMark)
                If MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle) = MsgBoxResult.No Then Exit Sub
            End If
        End If
        Quantity = CDbl(Label15.Text) : Price = CDbl(Label16.Text)
        FSno = "^" & ProductNo & " ~" & Now.ToString("yyyyMMddHHmmss") & "~"
        Record = FSno & Fields(1) & "~" & Fields(2) & "~" & Fields(3) & "~" & FormatNumber(Quantity, DecimalPlaces, -1, -1, -1) & "~"
        Record = Record & FormatNumber(Price, DecimalPlaces, -1, -1, -1) & "~" & FormatNumber(Quantity * Price, DecimalPlaces, -1, -1, -1) & "~" & Fields(6) & "~" & Fields(7) & "~"
        Y1 = FindRecordPlace(FSno, Record)
        HideWaitCursor()
        If Y1 = -2 Then
            Filler = Translate("Data repeat", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OkOnly, MessageTitle) : Exit Sub
        End If
        InsertRecordInTemp(Y1)
        If File.Exists(RecordFile) Then File.Delete(RecordFile)
        File.Move(TempRecordFile, RecordFile)
        DisplayText(6) = "successful"
        DisplayText(7) = Translate("Save successful", LanguageMark)
        ProductReader = New StreamReader(OpenTextDir2, Encoding.UTF8)
        ProductReader.BaseStream.Position = ADgId1
        RecordLine = ProductReader.ReadLine()
        InitDraw31()
        Label12.Focus()
    End Sub
End Class
