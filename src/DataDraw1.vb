''' <summary>
''' Paints a page of five "~"-separated records from the shared DisplayText array into a shared
''' bitmap, and later copies that bitmap to a position chosen by setLocation. Each constructor does
''' all the painting: it clears the tile, splits each record into fields L(0..) and draws those
''' fields at fixed pixel positions in the record's row; draw only copies the finished image.
''' DataDraw1 paints ProductListBitmap in 50-pixel rows. DataDrawinventory1 paints ListBitmap in
''' 52-pixel rows, sorts its "name-count" fields by count to show up to six of them, and shades a
''' row when a number built from L(2) and the counts differs from L(12). Every instance of a class
''' paints the same bitmap, so the most recently constructed one decides what each draw call shows,
''' and Origin stays at (0,0) until setLocation runs.
''' </summary>
Public Class DataDraw1
    ''' <summary>
    ''' Set only by setLocation; draw places the image using Origin alone.
    ''' </summary>
    Public Position As Integer = 0
    ''' <summary>
    ''' Holds the first DisplayText index the constructor painted.
    ''' </summary>
    Public number As Integer
    Private f As New Font("Impact", 14, FontStyle.Regular)
    Private Origin As New Point
    Sub setLocation(ByVal loc As Integer)
        Dim a, b As Object
        ' Dividing by 1 leaves b = loc and a = 0, so the image goes at x 0 and y = loc *
        ' TileHeight. Location 2 starts two bitmap heights down.
        b = Int(loc / 1)
        a = loc - (b * 1)
        b = b * TileHeight
        a = a * TileWidth

        Origin = New Point(a, b)
        Position = loc
    End Sub

    Public Sub New(ByVal thisnumber As Integer)
        ' ProductListBitmap is not a member of this class, so each new DataDraw1 repaints the same bitmap that
        ' draw copies.
        Dim G1 As Graphics = Graphics.FromImage(ProductListBitmap)
        Dim p1 As Pen
        Dim p2 As SolidBrush
        Dim font1 As Font
        Dim ii, c, RowHeight As Short
        Dim N1, N2, N3, N4 As Integer
        Dim ss, sRow As String
        Dim L(20) As String
        font1 = New Font("Arial", 10, FontStyle.Regular)
        ' The Impact font from the field initializer is replaced before any text is drawn, so all
        ' text in the tile uses Arial 10; f is disposed again at the end of the constructor.
        f.Dispose()
        f = New Font("Arial", 10, FontStyle.Regular)
        p2 = New SolidBrush(Color.Blue)
        p1 = New Pen(Color.Black)
        ' The full-tile fill wipes whatever an earlier instance left in the shared bitmap.
        G1.FillRectangle(New SolidBrush(Color.LightBlue), 0, 0, TileWidth, TileHeight)
        '-------------------------
        For ii = 0 To 20
            L(ii) = ""
        Next
        ii = 0
        ' Separator lines fall at y 0, 50, 100, 150 and 200, and the closing line after the loop
        ' falls at 250.
        RowHeight = 50
        ' Draws five records, DisplayText(thisnumber) to DisplayText(thisnumber + 4), in 50-pixel
        ' rows. An empty entry leaves its row blank but still takes its space.
        For c = thisnumber To thisnumber + 4
            G1.DrawLine(p1, 0, RowHeight * ii, TileWidth, RowHeight * ii)
            p2 = New SolidBrush(Color.Black)
            If DisplayText(c) <> "" Then
                sRow = DisplayText(c)
                For N3 = 0 To 20
                    L(N3) = ""
                Next
                ' N2 marks where the current field starts and N3 is the next slot in L.
                N2 = 0
                N4 = 0
                N3 = 0
                ' Each "~" ends a field, and text after the last "~" is never stored. For example
                ' "B~ X1~ C2~" gives L(0)="B", L(1)=" X1" and L(2)=" C2". The loop stops once 20
                ' fields are filled.
                Do
                    N1 = sRow.IndexOf("~", N2)
                    If N1 >= 0 Then
                        If N1 = N2 Then
                            L(N3) = ""
                        Else
                            L(N3) = sRow.Substring(N2, N1 - N2)
                        End If
                        N3 += 1
                        N2 = N1 + 1
                    End If
                Loop While N1 >= 0 And N3 <= 19
                If L(0) = "B" Then
                    p2 = New SolidBrush(Color.LemonChiffon)
                    ' The band starts one pixel below the row's separator and is 49 pixels tall,
                    ' so the separator lines stay visible.
                    G1.FillRectangle(p2, 0, RowHeight * ii + 1, 480, RowHeight - 1)
                End If
                '------------
                ss = L(1)
                ' Drops the first character of field 1 and trims the rest, so " X1" becomes "X1";
                ' L(1) needs at least one character.
                ss = Trim(ss.Substring(1))
                ' In mode 1 a pink ellipse, as wide as the measured name and 12 pixels high, goes
                ' behind the name when a .jpg with that name exists in OpenDataDirPhoto.
                If DrawMode = 1 Then
                    Dim s1 As String
                    Dim sizef2 As SizeF
                    s1 = OpenDataDirPhoto & "\" & ss & ".jpg"
                    sizef2 = G1.MeasureString(ss, f)
                    If System.IO.File.Exists(s1) = True Then
                        p2 = New SolidBrush(Color.Pink)
                        G1.FillEllipse(p2, 0, RowHeight * ii + 1, CInt(sizef2.Width), 12)
                    End If

                End If
                Dim sizef As SizeF = G1.MeasureString(sRow, f)

                ' Each row's text sits on three lines at offsets +1, +16 and +33. The name is
                ' drawn in red twice: at x 0 on the first line and at x 226 on the second.
                p2 = New SolidBrush(Color.Red)
                'First Row
                G1.DrawString(ss, f, p2, 0, RowHeight * ii + 1)
                '*************************************4item&value
                p2 = New SolidBrush(Color.DarkGreen)
                G1.DrawString(L(4), f, p2, 160, RowHeight * ii + 1)
                'Second Row
                p2 = New SolidBrush(Color.DarkBlue)
                G1.DrawString(L(3), f, p2, 0, RowHeight * ii + 16)  '***********************
                p2 = New SolidBrush(Color.Red)
                G1.DrawString(ss, f, p2, 226, RowHeight * ii + 16)

                p2 = New SolidBrush(Color.DarkRed)
                ss = L(2)
                ' Field 2 loses its first character in the same way as field 1.
                ss = Trim(ss.Substring(1))
                '3.Code
                G1.DrawString(ss, f, p2, 0, RowHeight * ii + 33)
                '*************************************
                p2 = New SolidBrush(Color.Green)
                G1.DrawString(L(7), f, p2, 160, RowHeight * ii + 33)

                '**************************************
                p2 = New SolidBrush(Color.DarkGreen)
                ss = L(5)
                Dim sizef3 As SizeF = G1.MeasureString(ss, f)
                ' Subtracting the measured width right-aligns L(5) so it ends at x 330, and L(6)
                ' is likewise right-aligned to end at x 448. For example, a 40-pixel-wide L(5) is
                ' drawn from x 290.
                G1.DrawString(L(5), f, p2, CType(330 - sizef3.Width, Integer), RowHeight * ii + 1)

                p2 = New SolidBrush(Color.DarkGreen)

                ss = L(6)
                Dim sizef4 As SizeF = G1.MeasureString(ss, f)
                G1.DrawString(L(6), f, p2, CType(448 - sizef4.Width, Integer), RowHeight * ii + 1)
                '9.time
                p2 = New SolidBrush(Color.DarkBlue)
                G1.DrawString(L(8), f, p2, 340, RowHeight * ii + 16)
                p2 = New SolidBrush(Color.DarkGreen)
                G1.DrawString(L(9), f, p2, 226, RowHeight * ii + 33)
            End If
            ii += 1
        Next
        '-------------------------------
        G1.DrawLine(p1, 0, RowHeight * ii, TileWidth, RowHeight * ii)
        '-------------------------------
        If DisplayText(6) = "successful" Then
            p2 = New SolidBrush(Color.Yellow)
            G1.FillRectangle(p2, 0, RowHeight * ii - 16, TileWidth, 16)
            p2 = New SolidBrush(Color.Red)
            ss = DisplayText(7)
            Dim sizef4 As SizeF = G1.MeasureString(ss, f)
            G1.DrawString(ss, f, p2, 0, RowHeight * ii - 15)
            If sizef4.Width < 220 Then
                G1.DrawString(ss, f, p2, 224, RowHeight * ii - 15)
            End If
        End If
        number = thisnumber
        f.Dispose()
        font1.Dispose()
        p1.Dispose()
        p2.Dispose()
        G1.Dispose()
    End Sub
    Public Sub draw(ByVal g As Graphics)
        ' Copies the shared bitmap as it is now, which holds whatever the latest constructor
        ' painted, not necessarily this instance's records.
        g.DrawImage(ProductListBitmap, Origin.X, Origin.Y)
    End Sub

End Class


Public Class DataDrawinventory1
    Public Position As Integer = 0
    Public number As Integer
    Private f As New Font("Impact", 14, FontStyle.Regular)
    Private Pg155 As Short
    Private Origin As New Point
    Sub setLocation(ByVal loc As Integer)
        Dim a, b As Object
        ' Same placement as DataDraw1.setLocation: x is always 0 and y is loc * TileHeight.
        b = Int(loc / 1)
        a = loc - (b * 1)
        b = b * TileHeight
        a = a * TileWidth

        Origin = New Point(a, b)
        Position = loc
    End Sub

    Public Sub New(ByVal thisnumber As Integer)
        ' ListBitmap is likewise shared, so each new instance repaints what every draw call shows.
        Dim G1 As Graphics = Graphics.FromImage(ListBitmap)
        Dim obj1 As Object = New Bitmap(16, 16)
        Dim font0, font1, font2 As Font
        Dim p1 As Pen
        Dim p2 As SolidBrush
        Dim ii, c, RowHeight As Short
        Dim N1, N2, N3, N4, N5, N6 As Integer
        Dim ss, sss, s3, s4, sx, s5, sS6 As String
        Dim L(20) As String
        Dim AL As ArrayList
        font0 = New Font("Arial", 10, FontStyle.Regular)
        font1 = New Font("Arial", 10, FontStyle.Regular)
        f.Dispose()
        f = New Font("Arial", 10, FontStyle.Regular)
        font2 = New Font("Arial", 10, FontStyle.Regular)
        p1 = New Pen(Color.Black)
        p2 = New SolidBrush(Color.Blue)
        Dim p3 As New Pen(Color.Red)
        ' Padding source: counts are left-filled with zeros to three digits, so string order
        ' matches numeric order.
        s5 = "00000"
        p2 = New SolidBrush(Color.Black)
        ' A white fill clears the shared ListBitmap before painting.
        G1.FillRectangle(New SolidBrush(Color.White), 0, 0, TileWidth, TileHeight)
        '-------------------------
        For ii = 0 To 20
            L(ii) = ""
        Next
        ii = 0
        ' Separator lines fall at y 0, 52, 104, 156 and 208, and no closing line is drawn below
        ' the fifth row.
        RowHeight = 52
        For c = thisnumber To thisnumber + 4
            ' A fresh list per record keeps one row's sorted entries out of the next row.
            AL = New ArrayList
            G1.DrawLine(p1, 0, RowHeight * ii, 480, RowHeight * ii)
            If DisplayText(c) <> "" Then
                ss = DisplayText(c)
                For N3 = 0 To 20
                    L(N3) = ""
                Next
                N2 = 0
                N4 = 0
                N3 = 0
                Do
                    N1 = ss.IndexOf("~", N2)
                    If N1 >= 0 Then
                        If N1 = N2 Then
                            L(N3) = ""
                        Else
                            L(N3) = ss.Substring(N2, N1 - N2)
                        End If
                        ' Fields 4 to 11 each hold "name-count" and are split at the first "-".
                        ' Every count adds to N4, which feeds the comparison below. Entries whose
                        ' name is not "0" are listed with a padded key: "D7a-5" becomes
                        ' "005D7a-5". Counts over 100 are keyed as "000" so they sort lowest, but
                        ' their real value still goes into N4.
                        If N3 >= 4 And N3 <= 11 Then
                            sx = L(N3)
                            s3 = sx.Substring(0, sx.IndexOf("-"))
                            s4 = sx.Substring(sx.IndexOf("-") + 1)
                            N4 = N4 + CType(s4, Integer)
                            If s3 <> "0" Then
                                If CType(s4, Integer) > 100 Then s4 = "0"
                                s4 = s5.Substring(0, 3 - s4.Length) + s4
                                AL.Add(s4 + sx)
                            End If

                        End If
                        N3 += 1
                        N2 = N1 + 1
                    End If
                Loop While N1 >= 0

                ' The keys sort ascending as strings, so the highest counts end up last. N6 points
                ' at the last entry and is -1 when the list is empty.
                AL.Sort()
                N6 = AL.Count - 1

                If L(0) = "B" Then
                    p2 = New SolidBrush(Color.SkyBlue)
                    G1.FillRectangle(p2, 0, RowHeight * ii + 1, 480, RowHeight - 1)
                End If

                '------print the row title===================
                p2 = New SolidBrush(Color.Blue)
                'L(2)=title+date  L(1)=book
                If L(2).IndexOf("/") > 0 Then
                    G1.DrawString(L(2).Substring(L(2).IndexOf("/") + 1), font1, p2, 2, RowHeight * ii + 1)
                    sx = L(2).Substring(L(2).IndexOf("/") + 1)
                Else
                    G1.DrawString(L(2), font1, p2, 2, RowHeight * ii + 1)
                    sx = L(2)
                End If

                ' Parses sx as "a/b-h:m:s" and folds it into N4. With field counts totalling 10
                ' and sx "12/03-14:09:21", N4 becomes 10+12+3=25, then 25*(14+5)=475, then
                ' 475+9=484. Because 21 has two digits, the last step multiplies by the character
                ' codes of "2" and "1" added together (50+49=99), giving 47916.
                N2 = sx.IndexOf("-")
                N4 = N4 + CType(sx.Substring(0, sx.IndexOf("/")), Integer)
                N3 = sx.IndexOf("/")
                N4 = N4 + CType(sx.Substring(N3 + 1, N2 - N3 - 1), Integer)
                sx = sx.Substring(sx.IndexOf("-") + 1)
                N2 = sx.IndexOf(":")
                N3 = sx.IndexOf(":", N2 + 1)
                N1 = CType(sx.Substring(0, N2), Integer) + 5
                N4 = N4 * N1
                N1 = CType(sx.Substring(N2 + 1, N3 - N2 - 1), Integer)
                N4 = N4 + N1
                N5 = CType(sx.Substring(N3 + 1, sx.Length - N3 - 1), Integer)
                If N5 > 9 Then
                    s4 = N5.ToString
                    N2 = AscW(s4.Substring(0, 1))
                    N3 = AscW(s4.Substring(1, 1))
                    N3 = N3 + N2
                    N4 = N4 * N3
                Else
                    s4 = N5.ToString
                    N2 = AscW(s4.Substring(0, 1))
                    N2 = N2 + N1
                    N4 = N4 * N2
                End If
                N3 = CType(L(12), Integer)

                ' A mismatch with L(12) shades the lower two lines of the row pink, unless L(1) is
                ' "monitor" in any letter case.
                If N4 <> N3 Then
                    sss = L(1)
                    If sss.ToLower <> "monitor" Then
                        p2 = New SolidBrush(Color.Pink)
                        G1.FillRectangle(p2, 0, RowHeight * ii + 17, 480, RowHeight - 18)
                    End If

                End If


                '------print the row Times  left up corner\\\\\\\\\\\\\\
                p2 = New SolidBrush(Color.Red)
                ' When "-" appears after position 0, only the text after it is drawn, at x 120;
                ' otherwise the whole field is drawn at x 160.
                If L(3).IndexOf("-") > 0 Then
                    G1.DrawString(L(3).Substring(L(3).IndexOf("-") + 1), font1, p2, 120, RowHeight * ii + 1)
                Else
                    G1.DrawString(L(3), font1, p2, 160, RowHeight * ii + 1)
                End If



                '/////////////////////////////////////////////////////
                If N6 >= 0 Then
                    '12-03 14:09-19:21
                    sss = AL.Item(N6)
                    ' Removing the three-character key restores "name-count", and sS6 keeps
                    ' "-count". Each of the six blocks takes the next lower-ranked entry and draws
                    ' two things in its own color and slot: ReadPlace's result plus the count, and
                    ' the name cut before "(" plus the count. Entries beyond the sixth are not
                    ' drawn.
                    sss = sss.Substring(3)
                    sS6 = sss.Substring(sss.IndexOf("-"))
                    sx = ReadPlace(sss) & sS6
                    p2 = New SolidBrush(Color.OrangeRed)
                    'L(1)= D7a
                    G1.DrawString(sx, font1, p2, 234, RowHeight * ii + 1)
                    If sss.IndexOf("(") > 0 Then
                        sss = sss.Substring(0, sss.IndexOf("(")) & sS6
                    End If
                    G1.DrawString(sss, font1, p2, 2, RowHeight * ii + 17)
                    '*************************************
                    N6 = N6 - 1
                    ' The second-highest entry goes at x 360 on the first line and x 100 on the
                    ' second.
                    If N6 >= 0 Then
                        sss = AL.Item(N6)
                        sss = sss.Substring(3)
                        p2 = New SolidBrush(Color.Black)
                        sS6 = sss.Substring(sss.IndexOf("-"))
                        sx = ReadPlace(sss) & sS6
                        G1.DrawString(sx, font1, p2, 360, RowHeight * ii + 1)
                        If sss.IndexOf("(") > 0 Then
                            sss = sss.Substring(0, sss.IndexOf("(")) & sS6
                        End If
                        G1.DrawString(sss, font1, p2, 100, RowHeight * ii + 17)

                    End If
                    '**************************************
                    N6 = N6 - 1
                    ' The third entry shares the second line, with its name at x 162 and its place
                    ' at x 234.
                    If N6 >= 0 Then
                        sss = AL.Item(N6)
                        sss = sss.Substring(3)
                        p2 = New SolidBrush(Color.SeaGreen)
                        sS6 = sss.Substring(sss.IndexOf("-"))
                        sx = ReadPlace(sss) & sS6
                        G1.DrawString(sx, font1, p2, 234, RowHeight * ii + 17)
                        If sss.IndexOf("(") > 0 Then
                            sss = sss.Substring(0, sss.IndexOf("(")) & sS6
                        End If
                        G1.DrawString(sss, font1, p2, 162, RowHeight * ii + 17)
                    End If
                    '**************************************************************
                    N6 = N6 - 1
                    ' The fourth to sixth entries fill the second and third lines at x 360, 234
                    ' and 360.
                    If N6 >= 0 Then
                        sss = AL.Item(N6)
                        sss = sss.Substring(3)
                        p2 = New SolidBrush(Color.Navy)
                        sS6 = sss.Substring(sss.IndexOf("-"))
                        sx = ReadPlace(sss) & sS6
                        G1.DrawString(sx, font1, p2, 360, RowHeight * ii + 17)
                        If sss.IndexOf("(") > 0 Then
                            sss = sss.Substring(0, sss.IndexOf("(")) & sS6
                        End If
                        G1.DrawString(sss, font1, p2, 2, RowHeight * ii + 34)
                    End If
                    '
                    N6 = N6 - 1
                    If N6 >= 0 Then
                        sss = AL.Item(N6)
                        sss = sss.Substring(3)
                        p2 = New SolidBrush(Color.DarkBlue)
                        sS6 = sss.Substring(sss.IndexOf("-"))
                        sx = ReadPlace(sss) & sS6
                        G1.DrawString(sx, font1, p2, 234, RowHeight * ii + 34)
                        If sss.IndexOf("(") > 0 Then
                            sss = sss.Substring(0, sss.IndexOf("(")) & sS6
                        End If
                        G1.DrawString(sss, font1, p2, 100, RowHeight * ii + 34)

                    End If
                    N6 = N6 - 1
                    If N6 >= 0 Then
                        sss = AL.Item(N6)
                        sss = sss.Substring(3)
                        p2 = New SolidBrush(Color.DarkRed)
                        sS6 = sss.Substring(sss.IndexOf("-"))
                        sx = ReadPlace(sss) & sS6
                        G1.DrawString(sx, font1, p2, 360, RowHeight * ii + 34)
                        If sss.IndexOf("(") > 0 Then
                            sss = sss.Substring(0, sss.IndexOf("(")) & sS6
                        End If
                        G1.DrawString(sss, font1, p2, 162, RowHeight * ii + 34)

                    End If
                End If

            End If
            ii += 1
        Next
        '-------------------------------
        number = thisnumber
        ' Only the brushes and pens still referenced are disposed here; the bitmap keeps what was
        ' drawn on it.
        f.Dispose()
        obj1.Dispose()
        font0.Dispose()
        font1.Dispose()
        font2.Dispose()
        p1.Dispose()
        p3.Dispose()
        G1.Dispose()
    End Sub
    ''' <summary>
    ''' Returns the text inside the first "(" and ")". When that text has "/", the result is the
    ''' part after the first "/", up to the next "/" if there is one. So "D7a(A/B12/x)-5" gives
    ''' "B12" and "X(A/B)-3" gives "B". If ")" is missing or comes before "(", the text before "("
    ''' is returned. A string without "(" after position 0 comes back unchanged.
    ''' </summary>
    Function ReadPlace(ByVal SS2 As String) As String
        Dim N0, N1, N2 As Integer
        Dim ss As String
        If SS2.IndexOf("(") > 0 Then
            N1 = SS2.IndexOf("(")
            N2 = SS2.IndexOf(")")
            If N1 >= 0 And N2 > N1 Then
                SS2 = SS2.Substring(N1 + 1, N2 - N1 - 1)
                N0 = SS2.IndexOf("/")
                If N0 > 0 Then
                    ss = SS2.Substring(0, N0)
                Else
                    ss = ""
                End If
                ' When there is no "/", N0 is -1, so the search starts at 0 and the whole inner
                ' text is kept.
                N1 = SS2.IndexOf("/", N0 + 1)
                If N1 > N0 Then
                    SS2 = SS2.Substring(N0 + 1, N1 - N0 - 1)
                Else
                    SS2 = SS2.Substring(N0 + 1, SS2.Length - N0 - 1)
                End If

            Else
                SS2 = SS2.Substring(0, N1)
            End If
        End If
        Return SS2
    End Function

    Public Sub draw(ByVal g As Graphics)
        ' Copies the shared ListBitmap, which shows the rows painted by the most recent
        ' constructor.
        g.DrawImage(ListBitmap, Origin.X, Origin.Y)
    End Sub

End Class
