Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuExpandNotes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuReminder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNote As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuAskForConfirmation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuProgramListing As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdView As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnuShowToolBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowMenuBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents famfam As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuListLiftOutSpeeds As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCommentModification As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAutomaticComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAskForConfirmationComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNoModificationComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuModifiedNodes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNotesAndReminders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToggle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdLock As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdNewRev As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPC_PRG As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPRG_PC As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdToggle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents sepUndoRedo As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuLock As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewRev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdProgramListing As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdImport As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuRemoveLatestRevision As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrUSBdevice As System.Windows.Forms.Timer
    Friend WithEvents cmdUSBstatus As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblNodeInClipboard As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents bgdWorker As System.ComponentModel.BackgroundWorker

End Class
