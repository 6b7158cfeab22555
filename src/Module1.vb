' Holds the program-wide state that the screens share: data folder paths, the language mark,
' display strings, the shared bitmaps and the tile sizes. Main calls Translate once before it
' opens any form, because Translate is what fills OpenDataDir and the other folder paths and
' creates the folders. FolderTree later reads OpenDataDir. Translate looks up captions in
' Data\InvenTranslate.txt, and it appends each key it cannot find to Temp\Newletter.txt.
Imports System.Windows.Forms
Imports System.Text.Encoding
Imports System.Drawing
Imports System.Text

Module Module1
    ''' <summary>
    ''' Passed as Mark to Translate, where it marks the end of the wanted translation within a line.
    ''' </summary>
    Public LanguageMark As String
    Public OverSeqno As String = ""
    Public OverSeqGameNo As Short = 24
    Public QuantityNO As Short = 25
    ''' <summary>
    ''' OpenDataDir is the program folder with a trailing backslash, and Translate sets it;
    ''' FolderTree strips that last character.
    ''' </summary>
    Public OpenDataDir As String
    Public OpenDataDirTemp As String
    Public OpenDataDirStock As String
    Public OpenDataDirStockPhoto As String
    Public OpenDataDirCustPhoto As String
    Public OpenDataDirPhoto As String
    Public OpenDataDirData As String
    Public MessageTitle As String                        '替換字串
    Public RegistOk As Short = 0                 '用來判斷軟體是否被啟動
    Public NoReg As Short 
    Public RegistDate As Date
    Public NoRegDate As Date = Now.Date
    Public UpStartSeqNo As Integer = -1

    Public Const EM_SETINPUTMODE = 222

    Public Const EIM_SPELL As Integer = 0
    Public Const EIM_AMBIG As Integer = 1
    Public Const EIM_NUMBERS As Integer = 2

    ''' <summary>
    ''' MTotDraw paints into this bitmap and draws from it, so one bitmap serves every MTotDraw
    ''' instance.
    ''' </summary>
    Public TotalBitmap As Bitmap
    Public ListBitmap As Bitmap
    Public ProductListBitmap As Bitmap
    Public Bmp4 As Bitmap
    Public MrOn1 As Integer
    Public MrOn2 As Integer
    Public MrOn3 As Integer
    Public MrOn4 As Integer

    Public StartSeqNo As Integer = 0
    Public LineNO As Integer = 0

    Public DecimalPlaces As Short = 2             '庫存
    Public DDot1 As Short = 2             '前一次盤點
    Public DDot2 As Short = 2             '前一次
    Public DDot3 As Short = 2             '盤點後
    Public RowS1 As String               '盤點內容
    Public ColS1 As String               '盤點內容
    Public LineNOB1 As Short = 0
    Public DrawMode As Short = 0
    Public LineNOC1 As Short = 0
    Public CalculatorTarget As Short = 0
    Public CalculatorResult As Double
    Public DotTax As Short = 50        '調整小數點以後的數字
    Public Run3 As Short = 0           '補上所有調整小數點以後的數字開始 
    ''' <summary>
    ''' MTotDraw.setLocation multiplies a slot number by TileHeight and TileWidth to get the tile's
    ''' pixel origin.
    ''' </summary>
    Public TileHeight As Short = 33
    Public TileWidth As Short = 35
    ''' <summary>
    ''' DisplayText has 101 slots, 0 to 100. MTotDraw reads its '~'-separated figures from slot 100.
    ''' </summary>
    Public DisplayText(100) As String '顯示內容字串
    ''' <summary>
    ''' Starts one screen: "product", "inventory" or "import". Nothing registers the program, so
    ''' it runs as the trial (NoReg = 1).
    ''' </summary>
    Public Sub Main(ByVal Args() As String)
        LanguageMark = "@E"
        MessageTitle = "Inventory"
        ' The result is discarded; this call is made for its side effect of setting the folder
        ' paths and creating any missing folders.
        Translate("Inventory", LanguageMark)
        If RegistOk = 0 Then NoReg = 1
        ' The argument is lower-cased, so "Product" also matches; with no argument only the usage
        ' line is written.
        Select Case If(Args.Length > 0, Args(0).ToLower, "")
            Case "product"
                Application.Run(New dalderixProductData)
            Case "inventory"
                Application.Run(New dalderixInventorySto)
            Case "import"
                Application.Run(New smartsaleproimport)
            Case Else
                Console.Error.WriteLine("usage: PPCDalderixInventory.exe product|inventory|import")
        End Select
    End Sub
    ''' <summary>
    ''' Looks up the translation of key CaptionKey in Data\InvenTranslate.txt. It returns the text
    ''' between the last '~' before Mark and Mark itself. For the line "#records~Stuk ZZ" with
    ''' Mark "ZZ", the result is "Stuk ". Every call also rebuilds the data paths and creates any
    ''' missing folders.
    ''' </summary>
    Public Function Translate(ByVal CaptionKey As String, ByVal Mark As String) As String

        Dim FindStart As Integer
        Dim StartSeq As Integer
        Dim VspcA As Integer
        Dim ReadByte1 As Byte()
        Dim CrLf(1) As Byte
        Dim CrLf2(1) As Byte
        Dim StrChr(1) As Byte
        Dim I1 As Integer
        Dim I2 As Integer
        Dim FileName0 As String
        Dim StrChr1 As String
        Dim fileLen1 As Integer
        Dim I3 As Integer
        Dim I4 As Integer
        Dim I5 As Integer
        Dim StrChr2() As Byte
        Dim I6 As Integer
        Dim I7 As Integer
        Dim I8 As Integer
        Dim I9 As Integer
        Dim Str5 As String
        Dim EmptyStr As String = "                          "
        Dim ReadByte() As Byte
        ' When Mark is Nothing, the key returns unchanged without touching any file.
        If Mark Is Nothing Then Return CaptionKey
        Dim TranFileName As String
        Dim FindStr As String

        ' Only CrLf2(0), the LF byte, is used later, to find where the matching line starts.
        CrLf = Encoding.UTF8.GetBytes(vbCr)
        CrLf2 = New Byte(1) {}
        CrLf2 = Encoding.UTF8.GetBytes(vbLf)
        StrChr2 = New Byte(1) {}
        StrChr = New Byte(1) {}
        StrChr = Encoding.UTF8.GetBytes("#")
        ' Slashes are turned into backslashes so that LastIndexOf("\") finds the folder. For
        ' "\Program Files\App\App.exe" this gives OpenDataDir "\Program Files\App\".
        FileName0 = System.Reflection.Assembly.GetExecutingAssembly.Location.Replace("/", "\")
        OpenDataDir = FileName0.Substring(0, FileName0.LastIndexOf("\") + 1)
        OpenDataDirTemp = OpenDataDir + "Temp"
        If Not IO.Directory.Exists(OpenDataDirTemp) Then IO.Directory.CreateDirectory(OpenDataDirTemp)
        OpenDataDirStock = OpenDataDir + "Stock"
        If Not IO.Directory.Exists(OpenDataDirStock) Then IO.Directory.CreateDirectory(OpenDataDirStock)
        OpenDataDirStockPhoto = OpenDataDir + "StockPhoto"
        If Not IO.Directory.Exists(OpenDataDirStockPhoto) Then IO.Directory.CreateDirectory(OpenDataDirStockPhoto)
        OpenDataDirPhoto = OpenDataDir + "Photos"
        If Not IO.Directory.Exists(OpenDataDirPhoto) Then IO.Directory.CreateDirectory(OpenDataDirPhoto)
        OpenDataDirData = OpenDataDir + "Data"
        If Not IO.Directory.Exists(OpenDataDirData) Then IO.Directory.CreateDirectory(OpenDataDirData)
        StrChr1 = CaptionKey.ToLower
        ' Key "Records" becomes "#records~". The byte search is case-sensitive, so keys in the
        ' file must be lower case.
        FindStr = "#" + StrChr1 + "~"
        TranFileName = OpenDataDirData + "\InvenTranslate.txt"
        I4 = Encoding.UTF8.GetBytes(FindStr).Length
        ReDim ReadByte1(I4)
        ReadByte1 = Encoding.UTF8.GetBytes(FindStr)
        ReDim ReadByte(100001)
        I2 = 0
        fileLen1 = 0
        ' This first reader is opened only to get the file's length in bytes.
        Dim ReadF2 As New IO.StreamReader(TranFileName, System.Text.Encoding.UTF8)
        fileLen1 = ReadF2.BaseStream.Length
        ReadF2.Close()
        ReadF2 = New IO.StreamReader(TranFileName, System.Text.Encoding.UTF8)
        ' Reading starts at byte 3, skipping the first three bytes, which is the length of a UTF-8
        ' byte order mark.
        I3 = 3
        StartSeq = 0
        ' Each chunk is read 100000 bytes long, but the next one starts only I4 bytes later.
        ' Chunks therefore overlap by one byte less than the key, so a key that straddles a
        ' boundary still appears whole: with the 9-byte "#records~", the step is 99992 and the
        ' overlap is 8.
        I4 = 100000 - ReadByte1.Length + 1
        Do
            ReadF2.BaseStream.Seek(I3, IO.SeekOrigin.Begin)
            ReadF2.BaseStream.Read(ReadByte, 0, 100000)
            '判斷讀出的第一個資料是否在我們要找的文字的第一個字
            I9 = 0
            ' This finds the first byte equal to '#'. When there is none, I8 ends at 100001 and
            ' the loop below does nothing.
            For I8 = 0 To 100000
                If ReadByte(I8) = ReadByte1(0) Then
                    Exit For
                End If
            Next
            I9 = I8
            Do While I9 <= 100000
                I7 = 0
                For I6 = 0 To ReadByte1.Length - 1
                    If not (ReadByte1(I6) = ReadByte(I9 + I6)) Then Exit For
                    I7 = I7 + 1
                Next
                If I7 = ReadByte1.Length Then
                    ' A match counts only if it starts before the end of the file.
                    If I3 + I9 < fileLen1 Then
                        StartSeq = I3 + I9 - 1
                        ReadF2.Close()
                        ReadF2 = New IO.StreamReader(TranFileName, System.Text.Encoding.UTF8)
                        ' Walks back from just before the '#' to the LF that ends the previous
                        ' line, or down to byte 3 when the key is on the first line.
                        For I5 = StartSeq To 3 Step -1
                            ReadF2.BaseStream.Seek(I5, IO.SeekOrigin.Begin)
                            StrChr2(0) = ReadF2.BaseStream.ReadByte
                            If StrChr2(0) = CrLf2(0) Then Exit For
                        Next
                        ReadF2.Close()
                        ReadF2 = New IO.StreamReader(TranFileName, System.Text.Encoding.UTF8)
                        ' Positioning just past that LF lets ReadLine return the whole line that
                        ' holds the key.
                        ReadF2.BaseStream.Position = I5 + 1
                        Str5 = ReadF2.ReadLine
                        FindStart = Str5.IndexOf(Mark)   '從第二個字開始找
                        ' If Mark is missing, at index 0, or has no '~' before it, the key itself
                        ' is returned.
                        If FindStart > 0 Then
                            VspcA = Str5.LastIndexOf("~", FindStart)
                            If VspcA > 0 Then
                                StrChr1 = Str5.Substring(VspcA + 1, FindStart - VspcA - 1)
                                ReadF2.Close()
                                Return StrChr1
                            Else
                                ReadF2.Close()
                                Return CaptionKey
                            End If
                        Else
                            ReadF2.Close()
                            Return CaptionKey
                        End If
                    End If
                Else
                ' On a mismatch the scan jumps ahead to the next '#' byte in the chunk.
                I1 = 1 + I9
                For I9 = I1 To 100000
                    If ReadByte(I9) = ReadByte1(0) Then Exit For
                Next I9
                End If
            Loop
            I3 = I3 + I4
        Loop Until I3 >= fileLen1

        ReadF2.Close()
        ReadByte = Nothing
        StrChr1 = ""
        ' No line matched, so the key is recorded as "#key~" in Temp\Newletter.txt, which collects
        ' the keys still needing translations.
        TranFileName = OpenDataDirTemp + "\Newletter.txt"
        If System.IO.File.Exists(TranFileName) Then
            Dim ReadF3 As New IO.StreamReader(TranFileName, System.Text.Encoding.UTF8)
            StrChr1 = ReadF3.ReadToEnd
            ReadF3.Close()
        End If
        ' The substring test over the whole file means each key is appended only once.
        If StrChr1.IndexOf("#" + CaptionKey.ToLower + "~") < 0 Then
            Dim wr As New IO.StreamWriter(TranFileName, True, System.Text.Encoding.UTF8)
            wr.WriteLine("#" + CaptionKey.ToLower + "~")
            wr.Close()
        End If
        Return CaptionKey
    End Function
    ''' <summary>
    ''' Pairs with HideWaitCursor, which restores the default cursor and hides it.
    ''' </summary>
    Public Sub ShowWaitCursor() 
        Cursor.Current = Cursors.WaitCursor
        Cursor.Show()
    End Sub
    Public Sub HideWaitCursor() 

        Cursor.Current = Cursors.Default
        Cursor.Hide()
    End Sub
    ''' <summary>
    ''' Fills Tree with the program folder and \My Documents and their folders, as the import screen
    ''' does, and returns the program folder's parent: the root the screens' AfterSelect handlers
    ''' put before a node's path outside \My Documents.
    ''' </summary>
    Public Function FolderTree(ByVal Tree As TreeView) As String
        ' The trailing backslash is removed: "\Program Files\App\" gives node 0 the name "App" and
        ' returns "\Program Files". OpenDataDir must already be set by Translate.
        Dim Dir0 As String = OpenDataDir.Substring(0, OpenDataDir.Length - 1)
        Tree.Nodes.Clear()
        Tree.Nodes.Add(New TreeNode(Dir0.Substring(Dir0.LastIndexOf("\") + 1)))
        Tree.Nodes.Add("My Documents")
        ' Only one level of subfolders is added under each root node.
        For Each d As IO.DirectoryInfo In New IO.DirectoryInfo(Dir0).GetDirectories("*")
            Tree.Nodes(0).Nodes.Add(d.Name)
        Next
        For Each d As IO.DirectoryInfo In New IO.DirectoryInfo("\My Documents").GetDirectories("*")
            Tree.Nodes(1).Nodes.Add(d.Name)
        Next
        Return Dir0.Substring(0, Dir0.LastIndexOf("\"))
    End Function
End Module
