<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NeedleGraph
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TuninginprogressLBL = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.StartBTN = New System.Windows.Forms.Button()
        Me.ResetBTN = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.MeasLBL2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MaxLBL = New System.Windows.Forms.Label()
        Me.MeasLBL3 = New System.Windows.Forms.Label()
        Me.MinLBL = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.MeasLBL1 = New System.Windows.Forms.Label()
        Me.NumberLBL = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.TuninginprogressLBL)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 288)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(170, 124)
        Me.Panel5.TabIndex = 12
        '
        'TuninginprogressLBL
        '
        Me.TuninginprogressLBL.AutoSize = True
        Me.TuninginprogressLBL.BackColor = System.Drawing.Color.LimeGreen
        Me.TuninginprogressLBL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TuninginprogressLBL.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TuninginprogressLBL.Location = New System.Drawing.Point(28, 14)
        Me.TuninginprogressLBL.Name = "TuninginprogressLBL"
        Me.TuninginprogressLBL.Size = New System.Drawing.Size(116, 60)
        Me.TuninginprogressLBL.TabIndex = 12
        Me.TuninginprogressLBL.Text = "Tuning In  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Progress..."
        Me.TuninginprogressLBL.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.StartBTN)
        Me.Panel2.Controls.Add(Me.ResetBTN)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(170, 288)
        Me.Panel2.TabIndex = 11
        '
        'StartBTN
        '
        Me.StartBTN.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartBTN.Location = New System.Drawing.Point(3, 21)
        Me.StartBTN.Name = "StartBTN"
        Me.StartBTN.Size = New System.Drawing.Size(163, 66)
        Me.StartBTN.TabIndex = 2
        Me.StartBTN.Text = "START TUNING"
        Me.StartBTN.UseVisualStyleBackColor = True
        '
        'ResetBTN
        '
        Me.ResetBTN.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ResetBTN.Location = New System.Drawing.Point(3, 93)
        Me.ResetBTN.Name = "ResetBTN"
        Me.ResetBTN.Size = New System.Drawing.Size(163, 66)
        Me.ResetBTN.TabIndex = 3
        Me.ResetBTN.Text = "RESET TUNING"
        Me.ResetBTN.UseVisualStyleBackColor = True
        Me.ResetBTN.Visible = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.MeasLBL2)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.MaxLBL)
        Me.Panel3.Controls.Add(Me.MeasLBL3)
        Me.Panel3.Controls.Add(Me.MinLBL)
        Me.Panel3.Controls.Add(Me.Label8)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(891, 0)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(273, 288)
        Me.Panel3.TabIndex = 11
        '
        'MeasLBL2
        '
        Me.MeasLBL2.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasLBL2.Location = New System.Drawing.Point(212, 14)
        Me.MeasLBL2.Name = "MeasLBL2"
        Me.MeasLBL2.Size = New System.Drawing.Size(65, 42)
        Me.MeasLBL2.TabIndex = 6
        Me.MeasLBL2.Text = "mW"
        Me.MeasLBL2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(6, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 42)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "MAX: "
        '
        'MaxLBL
        '
        Me.MaxLBL.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxLBL.Location = New System.Drawing.Point(92, 17)
        Me.MaxLBL.Name = "MaxLBL"
        Me.MaxLBL.Size = New System.Drawing.Size(130, 42)
        Me.MaxLBL.TabIndex = 5
        Me.MaxLBL.Text = "-------"
        Me.MaxLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MeasLBL3
        '
        Me.MeasLBL3.Font = New System.Drawing.Font("Calibri", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasLBL3.Location = New System.Drawing.Point(212, 70)
        Me.MeasLBL3.Name = "MeasLBL3"
        Me.MeasLBL3.Size = New System.Drawing.Size(65, 42)
        Me.MeasLBL3.TabIndex = 9
        Me.MeasLBL3.Text = "mW"
        Me.MeasLBL3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MinLBL
        '
        Me.MinLBL.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinLBL.Location = New System.Drawing.Point(92, 73)
        Me.MinLBL.Name = "MinLBL"
        Me.MinLBL.Size = New System.Drawing.Size(130, 42)
        Me.MinLBL.TabIndex = 8
        Me.MinLBL.Text = "-------"
        Me.MinLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Calibri", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(97, 42)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "MIN: "
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.MeasLBL1)
        Me.Panel4.Controls.Add(Me.NumberLBL)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(170, 288)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(721, 124)
        Me.Panel4.TabIndex = 2
        '
        'MeasLBL1
        '
        Me.MeasLBL1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.MeasLBL1.Font = New System.Drawing.Font("Calibri", 32.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MeasLBL1.Location = New System.Drawing.Point(450, -11)
        Me.MeasLBL1.Name = "MeasLBL1"
        Me.MeasLBL1.Size = New System.Drawing.Size(101, 95)
        Me.MeasLBL1.TabIndex = 1
        Me.MeasLBL1.Text = "mW"
        Me.MeasLBL1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NumberLBL
        '
        Me.NumberLBL.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.NumberLBL.Font = New System.Drawing.Font("Calibri", 72.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumberLBL.Location = New System.Drawing.Point(100, -5)
        Me.NumberLBL.Name = "NumberLBL"
        Me.NumberLBL.Size = New System.Drawing.Size(360, 95)
        Me.NumberLBL.TabIndex = 0
        Me.NumberLBL.Text = "-0.0000"
        Me.NumberLBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 170.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 273.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1164, 412)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(170, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(721, 288)
        Me.Panel1.TabIndex = 13
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(721, 288)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'NeedleGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "NeedleGraph"
        Me.Size = New System.Drawing.Size(1164, 412)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TuninginprogressLBL As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents StartBTN As System.Windows.Forms.Button
    Friend WithEvents ResetBTN As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents MeasLBL2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MaxLBL As System.Windows.Forms.Label
    Friend WithEvents MeasLBL3 As System.Windows.Forms.Label
    Friend WithEvents MinLBL As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents MeasLBL1 As System.Windows.Forms.Label
    Friend WithEvents NumberLBL As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
