''' <summary>
''' Paints a two-panel stock tile onto the shared TotalBitmap when constructed: day figures in the left
''' panel and month figures in the right. draw only copies that bitmap.
''' </summary>
Public Class MTotDraw
    ''' <summary>
    ''' Position keeps the slot number last passed to setLocation and stays 0 until setLocation is
    ''' called.
    ''' </summary>
    Public Position As Integer = 0
    Public number As Integer
    Dim f As New Font("Impact", 14, FontStyle.Regular)
    ''' <summary>
    ''' Origin is the top-left pixel where draw places the tile. It stays (0, 0) until setLocation
    ''' runs.
    ''' </summary>
    Private Origin As New System.Drawing.Point
    Public Sub setLocation(ByVal loc As Integer)
        ' The divisor is 1, so Y equals loc and x is always 0. With TileHeight at 33, loc 3 gives
        ' the point (0, 99).
        Dim Y As Object = Int(loc / 1)

        Dim x As Object = loc - (Y * 1)
        Y = Y * TileHeight
        x = x * TileWidth

        ' Y and x are Objects, so CInt turns them back into integers for the Point.
        Origin = New System.Drawing.Point(CInt(x), CInt(Y))
        Position = loc
    End Sub

    ''' <summary>
    ''' DisplayText(100) must hold '~'-separated numeric fields. When it is empty nothing is painted,
    ''' but number is still set.
    ''' </summary>
    Public Sub New(ByVal thisnumber As Integer)

        ' Painting goes straight into the shared TotalBitmap, so that bitmap must be created
        ' before any instance is constructed. Graphics.FromImage throws when it is Nothing.
        Dim Gr As System.Drawing.Graphics = Graphics.FromImage(TotalBitmap)
        Dim ValueFont As New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        ' The Impact font from the field initialiser is replaced by 10-point Arial, which is then
        ' used for the stacked Day and Month letters.
        f.Dispose()
        f = New System.Drawing.Font("Arial", 10, FontStyle.Regular)
        Dim GrBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Blue)
        Dim LBrush As System.Drawing.SolidBrush = New SolidBrush(Color.Black)
        Dim GrPen As New System.Drawing.Pen(Color.Black)
        ' 100 is the last index of DisplayText, which is declared with bounds 0 to 100.
        Dim TotalSlot As Short = 100

        If DisplayText(TotalSlot) <> "" Then

            Dim an0, an1, an2, an3, an4, an5, an6, an7, an8 As Integer
            Dim Str0, Str1, Str2, Str13, Str3, Str4, Str5, Str6, Str7, Str8, Str9 As String '紀錄名稱

            ' an0 to an8 and an13 are the positions of the first ten '~' characters, and each
            ' search starts just after the previous one.
            an0 = DisplayText(TotalSlot).IndexOf("~")
            an1 = DisplayText(TotalSlot).IndexOf("~", an0 + 1)
            an2 = DisplayText(TotalSlot).IndexOf("~", an1 + 1)
            an3 = DisplayText(TotalSlot).IndexOf("~", an2 + 1)
            an4 = DisplayText(TotalSlot).IndexOf("~", an3 + 1)
            an5 = DisplayText(TotalSlot).IndexOf("~", an4 + 1)
            an6 = DisplayText(TotalSlot).IndexOf("~", an5 + 1)
            an7 = DisplayText(TotalSlot).IndexOf("~", an6 + 1)
            an8 = DisplayText(TotalSlot).IndexOf("~", an7 + 1)
            Dim an13 As Integer = DisplayText(TotalSlot).IndexOf("~", an8 + 1)

            ' The text before the first '~' is Str0, so at least one '~' must be present. The
            ' later fields go, in order, to Str1, Str2, Str8, Str3, Str4, Str13, Str6, Str7 and
            ' Str5. For example, "12~3~0~5~-2~40~11~1~9~-6~" gives Str0 12, Str1 3, Str2 0, Str8
            ' 5, Str3 -2, Str4 40, Str13 11, Str6 1, Str7 9 and Str5 -6.
            Str0 = DisplayText(TotalSlot).Substring(0, an0)

            ' A field of zero length, as between two adjacent '~', becomes "" and draws nothing.
            If (an1 - an0 - 1) > 0 Then Str1 = DisplayText(TotalSlot).Substring(an0 + 1, an1 - an0 - 1) Else Str1 = ""
            If (an2 - an1 - 1) > 0 Then Str2 = DisplayText(TotalSlot).Substring(an1 + 1, an2 - an1 - 1) Else Str2 = ""
            If (an3 - an2 - 1) > 0 Then Str8 = DisplayText(TotalSlot).Substring(an2 + 1, an3 - an2 - 1) Else Str8 = ""
            If (an4 - an3 - 1) > 0 Then Str3 = DisplayText(TotalSlot).Substring(an3 + 1, an4 - an3 - 1) Else Str3 = ""
            If (an5 - an4 - 1) > 0 Then Str4 = DisplayText(TotalSlot).Substring(an4 + 1, an5 - an4 - 1) Else Str4 = ""
            If (an6 - an5 - 1) > 0 Then Str13 = DisplayText(TotalSlot).Substring(an5 + 1, an6 - an5 - 1) Else Str13 = ""
            If (an7 - an6 - 1) > 0 Then Str6 = DisplayText(TotalSlot).Substring(an6 + 1, an7 - an6 - 1) Else Str6 = ""
            If (an8 - an7 - 1) > 0 Then Str7 = DisplayText(TotalSlot).Substring(an7 + 1, an8 - an7 - 1) Else Str7 = ""
            If (an13 - an8 - 1) > 0 Then Str5 = DisplayText(TotalSlot).Substring(an8 + 1, an13 - an8 - 1) Else Str5 = ""


            GrBrush = New System.Drawing.SolidBrush(Color.Yellow)

            gr.FillRectangle(GrBrush, 0, 0, 118, 74)

            GrBrush = New System.Drawing.SolidBrush(Color.YellowGreen)
            gr.FillRectangle(GrBrush, 120, 0, 120, 74)

            gr.FillRectangle(LBrush, 118, 0, 2, 74)
            ' "Day" is written one letter per row down the left edge, offset 3 pixels for the
            ' lower-case letters.
            gr.DrawString("D", f, LBrush, 0, 0)
            gr.DrawString("a", f, LBrush, 3, 12)
            gr.DrawString("y", f, LBrush, 3, 24)
            GrBrush = New System.Drawing.SolidBrush(Color.Green)
            Dim cSize As SizeF = gr.MeasureString(Str0, ValueFont)
            ' Each value is right-aligned against the divider by starting it at 118 minus its
            ' measured width. A string 30 pixels wide starts at x 88. The rows sit at y 0, 14, 28,
            ' 42 and 56.
            gr.DrawString(Str0, ValueFont, GrBrush, 118 - cSize.Width, 0)
            GrBrush = New System.Drawing.SolidBrush(Color.Blue)
            Dim cSize1 As SizeF = gr.MeasureString(Str1, ValueFont)
            gr.DrawString(Str1, ValueFont, GrBrush, 118 - cSize1.Width, 14)
            cSize1 = gr.MeasureString(Str2, ValueFont)
            ' Str2 must be numeric text or empty; an empty field is drawn blank in the colour of
            ' zero. Positive values show red.
            If Str2 <> "" AndAlso CDbl(Str2) > 0 Then
                GrBrush = New System.Drawing.SolidBrush(Color.Red)
            Else
                GrBrush = New System.Drawing.SolidBrush(Color.DarkBlue)
            End If
            ' This is the translated "Records" label for the LanguageMark column, appended to the rows
            ' at y 42. The key itself comes back when no translation exists.
            Str9 = Translate("Records", LanguageMark)
            gr.DrawString(Str2, ValueFont, GrBrush, 118 - cSize1.Width, 28)

            GrBrush = New System.Drawing.SolidBrush(Color.Black)
            Str8 = Str8 + Str9
            cSize1 = gr.MeasureString(Str8, ValueFont)
            gr.DrawString(Str8, ValueFont, GrBrush, 118 - cSize1.Width, 42)
            ' Str3 is the only left-panel value coloured by sign: "-2" draws dark red, while "" or
            ' any value of zero or more draws black.
            If Str3 = "" OrElse CDbl(Str3) >= 0 Then
                GrBrush = New System.Drawing.SolidBrush(Color.Black)
            Else
                GrBrush = New System.Drawing.SolidBrush(Color.DarkRed)
            End If
            cSize1 = gr.MeasureString(Str3, ValueFont)
            gr.DrawString(Str3, ValueFont, GrBrush, 118 - cSize1.Width, 56)


            ' "Month" is stacked down the right panel's left edge in the same way as "Day".
            gr.DrawString("M", f, LBrush, 120, 0)
            gr.DrawString("o", f, LBrush, 123, 12)
            gr.DrawString("n", f, LBrush, 123, 24)
            gr.DrawString("t", f, LBrush, 125, 36)
            gr.DrawString("h", f, LBrush, 123, 48)

            GrBrush = New System.Drawing.SolidBrush(Color.DarkGreen)
            cSize = gr.MeasureString(Str4, ValueFont)
            ' Right-panel values align to x 240, the panel's right edge.
            gr.DrawString(Str4, ValueFont, GrBrush, 240 - cSize.Width, 0)
            GrBrush = New System.Drawing.SolidBrush(Color.DarkBlue)
            Dim cSize12 As SizeF = gr.MeasureString(Str13, ValueFont)
            gr.DrawString(Str13, ValueFont, GrBrush, 240 - cSize12.Width, 14)
            cSize1 = gr.MeasureString(Str6, ValueFont)
            ' A positive Str6 shows orange-red, the same rule Str2 follows in the left panel.
            If Str6 <> "" AndAlso CDbl(Str6) > 0 Then
                GrBrush = New System.Drawing.SolidBrush(Color.OrangeRed)
            Else
                GrBrush = New System.Drawing.SolidBrush(Color.DarkBlue)
            End If
            gr.DrawString(Str6, ValueFont, GrBrush, 240 - cSize1.Width, 28)
            GrBrush = New System.Drawing.SolidBrush(Color.DarkGreen)

            Str7 = Str7 + Str9
            cSize1 = gr.MeasureString(Str7, ValueFont)

            gr.DrawString(Str7, ValueFont, GrBrush, 240 - cSize1.Width, 42)

            cSize1 = gr.MeasureString(Str5, ValueFont)
            ' The sign test is reversed here: Str5 turns orange-red only when negative, so "-6" is
            ' highlighted and "6" stays dark blue.
            If Str5 <> "" AndAlso CDbl(Str5) < 0 Then
                GrBrush = New System.Drawing.SolidBrush(Color.OrangeRed)
            Else
                GrBrush = New System.Drawing.SolidBrush(Color.DarkBlue)
            End If
            gr.DrawString(Str5, ValueFont, GrBrush, 240 - cSize1.Width, 56)
        End If
        ' number is assigned whether or not anything was painted.
        Me.number = thisnumber

        f.Dispose()
        ValueFont.Dispose()
        GrBrush.Dispose()
        LBrush.Dispose()
        GrPen.Dispose()
        Gr.Dispose()
    End Sub


    ''' <summary>
    ''' The tile is placed at Origin, so setLocation must run before draw to move it from (0, 0).
    ''' </summary>
    Public Sub draw(ByVal g As System.Drawing.Graphics)

        ' TotalBitmap is shared, so every instance shows the tile painted by the most recent constructor.
        g.DrawImage(TotalBitmap, Origin.X, Origin.Y)
    End Sub

End Class
