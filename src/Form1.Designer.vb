Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents pbAtt0 As PictureBox
    Friend WithEvents pbAtt6 As PictureBox
    Friend WithEvents pbAtt18 As PictureBox
    Friend WithEvents pbAtt12 As PictureBox
    Friend WithEvents pbAnt1 As PictureBox
    Friend WithEvents pbAnt2 As PictureBox
    Friend WithEvents pbPreAmpl As PictureBox
    Friend WithEvents pbLedBand As PictureBox
    Friend WithEvents pbLedAtt As PictureBox
    Friend WithEvents pbLedAnt As PictureBox
    Friend WithEvents pbLedAmp As PictureBox
    Friend WithEvents pbRecall As PictureBox
    Friend WithEvents pbStore As PictureBox
    Friend WithEvents pbClear As PictureBox
    Friend WithEvents mnContext As ContextMenuStrip
    Friend WithEvents SetFrequencyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents I2CSlavesAddressesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WriteTablesIntoHwToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogfileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FirmwareUpdateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BindingSource1 As BindingSource
    Friend WithEvents mnClient As ToolStripMenuItem
    Friend WithEvents mnServer As ToolStripMenuItem
    Friend WithEvents mnCATcmd As ToolStripMenuItem
    Friend WithEvents TmrInitialLayout As Timer
    Friend WithEvents pbLegend As PictureBox
    Friend WithEvents btnMinimize As PictureBox
End Class
