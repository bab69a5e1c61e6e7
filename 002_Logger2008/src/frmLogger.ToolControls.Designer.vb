Partial Class frmLogger
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuStopIPU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStepIPU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStartIPU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIPU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdInstruments As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuContents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTree As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdCheck As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuStartNewDB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents imgUSB As System.Windows.Forms.ImageList
    Friend WithEvents mnuLicence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEnableLicence As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents zmnuEnableLicence As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuLoginOperator As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblOperator As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBaskets As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuPrintout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdBaskets As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdPrintout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents mnuToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SimSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tmrSaveValues As System.Windows.Forms.Timer
    Friend WithEvents mnuToggleText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrMaintenance As System.Windows.Forms.Timer
    Friend WithEvents mnuCheckMaintenances As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tmrLoggerPresent As System.Windows.Forms.Timer
    Friend WithEvents tmrResidence As System.Windows.Forms.Timer
    Friend WithEvents img32 As System.Windows.Forms.ImageList
    Friend WithEvents mnuBasket As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdDatabase As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditMaintenanceMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRefreshSubscriptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdMaintenances As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuMaintenances As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIntervention As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstLog As System.Windows.Forms.ListView

End Class
