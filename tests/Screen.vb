''' <summary>
''' Drives the program as a user does: fresh data folders, the start settings of Sub Main, and
''' message boxes answered by a timer that records their texts.
''' </summary>
Public Module Screen
    Public Answers As New List(Of MsgBoxResult)
    Public Shown As New List(Of String)
    Private WithEvents Answerer As New Timer With {.Interval = 50}

    ''' <summary>Empties the program's data folders and sets what Sub Main sets.</summary>
    Public Sub Fresh(ByVal ParamArray Folders() As String)
        LanguageMark = "@E" : MessageTitle = "Inventory" : NoReg = 1
        Translate("Inventory", LanguageMark)
        For Each Folder In New String() {"Data", "Temp", "Stock", "StockPhoto", "Photos"}
            For Each F In Directory.GetFiles(Path.Combine(Dir, Folder))
                If Path.GetFileName(F) <> "InvenTranslate.txt" Then File.Delete(F)
            Next
        Next
        Directory.CreateDirectory("/My Documents")
        Answers.Clear() : Shown.Clear()
    End Sub

    ''' <summary>The program's folder as a host path.</summary>
    Public ReadOnly Property Dir As String
        Get
            Return Path.GetDirectoryName(GetType(Module1).Assembly.Location)
        End Get
    End Property

    Public Function DataFile(ByVal Name As String) As String
        Return Path.Combine(Dir, Name.Replace("\", "/"))
    End Function

    Private Declare Function readlink Lib "libc" (ByVal Link As String, ByVal Buffer() As Byte, ByVal Size As Integer) As Integer

    ''' <summary>How many of this process's open files are the data file Name, deleted or not.</summary>
    Public Function OpenHandles(ByVal Name As String) As Integer
        Dim Buffer(4095) As Byte
        Return Directory.GetFileSystemEntries("/proc/self/fd").Count(Function(Fd)
                                                                         Dim Length = readlink(Fd, Buffer, Buffer.Length)
                                                                         Return Length > 0 AndAlso Text.Encoding.UTF8.GetString(Buffer, 0, Length).StartsWith(DataFile(Name))
                                                                     End Function)
    End Function

    ''' <summary>Writes a record file as the program does: UTF-8 with BOM, CR LF after each line.</summary>
    Public Sub WriteRecords(ByVal Name As String, ByVal ParamArray Lines() As String)
        File.WriteAllText(DataFile(Name), String.Concat(Lines.Select(Function(l) l & vbCrLf)), New Text.UTF8Encoding(True))
    End Sub

    Public Function ReadRecords(ByVal Name As String) As String()
        Return File.ReadAllText(DataFile(Name)).Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>Clicks a menu item or button, answering each message box it shows with the next answer.</summary>
    Public Sub Click(ByVal Item As Object, ByVal ParamArray Replies() As MsgBoxResult)
        Answers.AddRange(Replies)
        Answerer.Start()
        Item.PerformClick()
        Application.DoEvents()
        Answerer.Stop()
    End Sub

    ''' <summary>Taps a control at X, Y (a mouse down, as the device's stylus).</summary>
    Public Sub Tap(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Target, {New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)})
        Application.DoEvents()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles Answerer.Tick
        For Each F As Form In Application.OpenForms
            If F.GetType.FullName.Contains("MessageBox") Then
                Shown.Add(F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F))
                Dim Reply As MsgBoxResult = MsgBoxResult.Ok
                If Answers.Count > 0 Then Reply = Answers(0) : Answers.RemoveAt(0)
                F.DialogResult = CType(Reply, DialogResult)
                F.Close()
                Exit For
            End If
        Next
    End Sub
End Module
