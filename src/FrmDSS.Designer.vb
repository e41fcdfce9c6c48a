<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDSS
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LoopMain = New System.Windows.Forms.Timer(Me.components)
        Me.Menu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuItem_Settings = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_OpenLogFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_EraseLogFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem_WriteLogFileEntryForReference = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuItem_Exit = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tray = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.LoopWait = New System.Windows.Forms.Timer(Me.components)
        Me.MenuItem_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.Menu.SuspendLayout()
        Me.SuspendLayout()
        '
        'LoopMain
        '
        Me.LoopMain.Interval = 10
        '
        'Menu
        '
        Me.Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem_Settings, Me.ToolStripSeparator1, Me.MenuItem_OpenLogFile, Me.MenuItem_EraseLogFile, Me.MenuItem_WriteLogFileEntryForReference, Me.ToolStripSeparator2, Me.MenuItem_About, Me.ToolStripSeparator3, Me.MenuItem_Exit})
        Me.Menu.Name = "Menu"
        Me.Menu.ShowImageMargin = False
        Me.Menu.Size = New System.Drawing.Size(217, 176)
        '
        'MenuItem_Settings
        '
        Me.MenuItem_Settings.Name = "MenuItem_Settings"
        Me.MenuItem_Settings.Size = New System.Drawing.Size(216, 22)
        Me.MenuItem_Settings.Text = "Settings"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(213, 6)
        '
        'MenuItem_OpenLogFile
        '
        Me.MenuItem_OpenLogFile.Name = "MenuItem_OpenLogFile"
        Me.MenuItem_OpenLogFile.Size = New System.Drawing.Size(216, 22)
        Me.MenuItem_OpenLogFile.Text = "Open log file"
        '
        'MenuItem_EraseLogFile
        '
        Me.MenuItem_EraseLogFile.Name = "MenuItem_EraseLogFile"
        Me.MenuItem_EraseLogFile.Size = New System.Drawing.Size(216, 22)
        Me.MenuItem_EraseLogFile.Text = "Erase log file"
        '
        'MenuItem_WriteLogFileEntryForReference
        '
        Me.MenuItem_WriteLogFileEntryForReference.Name = "MenuItem_WriteLogFileEntryForReference"
        Me.MenuItem_WriteLogFileEntryForReference.Size = New System.Drawing.Size(216, 22)
        Me.MenuItem_WriteLogFileEntryForReference.Text = "Write log file entry for reference"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(213, 6)
        '
        'MenuItem_Exit
        '
        Me.MenuItem_Exit.Name = "MenuItem_Exit"
        Me.MenuItem_Exit.Size = New System.Drawing.Size(216, 22)
        Me.MenuItem_Exit.Text = "Exit"
        '
        'Tray
        '
        Me.Tray.ContextMenuStrip = Me.Menu
        Me.Tray.Text = "Tray"
        Me.Tray.Visible = True
        '
        'LoopWait
        '
        Me.LoopWait.Interval = 10
        '
        'MenuItem_About
        '
        Me.MenuItem_About.Name = "MenuItem_About"
        Me.MenuItem_About.Size = New System.Drawing.Size(216, 22)
        Me.MenuItem_About.Text = "About"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(213, 6)
        '
        'FrmDSS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(162, 37)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "FrmDSS"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "FrmDDS"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.Menu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LoopMain As Timer
    Friend WithEvents Menu As ContextMenuStrip
    Friend WithEvents MenuItem_EraseLogFile As ToolStripMenuItem
    Friend WithEvents MenuItem_Exit As ToolStripMenuItem
    Friend WithEvents MenuItem_OpenLogFile As ToolStripMenuItem
    Friend WithEvents MenuItem_Settings As ToolStripMenuItem
    Friend WithEvents MenuItem_WriteLogFileEntryForReference As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents Tray As NotifyIcon
    Friend WithEvents LoopWait As Timer
    Friend WithEvents MenuItem_About As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
End Class
