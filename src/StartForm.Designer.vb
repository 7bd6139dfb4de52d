<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartForm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Device4Panel = New System.Windows.Forms.Panel()
        Me.Connected4LBL = New System.Windows.Forms.Label()
        Me.Connect4CHBX = New System.Windows.Forms.CheckBox()
        Me.Description4Board = New System.Windows.Forms.Label()
        Me.Serial4Board = New System.Windows.Forms.Label()
        Me.Sensor4Picture = New System.Windows.Forms.PictureBox()
        Me.Electronics4Picture = New System.Windows.Forms.PictureBox()
        Me.Sensor4SerialLBL = New System.Windows.Forms.Label()
        Me.Sensor4FamilyLBL = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ShapeContainer4 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape4 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.Device3Panel = New System.Windows.Forms.Panel()
        Me.Connected3LBL = New System.Windows.Forms.Label()
        Me.Connect3CHBX = New System.Windows.Forms.CheckBox()
        Me.Description3Board = New System.Windows.Forms.Label()
        Me.Serial3Board = New System.Windows.Forms.Label()
        Me.Sensor3Picture = New System.Windows.Forms.PictureBox()
        Me.Electronics3Picture = New System.Windows.Forms.PictureBox()
        Me.Sensor3SerialLBL = New System.Windows.Forms.Label()
        Me.Sensor3FamilyLBL = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape3 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Device2Panel = New System.Windows.Forms.Panel()
        Me.Connected2LBL = New System.Windows.Forms.Label()
        Me.Connect2CHBX = New System.Windows.Forms.CheckBox()
        Me.Description2Board = New System.Windows.Forms.Label()
        Me.Serial2Board = New System.Windows.Forms.Label()
        Me.Sensor2Picture = New System.Windows.Forms.PictureBox()
        Me.Electronics2Picture = New System.Windows.Forms.PictureBox()
        Me.Sensor2SerialLBL = New System.Windows.Forms.Label()
        Me.Sensor2FamilyLBL = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape2 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.Device1Panel = New System.Windows.Forms.Panel()
        Me.Connected1LBL = New System.Windows.Forms.Label()
        Me.Connect1CHBX = New System.Windows.Forms.CheckBox()
        Me.Description1Board = New System.Windows.Forms.Label()
        Me.Serial1Board = New System.Windows.Forms.Label()
        Me.Sensor1Picture = New System.Windows.Forms.PictureBox()
        Me.Sensor1SerialLBL = New System.Windows.Forms.Label()
        Me.Sensor1FamilyLBL = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Electronics1Picture = New System.Windows.Forms.PictureBox()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectBTN = New System.Windows.Forms.Button()
        Me.SensorFoundLBL = New System.Windows.Forms.Label()
        Me.DataVisualizerBTN = New System.Windows.Forms.Button()
        Me.OpenLoggedDataDialog = New System.Windows.Forms.OpenFileDialog()
        Me.TimerUpdateSW = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Device4Panel.SuspendLayout()
        CType(Me.Sensor4Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Electronics4Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Device3Panel.SuspendLayout()
        CType(Me.Sensor3Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Electronics3Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Device2Panel.SuspendLayout()
        CType(Me.Sensor2Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Electronics2Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Device1Panel.SuspendLayout()
        CType(Me.Sensor1Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Electronics1Picture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Device4Panel, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Device3Panel, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Device2Panel, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Device1Panel, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(680, 287)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Device4Panel
        '
        Me.Device4Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Device4Panel.Controls.Add(Me.Connected4LBL)
        Me.Device4Panel.Controls.Add(Me.Connect4CHBX)
        Me.Device4Panel.Controls.Add(Me.Description4Board)
        Me.Device4Panel.Controls.Add(Me.Serial4Board)
        Me.Device4Panel.Controls.Add(Me.Sensor4Picture)
        Me.Device4Panel.Controls.Add(Me.Electronics4Picture)
        Me.Device4Panel.Controls.Add(Me.Sensor4SerialLBL)
        Me.Device4Panel.Controls.Add(Me.Sensor4FamilyLBL)
        Me.Device4Panel.Controls.Add(Me.Label13)
        Me.Device4Panel.Controls.Add(Me.Label14)
        Me.Device4Panel.Controls.Add(Me.ShapeContainer4)
        Me.Device4Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Device4Panel.Location = New System.Drawing.Point(340, 143)
        Me.Device4Panel.Margin = New System.Windows.Forms.Padding(0)
        Me.Device4Panel.Name = "Device4Panel"
        Me.Device4Panel.Size = New System.Drawing.Size(340, 144)
        Me.Device4Panel.TabIndex = 3
        Me.Device4Panel.Visible = False
        '
        'Connected4LBL
        '
        Me.Connected4LBL.AutoSize = True
        Me.Connected4LBL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connected4LBL.Location = New System.Drawing.Point(228, 122)
        Me.Connected4LBL.Name = "Connected4LBL"
        Me.Connected4LBL.Size = New System.Drawing.Size(70, 16)
        Me.Connected4LBL.TabIndex = 14
        Me.Connected4LBL.Text = "Connected"
        Me.Connected4LBL.Visible = False
        '
        'Connect4CHBX
        '
        Me.Connect4CHBX.AutoSize = True
        Me.Connect4CHBX.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connect4CHBX.Location = New System.Drawing.Point(210, 124)
        Me.Connect4CHBX.Name = "Connect4CHBX"
        Me.Connect4CHBX.Size = New System.Drawing.Size(15, 14)
        Me.Connect4CHBX.TabIndex = 11
        Me.Connect4CHBX.UseVisualStyleBackColor = True
        '
        'Description4Board
        '
        Me.Description4Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Description4Board.Location = New System.Drawing.Point(94, 71)
        Me.Description4Board.Name = "Description4Board"
        Me.Description4Board.Size = New System.Drawing.Size(110, 19)
        Me.Description4Board.TabIndex = 11
        Me.Description4Board.Text = "-------------"
        Me.Description4Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Description4Board.Visible = False
        '
        'Serial4Board
        '
        Me.Serial4Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serial4Board.Location = New System.Drawing.Point(94, 92)
        Me.Serial4Board.Name = "Serial4Board"
        Me.Serial4Board.Size = New System.Drawing.Size(110, 19)
        Me.Serial4Board.TabIndex = 10
        Me.Serial4Board.Text = "-------------"
        Me.Serial4Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Serial4Board.Visible = False
        '
        'Sensor4Picture
        '
        Me.Sensor4Picture.Location = New System.Drawing.Point(105, 3)
        Me.Sensor4Picture.Name = "Sensor4Picture"
        Me.Sensor4Picture.Size = New System.Drawing.Size(99, 135)
        Me.Sensor4Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Sensor4Picture.TabIndex = 8
        Me.Sensor4Picture.TabStop = False
        '
        'Electronics4Picture
        '
        Me.Electronics4Picture.Location = New System.Drawing.Point(3, 3)
        Me.Electronics4Picture.Name = "Electronics4Picture"
        Me.Electronics4Picture.Size = New System.Drawing.Size(99, 135)
        Me.Electronics4Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Electronics4Picture.TabIndex = 7
        Me.Electronics4Picture.TabStop = False
        '
        'Sensor4SerialLBL
        '
        Me.Sensor4SerialLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor4SerialLBL.Location = New System.Drawing.Point(211, 96)
        Me.Sensor4SerialLBL.Name = "Sensor4SerialLBL"
        Me.Sensor4SerialLBL.Size = New System.Drawing.Size(120, 19)
        Me.Sensor4SerialLBL.TabIndex = 4
        Me.Sensor4SerialLBL.Text = "-------------"
        Me.Sensor4SerialLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sensor4FamilyLBL
        '
        Me.Sensor4FamilyLBL.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor4FamilyLBL.Location = New System.Drawing.Point(206, 38)
        Me.Sensor4FamilyLBL.Name = "Sensor4FamilyLBL"
        Me.Sensor4FamilyLBL.Size = New System.Drawing.Size(130, 19)
        Me.Sensor4FamilyLBL.TabIndex = 3
        Me.Sensor4FamilyLBL.Text = "------------"
        Me.Sensor4FamilyLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(209, 75)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(124, 15)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Sensor serial number"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(229, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 15)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Sensor Family"
        '
        'ShapeContainer4
        '
        Me.ShapeContainer4.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer4.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer4.Name = "ShapeContainer4"
        Me.ShapeContainer4.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape4})
        Me.ShapeContainer4.Size = New System.Drawing.Size(338, 142)
        Me.ShapeContainer4.TabIndex = 15
        Me.ShapeContainer4.TabStop = False
        '
        'RectangleShape4
        '
        Me.RectangleShape4.BorderColor = System.Drawing.Color.Blue
        Me.RectangleShape4.BorderWidth = 3
        Me.RectangleShape4.Location = New System.Drawing.Point(1, 1)
        Me.RectangleShape4.Name = "RectangleShape4"
        Me.RectangleShape4.Size = New System.Drawing.Size(335, 139)
        Me.RectangleShape4.Visible = False
        '
        'Device3Panel
        '
        Me.Device3Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Device3Panel.Controls.Add(Me.Connected3LBL)
        Me.Device3Panel.Controls.Add(Me.Connect3CHBX)
        Me.Device3Panel.Controls.Add(Me.Description3Board)
        Me.Device3Panel.Controls.Add(Me.Serial3Board)
        Me.Device3Panel.Controls.Add(Me.Sensor3Picture)
        Me.Device3Panel.Controls.Add(Me.Electronics3Picture)
        Me.Device3Panel.Controls.Add(Me.Sensor3SerialLBL)
        Me.Device3Panel.Controls.Add(Me.Sensor3FamilyLBL)
        Me.Device3Panel.Controls.Add(Me.Label10)
        Me.Device3Panel.Controls.Add(Me.ShapeContainer3)
        Me.Device3Panel.Controls.Add(Me.Label9)
        Me.Device3Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Device3Panel.Location = New System.Drawing.Point(0, 143)
        Me.Device3Panel.Margin = New System.Windows.Forms.Padding(0)
        Me.Device3Panel.Name = "Device3Panel"
        Me.Device3Panel.Size = New System.Drawing.Size(340, 144)
        Me.Device3Panel.TabIndex = 2
        Me.Device3Panel.Visible = False
        '
        'Connected3LBL
        '
        Me.Connected3LBL.AutoSize = True
        Me.Connected3LBL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connected3LBL.Location = New System.Drawing.Point(229, 122)
        Me.Connected3LBL.Name = "Connected3LBL"
        Me.Connected3LBL.Size = New System.Drawing.Size(70, 16)
        Me.Connected3LBL.TabIndex = 12
        Me.Connected3LBL.Text = "Connected"
        Me.Connected3LBL.Visible = False
        '
        'Connect3CHBX
        '
        Me.Connect3CHBX.AutoSize = True
        Me.Connect3CHBX.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connect3CHBX.Location = New System.Drawing.Point(212, 124)
        Me.Connect3CHBX.Name = "Connect3CHBX"
        Me.Connect3CHBX.Size = New System.Drawing.Size(15, 14)
        Me.Connect3CHBX.TabIndex = 12
        Me.Connect3CHBX.UseVisualStyleBackColor = True
        '
        'Description3Board
        '
        Me.Description3Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Description3Board.Location = New System.Drawing.Point(85, 54)
        Me.Description3Board.Name = "Description3Board"
        Me.Description3Board.Size = New System.Drawing.Size(110, 19)
        Me.Description3Board.TabIndex = 10
        Me.Description3Board.Text = "-------------"
        Me.Description3Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Description3Board.Visible = False
        '
        'Serial3Board
        '
        Me.Serial3Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serial3Board.Location = New System.Drawing.Point(85, 75)
        Me.Serial3Board.Name = "Serial3Board"
        Me.Serial3Board.Size = New System.Drawing.Size(110, 19)
        Me.Serial3Board.TabIndex = 9
        Me.Serial3Board.Text = "-------------"
        Me.Serial3Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Serial3Board.Visible = False
        '
        'Sensor3Picture
        '
        Me.Sensor3Picture.Location = New System.Drawing.Point(105, 3)
        Me.Sensor3Picture.Name = "Sensor3Picture"
        Me.Sensor3Picture.Size = New System.Drawing.Size(99, 135)
        Me.Sensor3Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Sensor3Picture.TabIndex = 8
        Me.Sensor3Picture.TabStop = False
        '
        'Electronics3Picture
        '
        Me.Electronics3Picture.Location = New System.Drawing.Point(3, 3)
        Me.Electronics3Picture.Name = "Electronics3Picture"
        Me.Electronics3Picture.Size = New System.Drawing.Size(99, 135)
        Me.Electronics3Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Electronics3Picture.TabIndex = 7
        Me.Electronics3Picture.TabStop = False
        '
        'Sensor3SerialLBL
        '
        Me.Sensor3SerialLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor3SerialLBL.Location = New System.Drawing.Point(215, 96)
        Me.Sensor3SerialLBL.Name = "Sensor3SerialLBL"
        Me.Sensor3SerialLBL.Size = New System.Drawing.Size(120, 19)
        Me.Sensor3SerialLBL.TabIndex = 4
        Me.Sensor3SerialLBL.Text = "-------------"
        Me.Sensor3SerialLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sensor3FamilyLBL
        '
        Me.Sensor3FamilyLBL.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor3FamilyLBL.Location = New System.Drawing.Point(210, 38)
        Me.Sensor3FamilyLBL.Name = "Sensor3FamilyLBL"
        Me.Sensor3FamilyLBL.Size = New System.Drawing.Size(130, 19)
        Me.Sensor3FamilyLBL.TabIndex = 3
        Me.Sensor3FamilyLBL.Text = "------------"
        Me.Sensor3FamilyLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(233, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 15)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Sensor Family"
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape3})
        Me.ShapeContainer3.Size = New System.Drawing.Size(338, 142)
        Me.ShapeContainer3.TabIndex = 13
        Me.ShapeContainer3.TabStop = False
        '
        'RectangleShape3
        '
        Me.RectangleShape3.BorderColor = System.Drawing.Color.Blue
        Me.RectangleShape3.BorderWidth = 3
        Me.RectangleShape3.Location = New System.Drawing.Point(1, 1)
        Me.RectangleShape3.Name = "RectangleShape3"
        Me.RectangleShape3.Size = New System.Drawing.Size(335, 139)
        Me.RectangleShape3.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(213, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(124, 15)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Sensor serial number"
        '
        'Device2Panel
        '
        Me.Device2Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Device2Panel.Controls.Add(Me.Connected2LBL)
        Me.Device2Panel.Controls.Add(Me.Connect2CHBX)
        Me.Device2Panel.Controls.Add(Me.Description2Board)
        Me.Device2Panel.Controls.Add(Me.Serial2Board)
        Me.Device2Panel.Controls.Add(Me.Sensor2Picture)
        Me.Device2Panel.Controls.Add(Me.Electronics2Picture)
        Me.Device2Panel.Controls.Add(Me.Sensor2SerialLBL)
        Me.Device2Panel.Controls.Add(Me.Sensor2FamilyLBL)
        Me.Device2Panel.Controls.Add(Me.Label5)
        Me.Device2Panel.Controls.Add(Me.Label6)
        Me.Device2Panel.Controls.Add(Me.ShapeContainer2)
        Me.Device2Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Device2Panel.Location = New System.Drawing.Point(340, 0)
        Me.Device2Panel.Margin = New System.Windows.Forms.Padding(0)
        Me.Device2Panel.Name = "Device2Panel"
        Me.Device2Panel.Size = New System.Drawing.Size(340, 143)
        Me.Device2Panel.TabIndex = 1
        Me.Device2Panel.Visible = False
        '
        'Connected2LBL
        '
        Me.Connected2LBL.AutoSize = True
        Me.Connected2LBL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connected2LBL.Location = New System.Drawing.Point(228, 122)
        Me.Connected2LBL.Name = "Connected2LBL"
        Me.Connected2LBL.Size = New System.Drawing.Size(70, 16)
        Me.Connected2LBL.TabIndex = 12
        Me.Connected2LBL.Text = "Connected"
        Me.Connected2LBL.Visible = False
        '
        'Connect2CHBX
        '
        Me.Connect2CHBX.AutoSize = True
        Me.Connect2CHBX.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connect2CHBX.Location = New System.Drawing.Point(210, 124)
        Me.Connect2CHBX.Name = "Connect2CHBX"
        Me.Connect2CHBX.Size = New System.Drawing.Size(15, 14)
        Me.Connect2CHBX.TabIndex = 10
        Me.Connect2CHBX.UseVisualStyleBackColor = True
        '
        'Description2Board
        '
        Me.Description2Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Description2Board.Location = New System.Drawing.Point(63, 14)
        Me.Description2Board.Name = "Description2Board"
        Me.Description2Board.Size = New System.Drawing.Size(110, 19)
        Me.Description2Board.TabIndex = 10
        Me.Description2Board.Text = "-------------"
        Me.Description2Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Description2Board.Visible = False
        '
        'Serial2Board
        '
        Me.Serial2Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serial2Board.Location = New System.Drawing.Point(63, 37)
        Me.Serial2Board.Name = "Serial2Board"
        Me.Serial2Board.Size = New System.Drawing.Size(110, 19)
        Me.Serial2Board.TabIndex = 9
        Me.Serial2Board.Text = "-------------"
        Me.Serial2Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Serial2Board.Visible = False
        '
        'Sensor2Picture
        '
        Me.Sensor2Picture.Location = New System.Drawing.Point(105, 3)
        Me.Sensor2Picture.Name = "Sensor2Picture"
        Me.Sensor2Picture.Size = New System.Drawing.Size(99, 135)
        Me.Sensor2Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Sensor2Picture.TabIndex = 8
        Me.Sensor2Picture.TabStop = False
        '
        'Electronics2Picture
        '
        Me.Electronics2Picture.Location = New System.Drawing.Point(3, 3)
        Me.Electronics2Picture.Name = "Electronics2Picture"
        Me.Electronics2Picture.Size = New System.Drawing.Size(99, 135)
        Me.Electronics2Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Electronics2Picture.TabIndex = 7
        Me.Electronics2Picture.TabStop = False
        '
        'Sensor2SerialLBL
        '
        Me.Sensor2SerialLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor2SerialLBL.Location = New System.Drawing.Point(210, 95)
        Me.Sensor2SerialLBL.Name = "Sensor2SerialLBL"
        Me.Sensor2SerialLBL.Size = New System.Drawing.Size(120, 19)
        Me.Sensor2SerialLBL.TabIndex = 4
        Me.Sensor2SerialLBL.Text = "-------------"
        Me.Sensor2SerialLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sensor2FamilyLBL
        '
        Me.Sensor2FamilyLBL.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor2FamilyLBL.Location = New System.Drawing.Point(205, 34)
        Me.Sensor2FamilyLBL.Name = "Sensor2FamilyLBL"
        Me.Sensor2FamilyLBL.Size = New System.Drawing.Size(130, 19)
        Me.Sensor2FamilyLBL.TabIndex = 3
        Me.Sensor2FamilyLBL.Text = "------------"
        Me.Sensor2FamilyLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(209, 73)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 15)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Sensor serial number"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(228, 14)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 15)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Sensor Family"
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape2})
        Me.ShapeContainer2.Size = New System.Drawing.Size(338, 141)
        Me.ShapeContainer2.TabIndex = 13
        Me.ShapeContainer2.TabStop = False
        '
        'RectangleShape2
        '
        Me.RectangleShape2.BorderColor = System.Drawing.Color.Blue
        Me.RectangleShape2.BorderWidth = 3
        Me.RectangleShape2.Location = New System.Drawing.Point(1, 1)
        Me.RectangleShape2.Name = "RectangleShape2"
        Me.RectangleShape2.Size = New System.Drawing.Size(335, 138)
        Me.RectangleShape2.Visible = False
        '
        'Device1Panel
        '
        Me.Device1Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Device1Panel.Controls.Add(Me.Connected1LBL)
        Me.Device1Panel.Controls.Add(Me.Connect1CHBX)
        Me.Device1Panel.Controls.Add(Me.Description1Board)
        Me.Device1Panel.Controls.Add(Me.Serial1Board)
        Me.Device1Panel.Controls.Add(Me.Sensor1Picture)
        Me.Device1Panel.Controls.Add(Me.Sensor1SerialLBL)
        Me.Device1Panel.Controls.Add(Me.Sensor1FamilyLBL)
        Me.Device1Panel.Controls.Add(Me.Label1)
        Me.Device1Panel.Controls.Add(Me.Electronics1Picture)
        Me.Device1Panel.Controls.Add(Me.ShapeContainer1)
        Me.Device1Panel.Controls.Add(Me.Label2)
        Me.Device1Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Device1Panel.Location = New System.Drawing.Point(0, 0)
        Me.Device1Panel.Margin = New System.Windows.Forms.Padding(0)
        Me.Device1Panel.Name = "Device1Panel"
        Me.Device1Panel.Size = New System.Drawing.Size(340, 143)
        Me.Device1Panel.TabIndex = 0
        Me.Device1Panel.Visible = False
        '
        'Connected1LBL
        '
        Me.Connected1LBL.AutoSize = True
        Me.Connected1LBL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connected1LBL.Location = New System.Drawing.Point(229, 122)
        Me.Connected1LBL.Name = "Connected1LBL"
        Me.Connected1LBL.Size = New System.Drawing.Size(70, 16)
        Me.Connected1LBL.TabIndex = 11
        Me.Connected1LBL.Text = "Connected"
        Me.Connected1LBL.Visible = False
        '
        'Connect1CHBX
        '
        Me.Connect1CHBX.AutoSize = True
        Me.Connect1CHBX.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Connect1CHBX.Location = New System.Drawing.Point(212, 124)
        Me.Connect1CHBX.Name = "Connect1CHBX"
        Me.Connect1CHBX.Size = New System.Drawing.Size(15, 14)
        Me.Connect1CHBX.TabIndex = 9
        Me.Connect1CHBX.UseVisualStyleBackColor = True
        '
        'Description1Board
        '
        Me.Description1Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Description1Board.Location = New System.Drawing.Point(11, 14)
        Me.Description1Board.Name = "Description1Board"
        Me.Description1Board.Size = New System.Drawing.Size(110, 19)
        Me.Description1Board.TabIndex = 8
        Me.Description1Board.Text = "-------------"
        Me.Description1Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Description1Board.Visible = False
        '
        'Serial1Board
        '
        Me.Serial1Board.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Serial1Board.Location = New System.Drawing.Point(11, 33)
        Me.Serial1Board.Name = "Serial1Board"
        Me.Serial1Board.Size = New System.Drawing.Size(110, 19)
        Me.Serial1Board.TabIndex = 7
        Me.Serial1Board.Text = "-------------"
        Me.Serial1Board.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Serial1Board.Visible = False
        '
        'Sensor1Picture
        '
        Me.Sensor1Picture.InitialImage = Nothing
        Me.Sensor1Picture.Location = New System.Drawing.Point(105, 3)
        Me.Sensor1Picture.Name = "Sensor1Picture"
        Me.Sensor1Picture.Size = New System.Drawing.Size(99, 135)
        Me.Sensor1Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Sensor1Picture.TabIndex = 6
        Me.Sensor1Picture.TabStop = False
        '
        'Sensor1SerialLBL
        '
        Me.Sensor1SerialLBL.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor1SerialLBL.Location = New System.Drawing.Point(220, 95)
        Me.Sensor1SerialLBL.Name = "Sensor1SerialLBL"
        Me.Sensor1SerialLBL.Size = New System.Drawing.Size(110, 19)
        Me.Sensor1SerialLBL.TabIndex = 4
        Me.Sensor1SerialLBL.Text = "-------------"
        Me.Sensor1SerialLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sensor1FamilyLBL
        '
        Me.Sensor1FamilyLBL.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sensor1FamilyLBL.Location = New System.Drawing.Point(205, 34)
        Me.Sensor1FamilyLBL.Name = "Sensor1FamilyLBL"
        Me.Sensor1FamilyLBL.Size = New System.Drawing.Size(130, 19)
        Me.Sensor1FamilyLBL.TabIndex = 3
        Me.Sensor1FamilyLBL.Text = "------------"
        Me.Sensor1FamilyLBL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(233, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 15)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Sensor Family"
        '
        'Electronics1Picture
        '
        Me.Electronics1Picture.Location = New System.Drawing.Point(3, 3)
        Me.Electronics1Picture.Margin = New System.Windows.Forms.Padding(0)
        Me.Electronics1Picture.Name = "Electronics1Picture"
        Me.Electronics1Picture.Size = New System.Drawing.Size(99, 135)
        Me.Electronics1Picture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Electronics1Picture.TabIndex = 0
        Me.Electronics1Picture.TabStop = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(338, 141)
        Me.ShapeContainer1.TabIndex = 12
        Me.ShapeContainer1.TabStop = False
        '
        'RectangleShape1
        '
        Me.RectangleShape1.BorderColor = System.Drawing.Color.Blue
        Me.RectangleShape1.BorderWidth = 3
        Me.RectangleShape1.Location = New System.Drawing.Point(1, 1)
        Me.RectangleShape1.Name = "RectangleShape1"
        Me.RectangleShape1.Size = New System.Drawing.Size(335, 138)
        Me.RectangleShape1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(213, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 15)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Sensor serial number"
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'ConnectBTN
        '
        Me.ConnectBTN.Enabled = False
        Me.ConnectBTN.Location = New System.Drawing.Point(283, 290)
        Me.ConnectBTN.Name = "ConnectBTN"
        Me.ConnectBTN.Size = New System.Drawing.Size(119, 37)
        Me.ConnectBTN.TabIndex = 1
        Me.ConnectBTN.Text = "CONNECT"
        Me.ConnectBTN.UseVisualStyleBackColor = True
        '
        'SensorFoundLBL
        '
        Me.SensorFoundLBL.AutoSize = True
        Me.SensorFoundLBL.Font = New System.Drawing.Font("Calibri", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SensorFoundLBL.Location = New System.Drawing.Point(12, 300)
        Me.SensorFoundLBL.Name = "SensorFoundLBL"
        Me.SensorFoundLBL.Size = New System.Drawing.Size(256, 23)
        Me.SensorFoundLBL.TabIndex = 2
        Me.SensorFoundLBL.Text = "Checking for available sensors..."
        '
        'DataVisualizerBTN
        '
        Me.DataVisualizerBTN.Location = New System.Drawing.Point(499, 290)
        Me.DataVisualizerBTN.Name = "DataVisualizerBTN"
        Me.DataVisualizerBTN.Size = New System.Drawing.Size(119, 37)
        Me.DataVisualizerBTN.TabIndex = 3
        Me.DataVisualizerBTN.Text = "DATA VISUALIZER"
        Me.DataVisualizerBTN.UseVisualStyleBackColor = True
        '
        'OpenLoggedDataDialog
        '
        Me.OpenLoggedDataDialog.Filter = "TXT Files (*.txt*)|*.txt"
        Me.OpenLoggedDataDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Me.OpenLoggedDataDialog.ReadOnlyChecked = True
        Me.OpenLoggedDataDialog.Title = "Open logged data file"
        '
        'TimerUpdateSW
        '
        Me.TimerUpdateSW.Interval = 10000
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(620, 290)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 37)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "ABOUT"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'StartForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(681, 332)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DataVisualizerBTN)
        Me.Controls.Add(Me.SensorFoundLBL)
        Me.Controls.Add(Me.ConnectBTN)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "StartForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.Text = "ORION - Connected Sensors"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Device4Panel.ResumeLayout(False)
        Me.Device4Panel.PerformLayout()
        CType(Me.Sensor4Picture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Electronics4Picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Device3Panel.ResumeLayout(False)
        Me.Device3Panel.PerformLayout()
        CType(Me.Sensor3Picture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Electronics3Picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Device2Panel.ResumeLayout(False)
        Me.Device2Panel.PerformLayout()
        CType(Me.Sensor2Picture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Electronics2Picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Device1Panel.ResumeLayout(False)
        Me.Device1Panel.PerformLayout()
        CType(Me.Sensor1Picture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Electronics1Picture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Device1Panel As System.Windows.Forms.Panel
    Friend WithEvents Electronics1Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Sensor1SerialLBL As System.Windows.Forms.Label
    Friend WithEvents Sensor1FamilyLBL As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Device4Panel As System.Windows.Forms.Panel
    Friend WithEvents Sensor4SerialLBL As System.Windows.Forms.Label
    Friend WithEvents Sensor4FamilyLBL As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Device3Panel As System.Windows.Forms.Panel
    Friend WithEvents Sensor3SerialLBL As System.Windows.Forms.Label
    Friend WithEvents Sensor3FamilyLBL As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Device2Panel As System.Windows.Forms.Panel
    Friend WithEvents Sensor2SerialLBL As System.Windows.Forms.Label
    Friend WithEvents Sensor2FamilyLBL As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Sensor4Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Electronics4Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Sensor3Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Electronics3Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Sensor2Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Electronics2Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Sensor1Picture As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Serial4Board As System.Windows.Forms.Label
    Friend WithEvents Serial3Board As System.Windows.Forms.Label
    Friend WithEvents Serial2Board As System.Windows.Forms.Label
    Friend WithEvents Serial1Board As System.Windows.Forms.Label
    Friend WithEvents Description4Board As System.Windows.Forms.Label
    Friend WithEvents Description3Board As System.Windows.Forms.Label
    Friend WithEvents Description2Board As System.Windows.Forms.Label
    Friend WithEvents Description1Board As System.Windows.Forms.Label
    Friend WithEvents Connect4CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Connect3CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Connect2CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Connect1CHBX As System.Windows.Forms.CheckBox
    Friend WithEvents ConnectBTN As System.Windows.Forms.Button
    Friend WithEvents SensorFoundLBL As System.Windows.Forms.Label
    Friend WithEvents Connected4LBL As System.Windows.Forms.Label
    Friend WithEvents Connected3LBL As System.Windows.Forms.Label
    Friend WithEvents Connected2LBL As System.Windows.Forms.Label
    Friend WithEvents Connected1LBL As System.Windows.Forms.Label
    Friend WithEvents DataVisualizerBTN As System.Windows.Forms.Button
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TimerUpdateSW As System.Windows.Forms.Timer
    Friend WithEvents ShapeContainer4 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents RectangleShape4 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents ShapeContainer3 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents RectangleShape3 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents RectangleShape2 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents RectangleShape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
