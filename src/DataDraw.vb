' Renders one page of up to five records from DisplayText into the shared ListBitmap during
' construction, then lets draw copy that bitmap onto any Graphics at the Origin chosen by
' setLocation. Each record is a "~"-separated string that is split into fields. DrawMode picks
' both the background and the layout. Mode 1 and the default mode use three-line rows 50 pixels
' tall, while modes 2 and 3 use 20-pixel rows of equal columns under a numbered header row.
' Because every instance shares ListBitmap, constructing a new instance changes what every
' instance's draw shows. Call setLocation before draw, otherwise Origin stays at (0,0).
Imports System.Drawing
''' <summary>
''' Draws five records per page onto the shared bitmap ListBitmap in its constructor and later places ListBitmap
''' on a target surface.
''' </summary>
Public Class DataDraw
    ''' <summary>
    ''' Holds the loc last passed to setLocation.
    ''' </summary>
    Public Position As Integer = 0

    ''' <summary>
    ''' This 14-point font is disposed and replaced with a 10-point font at the start of the
    ''' constructor, and that replacement is disposed when the constructor ends.
    ''' </summary>
    Dim f As New Font("Arial", 14, FontStyle.Regular)
    Dim Origin As New Point
    ''' <summary>
    ''' Set to thisnumber at the end of the constructor, so it records the index of the first record
    ''' drawn.
    ''' </summary>
    Public number As Integer
    ''' <summary>
    ''' Turns a slot index into pixel coordinates by treating the slots as one column of tiles, each
    ''' TileHeight tall.
    ''' </summary>
    Public Sub setLocation(ByVal loc As Integer)
        Dim px
        Dim py
        ' Dividing by 1 keeps py equal to loc, so px is always 0; loc 2 places the image at (0, 2
        ' * TileHeight).
        py = Int(loc / 1)
        px = loc - py * 1
        py = py * TileHeight
        px = px * TileWidth
        Origin = New Point(px, py)
        Me.Position = loc
    End Sub
    ''' <summary>
    ''' Renders records thisnumber to thisnumber + 4 into ListBitmap, overwriting whatever an earlier
    ''' instance drew there.
    ''' </summary>
    Public Sub New(ByVal thisnumber As Integer)
        Dim x As Short
        Dim x1 As Integer
        Dim i As Integer
        Dim n As Integer
        Dim n1 As Integer
        Dim n2 As Integer
        Dim n3 As Integer
        Dim n4 As Integer
        Dim n5 As Integer, n6 As Integer, n7 As Integer, n8 As Integer

        Dim m As String
        Dim m1 As String
        Dim m2 As String
        Dim m3 As String

        Dim ls(20) As String
        Dim g As Graphics
        ' Every drawing call in the constructor targets ListBitmap through this Graphics, which is
        ' disposed as the last step.
        g = Graphics.FromImage(ListBitmap)
        Dim f1 As New Font("Arial", 10, FontStyle.Regular)
        f.Dispose()
        f = New Font("Arial", 10, FontStyle.Regular)
        Dim b As New SolidBrush(Color.Blue)
        Dim p As New Pen(Color.Black)


        ' The mode in DrawMode picks both the background colour and which field layout is drawn
        ' below.
        If DrawMode = 3 Then
            g.FillRectangle(New SolidBrush(Color.Yellow), 0, 0, TileWidth, TileHeight)
        ElseIf DrawMode = 1 Then
            g.FillRectangle(New SolidBrush(Color.LightBlue), 0, 0, TileWidth, TileHeight)
        Else
            g.FillRectangle(New SolidBrush(Color.White), 0, 0, TileWidth, TileHeight)
        End If

        ' The field array is cleared here and again for each record below, so a record with fewer
        ' fields shows none of the record before it.
        For x = 0 To 20
            ls(x) = ""
        Next
        x = 0
        Dim hpx As Short
        ' hpx is the row height and x is the current row. In modes 2 and 3, row 0 is kept for the
        ' column-number header, so the first record starts at y = 20.
        If DrawMode = 2 Or DrawMode = 3 Then
            hpx = 20
            x = 1
            ' The column count comes from the global slot DisplayText(5), whatever thisnumber is,
            ' and is converted implicitly from the stored text.
            n5 = DisplayText(5)
            ' Column width is truncated, e.g. TileWidth 480 with 7 columns gives 68, leaving 4 pixels
            ' unused on the right.
            n6 = Fix(TileWidth / n5)
        Else
            hpx = 50
            ' Outside modes 2 and 3, the value 223 in DisplayText(5) repaints the whole tile light
            ' green over the white or light blue fill.
            If DisplayText(5) = 223 Then
                g.FillRectangle(New SolidBrush(Color.LightGreen), 0, 0, TileWidth, TileHeight)
            End If
        End If

        Dim dx%
        Dim dd%
        Dim dm As SizeF
        Dim da As Short
        Dim thisb As SolidBrush
        Dim ds$
        Dim Im As String
        Dim Sm As String
        Dim mm As String
        Dim CK As Integer
        Dim tm As SizeF
        Dim tmm As SizeF
        Dim tw As Integer
        Dim Wt As SizeF
        Dim WtDa As SizeF
        Dim Dt As SizeF
        Dim Tt As SizeF
        Dim showt As SizeF, showw As SizeF, showd As SizeF, showly As SizeF, showtotal As SizeF
        Dim showstock As SizeF, showAToy As SizeF, WhT As Integer

        ' Each of the five records takes one row and begins with a separator line at y = hpx * x.
        ' In mode 1, rows start at 0, 50, 100, 150 and 200. An empty record still advances x,
        ' which leaves a blank row.
        For da = thisnumber To thisnumber + 4
            g.DrawLine(p, 0, hpx * x, TileWidth, hpx * x)
            thisb = New SolidBrush(Color.Black)
            If DisplayText(da) <> "" Then
                ds = DisplayText(da)
                n = 0
                i = 0
                For x1 = 0 To 20
                    ls(x1) = ""
                Next
                x1 = 0
                ' Only text followed by a "~" becomes a field, and parsing stops after 20 fields.
                ' For example, "B~A1~X~" gives ls(0)="B", ls(1)="A1" and ls(2)="X", and any text
                ' after the last "~" is dropped.
                Do
                    n1 = ds.IndexOf("~", n)
                    If n1 >= 0 Then
                        If n1 = n Then
                            ls(x1) = ""
                        Else
                            ls(x1) = ds.Substring(n, n1 - n)
                        End If
                        x1 = x1 + 1
                        n = n1 + 1
                    End If
                Loop Until (n1 < 0 Or x1 > 19)

                ' The highlight starts one pixel below the separator and is hpx - 1 tall, so the
                ' separator lines stay visible.
                If ls(0) = "B" Then
                    If DrawMode = 1 Then
                        thisb = New SolidBrush(Color.LemonChiffon)
                    Else
                        thisb = New SolidBrush(Color.SkyBlue)
                    End If
                    g.FillRectangle(thisb, 0, hpx * x + 1, TileWidth, hpx - 1)
                End If
                If DrawMode = 1 Then
                    ' ls(1) loses its first character and is trimmed to form the item label. ls(1)
                    ' must be at least one character long, because Substring(1) on an empty string
                    ' throws.
                    Im = ls(1)
                    Im = Trim(Im.Substring(1))
                    Sm = OpenDataDirPhoto & "\" & Im & ".jpg"
                    Wt = g.MeasureString(Im, f)
                    ' A pink ellipse as wide as the label marks items that have a matching .jpg in
                    ' OpenDataDirPhoto.
                    If IO.File.Exists(Sm) Then
                        thisb = New SolidBrush(Color.Pink)
                        g.FillEllipse(thisb, 0, hpx * x + 1, Wt.Width, 12)
                    End If
                    WtDa = g.MeasureString(ds, f)
                    b = New SolidBrush(Color.Red)
                    g.DrawString(Im, f, b, 0, hpx * x + 1) 'A商品
                    b = New SolidBrush(Color.DarkGreen)
                    g.DrawString(ls(4), f, b, 160, hpx * x + 1) '預定 

                    b = New SolidBrush(Color.DarkBlue)
                    g.DrawString(ls(3), f, b, 0, hpx * x + 16) '庫存

                    b = New SolidBrush(Color.Red)
                    g.DrawString(Im, f, b, 226, hpx * x + 16) 'A商品

                    b = New SolidBrush(Color.DarkRed)
                    Im = ls(2)
                    Im = Trim(Im.Substring(1))
                    g.DrawString(Im, f, b, 0, hpx * x + 33) '進貨時間

                    b = New SolidBrush(Color.Green)
                    g.DrawString(ls(7), f, b, 160, hpx * x + 33) '入貨量

                    b = New SolidBrush(Color.DarkGreen)
                    Im = ls(5)
                    showd = g.MeasureString(Im, f)
                    ' Right-aligns the field so it ends at x = 330. For example, text 40 pixels
                    ' wide starts at x = 290. The next field ends at 448 in the same way.
                    WhT = CInt(330 - showd.Width)
                    g.DrawString(ls(5), f, b, WhT, hpx * x + 1)
                    b = New SolidBrush(Color.DarkGreen)
                    Im = ls(6)
                    showtotal = g.MeasureString(Im, f)
                    WhT = CInt(448 - showtotal.Width)
                    g.DrawString(ls(6), f, b, WhT, hpx * x + 1)

                    b = New SolidBrush(Color.DarkBlue)
                    g.DrawString(ls(8), f, b, 330, hpx * x + 16)

                    b = New SolidBrush(Color.DarkGreen)
                    g.DrawString(ls(9), f, b, 226, hpx * x + 33)

                ElseIf DrawMode = 2 Or DrawMode = 3 Then
                    ' DisplayText(5) must convert to an integer from 1 to 20, because column x1
                    ' reads ls(x1) from a 21-slot array.
                    For x1 = 1 To n5
                        ' Column x1 starts at (x1 - 1) * n6, and text that fits in the column is
                        ' drawn whole.
                        b = New SolidBrush(Color.DarkGreen)
                        Im = ls(x1)
                        showt = g.MeasureString(Im, f)
                        If showt.Width < n6 Then
                            g.DrawString(ls(x1), f, b, (x1 - 1) * n6, hpx * x + 1)
                        Else
                            ' Too-wide text is rebuilt one character at a time until the prefix
                            ' reaches the column width. The last character is then dropped, so the
                            ' drawn text is narrower than n6.
                            Sm = ""
                            For i = 0 To Im.Length - 1
                                Sm = Sm & Im.Substring(i, 1)
                                showw = g.MeasureString(Sm, f)
                                If showw.Width >= n6 Then
                                    Sm = Sm.Substring(0, Sm.Length - 1)
                                    g.DrawString(Sm, f, b, (x1 - 1) * n6, hpx * x + 1)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                Else
                    Im = ls(1)
                    Im = Trim(Im.Substring(1))
                    ' The photo name is ls(1) without its first character, followed by the trimmed
                    ' ls(2), with all spaces removed. It is looked up in OpenDataDirStockPhoto.
                    mm = ls(1)
                    mm = Trim(mm.Substring(1))
                    mm = mm & Trim(ls(2))
                    mm = mm.Replace(" ", "")
                    Sm = OpenDataDirStockPhoto & "\" & mm & ".jpg"
                    tm = g.MeasureString(Im, f)
                    If IO.File.Exists(Sm) Then
                        thisb = New SolidBrush(Color.Pink)
                        g.FillEllipse(thisb, 0, hpx * x + 1, tm.Width, 12)
                    End If
                    tmm = g.MeasureString(ds, f)
                    b = New SolidBrush(Color.Red)
                    g.DrawString(Im, f, b, 0, hpx * x + 1) 'A商品
                    b = New SolidBrush(Color.DarkGreen)
                    g.DrawString(ls(5), f, b, 160, hpx * x + 1) '預定  

                    b = New SolidBrush(Color.DarkBlue)
                    g.DrawString(ls(4), f, b, 0, hpx * x + 16) '庫存

                    b = New SolidBrush(Color.Red)
                    g.DrawString(Im, f, b, 226, hpx * x + 16) 'A商品

                    b = New SolidBrush(Color.Green)
                    Im = ls(2)
                    ' A value longer than 7 characters is read as four digits followed by a
                    ' two-digit pair and another two-digit pair. CInt drops leading zeros, so
                    ' "12340506" becomes "1234/5/6". Non-numeric pairs make CInt throw.
                    If Im.Length > 7 Then
                        Im = Trim(Im.Substring(0, 4)) & "/" & CStr(CInt(Im.Substring(4, 2))) & "/" & CStr(CInt(Im.Substring(6, 2)))
                    End If
                    g.DrawString(Im, f, b, 150, hpx * x + 33) '進貨時間

                    b = New SolidBrush(Color.DarkRed)
                    Im = ls(3)
                    Im = Trim(Im.Substring(1))
                    g.DrawString(Im, f, b, 0, hpx * x + 33) '供應商

                    b = New SolidBrush(Color.DarkGreen)
                    Im = ls(6)
                    showtotal = g.MeasureString(Im, f)
                    WhT = CInt(330 - showtotal.Width)
                    g.DrawString(ls(6), f, b, WhT, hpx * x + 1)
                    b = New SolidBrush(Color.DarkBlue)
                    Im = ls(7)
                    showAToy = g.MeasureString(Im, f)
                    WhT = CInt(448 - showAToy.Width)
                    g.DrawString(ls(7), f, b, WhT, hpx * x + 1)

                    b = New SolidBrush(Color.DarkRed)
                    Im = ls(8)
                    showly = g.MeasureString(Im, f)
                    WhT = CInt(448 - showly.Width)
                    g.DrawString(ls(8), f, b, WhT, hpx * x + 16)

                    b = New SolidBrush(Color.DarkGreen)
                    g.DrawString(ls(9), f, b, 226, hpx * x + 33)

                    b = New SolidBrush(Color.DarkBlue)
                    g.DrawString(ls(10), f, b, 340, hpx * x + 33) '進貨量

                End If
            End If
            x = x + 1
        Next
        ' Closes the last row. The line sits at y = 250 for 50-pixel rows and at y = 120 in modes
        ' 2 and 3.
        g.DrawLine(p, 0, hpx * x, TileWidth, hpx * x)

        b = New SolidBrush(Color.Green)
        ' Draws the header for the column layout. Each number is drawn at the column's midpoint,
        ' which is (x1 - 1) * n6 + n6 / 2; with n6 = 68, column 2's label is at x = 102. A
        ' vertical line is drawn at each column's left edge, down to the closing line.
        If DrawMode = 2 Or DrawMode = 3 Then
            g.DrawLine(p, 0, 0, TileWidth, 0)
            For x1 = 1 To n5
                b = New SolidBrush(Color.Red)
                g.DrawString(x1.ToString, f, b, (x1 - 1) * n6 + n6 / 2, 1)
                g.DrawLine(p, (x1 - 1) * n6, 0, (x1 - 1) * n6, hpx * x)
            Next
        End If
        number = thisnumber
        f.Dispose()
        f1.Dispose()
        p.Dispose()
        b.Dispose()
        thisb.Dispose()

        g.Dispose()
    End Sub
    Public Sub draw(ByVal g As Graphics)
        ' Draws the current contents of the shared ListBitmap, which may come from a later instance.
        g.DrawImage(ListBitmap, Origin.X, Origin.Y)
    End Sub
End Class
