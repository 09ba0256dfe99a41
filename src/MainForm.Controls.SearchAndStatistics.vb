' Declares the form's controls for choosing files to search and for opening statistics. These
' declarations give the controls no value, so each field stays Nothing until a control is assigned
' to it. Every field is WithEvents, so any handler with a Handles clause on it is attached when a
' control is assigned and detached when the field is reassigned or cleared.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents panel71 As System.Windows.Forms.Panel
    Friend WithEvents lblProcessStatus As System.Windows.Forms.Label
    Friend WithEvents panel73 As System.Windows.Forms.Panel
    Friend WithEvents panelSearchDir As System.Windows.Forms.Panel
    ''' <summary>
    ''' Private, unlike the Friend fields around it, so these check boxes can be reached only from
    ''' code inside MainForm. The same holds for the other Private check boxes in this file.
    ''' </summary>
    Private WithEvents chkExcelFiles As System.Windows.Forms.CheckBox
    Private WithEvents chkWordFiles As System.Windows.Forms.CheckBox
    Friend WithEvents panel75 As System.Windows.Forms.Panel
    Friend WithEvents panel76 As System.Windows.Forms.Panel
    Friend WithEvents panel77 As System.Windows.Forms.Panel
    Friend WithEvents panel78 As System.Windows.Forms.Panel
    Friend WithEvents panel79 As System.Windows.Forms.Panel
    Friend WithEvents panel80 As System.Windows.Forms.Panel
    Friend WithEvents btnCancelSer As System.Windows.Forms.Button
    Friend WithEvents btnLoadFiles As System.Windows.Forms.Button
    Friend WithEvents panel81 As System.Windows.Forms.Panel
    Friend WithEvents label63 As System.Windows.Forms.Label
    Friend WithEvents label64 As System.Windows.Forms.Label
    Friend WithEvents lblSelectedDir As System.Windows.Forms.Label
    Private WithEvents chkAllFilesSerOn As System.Windows.Forms.CheckBox
    Private WithEvents chkPowerpointFiles As System.Windows.Forms.CheckBox
    Private WithEvents chkTextFiles As System.Windows.Forms.CheckBox
    Friend WithEvents panel82 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Checking one of these RadioButtons clears the other only when both share a parent container.
    ''' </summary>
    Friend WithEvents optNativeDirectory As System.Windows.Forms.RadioButton
    Friend WithEvents optAllDirectories As System.Windows.Forms.RadioButton
    Friend WithEvents btnChangeFolder As System.Windows.Forms.Button
    Friend WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents chkLoadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLoadOnly As System.Windows.Forms.ComboBox
    Private WithEvents chkPublisherFiles As System.Windows.Forms.CheckBox
    Private WithEvents chkPDFFiles As System.Windows.Forms.CheckBox
    Friend WithEvents panelStats As System.Windows.Forms.Panel
    Private WithEvents chkActiveListStats As System.Windows.Forms.CheckBox
    Private WithEvents chkAllFilesStats As System.Windows.Forms.CheckBox
    Friend WithEvents panel4 As System.Windows.Forms.Panel
    Friend WithEvents panel8 As System.Windows.Forms.Panel
    Friend WithEvents panel7 As System.Windows.Forms.Panel
    Friend WithEvents panel6 As System.Windows.Forms.Panel
    Friend WithEvents panel2 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The three stats RadioButtons follow the same rule: each clears the others only when they
    ''' share a parent.
    ''' </summary>
    Friend WithEvents optWordStats As System.Windows.Forms.RadioButton
    Friend WithEvents panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnCancelStats As System.Windows.Forms.Button
    Friend WithEvents btnOpenStats As System.Windows.Forms.Button
    Friend WithEvents panel5 As System.Windows.Forms.Panel
    Friend WithEvents label18 As System.Windows.Forms.Label
    Friend WithEvents optBrowserStats As System.Windows.Forms.RadioButton
    Friend WithEvents optNotepadStats As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Friend access lets other code in the same assembly read or replace this panel. Replacing it
    ''' moves any Handles-bound handlers to the new control.
    ''' </summary>
    Friend WithEvents panel85 As System.Windows.Forms.Panel

End Class
