Partial Public Class dalderixInventorySto
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.labelPlaceHolder = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem37 = New System.Windows.Forms.MenuItem
        Me.MenuItem55 = New System.Windows.Forms.MenuItem
        Me.MenuItem56 = New System.Windows.Forms.MenuItem
        Me.MenuItem57 = New System.Windows.Forms.MenuItem
        Me.MenuItem58 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MnuBar8 = New System.Windows.Forms.MainMenu
        Me.MenuItem107 = New System.Windows.Forms.MenuItem
        Me.MenuItem52 = New System.Windows.Forms.MenuItem
        Me.MenuItem108 = New System.Windows.Forms.MenuItem
        Me.MenuItem54 = New System.Windows.Forms.MenuItem
        Me.MenuItem53 = New System.Windows.Forms.MenuItem
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.TextBox18 = New System.Windows.Forms.TextBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.MainMenu5 = New System.Windows.Forms.MainMenu
        Me.MenuItem67 = New System.Windows.Forms.MenuItem
        Me.Panelp2 = New System.Windows.Forms.Panel
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.cboDevices = New System.Windows.Forms.ComboBox
        Me.MainMenu6 = New System.Windows.Forms.MainMenu
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem68 = New System.Windows.Forms.MenuItem
        Me.MainMenu7 = New System.Windows.Forms.MainMenu
        Me.MenuItem76 = New System.Windows.Forms.MenuItem
        Me.MenuItem77 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.MenuItem43 = New System.Windows.Forms.MenuItem
        Me.MenuItem41 = New System.Windows.Forms.MenuItem
        Me.MenuItem42 = New System.Windows.Forms.MenuItem
        Me.Panel312 = New System.Windows.Forms.Panel
        Me.labelPlaceHolder2 = New System.Windows.Forms.Label
        Me.labelPlaceHolder1 = New System.Windows.Forms.Label
        Me.Button5 = New System.Windows.Forms.Button
        Me.TextBox312 = New System.Windows.Forms.TextBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.Label312 = New System.Windows.Forms.Label
        Me.Label314 = New System.Windows.Forms.Label
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.MainMenu312 = New System.Windows.Forms.MainMenu
        Me.MenuItem312 = New System.Windows.Forms.MenuItem
        Me.MenuItem313 = New System.Windows.Forms.MenuItem
        Me.MainMenu313 = New System.Windows.Forms.MainMenu
        Me.MenuItem314 = New System.Windows.Forms.MenuItem
        Me.MenuItem315 = New System.Windows.Forms.MenuItem
        Me.MainMenu314 = New System.Windows.Forms.MainMenu
        Me.MenuItem316 = New System.Windows.Forms.MenuItem
        Me.MenuItem326 = New System.Windows.Forms.MenuItem
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Label13 = New System.Windows.Forms.Label
        Me.ListView2 = New System.Windows.Forms.ListView
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.MainMenu2 = New System.Windows.Forms.MainMenu
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem50 = New System.Windows.Forms.MenuItem
        Me.MenuItem51 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.MainMenu3 = New System.Windows.Forms.MainMenu
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.PanelP3 = New System.Windows.Forms.Panel
        Me.PanelA4 = New System.Windows.Forms.Panel
        Me.Label15 = New System.Windows.Forms.Label
        Me.PictureBox4 = New System.Windows.Forms.PictureBox
        Me.HScrollBar2 = New System.Windows.Forms.HScrollBar
        Me.VScrollBar2 = New System.Windows.Forms.VScrollBar
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.MainMenu315 = New System.Windows.Forms.MainMenu
        Me.MenuItem327 = New System.Windows.Forms.MenuItem
        Me.MenuItem328 = New System.Windows.Forms.MenuItem
        Me.MainMenu31 = New System.Windows.Forms.MainMenu
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.MenuItem47 = New System.Windows.Forms.MenuItem
        Me.MenuItem48 = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.MainMenu512 = New System.Windows.Forms.MainMenu
        Me.MenuItem513 = New System.Windows.Forms.MenuItem
        Me.MenuItem514 = New System.Windows.Forms.MenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TreeView2 = New System.Windows.Forms.TreeView
        Me.ListView3 = New System.Windows.Forms.ListView
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.MainMenu4 = New System.Windows.Forms.MainMenu
        Me.MenuItem44 = New System.Windows.Forms.MenuItem
        Me.MenuItem45 = New System.Windows.Forms.MenuItem
        Me.MainMenu8 = New System.Windows.Forms.MainMenu
        Me.MenuItem46 = New System.Windows.Forms.MenuItem
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label23 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.MainMenu614 = New System.Windows.Forms.MainMenu
        Me.MenuItem616 = New System.Windows.Forms.MenuItem
        Me.MenuItem625 = New System.Windows.Forms.MenuItem
        Me.MenuItem626 = New System.Windows.Forms.MenuItem
        Me.MenuItem49 = New System.Windows.Forms.MenuItem
        Me.MenuItem627 = New System.Windows.Forms.MenuItem
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.VScrollBar3 = New System.Windows.Forms.VScrollBar
        Me.PanelA5 = New System.Windows.Forms.Panel
        Me.Label16 = New System.Windows.Forms.Label
        Me.PictureBox5 = New System.Windows.Forms.PictureBox
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button7)
        Me.Panel1.Controls.Add(Me.Button6)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.labelPlaceHolder)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.TextBox2)
        Me.Panel1.Controls.Add(Me.TextBox3)
        Me.Panel1.Controls.Add(Me.TextBox4)
        Me.Panel1.Controls.Add(Me.TextBox5)
        Me.Panel1.Controls.Add(Me.TextBox6)
        Me.Panel1.Controls.Add(Me.TextBox7)
        Me.Panel1.Controls.Add(Me.TextBox8)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.TextBox9)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Size = New System.Drawing.Size(224, 268)
        Me.Panel1.Visible = False
        '
        'Button7
        '
        Me.Button7.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button7.Location = New System.Drawing.Point(172, 142)
        Me.Button7.Size = New System.Drawing.Size(24, 22)
        Me.Button7.Text = "C"
        '
        'Button6
        '
        Me.Button6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Button6.Location = New System.Drawing.Point(172, 118)
        Me.Button6.Size = New System.Drawing.Size(24, 22)
        Me.Button6.Text = "C"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(200, 214)
        Me.Button4.Size = New System.Drawing.Size(24, 22)
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(200, 190)
        Me.Button3.Size = New System.Drawing.Size(24, 22)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(200, 70)
        Me.Button2.Size = New System.Drawing.Size(24, 22)
        '
        'labelPlaceHolder
        '
        Me.labelPlaceHolder.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labelPlaceHolder.Location = New System.Drawing.Point(75, 238)
        Me.labelPlaceHolder.Size = New System.Drawing.Size(149, 22)
        Me.labelPlaceHolder.Text = "DATE"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(200, 0)
        Me.Button1.Size = New System.Drawing.Size(24, 22)
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox1.Location = New System.Drawing.Point(75, 0)
        Me.TextBox1.Size = New System.Drawing.Size(126, 22)
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox2.Location = New System.Drawing.Point(0, 46)
        Me.TextBox2.Size = New System.Drawing.Size(224, 22)
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox3.Location = New System.Drawing.Point(75, 70)
        Me.TextBox3.Size = New System.Drawing.Size(126, 22)
        '
        'TextBox4
        '
        Me.TextBox4.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox4.Location = New System.Drawing.Point(75, 94)
        Me.TextBox4.Size = New System.Drawing.Size(149, 22)
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox5.Location = New System.Drawing.Point(75, 118)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Size = New System.Drawing.Size(98, 22)
        Me.TextBox5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox6
        '
        Me.TextBox6.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox6.Location = New System.Drawing.Point(75, 142)
        Me.TextBox6.Multiline = True
        Me.TextBox6.Size = New System.Drawing.Size(98, 22)
        Me.TextBox6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox7
        '
        Me.TextBox7.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox7.Location = New System.Drawing.Point(75, 166)
        Me.TextBox7.Multiline = True
        Me.TextBox7.Size = New System.Drawing.Size(98, 22)
        Me.TextBox7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TextBox8
        '
        Me.TextBox8.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox8.Location = New System.Drawing.Point(75, 190)
        Me.TextBox8.Size = New System.Drawing.Size(126, 22)
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Location = New System.Drawing.Point(0, 214)
        Me.Label6.Size = New System.Drawing.Size(74, 20)
        Me.Label6.Text = "Location"
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label10.ForeColor = System.Drawing.Color.Navy
        Me.Label10.Location = New System.Drawing.Point(0, 238)
        Me.Label10.Size = New System.Drawing.Size(74, 20)
        Me.Label10.Text = "Date"
        '
        'TextBox9
        '
        Me.TextBox9.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox9.Location = New System.Drawing.Point(75, 214)
        Me.TextBox9.Size = New System.Drawing.Size(126, 22)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 23)
        Me.Label1.Size = New System.Drawing.Size(173, 22)
        Me.Label1.Text = "ProductName"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(0, 164)
        Me.Label4.Size = New System.Drawing.Size(69, 22)
        Me.Label4.Text = "Amount"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(0, 118)
        Me.Label5.Size = New System.Drawing.Size(74, 20)
        Me.Label5.Text = "Quantity"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(0, 94)
        Me.Label7.Size = New System.Drawing.Size(74, 20)
        Me.Label7.Text = "Barcode"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(0, 72)
        Me.Label2.Size = New System.Drawing.Size(74, 20)
        Me.Label2.Text = "Unit"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.Location = New System.Drawing.Point(0, 142)
        Me.Label3.Size = New System.Drawing.Size(74, 20)
        Me.Label3.Text = "Price"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.ForeColor = System.Drawing.Color.Navy
        Me.Label9.Location = New System.Drawing.Point(0, 2)
        Me.Label9.Size = New System.Drawing.Size(69, 22)
        Me.Label9.Text = "ProductNo"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(0, 190)
        Me.Label8.Size = New System.Drawing.Size(74, 20)
        Me.Label8.Text = "Class"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu1.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Done"
        '
        'MenuItem2
        '
        Me.MenuItem2.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem3)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem37)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem38)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem25)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem24)
        Me.MenuItem2.MenuItems.Add(Me.MenuItem23)
        Me.MenuItem2.Text = "Menu"
        '
        'MenuItem11
        '
        Me.MenuItem11.Text = "New"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "New(Protect)"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "-"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Edit"
        '
        'MenuItem37
        '
        Me.MenuItem37.MenuItems.Add(Me.MenuItem55)
        Me.MenuItem37.MenuItems.Add(Me.MenuItem56)
        Me.MenuItem37.MenuItems.Add(Me.MenuItem57)
        Me.MenuItem37.MenuItems.Add(Me.MenuItem58)
        Me.MenuItem37.Text = "Image"
        '
        'MenuItem55
        '
        Me.MenuItem55.Text = "View image"
        '
        'MenuItem56
        '
        Me.MenuItem56.Text = "Import photograph"
        '
        'MenuItem57
        '
        Me.MenuItem57.Text = "Delete image"
        '
        'MenuItem58
        '
        Me.MenuItem58.Text = "MMS to"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "Search"
        '
        'MenuItem38
        '
        Me.MenuItem38.Text = "-"
        '
        'MenuItem25
        '
        Me.MenuItem25.Text = "Delete"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "Export"
        '
        'MenuItem24
        '
        Me.MenuItem24.Text = "-"
        '
        'MenuItem23
        '
        Me.MenuItem23.Text = "Total"
        '
        'MnuBar8
        '
        Me.MnuBar8.MenuItems.Add(Me.MenuItem107)
        Me.MnuBar8.MenuItems.Add(Me.MenuItem52)
        '
        'MenuItem107
        '
        Me.MenuItem107.Text = "Done"
        '
        'MenuItem52
        '
        Me.MenuItem52.MenuItems.Add(Me.MenuItem108)
        Me.MenuItem52.MenuItems.Add(Me.MenuItem54)
        Me.MenuItem52.MenuItems.Add(Me.MenuItem53)
        Me.MenuItem52.Text = "Menu"
        '
        'MenuItem108
        '
        Me.MenuItem108.Text = "Save"
        '
        'MenuItem54
        '
        Me.MenuItem54.Text = "-"
        '
        'MenuItem53
        '
        Me.MenuItem53.Text = "Email writing file"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TreeView1)
        Me.Panel5.Controls.Add(Me.TextBox18)
        Me.Panel5.Controls.Add(Me.CheckBox6)
        Me.Panel5.Controls.Add(Me.CheckBox7)
        Me.Panel5.Controls.Add(Me.CheckBox8)
        Me.Panel5.Controls.Add(Me.CheckBox1)
        Me.Panel5.Controls.Add(Me.CheckBox2)
        Me.Panel5.Controls.Add(Me.CheckBox3)
        Me.Panel5.Controls.Add(Me.CheckBox4)
        Me.Panel5.Controls.Add(Me.Label26)
        Me.Panel5.Controls.Add(Me.Label25)
        Me.Panel5.Location = New System.Drawing.Point(501, 3)
        Me.Panel5.Size = New System.Drawing.Size(240, 268)
        Me.Panel5.Visible = False
        '
        'TreeView1
        '
        Me.TreeView1.Indent = 20
        Me.TreeView1.Location = New System.Drawing.Point(0, 24)
        Me.TreeView1.Size = New System.Drawing.Size(238, 74)
        '
        'TextBox18
        '
        Me.TextBox18.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox18.Location = New System.Drawing.Point(0, 126)
        Me.TextBox18.Size = New System.Drawing.Size(238, 22)
        '
        'CheckBox6
        '
        Me.CheckBox6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox6.Location = New System.Drawing.Point(3, 156)
        Me.CheckBox6.Size = New System.Drawing.Size(90, 20)
        Me.CheckBox6.Text = "*.txt (Tab)"
        '
        'CheckBox7
        '
        Me.CheckBox7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox7.Location = New System.Drawing.Point(3, 189)
        Me.CheckBox7.Size = New System.Drawing.Size(90, 20)
        Me.CheckBox7.Text = "*.csv"
        '
        'CheckBox8
        '
        Me.CheckBox8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox8.Location = New System.Drawing.Point(3, 222)
        Me.CheckBox8.Size = New System.Drawing.Size(90, 20)
        Me.CheckBox8.Text = "XML"
        '
        'CheckBox1
        '
        Me.CheckBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckBox1.Location = New System.Drawing.Point(98, 152)
        Me.CheckBox1.Size = New System.Drawing.Size(140, 22)
        Me.CheckBox1.Text = "All fields"
        '
        'CheckBox2
        '
        Me.CheckBox2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckBox2.Location = New System.Drawing.Point(98, 178)
        Me.CheckBox2.Size = New System.Drawing.Size(140, 22)
        Me.CheckBox2.Text = "No,Quantity"
        '
        'CheckBox3
        '
        Me.CheckBox3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckBox3.Location = New System.Drawing.Point(98, 204)
        Me.CheckBox3.Size = New System.Drawing.Size(140, 22)
        Me.CheckBox3.Text = "Barcode,Quantity"
        '
        'CheckBox4
        '
        Me.CheckBox4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CheckBox4.Location = New System.Drawing.Point(98, 230)
        Me.CheckBox4.Size = New System.Drawing.Size(140, 22)
        Me.CheckBox4.Text = "No,Barcode,Quantity"
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label26.ForeColor = System.Drawing.Color.Blue
        Me.Label26.Location = New System.Drawing.Point(0, 0)
        Me.Label26.Size = New System.Drawing.Size(237, 20)
        Me.Label26.Text = "Folder"
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label25.ForeColor = System.Drawing.Color.Blue
        Me.Label25.Location = New System.Drawing.Point(0, 101)
        Me.Label25.Size = New System.Drawing.Size(237, 22)
        Me.Label25.Text = "Filename"
        '
        'MainMenu5
        '
        Me.MainMenu5.MenuItems.Add(Me.MenuItem67)
        '
        'MenuItem67
        '
        Me.MenuItem67.Text = "Done"
        '
        'Panelp2
        '
        Me.Panelp2.Controls.Add(Me.HScrollBar1)
        Me.Panelp2.Controls.Add(Me.VScrollBar1)
        Me.Panelp2.Controls.Add(Me.PictureBox3)
        Me.Panelp2.Controls.Add(Me.Label22)
        Me.Panelp2.Location = New System.Drawing.Point(255, 0)
        Me.Panelp2.Size = New System.Drawing.Size(240, 268)
        Me.Panelp2.Visible = False
        '
        'HScrollBar1
        '
        Me.HScrollBar1.LargeChange = 1
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 252)
        Me.HScrollBar1.Maximum = 1
        Me.HScrollBar1.Size = New System.Drawing.Size(224, 16)
        '
        'VScrollBar1
        '
        Me.VScrollBar1.LargeChange = 5
        Me.VScrollBar1.Location = New System.Drawing.Point(224, 0)
        Me.VScrollBar1.Maximum = 91
        Me.VScrollBar1.Size = New System.Drawing.Size(16, 268)
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox3.Size = New System.Drawing.Size(480, 264)
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 120)
        Me.Label22.Size = New System.Drawing.Size(176, 16)
        Me.Label22.Visible = False
        '
        'cboDevices
        '
        Me.cboDevices.Location = New System.Drawing.Point(0, 282)
        Me.cboDevices.Size = New System.Drawing.Size(152, 22)
        '
        'MainMenu6
        '
        Me.MainMenu6.MenuItems.Add(Me.MenuItem16)
        Me.MainMenu6.MenuItems.Add(Me.MenuItem68)
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = "Done"
        '
        'MenuItem68
        '
        Me.MenuItem68.Text = "Save"
        '
        'MainMenu7
        '
        Me.MainMenu7.MenuItems.Add(Me.MenuItem76)
        Me.MainMenu7.MenuItems.Add(Me.MenuItem77)
        '
        'MenuItem76
        '
        Me.MenuItem76.Text = "Update"
        '
        'MenuItem77
        '
        Me.MenuItem77.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem77.MenuItems.Add(Me.MenuItem40)
        Me.MenuItem77.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem77.MenuItems.Add(Me.MenuItem39)
        Me.MenuItem77.MenuItems.Add(Me.MenuItem43)
        Me.MenuItem77.MenuItems.Add(Me.MenuItem41)
        Me.MenuItem77.MenuItems.Add(Me.MenuItem42)
        Me.MenuItem77.Text = "Cancel"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "Update"
        '
        'MenuItem40
        '
        Me.MenuItem40.Text = "-"
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = "Import photograph"
        '
        'MenuItem39
        '
        Me.MenuItem39.Text = "Import image file"
        '
        'MenuItem43
        '
        Me.MenuItem43.Text = "-"
        '
        'MenuItem41
        '
        Me.MenuItem41.Text = "View image"
        '
        'MenuItem42
        '
        Me.MenuItem42.Text = "Delete image"
        '
        'Panel312
        '
        Me.Panel312.Controls.Add(Me.labelPlaceHolder2)
        Me.Panel312.Controls.Add(Me.labelPlaceHolder1)
        Me.Panel312.Controls.Add(Me.Button5)
        Me.Panel312.Controls.Add(Me.TextBox312)
        Me.Panel312.Controls.Add(Me.CheckBox5)
        Me.Panel312.Controls.Add(Me.Label312)
        Me.Panel312.Controls.Add(Me.Label314)
        Me.Panel312.Controls.Add(Me.ListView1)
        Me.Panel312.Location = New System.Drawing.Point(11, 312)
        Me.Panel312.Size = New System.Drawing.Size(240, 268)
        Me.Panel312.Visible = False
        '
        'labelPlaceHolder2
        '
        Me.labelPlaceHolder2.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Regular)
        Me.labelPlaceHolder2.Location = New System.Drawing.Point(9, 158)
        Me.labelPlaceHolder2.Size = New System.Drawing.Size(123, 22)
        Me.labelPlaceHolder2.Text = "DATE"
        '
        'labelPlaceHolder1
        '
        Me.labelPlaceHolder1.Font = New System.Drawing.Font("Courier New", 10.0!, System.Drawing.FontStyle.Regular)
        Me.labelPlaceHolder1.Location = New System.Drawing.Point(9, 108)
        Me.labelPlaceHolder1.Size = New System.Drawing.Size(123, 22)
        Me.labelPlaceHolder1.Text = "DATE"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(213, 33)
        Me.Button5.Size = New System.Drawing.Size(24, 22)
        '
        'TextBox312
        '
        Me.TextBox312.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox312.Location = New System.Drawing.Point(8, 33)
        Me.TextBox312.Size = New System.Drawing.Size(208, 22)
        '
        'CheckBox5
        '
        Me.CheckBox5.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.CheckBox5.Location = New System.Drawing.Point(9, 85)
        Me.CheckBox5.Size = New System.Drawing.Size(123, 20)
        Me.CheckBox5.Text = "Period"
        '
        'Label312
        '
        Me.Label312.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label312.ForeColor = System.Drawing.Color.Blue
        Me.Label312.Location = New System.Drawing.Point(8, 8)
        Me.Label312.Size = New System.Drawing.Size(219, 22)
        Me.Label312.Text = "Search Text"
        '
        'Label314
        '
        Me.Label314.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label314.ForeColor = System.Drawing.Color.Red
        Me.Label314.Location = New System.Drawing.Point(9, 137)
        Me.Label314.Size = New System.Drawing.Size(70, 21)
        Me.Label314.Text = "To"
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Size = New System.Drawing.Size(240, 262)
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.Visible = False
        '
        'MainMenu312
        '
        Me.MainMenu312.MenuItems.Add(Me.MenuItem312)
        Me.MainMenu312.MenuItems.Add(Me.MenuItem313)
        '
        'MenuItem312
        '
        Me.MenuItem312.Text = "Done"
        '
        'MenuItem313
        '
        Me.MenuItem313.Text = "Search"
        '
        'MainMenu313
        '
        Me.MainMenu313.MenuItems.Add(Me.MenuItem314)
        Me.MainMenu313.MenuItems.Add(Me.MenuItem315)
        '
        'MenuItem314
        '
        Me.MenuItem314.Text = "Done"
        '
        'MenuItem315
        '
        Me.MenuItem315.Text = "Return"
        '
        'MainMenu314
        '
        Me.MainMenu314.MenuItems.Add(Me.MenuItem316)
        Me.MainMenu314.MenuItems.Add(Me.MenuItem326)
        '
        'MenuItem316
        '
        Me.MenuItem316.Text = "Done"
        '
        'MenuItem326
        '
        Me.MenuItem326.Text = "Total"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label13)
        Me.Panel2.Controls.Add(Me.ListView2)
        Me.Panel2.Controls.Add(Me.TextBox10)
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label21)
        Me.Panel2.Location = New System.Drawing.Point(224, 572)
        Me.Panel2.Size = New System.Drawing.Size(240, 268)
        Me.Panel2.Visible = False
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(0, 244)
        Me.Label13.Size = New System.Drawing.Size(240, 22)
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(0, 43)
        Me.ListView2.Size = New System.Drawing.Size(240, 179)
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'TextBox10
        '
        Me.TextBox10.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TextBox10.Location = New System.Drawing.Point(58, 0)
        Me.TextBox10.Size = New System.Drawing.Size(182, 22)
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.ForeColor = System.Drawing.Color.Navy
        Me.Label11.Location = New System.Drawing.Point(0, 2)
        Me.Label11.Size = New System.Drawing.Size(52, 20)
        Me.Label11.Text = "File"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label14.ForeColor = System.Drawing.Color.Blue
        Me.Label14.Location = New System.Drawing.Point(0, 224)
        Me.Label14.Size = New System.Drawing.Size(237, 20)
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(0, 23)
        Me.Label21.Size = New System.Drawing.Size(237, 20)
        Me.Label21.Text = "Create or open inventory file"
        '
        'MainMenu2
        '
        Me.MainMenu2.MenuItems.Add(Me.MenuItem12)
        Me.MainMenu2.MenuItems.Add(Me.MenuItem13)
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = "Done"
        '
        'MenuItem13
        '
        Me.MenuItem13.MenuItems.Add(Me.MenuItem14)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem19)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem15)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem22)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem50)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem51)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem20)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem21)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem32)
        Me.MenuItem13.MenuItems.Add(Me.MenuItem31)
        Me.MenuItem13.Text = "Menu"
        '
        'MenuItem14
        '
        Me.MenuItem14.Text = "New"
        '
        'MenuItem19
        '
        Me.MenuItem19.Text = "-"
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = "List"
        '
        'MenuItem22
        '
        Me.MenuItem22.Text = "-"
        '
        'MenuItem50
        '
        Me.MenuItem50.Text = "EMail this file"
        '
        'MenuItem51
        '
        Me.MenuItem51.Text = "-"
        '
        'MenuItem20
        '
        Me.MenuItem20.Text = "Import Product Saleprice"
        '
        'MenuItem21
        '
        Me.MenuItem21.Text = "Import Product CostPrice"
        '
        'MenuItem32
        '
        Me.MenuItem32.Text = "-"
        '
        'MenuItem31
        '
        Me.MenuItem31.Text = "Alarm(ProuctNo repeat)"
        '
        'MainMenu3
        '
        Me.MainMenu3.MenuItems.Add(Me.MenuItem17)
        Me.MainMenu3.MenuItems.Add(Me.MenuItem18)
        '
        'MenuItem17
        '
        Me.MenuItem17.Text = "Done"
        '
        'MenuItem18
        '
        Me.MenuItem18.Text = "Search"
        '
        'PanelP3
        '
        Me.PanelP3.Controls.Add(Me.PanelA5)
        Me.PanelP3.Controls.Add(Me.PanelA4)
        Me.PanelP3.Controls.Add(Me.HScrollBar2)
        Me.PanelP3.Controls.Add(Me.VScrollBar2)
        Me.PanelP3.Controls.Add(Me.PictureBox1)
        Me.PanelP3.Controls.Add(Me.Label12)
        Me.PanelP3.Location = New System.Drawing.Point(534, 345)
        Me.PanelP3.Size = New System.Drawing.Size(240, 268)
        Me.PanelP3.Visible = False
        '
        'PanelA4
        '
        Me.PanelA4.Controls.Add(Me.Label15)
        Me.PanelA4.Controls.Add(Me.PictureBox4)
        Me.PanelA4.Location = New System.Drawing.Point(124, 0)
        Me.PanelA4.Size = New System.Drawing.Size(100, 99)
        Me.PanelA4.Visible = False
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Font = New System.Drawing.Font("Courier New", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(0, 0)
        Me.Label15.Size = New System.Drawing.Size(100, 27)
        Me.Label15.Text = "0"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(0, 27)
        Me.PictureBox4.Size = New System.Drawing.Size(100, 72)
        '
        'HScrollBar2
        '
        Me.HScrollBar2.LargeChange = 1
        Me.HScrollBar2.Location = New System.Drawing.Point(0, 252)
        Me.HScrollBar2.Maximum = 1
        Me.HScrollBar2.Size = New System.Drawing.Size(224, 16)
        '
        'VScrollBar2
        '
        Me.VScrollBar2.LargeChange = 5
        Me.VScrollBar2.Location = New System.Drawing.Point(224, 0)
        Me.VScrollBar2.Maximum = 91
        Me.VScrollBar2.Size = New System.Drawing.Size(16, 268)
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Size = New System.Drawing.Size(480, 264)
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 300)
        Me.Label12.Size = New System.Drawing.Size(176, 16)
        Me.Label12.Text = "121212"
        Me.Label12.Visible = False
        '
        'MainMenu315
        '
        Me.MainMenu315.MenuItems.Add(Me.MenuItem327)
        Me.MainMenu315.MenuItems.Add(Me.MenuItem328)
        '
        'MenuItem327
        '
        Me.MenuItem327.Text = "Done"
        '
        'MenuItem328
        '
        Me.MenuItem328.Text = "Export"
        '
        'MainMenu31
        '
        Me.MainMenu31.MenuItems.Add(Me.MenuItem26)
        Me.MainMenu31.MenuItems.Add(Me.MenuItem27)
        '
        'MenuItem26
        '
        Me.MenuItem26.Text = "Done"
        '
        'MenuItem27
        '
        Me.MenuItem27.MenuItems.Add(Me.MenuItem28)
        Me.MenuItem27.MenuItems.Add(Me.MenuItem36)
        Me.MenuItem27.MenuItems.Add(Me.MenuItem47)
        Me.MenuItem27.MenuItems.Add(Me.MenuItem48)
        Me.MenuItem27.MenuItems.Add(Me.MenuItem29)
        Me.MenuItem27.Text = "Search"
        '
        'MenuItem28
        '
        Me.MenuItem28.Text = "Search"
        '
        'MenuItem36
        '
        Me.MenuItem36.Text = "-"
        '
        'MenuItem47
        '
        Me.MenuItem47.Text = "Save  photograph(checked)"
        '
        'MenuItem48
        '
        Me.MenuItem48.Text = "-"
        '
        'MenuItem29
        '
        Me.MenuItem29.Text = "Done"
        '
        'MainMenu512
        '
        Me.MainMenu512.MenuItems.Add(Me.MenuItem513)
        Me.MainMenu512.MenuItems.Add(Me.MenuItem514)
        '
        'MenuItem513
        '
        Me.MenuItem513.Text = "Done"
        '
        'MenuItem514
        '
        Me.MenuItem514.Text = "Search"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TreeView2)
        Me.Panel3.Controls.Add(Me.ListView3)
        Me.Panel3.Controls.Add(Me.Label19)
        Me.Panel3.Controls.Add(Me.Label20)
        Me.Panel3.Location = New System.Drawing.Point(280, 254)
        Me.Panel3.Size = New System.Drawing.Size(240, 272)
        Me.Panel3.Visible = False
        '
        'TreeView2
        '
        Me.TreeView2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.TreeView2.Indent = 20
        Me.TreeView2.Location = New System.Drawing.Point(0, 24)
        Me.TreeView2.Size = New System.Drawing.Size(240, 64)
        '
        'ListView3
        '
        Me.ListView3.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ListView3.Location = New System.Drawing.Point(0, 120)
        Me.ListView3.Size = New System.Drawing.Size(240, 152)
        Me.ListView3.View = System.Windows.Forms.View.Details
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label19.Location = New System.Drawing.Point(0, 0)
        Me.Label19.Size = New System.Drawing.Size(240, 24)
        Me.Label19.Text = "Folder"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular)
        Me.Label20.ForeColor = System.Drawing.Color.Red
        Me.Label20.Location = New System.Drawing.Point(0, 96)
        Me.Label20.Size = New System.Drawing.Size(240, 24)
        '
        'MainMenu4
        '
        Me.MainMenu4.MenuItems.Add(Me.MenuItem44)
        Me.MainMenu4.MenuItems.Add(Me.MenuItem45)
        '
        'MenuItem44
        '
        Me.MenuItem44.Text = "Done"
        '
        'MenuItem45
        '
        Me.MenuItem45.Text = "Accept"
        '
        'MainMenu8
        '
        Me.MainMenu8.MenuItems.Add(Me.MenuItem46)
        '
        'MenuItem46
        '
        Me.MenuItem46.Text = "Done"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.Label23)
        Me.Panel4.Controls.Add(Me.PictureBox2)
        Me.Panel4.Location = New System.Drawing.Point(34, 655)
        Me.Panel4.Size = New System.Drawing.Size(240, 268)
        Me.Panel4.Visible = False
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(0, 248)
        Me.Label23.Size = New System.Drawing.Size(240, 18)
        Me.Label23.Text = "Jpg"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Size = New System.Drawing.Size(240, 248)
        '
        'MainMenu614
        '
        Me.MainMenu614.MenuItems.Add(Me.MenuItem616)
        Me.MainMenu614.MenuItems.Add(Me.MenuItem625)
        '
        'MenuItem616
        '
        Me.MenuItem616.Text = "Done"
        '
        'MenuItem625
        '
        Me.MenuItem625.MenuItems.Add(Me.MenuItem626)
        Me.MenuItem625.MenuItems.Add(Me.MenuItem49)
        Me.MenuItem625.MenuItems.Add(Me.MenuItem627)
        Me.MenuItem625.Text = "Menu"
        '
        'MenuItem626
        '
        Me.MenuItem626.Text = "Total"
        '
        'MenuItem49
        '
        Me.MenuItem49.Text = "-"
        '
        'MenuItem627
        '
        Me.MenuItem627.Text = "Export"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.VScrollBar3)
        Me.Panel6.Controls.Add(Me.Panel1)
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Size = New System.Drawing.Size(240, 268)
        Me.Panel6.Visible = False
        '
        'VScrollBar3
        '
        Me.VScrollBar3.LargeChange = 1
        Me.VScrollBar3.Location = New System.Drawing.Point(224, 0)
        Me.VScrollBar3.Maximum = 4
        Me.VScrollBar3.Size = New System.Drawing.Size(16, 268)
        '
        'PanelA5
        '
        Me.PanelA5.Controls.Add(Me.Label16)
        Me.PanelA5.Controls.Add(Me.PictureBox5)
        Me.PanelA5.Location = New System.Drawing.Point(124, 150)
        Me.PanelA5.Size = New System.Drawing.Size(100, 99)
        Me.PanelA5.Visible = False
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Font = New System.Drawing.Font("Courier New", 16.0!, System.Drawing.FontStyle.Regular)
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(0, 0)
        Me.Label16.Size = New System.Drawing.Size(100, 27)
        Me.Label16.Text = "0"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(0, 27)
        Me.PictureBox5.Size = New System.Drawing.Size(100, 72)
        '
        'dalderixInventorySto
        '
        Me.ClientSize = New System.Drawing.Size(800, 780)
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panelp2)
        Me.Controls.Add(Me.cboDevices)
        Me.Controls.Add(Me.Panel312)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PanelP3)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Menu = Me.MainMenu1
        Me.Text = "Inventory"

    End Sub

#End Region

End Class
