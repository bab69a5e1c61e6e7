Partial Class frmMain
    Inherits System.Windows.Forms.Form


    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tvwBox As System.Windows.Forms.TreeView
    Friend WithEvents txtBox As System.Windows.Forms.RichTextBox
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents MenuBar As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLanguages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusDate As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTransfer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuVersions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCheckUSB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProgrammerPC As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPCProgrammer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imgBox As System.Windows.Forms.ImageList
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImportFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCompare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tvwImp As System.Windows.Forms.TreeView
    Friend WithEvents mnuFindReplace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuQuickHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCheckProgram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCollapseTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuConfigurationOfFlags As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReminders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemoveReminders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExpandReminders As System.Windows.Forms.ToolStripMenuItem

End Class
