<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSET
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
        components = New ComponentModel.Container()
        Button1 = New Button()
        Button2 = New Button()
        Button3 = New Button()
        Button4 = New Button()
        ColumnHeader1 = New ColumnHeader()
        ColumnHeader2 = New ColumnHeader()
        ColumnHeader3 = New ColumnHeader()
        ColumnHeader4 = New ColumnHeader()
        ComboBox1 = New ComboBox()
        Label1 = New Label()
        Label2 = New Label()
        Label3 = New Label()
        Label5 = New Label()
        Label6 = New Label()
        LinkLabel1 = New LinkLabel()
        ListView1 = New ListView()
        RadioButton1 = New RadioButton()
        RadioButton2 = New RadioButton()
        RadioButton3 = New RadioButton()
        RadioButton4 = New RadioButton()
        RadioButton5 = New RadioButton()
        Label4 = New Label()
        PictureBox1 = New PictureBox()
        Label7 = New Label()
        Panel1 = New Panel()
        Timer1 = New Timer(components)
        Button5 = New Button()
        CheckBox1 = New CheckBox()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(102, 263)
        Button1.Name = "Button1"
        Button1.Size = New Size(131, 23)
        Button1.TabIndex = 3
        Button1.Text = "Select a log viewer"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.Location = New Point(239, 445)
        Button2.Name = "Button2"
        Button2.Size = New Size(115, 57)
        Button2.TabIndex = 12
        Button2.Text = "Check data input"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' Button3
        ' 
        Button3.Location = New Point(360, 445)
        Button3.Name = "Button3"
        Button3.Size = New Size(115, 57)
        Button3.TabIndex = 13
        Button3.Text = "Refresh information"
        Button3.UseVisualStyleBackColor = True
        ' 
        ' Button4
        ' 
        Button4.Location = New Point(517, 445)
        Button4.Name = "Button4"
        Button4.Size = New Size(115, 57)
        Button4.TabIndex = 14
        Button4.Text = "Exit this form"
        Button4.UseVisualStyleBackColor = True
        ' 
        ' ColumnHeader1
        ' 
        ColumnHeader1.Text = "Host Name"
        ' 
        ' ColumnHeader2
        ' 
        ColumnHeader2.Text = "IP Address"
        ' 
        ' ColumnHeader3
        ' 
        ColumnHeader3.Text = "MAC Address"
        ' 
        ' ColumnHeader4
        ' 
        ColumnHeader4.Text = "MAC Vendor"
        ' 
        ' ComboBox1
        ' 
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.FlatStyle = FlatStyle.Flat
        ComboBox1.Location = New Point(239, 231)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New Size(68, 23)
        ComboBox1.TabIndex = 2
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(153, 12)
        Label1.Name = "Label1"
        Label1.Size = New Size(70, 15)
        Label1.TabIndex = 0
        Label1.Text = "Host Name:"
        Label1.TextAlign = ContentAlignment.TopRight
        ' 
        ' Label2
        ' 
        Label2.Location = New Point(11, 27)
        Label2.Name = "Label2"
        Label2.Size = New Size(212, 198)
        Label2.TabIndex = 1
        Label2.Text = "Label2"
        Label2.TextAlign = ContentAlignment.TopRight
        ' 
        ' Label3
        ' 
        Label3.Location = New Point(11, 228)
        Label3.Name = "Label3"
        Label3.Size = New Size(222, 32)
        Label3.TabIndex = 1
        Label3.Text = "Max. number of failed pings before the computer locks down or goes to sleep:"
        Label3.TextAlign = ContentAlignment.TopRight
        ' 
        ' Label5
        ' 
        Label5.Location = New Point(240, 267)
        Label5.Name = "Label5"
        Label5.Size = New Size(514, 15)
        Label5.TabIndex = 4
        Label5.Text = "This is a text just to see the label"
        ' 
        ' Label6
        ' 
        Label6.Location = New Point(46, 289)
        Label6.Name = "Label6"
        Label6.Size = New Size(187, 15)
        Label6.TabIndex = 5
        Label6.Text = "Suspend / lock method:"
        Label6.TextAlign = ContentAlignment.TopRight
        ' 
        ' LinkLabel1
        ' 
        LinkLabel1.AutoSize = True
        LinkLabel1.Location = New Point(239, 267)
        LinkLabel1.Name = "LinkLabel1"
        LinkLabel1.Size = New Size(335, 15)
        LinkLabel1.TabIndex = 4
        LinkLabel1.TabStop = True
        LinkLabel1.Text = "Select a log file viewer or download and install Log Expert here"
        ' 
        ' ListView1
        ' 
        ListView1.AutoArrange = False
        ListView1.BackColor = Color.Aquamarine
        ListView1.BorderStyle = BorderStyle.FixedSingle
        ListView1.CausesValidation = False
        ListView1.Columns.AddRange(New ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3, ColumnHeader4})
        ListView1.Font = New Font("Segoe UI", 9F)
        ListView1.ForeColor = SystemColors.WindowText
        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.LabelWrap = False
        ListView1.Location = New Point(240, 9)
        ListView1.MultiSelect = False
        ListView1.Name = "ListView1"
        ListView1.ShowGroups = False
        ListView1.Size = New Size(513, 216)
        ListView1.TabIndex = 0
        ListView1.UseCompatibleStateImageBehavior = False
        ListView1.View = View.Details
        ' 
        ' RadioButton1
        ' 
        RadioButton1.AutoSize = True
        RadioButton1.FlatStyle = FlatStyle.Flat
        RadioButton1.Location = New Point(239, 317)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(328, 19)
        RadioButton1.TabIndex = 7
        RadioButton1.Text = "Sleep mode without force and with the ability to wake up."
        RadioButton1.UseVisualStyleBackColor = True
        ' 
        ' RadioButton2
        ' 
        RadioButton2.AutoSize = True
        RadioButton2.FlatStyle = FlatStyle.Flat
        RadioButton2.Location = New Point(239, 340)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(346, 19)
        RadioButton2.TabIndex = 8
        RadioButton2.Text = "Sleep mode without force and without the ability to wake up."
        RadioButton2.UseVisualStyleBackColor = True
        ' 
        ' RadioButton3
        ' 
        RadioButton3.AutoSize = True
        RadioButton3.FlatStyle = FlatStyle.Flat
        RadioButton3.Location = New Point(238, 362)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(310, 19)
        RadioButton3.TabIndex = 9
        RadioButton3.Text = "Sleep mode with force and with the ability to wake up."
        RadioButton3.UseVisualStyleBackColor = True
        ' 
        ' RadioButton4
        ' 
        RadioButton4.AutoSize = True
        RadioButton4.FlatStyle = FlatStyle.Flat
        RadioButton4.Location = New Point(239, 387)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New Size(328, 19)
        RadioButton4.TabIndex = 10
        RadioButton4.Text = "Sleep mode with force and without the ability to wake up."
        RadioButton4.UseVisualStyleBackColor = True
        ' 
        ' RadioButton5
        ' 
        RadioButton5.AutoSize = True
        RadioButton5.FlatStyle = FlatStyle.Flat
        RadioButton5.Location = New Point(238, 409)
        RadioButton5.Name = "RadioButton5"
        RadioButton5.Size = New Size(89, 19)
        RadioButton5.TabIndex = 11
        RadioButton5.Text = "Lock screen."
        RadioButton5.UseVisualStyleBackColor = True
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(313, 234)
        Label4.Name = "Label4"
        Label4.Size = New Size(226, 15)
        Label4.TabIndex = 3
        Label4.Text = "(A value of 15 or higher is recommended)"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Image = My.Resources.Source.Pdd86_21
        PictureBox1.Location = New Point(11, 307)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(222, 195)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 16
        PictureBox1.TabStop = False
        ' 
        ' Label7
        ' 
        Label7.Location = New Point(634, 288)
        Label7.Name = "Label7"
        Label7.Size = New Size(119, 110)
        Label7.TabIndex = 17
        Label7.Text = "If the PC can't be put into Hibernate or Suspend mode the screen will be locked if possible."
        Label7.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Panel1
        ' 
        Panel1.BorderStyle = BorderStyle.FixedSingle
        Panel1.Location = New Point(627, 288)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(1, 110)
        Panel1.TabIndex = 18
        ' 
        ' Timer1
        ' 
        Timer1.Enabled = True
        Timer1.Interval = 500
        ' 
        ' Button5
        ' 
        Button5.Location = New Point(638, 446)
        Button5.Name = "Button5"
        Button5.Size = New Size(115, 57)
        Button5.TabIndex = 15
        Button5.Text = " Update MAC Vendor Database from 8888-88-88"
        Button5.UseVisualStyleBackColor = True
        Button5.Visible = False
        ' 
        ' CheckBox1
        ' 
        CheckBox1.AutoSize = True
        CheckBox1.Location = New Point(240, 292)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(385, 19)
        CheckBox1.TabIndex = 6
        CheckBox1.Text = "If checked sleep means 'hibernate', if unchecked it means 'suspend'."
        CheckBox1.UseVisualStyleBackColor = True
        ' 
        ' FrmSET
        ' 
        AcceptButton = Button2
        CancelButton = Button4
        ClientSize = New Size(766, 515)
        ControlBox = False
        Controls.Add(CheckBox1)
        Controls.Add(Button5)
        Controls.Add(Panel1)
        Controls.Add(Label7)
        Controls.Add(PictureBox1)
        Controls.Add(Label4)
        Controls.Add(Button1)
        Controls.Add(Button2)
        Controls.Add(Button3)
        Controls.Add(Button4)
        Controls.Add(ComboBox1)
        Controls.Add(Label1)
        Controls.Add(Label2)
        Controls.Add(Label3)
        Controls.Add(Label6)
        Controls.Add(ListView1)
        Controls.Add(RadioButton1)
        Controls.Add(RadioButton2)
        Controls.Add(RadioButton3)
        Controls.Add(RadioButton4)
        Controls.Add(RadioButton5)
        Controls.Add(LinkLabel1)
        Controls.Add(Label5)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "FrmSET"
        StartPosition = FormStartPosition.CenterScreen
        Text = "Dynamic Suspend And Lock"
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents ListView1 As ListView
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Label4 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Button5 As Button
    Friend WithEvents CheckBox1 As CheckBox
End Class
