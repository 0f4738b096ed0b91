Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label29 As Label
    Friend WithEvents Button28 As Button
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Button1 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents Button2 As Button
    Friend WithEvents ToolStripProgressBar1 As ToolStripProgressBar
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Panel2 As Panel
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label51 As Label
    Friend WithEvents Label50 As Label
    Friend WithEvents Label49 As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label65 As Label
    Friend WithEvents Label64 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Button5 As Button
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents CheckBox14 As CheckBox
    Friend WithEvents CheckBox13 As CheckBox
    Friend WithEvents CheckBox12 As CheckBox
    Friend WithEvents CheckBox11 As CheckBox
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents NumericUpDown5 As NumericUpDown
    Friend WithEvents Label35 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents NumericUpDown4 As NumericUpDown
    Friend WithEvents NumericUpDown3 As NumericUpDown
    Friend WithEvents NumericUpDown2 As NumericUpDown
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Label67 As Label
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents Label44 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents Label71 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents NumericUpDown6 As NumericUpDown
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox6 As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents Label68 As Label
    Friend WithEvents Label69 As Label
    Friend WithEvents Label70 As Label
    Friend WithEvents Label72 As Label
    Friend WithEvents Label73 As Label
    Friend WithEvents Label76 As Label
    Friend WithEvents Label77 As Label
    Friend WithEvents Label78 As Label
    Friend WithEvents Label79 As Label
    Friend WithEvents Button36 As Button
    Friend WithEvents Button43 As Button
    Friend WithEvents Button46 As Button
    Friend WithEvents Button47 As Button

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New Timer(Me.components) With {.Interval = 100}
        Me.SerialPort1 = New IO.Ports.SerialPort(Me.components)
        Me.OpenFileDialog1 = New OpenFileDialog With {.Filter = "Intel HEX files (*.hex)|*.hex"}

        'Port selection
        Me.GroupBox1 = New GroupBox With {.Location = New Point(12, 6), .Size = New Size(696, 50), .Text = "Serial port"}
        Me.Label29 = New Label With {.Location = New Point(10, 22), .AutoSize = True, .Text = "Port"}
        Me.ComboBox3 = New ComboBox With {.Location = New Point(45, 18), .Size = New Size(150, 21), .DropDownStyle = ComboBoxStyle.DropDownList}
        Me.Button1 = New Button With {.Location = New Point(205, 17), .Size = New Size(75, 23), .Text = "Rescan"}
        Me.Button28 = New Button With {.Location = New Point(285, 17), .Size = New Size(75, 23), .Text = "Open", .Enabled = False}
        Me.Button2 = New Button With {.Location = New Point(370, 17), .Size = New Size(110, 23), .Text = "Update firmware", .Enabled = False}
        Me.GroupBox1.Controls.AddRange({Me.Label29, Me.ComboBox3, Me.Button1, Me.Button28, Me.Button2})

        Me.ToolStripStatusLabel1 = New ToolStripStatusLabel
        Me.ToolStripProgressBar1 = New ToolStripProgressBar With {.Visible = False}
        Me.StatusStrip1 = New StatusStrip
        Me.StatusStrip1.Items.AddRange({Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1})
        Me.TabControl1 = New TabControl With {.Location = New Point(12, 62), .Size = New Size(696, 410)}
        Me.TabPage1 = New TabPage With {.Text = "Readings"}
        Me.TabPage2 = New TabPage With {.Text = "Settings"}
        Me.TabPage3 = New TabPage With {.Text = "Status"}
        Me.TabPage4 = New TabPage With {.Text = "Calibration"}
        Me.TabControl1.Controls.AddRange({Me.TabPage1, Me.TabPage2, Me.TabPage3, Me.TabPage4})

        'Readings overview: voltage or current A, B, then power A, B
        Me.Label67 = New Label With {.Location = New Point(10, 15), .AutoSize = True, .Text = "Inputs A, B"}
        Me.Label40 = New Label With {.Location = New Point(130, 15), .AutoSize = True}
        Me.Label41 = New Label With {.Location = New Point(210, 15), .AutoSize = True}
        Me.Label76 = New Label With {.Location = New Point(290, 15), .AutoSize = True}
        Me.Label77 = New Label With {.Location = New Point(370, 15), .AutoSize = True}
        Me.Label44 = New Label With {.Location = New Point(10, 40), .AutoSize = True, .Text = "Outputs A, B"}
        Me.Label43 = New Label With {.Location = New Point(130, 40), .AutoSize = True}
        Me.Label45 = New Label With {.Location = New Point(210, 40), .AutoSize = True}
        Me.Label78 = New Label With {.Location = New Point(290, 40), .AutoSize = True}
        Me.Label79 = New Label With {.Location = New Point(370, 40), .AutoSize = True}
        Me.Label42 = New Label With {.Location = New Point(10, 65), .AutoSize = True, .Text = "Payload"}
        Me.Label68 = New Label With {.Location = New Point(130, 65), .AutoSize = True}
        Me.Label36 = New Label With {.Location = New Point(210, 65), .AutoSize = True}
        Me.Label53 = New Label With {.Location = New Point(290, 65), .AutoSize = True}
        Me.Label71 = New Label With {.Location = New Point(10, 90), .AutoSize = True, .Text = "Batteries A, B"}
        Me.Label69 = New Label With {.Location = New Point(130, 90), .AutoSize = True}
        Me.Label70 = New Label With {.Location = New Point(210, 90), .AutoSize = True}
        Me.Label72 = New Label With {.Location = New Point(290, 90), .AutoSize = True}
        Me.Label73 = New Label With {.Location = New Point(370, 90), .AutoSize = True}
        Me.Label17 = New Label With {.Location = New Point(450, 90), .AutoSize = True}
        Me.Label25 = New Label With {.Location = New Point(10, 115), .AutoSize = True, .Text = "Total power"}
        Me.Label19 = New Label With {.Location = New Point(290, 115), .AutoSize = True}
        Me.GroupBox3 = New GroupBox With {.Location = New Point(10, 150), .Size = New Size(250, 60), .Text = "Payload"}
        Me.GroupBox3.Enabled = False
        Me.CheckBox21 = New CheckBox With {.Location = New Point(10, 22), .AutoSize = True, .Text = "Enabled", .AutoCheck = False, .Tag = "Pay"}
        Me.Label26 = New Label With {.Location = New Point(100, 24), .AutoSize = True}
        Me.Label32 = New Label With {.Location = New Point(150, 24), .AutoSize = True}
        Me.GroupBox3.Controls.AddRange({Me.CheckBox21, Me.Label26, Me.Label32})
        Me.PictureBox1 = New PictureBox With {.Location = New Point(300, 150), .Size = New Size(150, 80)}
        Me.PictureBox2 = New PictureBox With {.Location = New Point(470, 150), .Size = New Size(150, 80)}
        Me.TabPage1.Controls.AddRange({Me.Label67, Me.Label40, Me.Label41, Me.Label76, Me.Label77, Me.Label44, Me.Label43, Me.Label45, Me.Label78, Me.Label79, Me.Label42, Me.Label68, Me.Label36, Me.Label53, Me.Label71, Me.Label69, Me.Label70, Me.Label72, Me.Label73, Me.Label17, Me.Label25, Me.Label19, Me.GroupBox3, Me.PictureBox1, Me.PictureBox2})

        'Settings
        Me.GroupBox8 = New GroupBox With {.Location = New Point(10, 10), .Size = New Size(300, 140), .Text = "Voltages"}
        Me.Label21 = New Label With {.Location = New Point(10, 24), .AutoSize = True, .Text = "Va (input)"}
        Me.NumericUpDown1 = New NumericUpDown With {.Location = New Point(120, 22), .Size = New Size(60, 20), .DecimalPlaces = 1, .Increment = 0.1D, .Maximum = 99.9D}
        Me.Label20 = New Label With {.Location = New Point(185, 24), .AutoSize = True, .Text = "V"}
        Me.Label23 = New Label With {.Location = New Point(10, 52), .AutoSize = True, .Text = "Vs (output)"}
        Me.NumericUpDown2 = New NumericUpDown With {.Location = New Point(120, 50), .Size = New Size(60, 20), .DecimalPlaces = 1, .Increment = 0.1D, .Maximum = 99.9D}
        Me.Label22 = New Label With {.Location = New Point(185, 52), .AutoSize = True, .Text = "V"}
        Me.Label28 = New Label With {.Location = New Point(10, 80), .AutoSize = True, .Text = "Vp (payload)"}
        Me.NumericUpDown3 = New NumericUpDown With {.Location = New Point(120, 78), .Size = New Size(60, 20), .DecimalPlaces = 1, .Increment = 0.1D, .Maximum = 99.9D}
        Me.Label27 = New Label With {.Location = New Point(185, 80), .AutoSize = True, .Text = "V"}
        Me.Label31 = New Label With {.Location = New Point(10, 108), .AutoSize = True, .Text = "Vb (battery)"}
        Me.NumericUpDown4 = New NumericUpDown With {.Location = New Point(120, 106), .Size = New Size(60, 20), .DecimalPlaces = 1, .Increment = 0.1D, .Maximum = 99.9D}
        Me.Label30 = New Label With {.Location = New Point(185, 108), .AutoSize = True, .Text = "V"}
        Me.GroupBox8.Controls.AddRange({Me.Label21, Me.NumericUpDown1, Me.Label20, Me.Label23, Me.NumericUpDown2, Me.Label22, Me.Label28, Me.NumericUpDown3, Me.Label27, Me.Label31, Me.NumericUpDown4, Me.Label30})
        Me.GroupBox9 = New GroupBox With {.Location = New Point(320, 10), .Size = New Size(360, 140), .Text = "Payload"}
        Me.Label34 = New Label With {.Location = New Point(10, 24), .AutoSize = True, .Text = "Pp"}
        Me.NumericUpDown5 = New NumericUpDown With {.Location = New Point(120, 22), .Size = New Size(60, 20), .DecimalPlaces = 1, .Increment = 0.1D, .Maximum = 99.9D}
        Me.Label33 = New Label With {.Location = New Point(185, 24), .AutoSize = True, .Text = "W"}
        Me.Label35 = New Label With {.Location = New Point(10, 55), .AutoSize = True, .Text = "Ps"}
        Me.CheckBox10 = New CheckBox With {.Location = New Point(10, 80), .AutoSize = True, .Text = "Port 1"}
        Me.CheckBox11 = New CheckBox With {.Location = New Point(75, 80), .AutoSize = True, .Text = "Port 2"}
        Me.CheckBox12 = New CheckBox With {.Location = New Point(140, 80), .AutoSize = True, .Text = "Port 3"}
        Me.CheckBox13 = New CheckBox With {.Location = New Point(205, 80), .AutoSize = True, .Text = "Port 4"}
        Me.CheckBox14 = New CheckBox With {.Location = New Point(270, 80), .AutoSize = True, .Text = "Port 5"}
        Me.GroupBox9.Controls.AddRange({Me.Label34, Me.NumericUpDown5, Me.Label33, Me.Label35, Me.CheckBox10, Me.CheckBox11, Me.CheckBox12, Me.CheckBox13, Me.CheckBox14})
        Me.Label1 = New Label With {.Location = New Point(20, 167), .AutoSize = True, .Text = "Ca"}
        Me.NumericUpDown6 = New NumericUpDown With {.Location = New Point(130, 165), .Size = New Size(70, 20), .Maximum = 99999}
        Me.CheckBox1 = New CheckBox With {.Location = New Point(20, 195), .AutoSize = True, .Text = "S0 bit 5"}
        Me.CheckBox2 = New CheckBox With {.Location = New Point(120, 195), .AutoSize = True, .Text = "S0 bit 6"}
        Me.CheckBox6 = New CheckBox With {.Location = New Point(220, 195), .AutoSize = True, .Text = "S0 bit 7"}
        Me.ComboBox2 = New ComboBox With {.Location = New Point(20, 225), .Size = New Size(110, 21), .DropDownStyle = ComboBoxStyle.DropDownList}
        Me.ComboBox2.Items.AddRange({"Cbrp 0", "Cbrp 1", "Cbrp 3", "Cbrp 7"})
        Me.Button3 = New Button With {.Location = New Point(20, 260), .Size = New Size(75, 23), .Text = "Read", .Enabled = False}
        Me.Button4 = New Button With {.Location = New Point(105, 260), .Size = New Size(75, 23), .Text = "Write", .Enabled = False}
        Me.Button5 = New Button With {.Location = New Point(190, 260), .Size = New Size(75, 23), .Text = "Verify", .Enabled = False}
        Me.TabPage2.Controls.AddRange({Me.GroupBox8, Me.GroupBox9, Me.Label1, Me.NumericUpDown6, Me.CheckBox1, Me.CheckBox2, Me.CheckBox6, Me.ComboBox2, Me.Button3, Me.Button4, Me.Button5})

        'Status
        Me.Panel2 = New Panel With {.Dock = DockStyle.Fill, .Enabled = False}
        Me.GroupBox2 = New GroupBox With {.Location = New Point(10, 10), .Size = New Size(200, 80), .Text = "Battery voltage"}
        Me.Label4 = New Label With {.Location = New Point(10, 25), .AutoSize = True, .Text = "A"}
        Me.Label64 = New Label With {.Location = New Point(40, 25), .AutoSize = True}
        Me.Label52 = New Label With {.Location = New Point(10, 50), .AutoSize = True, .Text = "B"}
        Me.Label65 = New Label With {.Location = New Point(40, 50), .AutoSize = True}
        Me.GroupBox2.Controls.AddRange({Me.Label4, Me.Label64, Me.Label52, Me.Label65})
        Me.GroupBox4 = New GroupBox With {.Location = New Point(220, 10), .Size = New Size(460, 80), .Text = "Vaa, Vsa, Vsb, Iba, Ibb"}
        Me.Label13 = New Label With {.Location = New Point(10, 35), .AutoSize = True}
        Me.Label16 = New Label With {.Location = New Point(95, 35), .AutoSize = True}
        Me.Label18 = New Label With {.Location = New Point(180, 35), .AutoSize = True}
        Me.Label14 = New Label With {.Location = New Point(265, 35), .AutoSize = True}
        Me.Label15 = New Label With {.Location = New Point(350, 35), .AutoSize = True}
        Me.GroupBox4.Controls.AddRange({Me.Label13, Me.Label16, Me.Label18, Me.Label14, Me.Label15})
        Me.GroupBox5 = New GroupBox With {.Location = New Point(10, 100), .Size = New Size(670, 110), .Text = "Temperature"}
        Me.TrackBar1 = New TrackBar With {.Location = New Point(10, 20), .Size = New Size(650, 45), .Maximum = 125, .TickFrequency = 25}
        Me.Label46 = New Label With {.Location = New Point(18, 62), .AutoSize = True, .Text = "0"}
        Me.Label47 = New Label With {.Location = New Point(143, 62), .AutoSize = True, .Text = "25"}
        Me.Label48 = New Label With {.Location = New Point(268, 62), .AutoSize = True, .Text = "50"}
        Me.Label49 = New Label With {.Location = New Point(393, 62), .AutoSize = True, .Text = "75"}
        Me.Label50 = New Label With {.Location = New Point(518, 62), .AutoSize = True, .Text = "100"}
        Me.Label51 = New Label With {.Location = New Point(643, 62), .AutoSize = True, .Text = "125"}
        Me.Label2 = New Label With {.Location = New Point(10, 85), .AutoSize = True, .Text = "°C"}
        Me.Label3 = New Label With {.Location = New Point(60, 85), .AutoSize = True, .Text = "Red from 105"}
        Me.GroupBox5.Controls.AddRange({Me.TrackBar1, Me.Label46, Me.Label47, Me.Label48, Me.Label49, Me.Label50, Me.Label51, Me.Label2, Me.Label3})
        Me.Panel2.Controls.AddRange({Me.GroupBox2, Me.GroupBox4, Me.GroupBox5})
        Me.TabPage3.Controls.Add(Me.Panel2)

        'Calibration: each button sends its Tag
        Me.Panel1 = New Panel With {.Dock = DockStyle.Fill, .Enabled = False}
        Me.GroupBox27 = New GroupBox With {.Location = New Point(5, 5), .Size = New Size(180, 50)}
        Me.Label39 = New Label With {.Location = New Point(8, 22), .AutoSize = True, .Text = "Zero"}
        Me.Button6 = New Button With {.Location = New Point(95, 17), .Size = New Size(70, 23), .Text = "Cal 6", .Tag = "Cal 6"}
        Me.GroupBox27.Controls.AddRange({Me.Label39, Me.Button6})
        Me.GroupBox12 = New GroupBox With {.Location = New Point(190, 5), .Size = New Size(90, 50)}
        Me.Button8 = New Button With {.Location = New Point(8, 17), .Size = New Size(70, 23), .Text = "Cal 8", .Tag = "Cal 8"}
        Me.GroupBox12.Controls.AddRange({Me.Button8})
        Me.GroupBox14 = New GroupBox With {.Location = New Point(285, 5), .Size = New Size(240, 50)}
        Me.Button9 = New Button With {.Location = New Point(8, 17), .Size = New Size(70, 23), .Text = "Cal 9", .Tag = "Cal 9"}
        Me.Button10 = New Button With {.Location = New Point(83, 17), .Size = New Size(70, 23), .Text = "Cal 10", .Tag = "Cal 10"}
        Me.Button11 = New Button With {.Location = New Point(158, 17), .Size = New Size(70, 23), .Text = "Cal 11", .Tag = "Cal 11"}
        Me.GroupBox14.Controls.AddRange({Me.Button9, Me.Button10, Me.Button11})
        Me.GroupBox15 = New GroupBox With {.Location = New Point(5, 60), .Size = New Size(310, 50)}
        Me.Button12 = New Button With {.Location = New Point(8, 17), .Size = New Size(70, 23), .Text = "Cal 12", .Tag = "Cal 12"}
        Me.Button13 = New Button With {.Location = New Point(83, 17), .Size = New Size(70, 23), .Text = "Cal 13", .Tag = "Cal 13"}
        Me.Button14 = New Button With {.Location = New Point(158, 17), .Size = New Size(70, 23), .Text = "Cal 14", .Tag = "Cal 14"}
        Me.Button15 = New Button With {.Location = New Point(233, 17), .Size = New Size(70, 23), .Text = "Cal 15", .Tag = "Cal 15"}
        Me.GroupBox15.Controls.AddRange({Me.Button12, Me.Button13, Me.Button14, Me.Button15})
        Me.GroupBox16 = New GroupBox With {.Location = New Point(320, 60), .Size = New Size(310, 50)}
        Me.Button16 = New Button With {.Location = New Point(8, 17), .Size = New Size(70, 23), .Text = "Cal 16", .Tag = "Cal 16"}
        Me.Button17 = New Button With {.Location = New Point(83, 17), .Size = New Size(70, 23), .Text = "Cal 17", .Tag = "Cal 17"}
        Me.Button18 = New Button With {.Location = New Point(158, 17), .Size = New Size(70, 23), .Text = "Cal 18", .Tag = "Cal 18"}
        Me.Button19 = New Button With {.Location = New Point(233, 17), .Size = New Size(70, 23), .Text = "Cal 19", .Tag = "Cal 19"}
        Me.GroupBox16.Controls.AddRange({Me.Button16, Me.Button17, Me.Button18, Me.Button19})
        Me.GroupBox17 = New GroupBox With {.Location = New Point(5, 115), .Size = New Size(310, 50)}
        Me.Button20 = New Button With {.Location = New Point(8, 17), .Size = New Size(70, 23), .Text = "Cal 20", .Tag = "Cal 20"}
        Me.Button21 = New Button With {.Location = New Point(83, 17), .Size = New Size(70, 23), .Text = "Cal 21", .Tag = "Cal 21"}
        Me.Button22 = New Button With {.Location = New Point(158, 17), .Size = New Size(70, 23), .Text = "Cal 22", .Tag = "Cal 22"}
        Me.Button23 = New Button With {.Location = New Point(233, 17), .Size = New Size(70, 23), .Text = "Cal 23", .Tag = "Cal 23"}
        Me.GroupBox17.Controls.AddRange({Me.Button20, Me.Button21, Me.Button22, Me.Button23})
        Me.GroupBox18 = New GroupBox With {.Location = New Point(320, 115), .Size = New Size(310, 50)}
        Me.Button24 = New Button With {.Location = New Point(8, 17), .Size = New Size(70, 23), .Text = "Cal 24", .Tag = "Cal 24"}
        Me.Button25 = New Button With {.Location = New Point(83, 17), .Size = New Size(70, 23), .Text = "Cal 25", .Tag = "Cal 25"}
        Me.Button26 = New Button With {.Location = New Point(158, 17), .Size = New Size(70, 23), .Text = "Cal 26", .Tag = "Cal 26"}
        Me.Button27 = New Button With {.Location = New Point(233, 17), .Size = New Size(70, 23), .Text = "Cal 27", .Tag = "Cal 27"}
        Me.GroupBox18.Controls.AddRange({Me.Button24, Me.Button25, Me.Button26, Me.Button27})
        Me.GroupBox11 = New GroupBox With {.Location = New Point(5, 170), .Size = New Size(660, 110)}
        Me.GroupBox24 = New GroupBox With {.Location = New Point(5, 12), .Size = New Size(160, 45)}
        Me.Button7 = New Button With {.Location = New Point(8, 15), .Size = New Size(70, 23), .Text = "Cal 7", .Tag = "Cal 7"}
        Me.Button29 = New Button With {.Location = New Point(83, 15), .Size = New Size(70, 23), .Text = "Cal 29", .Tag = "Cal 29"}
        Me.GroupBox24.Controls.AddRange({Me.Button7, Me.Button29})
        Me.GroupBox19 = New GroupBox With {.Location = New Point(170, 12), .Size = New Size(160, 45)}
        Me.Button30 = New Button With {.Location = New Point(8, 15), .Size = New Size(70, 23), .Text = "Cal 30", .Tag = "Cal 30"}
        Me.Button31 = New Button With {.Location = New Point(83, 15), .Size = New Size(70, 23), .Text = "Cal 31", .Tag = "Cal 31"}
        Me.GroupBox19.Controls.AddRange({Me.Button30, Me.Button31})
        Me.GroupBox25 = New GroupBox With {.Location = New Point(335, 12), .Size = New Size(160, 45)}
        Me.Button32 = New Button With {.Location = New Point(8, 15), .Size = New Size(70, 23), .Text = "Cal 32", .Tag = "Cal 32"}
        Me.Button33 = New Button With {.Location = New Point(83, 15), .Size = New Size(70, 23), .Text = "Cal 33", .Tag = "Cal 33"}
        Me.GroupBox25.Controls.AddRange({Me.Button32, Me.Button33})
        Me.GroupBox20 = New GroupBox With {.Location = New Point(5, 60), .Size = New Size(160, 45)}
        Me.Button34 = New Button With {.Location = New Point(8, 15), .Size = New Size(70, 23), .Text = "Cal 34", .Tag = "Cal 34"}
        Me.Button35 = New Button With {.Location = New Point(83, 15), .Size = New Size(70, 23), .Text = "Cal 35", .Tag = "Cal 35"}
        Me.GroupBox20.Controls.AddRange({Me.Button34, Me.Button35})
        Me.GroupBox21 = New GroupBox With {.Location = New Point(170, 60), .Size = New Size(160, 45)}
        Me.Button38 = New Button With {.Location = New Point(8, 15), .Size = New Size(70, 23), .Text = "Cal 38", .Tag = "Cal 38"}
        Me.Button39 = New Button With {.Location = New Point(83, 15), .Size = New Size(70, 23), .Text = "Cal 39", .Tag = "Cal 39"}
        Me.GroupBox21.Controls.AddRange({Me.Button38, Me.Button39})
        Me.GroupBox22 = New GroupBox With {.Location = New Point(335, 60), .Size = New Size(310, 45)}
        Me.Button42 = New Button With {.Location = New Point(8, 15), .Size = New Size(70, 23), .Text = "Cal 42", .Tag = "Cal 42"}
        Me.Button43 = New Button With {.Location = New Point(83, 15), .Size = New Size(70, 23), .Text = "Cal 43", .Tag = "Cal 43"}
        Me.Button46 = New Button With {.Location = New Point(158, 15), .Size = New Size(70, 23), .Text = "Cal 46", .Tag = "Cal 46"}
        Me.Button47 = New Button With {.Location = New Point(233, 15), .Size = New Size(70, 23), .Text = "Cal 47", .Tag = "Cal 47"}
        Me.GroupBox22.Controls.AddRange({Me.Button42, Me.Button43, Me.Button46, Me.Button47})
        Me.GroupBox11.Controls.AddRange({Me.GroupBox24, Me.GroupBox19, Me.GroupBox25, Me.GroupBox20, Me.GroupBox21, Me.GroupBox22})
        Me.GroupBox10 = New GroupBox With {.Location = New Point(5, 285), .Size = New Size(310, 50), .Text = "A: Vb, Ia, Is"}
        Me.Label6 = New Label With {.Location = New Point(8, 22), .AutoSize = True}
        Me.Label7 = New Label With {.Location = New Point(80, 22), .AutoSize = True}
        Me.Label10 = New Label With {.Location = New Point(150, 22), .AutoSize = True}
        Me.GroupBox10.Controls.AddRange({Me.Label6, Me.Label7, Me.Label10})
        Me.GroupBox7 = New GroupBox With {.Location = New Point(320, 285), .Size = New Size(310, 50), .Text = "B: Vb, Va, Ia, Is"}
        Me.Label37 = New Label With {.Location = New Point(8, 22), .AutoSize = True}
        Me.Label38 = New Label With {.Location = New Point(80, 22), .AutoSize = True}
        Me.Label8 = New Label With {.Location = New Point(150, 22), .AutoSize = True}
        Me.Label12 = New Label With {.Location = New Point(220, 22), .AutoSize = True}
        Me.GroupBox7.Controls.AddRange({Me.Label37, Me.Label38, Me.Label8, Me.Label12})
        Me.Button36 = New Button With {.Location = New Point(5, 340), .Size = New Size(75, 23), .Text = "Reset"}
        Me.Label24 = New Label With {.Location = New Point(90, 345), .AutoSize = True, .Text = "Restarts the PDU"}
        Me.Panel1.Controls.AddRange({Me.GroupBox27, Me.GroupBox12, Me.GroupBox14, Me.GroupBox15, Me.GroupBox16, Me.GroupBox17, Me.GroupBox18, Me.GroupBox11, Me.GroupBox10, Me.GroupBox7, Me.Button36, Me.Label24})
        Me.TabPage4.Controls.Add(Me.Panel1)

        Me.ClientSize = New Size(720, 500)
        Me.Text = "PDU"
        Me.Controls.AddRange({Me.GroupBox1, Me.TabControl1, Me.StatusStrip1})
    End Sub
End Class
