' Holds the shared state of a Windows Forms form class. It declares platform calls into
' coredll.dll that return the focused window handle and send window messages, and a millisecond
' counter from winmm.dll. The form's controls and menus are WithEvents fields. Private fields hold
' file paths, record offsets, socket handles, data views and counters. Every method of the class
' reads and writes this state, and each field starts at its type default (Nothing, 0, False or
' Date.MinValue) until a method assigns it.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports OpenNETCF.Configuration

Partial Public Class dalderixProductData
    Inherits System.Windows.Forms.Form

    ' ** Win32 API
    <DllImport("coredll.dll")> _
    Public Shared Function GetFocus() As IntPtr
    End Function
    ''' <summary>
    ''' SendMessage blocks until the target window procedure has processed the message, then returns
    ''' that procedure's result. wParam and lParam are declared Int32, which fits pointer-sized
    ''' arguments only on a 32-bit platform. GetFocus above returns zero when the calling thread's
    ''' queue owns no focused window, so it is meaningful only on the UI thread.
    ''' </summary>
    <DllImport("coredll.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Message As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    End Function
    ''' <summary>
    ''' timeGetTime returns milliseconds since system start as an unsigned 32-bit value that wraps
    ''' to zero after 4,294,967,295 ms, about 49.7 days. An elapsed time across the wrap needs
    ''' wraparound arithmetic: 10 - 4,294,967,290 done in Long and masked with &amp;HFFFFFFFF gives
    ''' 16.
    ''' </summary>
    Declare Function timeGetTime Lib "winmm.dll" () As UInteger


    ''' <summary>
    ''' Class-level Dim fields are Private, keep their values between event handlers and start at
    ''' their type default, 0 for this Integer.
    ''' </summary>
    Dim Count As Integer
    ''' <summary>
    ''' WithEvents lets methods attach handlers through Handles clauses, and assigning a different
    ''' control to the field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents MenuItem68 As System.Windows.Forms.MenuItem
    Dim TopIndex As Integer

    Dim ButtomRecord As Integer
    Dim ButtomRecord6 As Integer
    Dim SelectedRow As Integer

    ''' <summary>
    ''' Date fields start at Date.MinValue, 1/1/0001 00:00:00, not at the current date, until
    ''' assigned.
    ''' </summary>
    Dim Ndate1 As Date
    Dim Ndate2 As Date
    Dim Ndate3 As Date
    ''' <summary>
    ''' A form displays only the MainMenu assigned to its Menu property, so each of these MainMenu
    ''' fields has no visible effect until it is assigned there.
    ''' </summary>
    Friend WithEvents MainMenu7 As System.Windows.Forms.MainMenu
    Friend WithEvents MainMenu6 As System.Windows.Forms.MainMenu
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu3 As System.Windows.Forms.MainMenu
    Friend WithEvents Panelp2 As System.Windows.Forms.Panel
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents MenuItem67 As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem76 As System.Windows.Forms.MenuItem
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents MenuItem77 As System.Windows.Forms.MenuItem
    Friend WithEvents TextBox312 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label312 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel312 As System.Windows.Forms.Panel
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu312 As System.Windows.Forms.MainMenu
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem312 As System.Windows.Forms.MenuItem
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem313 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
    Friend WithEvents MainMenu313 As System.Windows.Forms.MainMenu
    Friend WithEvents TextBox18 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem314 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents MenuItem315 As System.Windows.Forms.MenuItem
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents MenuItem52 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu314 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem316 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem107 As System.Windows.Forms.MenuItem
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents MnuBar8 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem53 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu5 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TreeView2 As System.Windows.Forms.TreeView
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents cboDevices As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' The port starts at 0 and both sockets start as Nothing. A Socket kept in a field stays open,
    ''' with any bound port held, until Close is called on it.
    ''' </summary>
    Dim _port As Integer
    Dim _listen As Socket
    Dim _socket As Socket
    Dim A1 As Long

    ''' <summary>
    ''' The byte array starts as Nothing, so reading its Length before assignment throws
    ''' NullReferenceException.
    ''' </summary>
    Dim _encryptData As Byte()
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents VScrollBar2 As System.Windows.Forms.VScrollBar
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem


    ''' <summary>
    ''' Rectangle is a structure, so these fields start as an empty rectangle at 0,0 with zero size
    ''' rather than Nothing.
    ''' </summary>
    Dim VisibleRect As Rectangle
    Dim BoundsRect As Rectangle
    Dim TabOriginalHeight As Integer
    Dim SelectedKey As String
    Dim ImportPhotoPath As String
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Dim Tdate As Date
    Dim Tdate1 As Date
    ''' <summary>
    ''' String fields start as Nothing rather than an empty string. VB's = "" comparison and Len
    ''' treat Nothing as empty, but instance calls such as .Length or .Trim throw on it.
    ''' </summary>
    Dim Filler As String
    Dim FillerNow As String
    Dim FillerMeText1 As String
    Dim NewTitle As String
    Dim FillerMeText As String
    Dim TimeOutFile As String
    Dim RecordLine As String
    Dim TitlePrefix As String

    Dim FillerSort As String
    Dim FillerSort1 As String
    Dim FillerSort2 As String
    Dim LastTapKey As String
    Dim Tab2 As Integer
    Dim Tab21 As Integer
    ''' <summary>
    ''' Fields declared without As are typed Object, which compiles only with Option Strict Off.
    ''' Arithmetic and comparisons on them are resolved by late binding at run time, and their
    ''' initial Nothing counts as 0 in such arithmetic.
    ''' </summary>
    Dim Tab3
    Dim Tab4
    Dim Tab5
    Dim Tab6
    Dim Tab8
    Dim Tab9
    Dim Dc1 As Integer
    Dim PAllcount
    Dim Pcount
    Dim TopOffset As Integer
    Dim LView1 As Integer
    Dim LView2 As Integer
    Dim FoundKeyOffset As Integer
    Dim NextRecordOffset As Integer
    ''' <summary>
    ''' Offsets and lengths held as Integer cover at most 2,147,483,647 bytes. Assigning a larger
    ''' Long, such as a file length of 3,000,000,000, to one of them throws OverflowException.
    ''' </summary>
    Dim RecordFileLength As Integer
    Dim LGrid1Up As Integer
    Dim LPos1 As Integer
    Dim Sitem3 As Integer
    Dim Buttonpress As Boolean
    ''' <summary>
    ''' SelectByKey is a Short with the same -32768 to 32767 range.
    ''' </summary>
    Dim SelectByKey As Short
    Dim Loading As Boolean

    Dim XRate As Double
    ''' <summary>
    ''' YRate has no As clause, so unlike XRate it is Object. A Double stored in it is boxed, and
    ''' every use of it is late bound.
    ''' </summary>
    Dim YRate


    ''' <summary>
    ''' Incrementing one of these Short counters past 32767 throws OverflowException unless integer
    ''' overflow checks are turned off for the project.
    ''' </summary>
    Dim IgnoreScroll As Short
    Dim SendNo As Short
    Dim SettingsFile As String
    Dim TempRecordFile As String
    Dim FillerWriteSeqNo As String
    Dim ErrorST As String
    Dim MessageBody As String

    ''' <summary>
    ''' These DataView and DataSet fields start as Nothing. A DataView is a live view of its table,
    ''' so rows added to or removed from the table show in it without rebuilding the view.
    ''' </summary>
    Dim l_DataViewPublic As DataView
    Dim l_DataView2 As DataView
    Dim l_DataView22 As DataView
    Dim m_DataSet4 As DataSet

    Dim FillerDirName As String


    Dim FillerDir As String
    Dim FillerDir0 As String
    Dim FillerDir1 As String
    Dim FillerDir2 As String

    Dim DirS2 As String
    Dim DirS0 As String
    Dim SelectedRecord As String
    Dim FullDir As String

    Dim FillerSt3 As String
    Dim FillerSt4 As String
    Dim RecordFile As String
    Dim WriteSendText As String
    Dim WriteFileTextTrue As String
    Dim WriteFileText As String
    Dim WriteFileSeqno As Integer
    Dim WriteFileSize As Integer
    Dim WriteFileTotalSize As Integer
    Dim WriteFileTotalSize1 As Integer
    Dim Str As String
    Dim Dot4 As Short

    Dim DataSeqNo As Integer
    Dim DataLong As Integer
    Dim DataSeqNo4 As Integer
    Dim DataLong4 As Integer

    Dim m_DataSet11 As DataSet

    Dim ChunkCounts As String
    Dim LastTapTime As Integer
    Dim Eclo11 As Short

    ''' <summary>
    ''' While assigned, the reader keeps its file open between calls. Other writers are blocked from
    ''' the file until Close or Dispose is called on the reader.
    ''' </summary>
    Dim RecordReader As StreamReader

    ''' <summary>
    ''' The declared upper bound is 6, so the array has seven slots, indexes 0 through 6. Because
    ''' the array is Public, code outside the form can read and replace its elements.
    ''' </summary>
    Public DataDrawNo(6) As DataDraw

    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem326 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents MenuItem108 As System.Windows.Forms.MenuItem
End Class
