' Saves a product record into a line-based UTF-8 data file by copying bytes rather than rewriting
' the file as text. Each record is a CRLF-ended line that opens with the key "^number ~" and holds
' "~"-separated fields. The save handler checks the form and calls a record builder and a temp
' builder. After the user confirms, it swaps TempRecordFile in for RecordFile and moves the view
' to the saved key. The temp builders copy the source in 100000-byte chunks around a byte offset,
' with the record bytes between head and tail. Searches read overlapping 100000-byte windows from
' byte 3, and the shared fields DirS0, TempRecordFile, NextRecordOffset and LView2 must be set
' before a builder runs.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.compatibility
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data
Imports System.Math
Imports System.Net.Sockets
Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Index of the record shown at the top of the list. After a save it comes from RecordIndexAt
    ''' for the saved key's byte offset, or it is set to 0 when that index is below 5.
    ''' </summary>
    Dim TopIndex As Integer
    ''' <summary>
    ''' Reset to 0 after each save, before the view is redrawn.
    ''' </summary>
    Dim SelectedRow As Integer
    ''' <summary>
    ''' ProductBuildRecordAndFindPlace searches OpenTextDir2 only when this is 0 or more; a negative
    ''' value makes it return -1 at once.
    ''' </summary>
    Dim AButtomRecord As Integer
    ''' <summary>
    ''' When pg3 is negative, ProductInsertRecordInTemp appends after all of OpenTextDir2 only if
    ''' this is above 0; otherwise it starts a fresh file holding just the record.
    ''' </summary>
    Dim ADataLong As Integer
    ''' <summary>
    ''' Filler carries each translated message shown in a MsgBox; RecordLine receives the line read
    ''' at TopOffset; SelectedKey is the byte pattern looked up in RecordFile after a save.
    ''' </summary>
    Dim SelectedKey, Filler, RecordLine As String
    ''' <summary>
    ''' TopOffset is the byte offset in RecordFile of the line at the top of the view: the saved
    ''' key's offset after a save, or 3 for the first record. Tab21 is reset to 0 at the end of a
    ''' save.
    ''' </summary>
    Dim Tab21, TopOffset As Integer
    ''' <summary>
    ''' Byte offsets into RecordFile. FoundKeyOffset is where a duplicate key was found,
    ''' NextRecordOffset is where ReplaceRecordInTemp resumes copying, and RecordFileLength is the
    ''' length read after a save. LView2 = 1 makes ReplaceRecordInTemp write DirS0 in place of the
    ''' removed span.
    ''' </summary>
    Dim LView2, FoundKeyOffset, NextRecordOffset, RecordFileLength As Integer
    ''' <summary>
    ''' Path of the file the temp builders write; each builder deletes it first, and the save
    ''' handler moves it over RecordFile.
    ''' </summary>
    Dim TempRecordFile As String
    ''' <summary>
    ''' Set to 1 together with SelectedRecord before the view is redrawn by EndPos or InitDraw3.
    ''' </summary>
    Dim SelectByKey As Short
    ''' <summary>
    ''' Shared text buffer: the full record line the temp builders write, or just the key "^number
    ''' ~" while a duplicate is looked up, then SelectedKey once the file is swapped.
    ''' </summary>
    Dim DirS0 As String
    ''' <summary>
    ''' RecordFile is read and replaced by ReplaceRecordInTemp and the save handler; OpenTextDir2 is
    ''' the source for ProductInsertRecordInTemp and ProductBuildRecordAndFindPlace.
    ''' </summary>
    Dim SelectedRecord, RecordFile, OpenTextDir2 As String
    ''' <summary>
    ''' Set to 0 when the view goes back to the first record.
    ''' </summary>
    Dim DataSeqNo As Integer
    ''' <summary>
    ''' Record count, compared with 30 for the trial limit and with TopIndex to choose whether the
    ''' view ends on the last page.
    ''' </summary>
    Dim DataLong As Integer
    ''' <summary>
    ''' Reopened for each chunk and closed after it, so no handle on OpenTextDir2 stays open between
    ''' calls.
    ''' </summary>
    Dim ProductReader As StreamReader
    ''' <summary>
    ''' Reader over RecordFile; only its BaseStream is used for byte copying, while ReadLine fetches
    ''' the line at the top of the view.
    ''' </summary>
    Dim StockReader As StreamReader
    ''' <summary>
    ''' Rebuilds RecordFile into TempRecordFile in three parts: bytes [0, pg3), then DirS0 plus
    ''' CRLF when LView2 = 1, then the bytes from NextRecordOffset to the end. Only BaseStream is read, so the
    ''' bytes, preamble included, are copied without decoding. A negative pg3 writes nothing.
    ''' </summary>
    Function ReplaceRecordInTemp(ByVal pg3 As Integer) As String

        ' sedn is the end of the chunk being copied, sedm or Slen the byte count of the last,
        ' shorter chunk, and Mlen the length of RecordFile.
        Dim sedn, sedm, Mlen, Slen, i As Integer
        Dim FillerText1 As String
        FillerText1 = DirS0
        ' Each call starts a fresh temp file, so a pg3 below 0 leaves no temp file at all.
        If File.Exists(TempRecordFile) Then
            File.Delete(TempRecordFile)
        End If
        If pg3 >= 0 Then
            FillerText1 = FillerText1 & vbCrLf
            ' The byte count, not the character count, is needed because the record is written
            ' with Write; a non-ASCII character in DirS0 takes two or more bytes.
            Slen = System.Text.Encoding.UTF8.GetBytes(FillerText1).Length
            Dim Abarrary(Slen) As Byte
            Abarrary = System.Text.Encoding.UTF8.GetBytes(FillerText1)
            ' Heads over 100000 bytes are copied in 100000-byte chunks. For pg3 = 250000: chunk
            ' 0..100000, then sedn = 200000 copies 100000..200000, then sedn = 300000 exceeds pg3
            ' and sedm = 250000 - 300000 + 100000 = 50000 copies 200000..250000.
            If pg3 > 100000 Then
                i = 0
                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(100000) As Byte
                StockReader.BaseStream.Read(Mybarrary, 0, 100000)
                StockReader.Close()

                ' FileMode.Create starts the temp file with the first head chunk; every later
                ' write appends.
                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Create, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, 100000)
                oFStream3.Close()

                sedn = 100000
                Do
                    sedn = sedn + 100000
                    ' Last chunk: only the bytes up to pg3 are taken. When pg3 is an exact
                    ' multiple of 100000, sedm comes out 0 and nothing more is written.
                    If sedn > pg3 Then
                        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        StockReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        sedm = pg3 - sedn + 100000
                        Dim Mybarrary1(sedm) As Byte
                        StockReader.BaseStream.Read(Mybarrary1, 0, sedm)


                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, sedm)
                        oFStream4.Close()

                        

                        StockReader.Close()

                    Else
                        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        StockReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Dim Mybarrary1(100000) As Byte
                        StockReader.BaseStream.Read(Mybarrary1, 0, 100000)


                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, 100000)
                        oFStream4.Close()

                        StockReader.Close()
                    End If
                Loop Until sedn > pg3
            Else
                ' A head of 100000 bytes or less takes one read; pg3 = 0 creates an empty temp
                ' file.
                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(pg3) As Byte
                StockReader.BaseStream.Read(Mybarrary, 0, pg3)

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Create, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, pg3)
                oFStream3.Close()

            End If

            ' With LView2 other than 1 no record is written, so the call only cuts out the span
            ' from pg3 to NextRecordOffset.
            If LView2 = 1 Then
                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                oFStream3.Write(Abarrary, 0, Slen)
                oFStream3.Close()
            End If


            StockReader.Close()

            StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)

            ' Mlen is the length of the source file; the tail runs from NextRecordOffset up to it.
            Mlen = StockReader.BaseStream.Length
            ' The tail is copied from NextRecordOffset, not from pg3, so the bytes between pg3 and NextRecordOffset
            ' are dropped. With LView2 = 1 the new line takes their place; otherwise that span is
            ' simply cut out.
            pg3 = NextRecordOffset
            Slen = Mlen - pg3

            ' Same chunking as the head, now from NextRecordOffset. For Mlen = 350000 and
            ' NextRecordOffset = 100000: 100000..200000, then 200000..300000, then sedn = 400000
            ' exceeds Mlen and Slen = 50000 copies 300000..350000.
            If Slen > 100000 Then
                i = 0
                StockReader.Close()
                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                StockReader.BaseStream.Seek(pg3, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(100000) As Byte
                StockReader.BaseStream.Read(Mybarrary, 0, 100000)
                StockReader.Close()

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, 100000)
                oFStream3.Close()

                sedn = pg3 + 100000
                Do
                    sedn = sedn + 100000
                    If sedn > Mlen Then
                        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        StockReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Slen = Mlen - sedn + 100000
                        Dim Mybarrary1(Slen) As Byte
                        StockReader.BaseStream.Read(Mybarrary1, 0, Slen)

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, Slen)
                        oFStream4.Close()

                        StockReader.Close()
                    Else
                        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        StockReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Dim Mybarrary1(100000) As Byte
                        StockReader.BaseStream.Read(Mybarrary1, 0, 100000)


                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, 100000)
                        oFStream4.Close()

                        StockReader.Close()
                    End If
                Loop Until sedn > Mlen
                StockReader.Close()
            Else


                ' When NextRecordOffset is at or past the end, Slen is 0 or less and no tail is
                ' written.
                If Slen > 0 Then
                    StockReader.BaseStream.Seek(pg3, System.IO.SeekOrigin.Begin)
                    Dim Mybarrary(Slen) As Byte
                    StockReader.BaseStream.Read(Mybarrary, 0, Slen)

                    Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                    oFStream3.Write(Mybarrary, 0, Slen)
                    oFStream3.Close()
                End If
                StockReader.Close()
            End If

        End If

    End Function

    ''' <summary>
    ''' Builds TempRecordFile from OpenTextDir2. With pg3 &gt;= 0 the record DirS0 plus CRLF is
    ''' inserted at byte pg3 and nothing is removed; with pg3 &lt; 0 it is appended after the whole
    ''' file.
    ''' </summary>
    Public Function ProductInsertRecordInTemp(ByVal pg3 As Integer) As String

        'write  data data into text file, unicode 
        Dim sedn, sedm, Mlen, Slen, i As Integer
        Dim FillerText1 As String
        FillerText1 = DirS0
        If System.IO.File.Exists(TempRecordFile) Then
            System.IO.File.Delete(TempRecordFile)
        End If

        ' Insert at pg3: the head [0, pg3) is copied, the record follows, then the tail starts
        ' again at pg3, so the file grows by exactly the record's byte count.
        If pg3 >= 0 Then


            FillerText1 = FillerText1 & vbCrLf
            Slen = System.Text.Encoding.UTF8.GetBytes(FillerText1).Length
            Dim Abarrary(Slen) As Byte
            Abarrary = System.Text.Encoding.UTF8.GetBytes(FillerText1)
            ' Same 100000-byte chunking as ReplaceRecordInTemp; the final chunk stops at pg3.
            If pg3 > 100000 Then
                i = 0
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(100000) As Byte
                ProductReader.BaseStream.Read(Mybarrary, 0, 100000)
                ProductReader.Close()

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Create, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, 100000)
                oFStream3.Close()

                sedn = 100000
                Do
                    sedn = sedn + 100000
                    If sedn > pg3 Then
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        sedm = pg3 - sedn + 100000
                        Dim Mybarrary1(sedm) As Byte
                        ProductReader.BaseStream.Read(Mybarrary1, 0, sedm)
                        ProductReader.Close()

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, sedm)
                        oFStream4.Close()

                    Else
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Dim Mybarrary1(100000) As Byte
                        ProductReader.BaseStream.Read(Mybarrary1, 0, 100000)
                        ProductReader.Close()

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, 100000)
                        oFStream4.Close()

                    End If
                Loop Until sedn > pg3
            Else
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(pg3) As Byte
                ProductReader.BaseStream.Read(Mybarrary, 0, pg3)
                ProductReader.Close()

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Create, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, pg3)
                oFStream3.Close()

            End If

            ' The record is written whatever LView2 holds, unlike in ReplaceRecordInTemp.
            Dim oFStream5 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
            oFStream5.Write(Abarrary, 0, Slen)
            oFStream5.Close()


            'write end data into file name
            ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            Mlen = ProductReader.BaseStream.Length
            ProductReader.Close()
            ' Tail length is counted from pg3 itself, since nothing is removed. For Mlen = 120000
            ' and pg3 = 40000, Slen = 80000 and one read copies it.
            Slen = Mlen - pg3
            If Slen > 100000 Then
                i = 0
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(pg3, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(100000) As Byte
                ProductReader.BaseStream.Read(Mybarrary, 0, 100000)
                ProductReader.Close()

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, 100000)
                oFStream3.Close()

                ' sedn marks the end of the chunk just copied; the loop stops once it passes Mlen,
                ' and the last chunk is Mlen - sedn + 100000 bytes.
                sedn = pg3 + 100000
                Do
                    sedn = sedn + 100000
                    If sedn > Mlen Then
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Slen = Mlen - sedn + 100000
                        Dim Mybarrary1(Slen) As Byte
                        ProductReader.BaseStream.Read(Mybarrary1, 0, Slen)
                        ProductReader.Close()

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, Slen)
                        oFStream4.Close()

                    Else
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Dim Mybarrary1(100000) As Byte
                        ProductReader.BaseStream.Read(Mybarrary1, 0, 100000)
                        ProductReader.Close()

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, 100000)
                        oFStream4.Close()

                    End If
                Loop Until sedn > Mlen

            Else
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(pg3, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(Slen) As Byte
                ProductReader.BaseStream.Read(Mybarrary, 0, Slen)

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, Slen)
                oFStream3.Close()
                ProductReader.Close()
            End If
        Else
            ' Append case: pg3 becomes the file length, so the whole file is the head and there is
            ' no tail. With ADataLong at 0 or no file, pg3 is 0.
            If ADataLong > 0 And System.IO.File.Exists(OpenTextDir2) Then
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                pg3 = ProductReader.BaseStream.Length
                ProductReader.Close()
            Else
                pg3 = 0
            End If
            FillerText1 = FillerText1 & vbCrLf
            Slen = System.Text.Encoding.UTF8.GetBytes(FillerText1).Length
            Dim Abarrary(Slen) As Byte
            Abarrary = System.Text.Encoding.UTF8.GetBytes(FillerText1)
            If pg3 > 100000 Then
                i = 0
                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                Dim Mybarrary(100000) As Byte
                ProductReader.BaseStream.Read(Mybarrary, 0, 100000)
                ProductReader.Close()

                Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Create, FileAccess.Write)
                oFStream3.Write(Mybarrary, 0, 100000)
                oFStream3.Close()

                sedn = 100000
                Do
                    sedn = sedn + 100000
                    If sedn > pg3 Then
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        sedm = pg3 - sedn + 100000
                        Dim Mybarrary1(sedm) As Byte
                        ProductReader.BaseStream.Read(Mybarrary1, 0, sedm)
                        ProductReader.Close()

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, sedm)
                        oFStream4.Close()

                    Else
                        ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                        ProductReader.BaseStream.Seek(sedn - 100000, System.IO.SeekOrigin.Begin)
                        Dim Mybarrary1(100000) As Byte
                        ProductReader.BaseStream.Read(Mybarrary1, 0, 100000)
                        ProductReader.Close()

                        Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                        oFStream4.Write(Mybarrary1, 0, 100000)
                        oFStream4.Close()

                    End If
                Loop Until sedn > pg3
            Else
                ' pg3 = 0 skips the head copy; the StreamWriter below creates the file instead.
                If pg3 > 0 Then
                    ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                    ProductReader.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
                    Dim Mybarrary(pg3) As Byte
                    ProductReader.BaseStream.Read(Mybarrary, 0, pg3)
                    ProductReader.Close()

                    Dim oFStream3 As New FileStream(TempRecordFile, FileMode.Create, FileAccess.Write)
                    oFStream3.Write(Mybarrary, 0, pg3)
                    oFStream3.Close()
                End If
            End If
            ' A StreamWriter with Encoding.UTF8 puts the three-byte UTF-8 preamble before the
            ' record in a new file, the same three bytes the searches skip by starting at byte 3.
            ' In every other case the record bytes are appended raw after the copied file.
            If pg3 = 0 Then
                Dim sw As New System.IO.StreamWriter(TempRecordFile, False, System.Text.Encoding.UTF8)
                sw.NewLine = vbCrLf
                sw.WriteLine(DirS0)

                sw.Close()


            Else

                Dim oFStream4 As New FileStream(TempRecordFile, FileMode.Append, FileAccess.Write)
                oFStream4.Write(Abarrary, 0, Slen)
                oFStream4.Close()
            End If

        End If
    End Function

    ''' <summary>
    ''' Builds the record line into DirS0 and looks for its key "^number ~" in OpenTextDir2. Returns
    ''' -2 when FindSequence finds the key, with its offset left in FoundKeyOffset. Otherwise it returns the
    ''' offset found by FindSequence1, or -1. The FSno argument is overwritten.
    ''' </summary>
    Public Function ProductBuildRecordAndFindPlace(ByVal FSno As String) As Integer

        'write data into text file, unicode 
        Dim Lastp, mc As Single
        Dim Fpart As Double
        Dim N1, Lofind, i As Integer
        Dim N2, N3 As Object

        Dim FillerText1, FillerText2, Bf, Md As String
        Dim Abyte8() As Byte
        Dim Nbyte1(1), Nbyte2(1) As Byte
        Nbyte1 = System.Text.Encoding.UTF8.GetBytes(vbCr)
        Nbyte2 = System.Text.Encoding.UTF8.GetBytes(vbLf)
        Dim Abyte9(1) As Byte
        Bf = ""
        FillerText1 = ""

        ' Fields are joined with "~" after a leading "|": alias, name, unit, two numbers, group,
        ' location.
        FillerText1 = FillerText1 & "|" & (Trim(TextBox4.Text) & "~")  'Product alias 
        FillerText1 = FillerText1 & (Trim(TextBox2.Text) & "~") 'Product Name
        FillerText1 = FillerText1 & (Trim(TextBox3.Text) & "~")  'Unit

        ' Both numeric fields come from TextBox6. Empty gives "0.00"; otherwise FormatNumber uses
        ' DecimalPlaces digits with a leading zero, parentheses for negatives and digit grouping.
        ' With 2 places, 1234.5 becomes "1,234.50" under a culture that groups with commas, and -3
        ' becomes "(3.00)".
        If TextBox6.Text = "" Then
            Md = "0.00"
        Else
            Fpart = CDbl(TextBox6.Text)
            Md = FormatNumber(Fpart, DecimalPlaces, TriState.True, TriState.True, TriState.True)
        End If
        FillerText1 = FillerText1 & Md & "~"

        If TextBox6.Text = "" Then
            Md = "0.00"
        Else
            Fpart = CDbl(TextBox6.Text)
            Md = FormatNumber(Fpart, DecimalPlaces, TriState.True, TriState.True, TriState.True)
        End If
        FillerText1 = FillerText1 & Md & "~"
       
        FillerText1 = FillerText1 & (Trim(TextBox8.Text) & "~")   ' Group 
        FillerText1 = FillerText1 & (Trim(TextBox9.Text) & "~")  'Loc
        ' TextBox1 is trimmed in place; the save handler reads it again later.
        TextBox1.Text = Trim(TextBox1.Text)
        ' The space and "~" close the key, so "^A1 ~" does not match inside "^A12 ~". For number
        ' A1, alias x, name n, unit u, empty price, group g and location l the record is "^A1
        ' ~|x~n~u~0.00~0.00~g~l~~".
        FSno = "^" & TextBox1.Text & " " & "~"
        FillerText2 = FSno & FillerText1 & Bf & "~"
        DirS0 = FillerText2
        ' The key is searched as UTF-8 bytes, matching how the file is read through BaseStream.
        N3 = System.Text.Encoding.UTF8.GetBytes(FSno).Length
        Dim Abyte89(N3) As Byte
        Abyte89 = System.Text.Encoding.UTF8.GetBytes(FSno)
        Dim Mybarrary(100000) As Byte
        i = 0
        N1 = 0
        Lofind = -1
        ShowWaitCursor()
        ' Skipped when AButtomRecord is negative or the file is missing; the function then returns
        ' -1.
        If AButtomRecord >= 0 And System.IO.File.Exists(OpenTextDir2) Then
            ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            N1 = ProductReader.BaseStream.Length
            ProductReader.Close()

            ' Start at byte 3, past the UTF-8 preamble. Each window is 100000 bytes, but the start
            ' moves by 99950. The windows therefore overlap by 50 bytes, so a key of up to 51
            ' bytes that crosses a window edge is still seen whole in one window.
            N2 = 3
            Lofind = -1
            Do

                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(N2, System.IO.SeekOrigin.Begin)
                ProductReader.BaseStream.Read(Mybarrary, 0, 100000)
                ProductReader.Close()

                Lofind = FindSequence(Mybarrary, Abyte89)

                N2 = N2 + 99950

            Loop Until Lofind >= 0 Or N2 >= N1
            If Lofind >= 0 Then
                ' N2 has already moved past the window, so N2 - 99950 is the start of the window
                ' that matched. A hit at index 10 of the second window gives 3 + 99950 + 10 =
                ' 99963.
                FoundKeyOffset = N2 - 99950 + Lofind
                ProductBuildRecordAndFindPlace = -2
                Exit Function
            End If

            ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
            N1 = ProductReader.BaseStream.Length
            ProductReader.Close()

            ' Second pass with FindSequence1 over the same windows; its hit becomes an absolute
            ' offset the same way, or -1 is returned when no window matches.
            N2 = 3
            Lofind = -1
            Do

                ProductReader = New StreamReader(OpenTextDir2, System.Text.Encoding.UTF8)
                ProductReader.BaseStream.Seek(N2, System.IO.SeekOrigin.Begin)
                ProductReader.BaseStream.Read(Mybarrary, 0, 100000)
                Lofind = FindSequence1(Mybarrary, Abyte89)

                ProductReader.Close()
                N2 = N2 + 99950

            Loop Until Lofind >= 0 Or N2 >= N1
            If Lofind >= 0 Then
                Lofind = N2 - 99950 + Lofind
            End If
        End If
        ProductBuildRecordAndFindPlace = Lofind
    End Function

    ''' <summary>
    ''' Save handler: checks the input, builds the new data file in TempRecordFile, asks for
    ''' confirmation, swaps it in for RecordFile, then moves the view to the saved record.
    ''' </summary>
    Private Sub MenuItem68_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem68.Click
        Dim Pll As Point
        Dim Y1, Yes, Wro, Lofind, Sloc, I2 As Integer
        Dim FSno, FSno1, Ss As String
        Dim S1 As Short
        Dim S2, S3, FillerText1, mexact As Object
        ' Trial limit: with NoReg = 1, no save is made once DataLong reaches 30.
        If NoReg = 1 And DataLong >= 30 Then
            Filler = Translate("The trail version is limited to 30 records", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OKOnly, MessageTitle)
            Exit Sub
        End If
        ' CRLF ends a record line in the data file, so line breaks are stripped from both number
        ' boxes before they are checked.
        TextBox5.Text = TextBox5.Text.Replace(vbCrLf, "")
        TextBox6.Text = TextBox6.Text.Replace(vbCrLf, "")
        Dim Aod As DateTime

        ' The save stops with a message if reading the picker's value throws.
        Try
            Aod = m_picker.Value
        Catch ex As Exception
            Filler = Translate("Date error", LanguageMark)
            MsgBox(Filler, MsgBoxStyle.OKOnly, MessageTitle)
            Exit Sub
        End Try
        ' A blank product number does nothing: no message and no save.
        If Trim(TextBox1.Text) = "" Then

        ElseIf TextBox1.Text.IndexOf(".") >= 0 Or TextBox1.Text.IndexOf("\") >= 0 Or TextBox1.Text.IndexOf("/") >= 0 Or TextBox1.Text.IndexOf("*") >= 0 Or TextBox1.Text.IndexOf("&") >= 0 Then
            ' These five characters are refused only in the product number; the next check covers
            ' every field.
            Filler = Translate("ProductNo", LanguageMark)
            Filler = Filler & " " & Translate("Don't including characters.", LanguageMark)
            MsgBox(Filler & "(. and \ and / and * and &)", MsgBoxStyle.OKOnly, MessageTitle)
        Else

            ' All eight boxes are joined only to scan them at once for forbidden characters.
            FSno1 = TextBox1.Text & TextBox2.Text & TextBox3.Text & TextBox4.Text
            FSno1 = FSno1 & TextBox9.Text & TextBox5.Text & TextBox6.Text & TextBox8.Text
            ' Chr(34), Chr(42), Chr(126) and Chr(94) are the double quote, "*", "~" and "^"; "~"
            ' separates the record fields and "^" opens each record.
            If FSno1.IndexOf(Chr(34)) >= 0 Or FSno1.IndexOf(Chr(42)) >= 0 Or FSno1.IndexOf(Chr(126)) >= 0 Or FSno1.IndexOf(Chr(94)) >= 0 Then
                Filler = Translate("Don't including characters.", LanguageMark)
                MsgBox(Filler & "(" & Chr(34) & " and " & Chr(42) & " and " & Chr(126) & " and " & Chr(94) & ")", MsgBoxStyle.OKOnly, MessageTitle)
            Else
                ' Quantity and price that are no number ("1..2", "#") are refused before any file is
                ' touched.
                Try
                    If TextBox5.Text <> "" Then S2 = CDbl(TextBox5.Text)
                    If TextBox6.Text <> "" Then S2 = CDbl(TextBox6.Text)
                Catch ex As Exception
                    Filler = Translate("Only numeric character", LanguageMark)
                    MsgBox(Filler, MsgBoxStyle.OKOnly, MessageTitle)
                    Exit Sub
                End Try

                ' WritePro returning 1 ends the save here.
                S1 = WritePro(0)

                If S1 = 1 Then

                    Exit Sub
                End If

                FSno = ""

                ' -2 means the key is already present; any other value is passed to
                ' InsertRecordInTemp as its offset.
                Y1 = BuildRecordAndFindPlace(FSno)

                If Y1 = -2 Then
                    HideWaitCursor()
                    Filler = Translate("Data repeat", LanguageMark)
                    Wro = MsgBox(Filler, MsgBoxStyle.OKOnly, MessageTitle)
                Else
                    ' Only the temp file is built here. RecordFile stays as it is until the user
                    ' confirms, so answering No leaves the data unchanged.
                    InsertRecordInTemp(Y1)
                    HideWaitCursor()
                    Yes = 0
                    ' With MenuItem31 checked, DirS0 is overwritten with the bare key for
                    ' FindRecordPlace; the temp file is already built, so the record line is no
                    ' longer needed. A -2 result gives a single Yes/No prompt naming the match,
                    ' and Yes = 1 skips the plain prompt below.
                    If MenuItem31.Checked = True Then

                        FSno = "^" & Trim(TextBox1.Text) & " " & "~"

                        FSno1 = FSno
                        DirS0 = FSno1
                        Y1 = FindRecordPlace(FSno, FSno1)
                        If Y1 = -2 Then

                            HideWaitCursor()

                            Filler = Translate("Do you want to Save?", LanguageMark)

                            Ss = Translate("Find the same product in the data.", LanguageMark)
                            Wro = MsgBox(Filler & Ss, MsgBoxStyle.YesNo, MessageTitle)
                            Yes = 1
                            If Wro = MsgBoxResult.No Then
                                Exit Sub
                            End If
                        End If
                    End If
                    If Yes = 0 Then
                        HideWaitCursor()
                        Filler = Translate("Do you want to save?", LanguageMark)
                        Wro = MsgBox(Filler, MsgBoxStyle.YesNo, MessageTitle)
                        If Wro = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If

                    ShowWaitCursor()
                    ' File.Move fails when the target exists, so the old file goes first. Between
                    ' these two calls the data exists only in TempRecordFile.
                    File.Delete(RecordFile)
                    File.Move(TempRecordFile, RecordFile)

                    ' After the swap the line count is refreshed and the list panel is shown at
                    ' the form's top left.
                    CountRecordLines()

                    Pll.X = 0
                    Pll.Y = 0
                    Panelp2.Location = Pll
                    Panelp2.Visible = True

                    SelectedRow = 0
                    ' SelectedKey is searched in the new RecordFile with the same overlapping
                    ' windows from byte 3 as the record builder.
                    DirS0 = SelectedKey

                    Dim i, N3, Mlen As Integer
                    Dim N4, Slen As Object

                    Slen = System.Text.Encoding.UTF8.GetBytes(SelectedKey).Length
                    Dim Abyte89(Slen) As Byte
                    Abyte89 = System.Text.Encoding.UTF8.GetBytes(SelectedKey)

                    Dim Mybarrary(100000) As Byte
                    i = 0
                    Mlen = 0
                    Sloc = -1

                    StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)

                    Mlen = StockReader.BaseStream.Length
                    StockReader.Close()
                    ' RecordFileLength is refreshed to the length of the swapped-in file.
                    RecordFileLength = Mlen


                    N4 = 3
                    Sloc = -1
                    Do
                        StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                        StockReader.BaseStream.Seek(N4, System.IO.SeekOrigin.Begin)
                        StockReader.BaseStream.Read(Mybarrary, 0, 100000)
                        StockReader.Close()

                        Sloc = FindSequence(Mybarrary, Abyte89)

                        N4 = N4 + 99950

                    Loop Until Sloc >= 0 Or N4 >= Mlen

                    ' I2 = 1 marks that EndPos already redrew the view; otherwise InitDraw3 does
                    ' it below, also when the key was not found.
                    I2 = 0
                    If Sloc >= 0 Then

                        ' Same conversion from window index to absolute offset as in
                        ' ProductBuildRecordAndFindPlace.
                        Sloc = N4 - 99950 + Sloc
                        TopIndex = RecordIndexAt(Sloc)
                        ' When TopIndex is 5 or more and DataLong - 5 is below it, EndPos shows the
                        ' end of the data; otherwise the line at Sloc is read. Below 5 the view
                        ' goes back to the first record at byte 3.
                        If TopIndex >= 5 Then
                            If DataLong - 5 < TopIndex Then
                                TopOffset = Sloc
                                I2 = 1
                                SelectByKey = 1
                                SelectedRecord = SelectedKey
                                EndPos()
                            Else
                                StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                                ' Position is set before the first read, so the reader has nothing
                                ' buffered and ReadLine starts exactly at Sloc.
                                StockReader.BaseStream.Position = Sloc
                                RecordLine = StockReader.ReadLine().ToString
                                TopOffset = Sloc
                            End If
                        Else
                            TopIndex = 0
                            DataSeqNo = 0
                            StockReader = New StreamReader(RecordFile, System.Text.Encoding.UTF8)
                            StockReader.BaseStream.Position = 3
                            TopOffset = 3
                            RecordLine = StockReader.ReadLine().ToString
                        End If
                    End If
                    ' Non-empty unit, group and location values go to WriteUnitData with their
                    ' list files under OpenDataDirTemp.
                    If Trim(TextBox3.Text) <> "" Then
                        WriteUnitData(OpenDataDirTemp & "\ProductUnitData.txt", Trim(TextBox3.Text))
                    End If
                    If Trim(TextBox8.Text) <> "" Then
                        WriteUnitData(OpenDataDirTemp & "\ProductClassData.txt", Trim(TextBox8.Text))
                    End If
                    If Trim(TextBox9.Text) <> "" Then
                        WriteUnitData(OpenDataDirTemp & "\ProductLocationData.txt", Trim(TextBox9.Text))
                    End If


                    If I2 = 0 Then

                        SelectByKey = 1
                        SelectedRecord = SelectedKey
                        InitDraw3()

                    End If

                    ' Closes the edit panels and puts the main menu back.
                    Panel1.Visible = False
                    Panel6.Visible = False


                    Menu = MainMenu1

                    Label22.Focus()
                    Tab21 = 0


                    Try
                        HideWaitCursor()

                    Catch ex As Exception
                        HideWaitCursor()

                        MsgBox(ex.Message)
                    End Try

                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Date picker; a save only reads its Value and stops if that throws.
    ''' </summary>
    Private WithEvents m_picker As MyDateTimePickerControl.MyDateTimePicker
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Product number; becomes the record key "^number ~".
    ''' </summary>
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unit; also passed to ProductUnitData.txt after a save.
    ''' </summary>
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Group; also passed to ProductClassData.txt after a save.
    ''' </summary>
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' When checked, a save also runs FindRecordPlace on the bare key and warns on a match.
    ''' </summary>
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Location; also passed to ProductLocationData.txt after a save.
    ''' </summary>
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    ''' <summary>
    ''' Product name; second field of the record line.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Panelp2 As System.Windows.Forms.Panel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    ''' <summary>
    ''' Checked on save for forbidden characters and for being a number.
    ''' </summary>
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Supplies both numeric fields of the record line.
    ''' </summary>
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Alias; first field after the "|" in the record line.
    ''' </summary>
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox

End Class
